' Starts an inventory and supports the library screens around it: tree and link navigation, Dewey
' shelf-mark entry and the search-element combo boxes. InventoryStart reads the selected Status
' and Fond values into the form's InventorySelectedStatus and InventorySelectedFond lists. It then
' checks any range fields required by UserSettings.GestionLoc_User and asks for confirmation. Next
' it locks the loan and book-entry commands and calls Biblio.LaunchInventory, which decides
' between rolling the UI back and printing the lists. Panel controls are always looked up by name
' in PaneauInventaire, so renaming a control there breaks these lookups. The Dewey dialog is
' disposed after every use, whatever the user answered.
Imports System
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Data
Imports System.Data.SQLite

Partial Public Class Form1
    Inherits Form

#Region "Definitions des objets globaux"

#End Region
#Region "ToolStripMenus"

#End Region
#Region "Demarrage de l'Inventaire"
    ''' <summary>
    ''' Validates the inventory panel, then launches the inventory. Every validation failure shows a
    ''' message and returns before any menu or setting is changed.
    ''' </summary>
    Private Sub InventoryStart(sender As Object, e As EventArgs)

        Dim InventoryStatusValue As ListBox = DirectCast(PaneauInventaire.Controls("InventoryStatusValue"), ListBox)
        Dim InventoryFondValue As ListBox = DirectCast(PaneauInventaire.Controls("InventoryFondValue"), ListBox)
        Dim InventoryMultiAuthor As RadioButton = DirectCast(PaneauInventaire.Controls("RangeRadio2"), RadioButton)
        ' Passed to LaunchInventory as True unless the RangeRadio2 button is checked, in which
        ' case it becomes False.
        Dim InventoryMultiAuthorBoolean As Boolean = True
        Dim FromEm As String = ""
        Dim ToEm As String = ""
        ' The integer 0 is converted to the string "0". So when no Dewey range is given, FromCot
        ' and ToCot reach LaunchInventory as "0", while FromEm and ToEm stay "".
        Dim FromCot As String = 0
        Dim ToCot As String = 0
        Dim EmplacementChecked As CheckBox
        Dim CotationChecked As CheckBox

        ' Both lists need at least one selection. Because plain And is used, both counts are
        ' always evaluated.
        If InventoryStatusValue.SelectedItems.Count > 0 And InventoryFondValue.SelectedItems.Count > 0 Then

            ' Cleared first so values from an earlier attempt do not pile up in the shared lists
            ' that LaunchInventory receives.
            Me.InventorySelectedStatus.Clear()
            Me.InventorySelectedFond.Clear()

            ' Each selected item is cast to DataRowView, so the list must be data-bound. The
            ' column named by ValueMember supplies the stored value.
            For Each row As DataRowView In InventoryStatusValue.SelectedItems
                Me.InventorySelectedStatus.Add(row.Item(InventoryStatusValue.ValueMember))
            Next

            For Each row As DataRowView In InventoryFondValue.SelectedItems
                Me.InventorySelectedFond.Add(row.Item(InventoryFondValue.ValueMember))
            Next

            ' Range mode: the user setting GestionLoc_User decides which pair of From/To fields
            ' must be filled.
            If InventoryMultiAuthor.Checked = True Then
                InventoryMultiAuthorBoolean = False
                Select Case Me.UserSettings.GestionLoc_User
                    Case "Emplacement"
                        ' Fresh check boxes, not attached to the form, start unchecked. Both
                        ' Checked arguments passed at launch are therefore False, and neither
                        ' variable is Nothing.
                        EmplacementChecked = New CheckBox
                        EmplacementChecked.Checked = False
                        CotationChecked = New CheckBox
                        EmplacementChecked.Checked = False
                        ' Either field being empty aborts. Both fields are read again on success
                        ' to fill FromEm and ToEm.
                        If String.IsNullOrEmpty(PaneauInventaire.Controls("FromEmValue").Text) Or String.IsNullOrEmpty(PaneauInventaire.Controls("ToEmValue").Text) Then
                            MsgBox("L'inventaire ne peut être lancé.
Vous avez sélectionné une fourchette d'Emplacements.
Veuillez remplir les champs.")
                            Return
                        Else
                            FromEm = PaneauInventaire.Controls("FromEmValue").Text
                            ToEm = PaneauInventaire.Controls("ToEmValue").Text
                        End If
                    Case "Cotation DEWEY"
                        EmplacementChecked = New CheckBox
                        EmplacementChecked.Checked = False
                        CotationChecked = New CheckBox
                        EmplacementChecked.Checked = False
                        If String.IsNullOrEmpty(PaneauInventaire.Controls("FromValue").Text) Or String.IsNullOrEmpty(PaneauInventaire.Controls("ToValue").Text) Then
                            MsgBox("L'inventaire ne peut être lancé.
Vous avez sélectionné une fourchette de Cotations Dewey.
Veuillez remplir les champs.")
                            Return
                        Else
                            FromCot = PaneauInventaire.Controls("FromValue").Text
                            ToCot = PaneauInventaire.Controls("ToValue").Text
                        End If
                    ' With both kinds of range allowed, the panel's real Emchk and Cotchk boxes
                    ' choose which ranges apply. At least one must be ticked, and each ticked
                    ' range needs both of its fields.
                    Case "Les Deux"
                        EmplacementChecked = DirectCast(PaneauInventaire.Controls("Emchk"), CheckBox)
                        CotationChecked = DirectCast(PaneauInventaire.Controls("Cotchk"), CheckBox)
                        If EmplacementChecked.Checked = False And CotationChecked.Checked = False Then
                            MsgBox("L'inventaire ne peut être lancé.
Vous avez sélectionné une fourchette
Veuillez sélectionner votre fourchette et remplir les champs.")
                            Return
                        Else
                            If EmplacementChecked.Checked = True Then
                                If String.IsNullOrEmpty(PaneauInventaire.Controls("FromEmValue").Text) Or String.IsNullOrEmpty(PaneauInventaire.Controls("ToEmValue").Text) Then
                                    MsgBox("L'inventaire ne peut être lancé.
Vous avez sélectionné une fourchette d'Emplacements.
Veuillez remplir les champs.")
                                    Return
                                Else
                                    FromEm = PaneauInventaire.Controls("FromEmValue").Text
                                    ToEm = PaneauInventaire.Controls("ToEmValue").Text
                                End If
                            End If
                            If CotationChecked.Checked = True Then
                                If String.IsNullOrEmpty(PaneauInventaire.Controls("FromValue").Text) Or String.IsNullOrEmpty(PaneauInventaire.Controls("ToValue").Text) Then
                                    MsgBox("L'inventaire ne peut être lancé.
Vous avez sélectionné une fourchette de Cotations Dewey.
Veuillez remplir les champs.")
                                    Return
                                Else
                                    FromCot = PaneauInventaire.Controls("FromValue").Text
                                    ToCot = PaneauInventaire.Controls("ToValue").Text
                                End If
                            End If
                        End If
                End Select
            Else
                ' Without range mode, both check boxes are new and unchecked, and the range
                ' strings keep their initial values.
                EmplacementChecked = New CheckBox
                EmplacementChecked.Checked = False
                CotationChecked = New CheckBox
                EmplacementChecked.Checked = False
            End If


            ' Answering No leaves every menu and setting as it was.
            If MsgBox("Etes-vous sur de lancer l'inventaire ?
Une base de donnée inventaire va être créée
Préparez du papier dans l'imprimante", vbYesNo) = vbYes Then
                ' Disables new-book, loan, return and restock commands, plus re-initialisation,
                ' while enabling correction and finalisation. UserSettings.Inventory marks the
                ' inventory as running.
                Me.NouveauLivreToolStripMenuItem.Enabled = False
                Me.PrincipalNewBook.Enabled = False
                Me.RendreUnLivreToolStripMenuItem.Enabled = False
                Me.EmprunterUnLivreToolStripMenuItem.Enabled = False
                Me.RemiseEnStockDesLivresRetournésToolStripMenuItem.Enabled = False
                Me.InitialiserInventaireToolStripMenuItem.Enabled = False
                Me.CorrectionInventaireToolStripMenuItem.Enabled = True
                Me.FinaliserInventaireToolStripMenuItem.Enabled = True
                Me.BorrowBook.Enabled = False
                Me.SubmitBook.Enabled = False
                Me.SubmitBook2.Enabled = False
                UserSettings.Inventory = True
                PaneauInventaire.Enabled = False
                ' The progress panel is shown and raised above the disabled panel's other controls
                ' so that LaunchInventory's progress stays visible.
                PaneauInventaire.Controls("ProgressBarPanel").Visible = True
                PaneauInventaire.Controls("ProgressBarPanel").BringToFront()
                ' Receives the two value lists, the range-mode flag, the four bounds and both
                ' check-box states. A False return means the initialisation failed.
                If Not Biblio.LaunchInventory(Me.InventorySelectedStatus, Me.InventorySelectedFond, InventoryMultiAuthorBoolean, FromEm, ToEm, FromCot, ToCot, EmplacementChecked.Checked, CotationChecked.Checked) Then
                    MsgBox("Il y a eu une erreur lors de l'initialisation.")
                    ' Reverses each toggle made before the launch, so the form returns to its
                    ' normal, non-inventory state.
                    Me.NouveauLivreToolStripMenuItem.Enabled = True
                    Me.PrincipalNewBook.Enabled = True
                    Me.RendreUnLivreToolStripMenuItem.Enabled = True
                    Me.EmprunterUnLivreToolStripMenuItem.Enabled = True
                    Me.RemiseEnStockDesLivresRetournésToolStripMenuItem.Enabled = True
                    Me.InitialiserInventaireToolStripMenuItem.Enabled = True
                    Me.CorrectionInventaireToolStripMenuItem.Enabled = False
                    Me.FinaliserInventaireToolStripMenuItem.Enabled = False
                    Me.BorrowBook.Enabled = True
                    Me.SubmitBook.Enabled = True
                    Me.SubmitBook2.Enabled = True
                    UserSettings.Inventory = False
                    PaneauInventaire.Enabled = True
                    PaneauInventaire.Controls("ProgressBarPanel").Visible = False
                Else
                    ' On success the progress bar is reset and relabelled before InventoryPrint
                    ' produces the lists.
                    InventoryProgress.Value = 0
                    PaneauInventaire.Controls("ProgressBarPanel").Controls("ProgressBarlbl").Text = "Impression des listes d'inventaire"
                    InventoryPrint()
                End If
            End If
        Else
            MsgBox("L'inventaire ne peut être lancé.
Aucun Status ou Fond Sélectionné")
        End If
    End Sub

#End Region
#Region "TextBoxtoInt"
    ''' <summary>
    ''' Empty or Nothing gives 0, so "" and "42" give 0 and 42. Non-numeric text such as "12a" makes
    ''' Convert.ToInt32 throw FormatException, and a value beyond the Int32 range throws
    ''' OverflowException.
    ''' </summary>
    Private Function TextBoxToInt(value As String) As Integer
        If String.IsNullOrEmpty(value) Then
            Return 0
        Else
            Return Convert.ToInt32(value)
        End If
    End Function

#End Region
#Region "Vue Arbre de la Biblio"


    ''' <summary>
    ''' The selected node's Name picks the action and its Tag carries the data: an author or book id
    ''' for "Auteur" and "Livre", an address for "Wiki". Other node names do nothing.
    ''' </summary>
    Private Sub BiblioTree_NodeDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs)
        Dim ChosenTree = TryCast(sender, TreeView)
        If Not IsNothing(ChosenTree) Then
            If Not IsNothing(ChosenTree.SelectedNode) Then
                Select Case ChosenTree.SelectedNode.Name
                    Case "Auteur"
                        ShowAuthor(Convert.ToInt32(ChosenTree.SelectedNode.Tag))
                    Case "Livre"
                        ShowBook(Convert.ToInt32(ChosenTree.SelectedNode.Tag))
                    Case "Wiki"
                        ' The address must pass CheckAddress before being handed to Process.Start.
                        If CheckAddress(CStr(ChosenTree.SelectedNode.Tag)) Then
                            Process.Start(ChosenTree.SelectedNode.Tag)
                        End If
                End Select
            End If
        End If
        Return
    End Sub
    Private Sub BiblioTree_KeyPress(sender As Object, e As KeyPressEventArgs)
        MsgBox("Hello")
        MsgBox(e.KeyChar)
        Return
    End Sub
    ''' <summary>
    ''' Reacts only to keyboard selection, so arrowing onto a node opens it. Mouse clicks go through
    ''' the double-click handler instead. Wiki nodes are ignored here.
    ''' </summary>
    Private Sub BiblioTree_AfterSelect(sender As Object, e As TreeViewEventArgs)
        Dim ChosenTree = TryCast(sender, TreeView)
        Select Case e.Action
            Case TreeViewAction.ByKeyboard
                If Not IsNothing(ChosenTree) Then
                    If Not IsNothing(ChosenTree.SelectedNode) Then
                        Select Case ChosenTree.SelectedNode.Name
                            Case "Auteur"
                                ShowAuthor(Convert.ToInt32(ChosenTree.SelectedNode.Tag))
                            Case "Livre"
                                ShowBook(Convert.ToInt32(ChosenTree.SelectedNode.Tag))
                        End Select
                    End If
                End If

        End Select
    End Sub
#End Region
#Region "LinkToLivre/Auteur"
    ''' <summary>
    ''' The label's Name holds the author key and is passed as a string. The link is marked visited
    ''' before navigating.
    ''' </summary>
    Private Sub LinkToAuteur(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim ChosenLabel As LinkLabel = DirectCast(sender, LinkLabel)
        ChosenLabel.LinkVisited = True
        ShowAuthor(ChosenLabel.Name)
    End Sub
    Private Sub LinkToLivre(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim ChosenLabel As LinkLabel = DirectCast(sender, LinkLabel)
        ChosenLabel.LinkVisited = True
        ShowBook(ChosenLabel.Name)
    End Sub
#End Region
#Region "Aide à la recherche de cotation Dewey"
    ''' <summary>
    ''' Builds a shelf mark from the chosen Dewey number, a dash and the first three upper-cased
    ''' letters of the last word of the selected author's name. For example, 843 with "Victor Hugo"
    ''' gives "843-HUG". Strings.Left returns shorter words whole, so "Li" gives "LI".
    ''' </summary>
    Private Sub ShowDewey(sender As Object, e As EventArgs)
        If Dewey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If Not String.IsNullOrEmpty(Dewey.DeweyValue) Then
                If BookAuthorValue.Items.Count > 0 Then
                    Dim rowview As DataRowView = BookAuthorValue.SelectedItem

                    ' Split with no delimiter splits on spaces.
                    Dim AuthName() As String = Split(rowview("AuthorName"))

                    ' Only names of one to three words are handled; a name of four or more words
                    ' leaves the cotation text unchanged.
                    Select Case AuthName.Length
                        Case 1
                            BookCotationValue.Text = Dewey.DeweyValue & "-" & UCase(Strings.Left(AuthName(0), 3))
                        Case 2
                            BookCotationValue.Text = Dewey.DeweyValue & "-" & UCase(Strings.Left(AuthName(1), 3))
                        Case 3
                            BookCotationValue.Text = Dewey.DeweyValue & "-" & UCase(Strings.Left(AuthName(2), 3))
                    End Select
                Else
                    MsgBox("Veuillez d'abord créer un Auteur")
                End If
            End If
        End If
        ' Disposed whether the dialog returned OK or not.
        Dewey.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the lower bound of the Dewey range. An empty or cancelled choice keeps the current
    ''' text.
    ''' </summary>
    Private Sub FillFromDewey(sender As Object, e As EventArgs)
        If Dewey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If Not String.IsNullOrEmpty(Dewey.DeweyValue) Then
                PaneauInventaire.Controls("FromValue").Text = Dewey.DeweyValue
            End If
        End If
        Dewey.Dispose()
    End Sub

    ''' <summary>
    ''' Same as FillFromDewey, but fills the upper bound.
    ''' </summary>
    Private Sub FillToDewey(sender As Object, e As EventArgs)
        If Dewey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If Not String.IsNullOrEmpty(Dewey.DeweyValue) Then
                PaneauInventaire.Controls("ToValue").Text = Dewey.DeweyValue
            End If
        End If
        Dewey.Dispose()
    End Sub

    ''' <summary>
    ''' The button's Tag is the row key shared by the AncienValue_, Ligne_ and NewValue_ controls of
    ''' one inventory line. The new shelf mark is built from the chosen Dewey number and author
    ''' letters taken from that line.
    ''' </summary>
    Private Sub FillDeweyInventory(sender As Object, e As EventArgs)
        Dim ChosenButton As Button = DirectCast(sender, Button)
        Dim NumLine As String = ""
        ' An old value without a "-", empty or a bare Dewey number, has no author letters to reuse.
        If Not PaneauInventaire.Controls("AncienValue_" & ChosenButton.Tag.ToString).Text.Contains("-") Then
            Dim LineId As Long = 0
            ' When the line text is not a number, TryParse leaves LineId at 0. Only the parsed
            ' Long, never the raw text, is placed in the SQL.
            Long.TryParse(PaneauInventaire.Controls("Ligne_" & ChosenButton.Tag.ToString).Text, LineId)
            BookData = Biblio.BookFillDataset("SELECT Author.AuthorName AS AuthorName FROM Inventory LEFT JOIN Book ON Inventory.BookID = Book.BookID LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID WHERE Inventory.InventoryID = " & LineId.ToString)
            ' The first returned row's author name goes through the same last-word, three-letter
            ' rule as ShowDewey.
            Dim AuthName() As String = Split(BookData.Tables(0).Rows(0).Item("AuthorName"))
            Select Case AuthName.Length
                Case 1
                    NumLine = UCase(Strings.Left(AuthName(0), 3))
                Case 2
                    NumLine = UCase(Strings.Left(AuthName(1), 3))
                Case 3
                    NumLine = UCase(Strings.Left(AuthName(2), 3))
            End Select
        Else
            ' Reuses the author letters of the old shelf mark: "843-HUG" gives "HUG". Only the
            ' text between the first and second dash is kept.
            NumLine = Split(PaneauInventaire.Controls("AncienValue_" & ChosenButton.Tag.ToString).Text, "-")(1)
        End If
        ' If the dialog is cancelled, the NewValue_ field is left untouched, even though the
        ' author letters were already computed.
        If Dewey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If Not String.IsNullOrEmpty(Dewey.DeweyValue) Then
                PaneauInventaire.Controls("NewValue_" & ChosenButton.Tag).Text = Dewey.DeweyValue & "-" & NumLine
            End If
        End If
        Dewey.Dispose()
    End Sub
#End Region
#Region "Remplir les ComboBox"
    ''' <summary>
    ''' Binds a combo box to pairs of a French display label and a qualified column ("Table.Column")
    ''' used when building queries. SortedList orders entries by label, so the combo shows them
    ''' alphabetically, not in the order added. Adding a duplicate label would throw
    ''' ArgumentException.
    ''' </summary>
    Private Sub FillElement(ComboObject As ComboBox)
        With ComboObject
            Dim ElementList As New SortedList(Of String, String)
            ElementList.Clear()
            ElementList.Add("Titre du Livre", "Book.BookTitle")
            ElementList.Add("Auteur du Livre", "Author.AuthorName")
            ElementList.Add("Editeur du Livre", "Book.BookEditor")
            ElementList.Add("Genre", "Genre.GenreName")
            ElementList.Add("Année de Parution", "Book.BookReleaseYear")
            ElementList.Add("Année d'Acquisition", "Book.BookAcquisitionYear")
            ElementList.Add("Emplacement", "Book.BookLocation")
            ElementList.Add("Référence", "Book.BookReference")
            ElementList.Add("Mots Clés", "Book.BookTags")
            ElementList.Add("Mots Clés Enfants", "Book.BookChildTags")
            ElementList.Add("Nombres de Pages", "Book.BookPages")
            ElementList.Add("Cotation DEWEY", "Book.BookCotation")
            ElementList.Add("Etat du Livre", "State.StateName")
            ElementList.Add("Fond", "Fond.FondName")
            ElementList.Add("Status", "Status.StatusName")
            ' The BindingSource enumerates KeyValuePair items, whose Key and Value properties
            ' serve as DisplayMember and ValueMember.
            .DataSource = New BindingSource(ElementList, Nothing)
            .ValueMember = "Value"
            .DisplayMember = "Key"
        End With
    End Sub
#End Region
#Region "ComboBox Elements"
    ''' <summary>
    ''' The combo's name must contain an underscore. The text after the first one selects the
    ''' matching text box, so "Combo_3" hides "ElementTextBox_3".
    ''' </summary>
    Private Sub ElementTextBoxHide(sender As Object, e As EventArgs)
        Dim ChosenComboBox As ComboBox = DirectCast(sender, ComboBox)

        PaneauInventaire.Controls("ElementTextBox_" & Split(ChosenComboBox.Name, "_")(1)).Visible = False
    End Sub
#End Region

End Class
