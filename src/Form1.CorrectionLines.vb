' Builds the inventory correction rows on PaneauInventaire and fills the read-only author and book
' views from the database. Each correction row is a group of controls whose names end in "_N".
' Handlers recover N by splitting the sender's name at "_" and then look up the row's other
' controls by name. The "+" button adds a row with an inventory number box and a field chooser.
' Closing the chooser runs ElementValueChanged, which shows the stored value and builds an editor
' for the chosen field. BookData is a form-level dataset that every query here overwrites, so each
' result must be read before the next query runs.
Imports System.ComponentModel
Partial Public Class Form1
    Inherits Form


    ''' <summary>
    ''' Runs when a row's field chooser closes. SelectedValue is a qualified column name such as
    ''' "Book.BookTitle", and it is spliced straight into the SELECT. The method shows that column's
    ''' current value for the row's inventory number, then builds a fresh editor named NewValue_N
    ''' whose type depends on the column.
    ''' </summary>
    Private Sub ElementValueChanged(sender As Object, e As EventArgs)
        Dim Element As ComboBox = sender
        ' For a combo named "Element_3", Split gives {"Element", "3"}, so ligne is 3 and the
        ' sibling controls are "Ligne_3", "Ancien_3" and so on.
        Dim ligne As Integer = Split(Element.Name, "_")(1)

        ' Val turns the inventory box text into a number, and gives 0 when the text does not start
        ' with digits. The LEFT JOINs make any Book, Author, Genre, State, Fond or Status column
        ' selectable for one InventoryID. The code then reads Rows(0), so the number must match an
        ' inventory row.
        BookData = Biblio.BookFillDataset("SELECT " & Element.SelectedValue & " FROM Inventory LEFT JOIN Book ON Inventory.BookID = Book.BookID LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID LEFT JOIN State ON Book.BookStateID = State.StateID LEFT JOIN Fond ON Book.BookFondID = Fond.FondID LEFT JOIN Status ON Inventory.StatusID = Status.StatusID WHERE Inventory.InventoryID = " & Val(PaneauInventaire.Controls("Ligne_" & ligne).Text))

        ' The row's labels and old-value box are reused when they already exist, so choosing
        ' another field on the same row updates them instead of stacking duplicates.
        Dim Ancien As Label
        If Not CntrlExistsIn("Ancien_" & ligne, PaneauInventaire) Then
            Ancien = New Label
        Else
            Ancien = PaneauInventaire.Controls("Ancien_" & ligne)
        End If
        With Ancien
            .Name = "Ancien_" & ligne
            .TextAlign = ContentAlignment.MiddleRight
            .AutoSize = False
            .Text = "Ancienne Valeur"
        End With

        Dim Nouveau As Label
        If Not CntrlExistsIn("New_" & ligne, PaneauInventaire) Then
            Nouveau = New Label
        Else
            Nouveau = PaneauInventaire.Controls("New_" & ligne)
        End If
        With Nouveau
            .Name = "New_" & ligne
            .TextAlign = ContentAlignment.MiddleRight
            .AutoSize = False
            .Text = "Nouvelle Valeur"
        End With

        Dim AncienVal As TextBox
        If Not CntrlExistsIn("AncienValue_" & ligne, PaneauInventaire) Then
            AncienVal = New TextBox
        Else
            AncienVal = PaneauInventaire.Controls("AncienValue_" & ligne)
        End If
        With AncienVal
            .Name = "AncienValue_" & ligne
            ' Item(0) is the single selected column, so the disabled box shows the value stored
            ' before the correction.
            .Text = BookData.Tables(0).Rows(0).Item(0).ToString
            .Enabled = False
        End With

        ' The editor and the Dewey button are created anew for each choice. The ones from a
        ' previous choice on this row are disposed so only one NewValue_N and at most one
        ' CotationButton_N remain per row.
        If CntrlExistsIn("CotationButton_" & ligne, PaneauInventaire) Then
            PaneauInventaire.Controls("CotationButton_" & ligne).Dispose()
        End If
        If CntrlExistsIn("NewValue_" & ligne, PaneauInventaire) Then
            PaneauInventaire.Controls("NewValue_" & ligne).Dispose()
        End If


        ' Each editor's Tag keeps the column name it edits, and its name keeps the row number, so
        ' the editor alone identifies what it corrects.
        Select Case Element.SelectedValue
            ' Free-text columns get a plain text box with no length or character limit.
            Case "Book.BookTitle", "Book.BookEditor", "Book.BookLocation", "Book.BookReference", "Book.BookTags", "Book.BookChildTags"
                Dim NewVal As New TextBox
                With NewVal
                    .Tag = Element.SelectedValue
                    .Name = "NewValue_" & ligne
                End With
                PaneauInventaire.Controls.AddRange(New Control() {NewVal})

            ' Years are capped at 4 characters, and OnlyNumber_KeyPress filters keystrokes, as its
            ' name suggests.
            Case "Book.BookReleaseYear", "Book.BookAcquisitionYear"
                Dim NewVal As New TextBox
                With NewVal
                    .MaxLength = 4
                    .Tag = Element.SelectedValue
                    .Name = "NewValue_" & ligne
                End With
                AddHandler NewVal.KeyPress, AddressOf OnlyNumber_KeyPress
                PaneauInventaire.Controls.AddRange(New Control() {NewVal})

            ' Page counts allow up to 5 characters, for example 12000.
            Case "Book.BookPages"
                Dim NewVal As New TextBox
                With NewVal
                    .MaxLength = 5
                    .Tag = Element.SelectedValue
                    .Name = "NewValue_" & ligne
                End With
                AddHandler NewVal.KeyPress, AddressOf OnlyNumber_KeyPress
                PaneauInventaire.Controls.AddRange(New Control() {NewVal})

            ' The list shows names, but ValueMember makes SelectedValue the AuthorID. DropDownList
            ' stops free text, so a value can only come from the list.
            Case "Author.AuthorName"
                Dim NewVal As New ComboBox
                With NewVal
                    .Tag = Element.SelectedValue
                    .Name = "NewValue_" & ligne
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    .ValueMember = "AuthorID"
                    .DisplayMember = "AuthorName"
                End With
                ' The combo is added to the panel before DataSource is set, so it has a binding
                ' context when the list is bound. The lookup query also overwrites BookData, whose
                ' old value has already been copied into AncienVal.
                PaneauInventaire.Controls.AddRange(New Control() {NewVal})
                BookData = Biblio.BookFillDataset("SELECT AuthorID, AuthorName FROM Author ORDER BY AuthorName ASC;")
                NewVal.DataSource = BookData.Tables(0)
                ' Binding selects the first row. Setting -1 afterwards leaves no author
                ' preselected.
                NewVal.SelectedIndex = -1

            ' DropDownStyle is left at its default, which is editable, so the user can pick a
            ' genre or type one. The prompt text is only set after the selection is cleared.
            Case "Genre.GenreName"
                Dim NewVal As New ComboBox
                With NewVal
                    .Tag = Element.SelectedValue
                    .Name = "NewValue_" & ligne
                    .ValueMember = "GenreID"
                    .DisplayMember = "GenreName"
                End With
                PaneauInventaire.Controls.AddRange(New Control() {NewVal})
                BookData = Biblio.BookFillDataset("SELECT GenreID, GenreName FROM Genre;")
                NewVal.DataSource = BookData.Tables(0)
                NewVal.SelectedIndex = -1
                NewVal.Text = "Choisir ou Ecrire Genre"

            Case "State.StateName"
                Dim NewVal As New ComboBox
                With NewVal
                    .Tag = Element.SelectedValue
                    .Name = "NewValue_" & ligne
                    .ValueMember = "StateID"
                    .DisplayMember = "StateName"
                End With
                PaneauInventaire.Controls.AddRange(New Control() {NewVal})
                ' Only states passing the StateID filter are offered. Like the genre combo, this
                ' one stays editable and shows a prompt once the selection is cleared.
                BookData = Biblio.BookFillDataset("SELECT StateID, StateName FROM State WHERE StateID > 2;")
                NewVal.DataSource = BookData.Tables(0)
                NewVal.SelectedIndex = -1
                NewVal.Text = "Choisir ou Ecrire Etat"

            ' No SelectedIndex reset follows the binding here, so the first status the query
            ' returns starts selected.
            Case "Status.StatusName"
                Dim NewVal As New ComboBox
                With NewVal
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    .Tag = Element.SelectedValue
                    .Name = "NewValue_" & ligne
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    .ValueMember = "StatusID"
                    .DisplayMember = "StatusName"
                End With
                PaneauInventaire.Controls.AddRange(New Control() {NewVal})
                BookData = Biblio.BookFillDataset("SELECT StatusID, StatusName FROM Status WHERE StatusID > 1 AND StatusID <> 5;")
                NewVal.DataSource = BookData.Tables(0)

            Case "Fond.FondName"
                Dim NewVal As New ComboBox
                With NewVal
                    .Tag = Element.SelectedValue
                    .Name = "NewValue_" & ligne
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    .DisplayMember = "FondName"
                    .ValueMember = "FondID"
                End With
                PaneauInventaire.Controls.AddRange(New Control() {NewVal})
                BookData = Biblio.BookFillDataset("SELECT FondID, FondName FROM Fond;")
                ' Fond is bound through a BindingSource over the table's DefaultView rather than
                ' the table directly. The list is still cleared to no selection afterwards.
                Dim bs As BindingSource = New BindingSource
                bs.DataSource = BookData.Tables(0).DefaultView
                NewVal.DataSource = bs
                NewVal.SelectedIndex = -1

            ' The cotation gets a text box plus a Dewey button. The button's Tag holds the row
            ' number, so FillDeweyInventory can tell which row was clicked. Its name lets the next
            ' choice on this row dispose it.
            Case "Book.BookCotation"
                Dim NewVal As New TextBox
                Dim DeweyLookup As Button
                With NewVal
                    .Tag = Element.SelectedValue
                    .Name = "NewValue_" & ligne
                End With
                DeweyLookup = New Button
                With DeweyLookup
                    .Name = "CotationButton_" & ligne
                    .Tag = ligne
                    .BackgroundImage = My.Resources.dewey
                    .BackgroundImageLayout = ImageLayout.Stretch
                End With
                AddHandler DeweyLookup.Click, AddressOf FillDeweyInventory
                PaneauInventaire.Controls.AddRange(New Control() {NewVal, DeweyLookup})
        End Select
        ' The labels and old-value box go in last, after any editor, whether they were just
        ' created or reused.
        PaneauInventaire.Controls.AddRange(New Control() {AncienVal, Ancien, Nouveau})
    End Sub

    ''' <summary>
    ''' Click handler for an "AddLigne_N" button. It replaces that button with row N+1 and adds a
    ''' new "+" button under the new row while fewer than 6 rows exist.
    ''' </summary>
    Private Sub InventoryCorrectionAddLine(sender As Object, e As EventArgs)
        Dim InventoryButton As Button = sender
        ' With Option Strict off, the "2" from "AddLigne_2" is converted and added, giving row 3.
        Dim Ligne As Integer = Split(InventoryButton.Name, "_")(1) + 1
        Dim InventoryTextBoxNum As TextBox
        Dim InventoryComboBox As ComboBox
        Dim ButtonAdd As Button
        Dim InventoryTextBox As TextBox


        ' The clicked button is removed so each "+" is used once and only the newest row offers
        ' another.
        PaneauInventaire.Controls.Remove(sender)

        InventoryTextBoxNum = New TextBox
        With InventoryTextBoxNum
            .Name = "Ligne_" & Ligne
            ' The panel height is split into 50 units, and row N starts at unit 11 + 6*(N-1). On a
            ' 500-pixel panel, row 2 starts at 17 units, which is 170 pixels.
            .Top = PaneauInventaire.Height / 50 * (11 + (6 * (Ligne - 1)))
            .Left = 2
            .Width = PaneauInventaire.Width / 16 - 4
        End With
        AddHandler InventoryTextBoxNum.KeyPress, AddressOf OnlyNumber_KeyPress

        InventoryComboBox = New ComboBox
        With InventoryComboBox
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Name = "Element_" & Ligne
            .Top = PaneauInventaire.Height / 50 * (11 + (6 * (Ligne - 1)))
            .Left = PaneauInventaire.Width / 16 + 2
            .AutoSize = False
            ' The panel width is split into sixteenths: the number box takes the first sixteenth
            ' and the chooser the next quarter, with 2-pixel gaps on each side.
            .Width = PaneauInventaire.Width / 4 - 4
            .Enabled = False
        End With
        ' The chooser is filled but stays disabled. Its enabling depends on the KeyUp handler
        ' attached below.
        FillElement(InventoryComboBox)

        ' DropDownClosed, not SelectedIndexChanged, triggers the editor build, so the database is
        ' queried once the user finishes picking.
        AddHandler InventoryComboBox.DropDownClosed, AddressOf ElementValueChanged
        AddHandler InventoryComboBox.DropDown, AddressOf ElementTextBoxHide


        ' This text box overlays the combo as a placeholder. It sits 1 pixel lower, is 2 pixels
        ' shorter and is 20 pixels narrower, so the combo's border and drop arrow stay visible.
        ' ElementTextBoxHide is attached to the combo's DropDown event.
        InventoryTextBox = New TextBox
        With InventoryTextBox
            .Name = "ElementTextBox_" & Ligne
            .Top = PaneauInventaire.Height / 50 * (11 + (6 * (Ligne - 1))) + 1
            .Left = PaneauInventaire.Width / 16 + 2
            .AutoSize = False
            .Height = InventoryComboBox.Height - 2
            .Width = PaneauInventaire.Width / 4 - 24
            .Enabled = False
            .Text = "Choisir Element"
        End With

        ' The line state holds this line's own controls, so the handler receives them directly
        ' without looking them up by name.
        Dim LineState As New InventoryIdKeyHandler(Nothing) With {.InventoryIdTextBox = InventoryTextBoxNum, .InventoryCombo = InventoryComboBox, .ControlIndex = Ligne, .ResultBox = InventoryTextBox, .InventoryOwner = Me}
        ' The delegate keeps LineState alive for as long as the number box raises KeyUp, so no
        ' other reference to it is needed.
        AddHandler InventoryTextBoxNum.KeyUp, AddressOf LineState.OnInventoryIdKeyUp

        ' Rows below 6 get a "+" button, so the chain of rows created here ends at row 6.
        If Ligne < 6 Then
            ButtonAdd = New Button
            With ButtonAdd
                .Name = "AddLigne_" & Ligne
                ' The button sits at unit 8 + 6N, halfway between row N's top (11 + 6(N-1)) and
                ' row N+1's top. For row 2, that is unit 20, between 17 and 23.
                .Top = PaneauInventaire.Height / 50 * (11 + ((Ligne - 1) * 3) + (Ligne * 3))
                .Left = InventoryTextBoxNum.Left
                .Width = 24
                .Height = 24
                .Text = "+"
                .FlatStyle = FlatStyle.System
                .TextAlign = ContentAlignment.MiddleCenter
                .Font = New Font(ButtonAdd.Font.Name, 14, FontStyle.Regular)
            End With
            AddHandler ButtonAdd.Click, AddressOf InventoryCorrectionAddLine
            PaneauInventaire.Controls.Add(ButtonAdd)
        End If

        PaneauInventaire.Controls.AddRange(New Control() {InventoryTextBoxNum, InventoryComboBox, InventoryTextBox})
        ' The placeholder is brought to the front after both controls are in the panel; otherwise
        ' the combo could be drawn over it.
        InventoryTextBox.BringToFront()
    End Sub

    ''' <summary>
    ''' Switches to the author panel in view mode and loads one author by ID. Every field is locked,
    ''' and the button is set to "Edit" so its next click enters editing.
    ''' </summary>
    Private Sub ShowAuthor(ID As Integer)
        TabLivre.Visible = False
        PaneauPrincipal.Visible = False
        PaneauAuteur.Visible = True
        PaneauEmprunt.Visible = False
        PaneauRecherche.Visible = False
        PaneauInventaire.Visible = False
        PaneauRetour.Visible = False
        PaneauTableau.Visible = False

        ButtonAuthor.Tag = "Edit"
        ButtonAuthor.Text = "EDITER"

        AuthorNameValue.ReadOnly = True
        AuthorBirthDayValue.ReadOnly = True
        AuthorBirthMonthValue.ReadOnly = True
        AuthorBirthYearValue.ReadOnly = True
        AuthorBirthEraValue.Enabled = False
        AuthorBirthPlaceValue.ReadOnly = True
        AuthorDeathDayValue.ReadOnly = True
        AuthorDeathMonthValue.ReadOnly = True
        AuthorDeathYearValue.ReadOnly = True
        AuthorDeathEraValue.Enabled = False
        AuthorDeathPlaceValue.ReadOnly = True
        AuthorDead.Enabled = False
        AuthorNationalityValue.ReadOnly = True
        AuthorWikiValue.ReadOnly = True
        AuthorPic.Enabled = False

        ' BookData is replaced by the author row. Rows(0) is read directly below, so the ID must
        ' exist.
        BookData = Biblio.BookFillDataset("Select AuthorID, AuthorName, AuthorBirthDate, AuthorBirthPlace, AuthorDeathDate, AuthorDeathPlace, AuthorNationality, AuthorWikiLink, AuthorPic FROM Author WHERE AuthorID='" & ID & "';")

        AuthorNameValue.Text = BookData.Tables(0).Rows(0).Item("AuthorName")
        AuthorNameValue.Tag = BookData.Tables(0).Rows(0).Item("AuthorID")

        Dim ArrayBirth As String()
        Dim ArrayBirthDate As String()
        ' Dates are stored as "day/month/year era". For example, "12/03/1850 AD" gives day 12,
        ' month 03, year 1850 and era AD. An empty date shows era AD and blank day, month and
        ' year.
        If Not String.IsNullOrEmpty(BookData.Tables(0).Rows(0).Item("AuthorBirthDate")) Then
            ArrayBirth = Split(BookData.Tables(0).Rows(0).Item("AuthorBirthDate"), " ")
            ArrayBirthDate = Split(ArrayBirth(0), "/")
            AuthorBirthEraValue.SelectedItem = ArrayBirth(1)
            AuthorBirthDayValue.Text = ArrayBirthDate(0)
            AuthorBirthMonthValue.Text = ArrayBirthDate(1)
            AuthorBirthYearValue.Text = ArrayBirthDate(2)
        Else
            AuthorBirthEraValue.SelectedItem = "AD"
            AuthorBirthDayValue.Text = ""
            AuthorBirthMonthValue.Text = ""
            AuthorBirthYearValue.Text = ""
        End If
        AuthorBirthPlaceValue.Text = BookData.Tables(0).Rows(0).Item("AuthorBirthPlace")

        ' Death dates use the same stored layout and the same empty-date fallback as birth dates.
        If Not String.IsNullOrEmpty(BookData.Tables(0).Rows(0).Item("AuthorDeathDate")) Then
            ArrayBirth = Split(BookData.Tables(0).Rows(0).Item("AuthorDeathDate"), " ")
            ArrayBirthDate = Split(ArrayBirth(0), "/")
            AuthorDeathEraValue.SelectedItem = ArrayBirth(1)
            AuthorDeathDayValue.Text = ArrayBirthDate(0)
            AuthorDeathMonthValue.Text = ArrayBirthDate(1)
            AuthorDeathYearValue.Text = ArrayBirthDate(2)
        Else
            AuthorDeathEraValue.SelectedItem = "AD"
            AuthorDeathDayValue.Text = ""
            AuthorDeathMonthValue.Text = ""
            AuthorDeathYearValue.Text = ""
        End If
        AuthorDeathPlaceValue.Text = BookData.Tables(0).Rows(0).Item("AuthorDeathPlace")

        AuthorNationalityValue.Text = BookData.Tables(0).Rows(0).Item("AuthorNationality")
        AuthorWikiValue.Text = BookData.Tables(0).Rows(0).Item("AuthorWikiLink")

        ' With no picture name stored, ImageLocation is cleared so no file is loaded and the
        ' built-in placeholder is shown. Otherwise the file is loaded from AuthorDir.
        If String.IsNullOrEmpty(BookData.Tables(0).Rows(0).Item("AuthorPic").ToString) Then
            AuthorPic.ImageLocation = ""
            AuthorPic.Image = My.Resources.emptyauthor
        Else
            AuthorPic.ImageLocation = AuthorDir & "\" & BookData.Tables(0).Rows(0).Item("AuthorPic")
        End If

        ' EditReady is cleared only after every field has been filled.
        EditReady = False
    End Sub

    ''' <summary>
    ''' Shows the book tab set on its first tab in view mode and fills every field from one Book
    ''' row. The author, genre, state and fond combos are matched by ID through SelectedValue.
    ''' </summary>
    Private Sub ShowBook(ID As Integer)
        Dim CotationArray(2) As String
        TabLivre.Visible = True
        PaneauPrincipal.Visible = False
        PaneauAuteur.Visible = False
        PaneauEmprunt.Visible = False
        PaneauRecherche.Visible = False
        PaneauInventaire.Visible = False
        PaneauRetour.Visible = False
        PaneauTableau.Visible = False

        TabLivre.SelectedIndex = 0

        ' RefreshBook runs before the book row is queried, so the query below is what leaves
        ' BookData holding this book.
        RefreshBook(2, ID)

        BookTitreValue.ReadOnly = True
        BookAuthorValue.Enabled = False
        BookEditorValue.ReadOnly = True
        BookGenreValue.Enabled = False
        BookReleaseValue.ReadOnly = True
        BookPagesValue.ReadOnly = True
        BookAcquisitionValue.ReadOnly = True
        BookTomeValue.ReadOnly = True
        BookTomeTotValue.ReadOnly = True
        BookLocValue.ReadOnly = True
        BookResumeValue.ReadOnly = True
        BookRefValue.ReadOnly = True
        BookCotationValue.ReadOnly = True
        BookStateValue.Enabled = False
        BookStateDetailValue.ReadOnly = True
        BookFondValue.Enabled = False
        BookTagValue.ReadOnly = True
        BookChildTagValue.ReadOnly = True
        BookDewey.Enabled = False
        NewAuthor.Enabled = False
        BookCover.Enabled = False

        BookData = Biblio.BookFillDataset("SELECT BookID, BookTitle, BookAuthorID, BookEditor, BookReleaseYear, BookAcquisitionYear, BookGenreID, BookReference, BookPages, BookLocation, BookTome, BookTags, BookChildTags, BookResume, BookCotation, BookFondID, BookStateID, BookStateDetail, BookCover FROM Book WHERE BookID = '" & ID & "';")

        BookTitreValue.Text = BookData.Tables(0).Rows(0).Item("BookTitle").ToString
        BookTitreValue.Tag = BookData.Tables(0).Rows(0).Item("BookID").ToString
        BookAuthorValue.SelectedValue = BookData.Tables(0).Rows(0).Item("BookAuthorID")
        BookEditorValue.Text = BookData.Tables(0).Rows(0).Item("BookEditor").ToString
        BookGenreValue.SelectedValue = BookData.Tables(0).Rows(0).Item("BookGenreID")
        BookReleaseValue.Text = BookData.Tables(0).Rows(0).Item("BookReleaseYear").ToString
        BookPagesValue.Text = BookData.Tables(0).Rows(0).Item("BookPages").ToString
        BookAcquisitionValue.Text = BookData.Tables(0).Rows(0).Item("BookAcquisitionYear").ToString

        ' BookTome is stored as "tome/total". For example, "2/5" shows tome 2 of 5. Split replaces
        ' the declared array, so its declared size does not matter.
        CotationArray = Split(BookData.Tables(0).Rows(0).Item("BookTome"), "/")
        BookTomeValue.Text = CotationArray(0)
        BookTomeTotValue.Text = CotationArray(1)

        BookLocValue.Text = BookData.Tables(0).Rows(0).Item("BookLocation").ToString
        BookResumeValue.Text = BookData.Tables(0).Rows(0).Item("BookResume").ToString
        BookRefValue.Text = BookData.Tables(0).Rows(0).Item("BookReference").ToString
        BookCotationValue.Text = BookData.Tables(0).Rows(0).Item("BookCotation").ToString
        BookStateValue.SelectedValue = BookData.Tables(0).Rows(0).Item("BookStateID")
        BookStateDetailValue.Text = BookData.Tables(0).Rows(0).Item("BookStateDetail").ToString
        ' BookFondID is stored as text and the list's FondID values are numbers.
        BookFondValue.SelectedValue = CLng(Val(BookData.Tables(0).Rows(0).Item("BookFondID").ToString))
        BookTagValue.Text = BookData.Tables(0).Rows(0).Item("BookTags").ToString
        BookChildTagValue.Text = BookData.Tables(0).Rows(0).Item("BookChildTags").ToString
        ' As with author pictures, an empty cover name shows the built-in image, and any other
        ' name is loaded from CoverDir.
        If String.IsNullOrEmpty(BookData.Tables(0).Rows(0).Item("BookCover").ToString) Then
            BookCover.ImageLocation = ""
            BookCover.Image = My.Resources.emptycover
        Else
            BookCover.ImageLocation = CoverDir & "\" & BookData.Tables(0).Rows(0).Item("BookCover")
        End If

        SubmitBook.Tag = "Edit"
        SubmitBook.Text = "EDITER"
        SubmitBook2.Tag = "Edit"
        SubmitBook2.Text = "EDITER"
        ' Both submit buttons start in "Edit" mode. They are enabled here only when the Inventory
        ' setting is not True; otherwise their enabled state is left unchanged.
        If Not UserSettings.Inventory = True Then
            SubmitBook.Enabled = True
            SubmitBook2.Enabled = True
        End If
        ' The borrow button carries the book ID in its Tag, so its handler knows which book to
        ' lend.
        BorrowBook.Tag = ID
        BorrowBook.Visible = True

        ' As in ShowAuthor, EditReady is cleared after the fields are filled.
        EditReady = False

    End Sub

End Class
