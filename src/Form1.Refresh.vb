' Reloads the form's controls from the database: lookup lists and grids on the book page, the
' return grid and its cleared detail fields, the navigation tree by book or by author, the home
' page counters, and the theme colours, plus two small input handlers. Each query goes through
' Biblio.BookFillDataset and its result is stored in the shared BookData field, which the next
' query overwrites, so only the last dataset of a method is still held afterwards. RefreshBook
' binds the author list before it calls RefreshBookTable, because the grid query reads
' BookAuthorValue.SelectedValue. Most status queries take a book's current status from its Moves
' row with the highest MovesID.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Type 1 fills the lists for entering or searching books and lists every book. Type 2 fills
    ''' fuller lists and shows the move history of book ID. Any other Type fills only the genre list
    ''' and leaves the grids as they were.
    ''' </summary>
    Private Sub RefreshBook(ByVal Type As Integer, ByVal ID As Integer)
        Dim FondSource As New BindingSource()
        BookData = Biblio.BookFillDataset("SELECT GenreID, GenreName FROM Genre ORDER BY GenreName ASC;")
        BookGenreValue.DataSource = BookData.Tables(0)
        ' Binding a DataSource selects the first row, so the index is reset to -1 to leave the
        ' genre blank.
        BookGenreValue.SelectedIndex = -1

        Select Case Type
            Case 1
                ' Unlike case 2, this author list has no AuthorID > 0 filter, so the placeholder
                ' author 0 can be chosen.
                BookData = Biblio.BookFillDataset("SELECT AuthorID, AuthorName FROM Author ORDER BY AuthorName ASC;")
                BookAuthorValue.DataSource = BookData.Tables(0)
                ' Binding selects the first author; with none selected the table lists every book.
                BookAuthorValue.SelectedIndex = -1
                ' The editor box gets suggestions from the search collection as its autocomplete
                ' source, not a bound list.
                EditeurCollection = Biblio.FillSearchCollection("Editor")
                BookEditorValue.AutoCompleteCustomSource = EditeurCollection

                ' Here states up to 2 and fonds up to 1 are left out; case 2 lists every row of
                ' both tables.
                BookData = Biblio.BookFillDataset("SELECT StateID, StateName FROM State WHERE StateID > 2;")
                BookStateValue.DataSource = BookData.Tables(0)
                BookStateValue.SelectedIndex = -1

                BookData = Biblio.BookFillDataset("SELECT FondID, FondName FROM Fond WHERE FondID > 1;")
                ' The fond list is bound through a BindingSource that wraps the table's
                ' DefaultView rather than binding the table directly.
                FondSource.DataSource = BookData.Tables(0).DefaultView
                BookFondValue.DataSource = FondSource
                BookFondValue.SelectedIndex = -1

                ' The author list was reset to no selection above, so RefreshBookTable sees
                ' SelectedValue as Nothing and runs its unfiltered query.
                RefreshBookTable(1, 0)
            Case 2
                ' No SelectedIndex reset follows here, so the author list keeps the first row that
                ' binding selects.
                BookData = Biblio.BookFillDataset("SELECT AuthorID, AuthorName FROM Author WHERE AuthorID > 0 ORDER BY AuthorName ASC;")
                BookAuthorValue.DataSource = BookData.Tables(0)

                BookData = Biblio.BookFillDataset("SELECT StateID, StateName FROM State;")
                BookStateValue.DataSource = BookData.Tables(0)
                BookStateValue.SelectedIndex = -1

                BookData = Biblio.BookFillDataset("SELECT FondID, FondName FROM Fond;")
                FondSource.DataSource = BookData.Tables(0).DefaultView
                BookFondValue.DataSource = FondSource
                BookFondValue.SelectedIndex = -1

                RefreshBookTable(2, ID)
        End Select
    End Sub
    ''' <summary>
    ''' Type 1 lists books, filtered by the selected author if there is one; Type 2 lists the moves
    ''' of book ID. Both grids are bound to the same DefaultView object, so they show the same rows.
    ''' </summary>
    Private Sub RefreshBookTable(Type As Integer, ID As Integer)
        Select Case Type
            Case 1
                ' SelectedValue is Nothing when no author is selected; then every book is listed.
                ' Otherwise the author's key is put straight into the WHERE clause.
                If IsNothing(BookAuthorValue.SelectedValue) Then
                    BookData = Biblio.BookFillDataset("SELECT Book.BookTitle AS Titre, Author.AuthorName As Auteur, Book.BookEditor As Editeur, Genre.GenreName AS Genre, Book.BookReleaseYear AS Parution FROM Book LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID;")
                Else
                    BookData = Biblio.BookFillDataset("SELECT Book.BookTitle AS Titre, Author.AuthorName As Auteur, Book.BookEditor As Editeur, Genre.GenreName AS Genre, Book.BookReleaseYear AS Parution FROM Book LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID WHERE Book.BookAuthorID = " & BookAuthorValue.SelectedValue & ";")
                End If
                BookTable.DataSource = BookData.Tables(0).DefaultView
                BookTable2.DataSource = BookData.Tables(0).DefaultView

                ' The width is split into 16 parts: 6 for the title, 3 each for author and editor,
                ' 2 each for genre and year, minus 1 pixel per column. For a width of 800, a part
                ' is 50, giving 299, 149, 149, 99 and 99.
                BookTable.Columns(0).Width = ((BookTable.Width / 16) * 6) - 1
                BookTable.Columns(1).Width = ((BookTable.Width / 16) * 3) - 1
                BookTable.Columns(2).Width = ((BookTable.Width / 16) * 3) - 1
                BookTable.Columns(3).Width = ((BookTable.Width / 16) * 2) - 1
                BookTable.Columns(4).Width = ((BookTable.Width / 16) * 2) - 1

                ' The second grid's widths are also computed from BookTable.Width, so both grids
                ' get the same columns whatever the second grid's own width.
                BookTable2.Columns(0).Width = ((BookTable.Width / 16) * 6) - 1
                BookTable2.Columns(1).Width = ((BookTable.Width / 16) * 3) - 1
                BookTable2.Columns(2).Width = ((BookTable.Width / 16) * 3) - 1
                BookTable2.Columns(3).Width = ((BookTable.Width / 16) * 2) - 1
                BookTable2.Columns(4).Width = ((BookTable.Width / 16) * 2) - 1
            Case 2
                ' The user's name is "Name FirstName". If both are empty strings the concatenation
                ' is a single space, which NULLIF turns into NULL, and COALESCE then falls back to
                ' Pseudo. Under standard SQL concatenation, a NULL name or first name also makes
                ' the whole expression NULL and shows Pseudo. ID is compared as a quoted string.
                BookData = Biblio.BookFillDataset("SELECT Status.StatusName AS Status, COALESCE(NULLIF(Emprunteur.Name || ' ' || Emprunteur.FirstName, ' '), Emprunteur.Pseudo) AS Utilisateur, Role.RoleName AS Role, Emprunteur.Classe AS Classe, Moves.MoveDate AS Date FROM Moves LEFT JOIN Status ON Moves.StatusID = Status.StatusID LEFT JOIN Emprunteur ON Moves.EmprunteurID = Emprunteur.EmprunteurID LEFT JOIN Role ON Emprunteur.RoleID = Role.RoleID WHERE Moves.BookID = '" & ID & "';")
                BookTable.DataSource = BookData.Tables(0).DefaultView
                BookTable2.DataSource = BookData.Tables(0).DefaultView

                ' The history columns use the same 16 parts: 3 for status, 6 for user, 2 for role,
                ' 2 for class and 3 for date.
                BookTable.Columns(0).Width = ((BookTable.Width / 16) * 3) - 1
                BookTable.Columns(1).Width = ((BookTable.Width / 16) * 6) - 1
                BookTable.Columns(2).Width = ((BookTable.Width / 16) * 2) - 1
                BookTable.Columns(3).Width = ((BookTable.Width / 16) * 2) - 1
                BookTable.Columns(4).Width = ((BookTable.Width / 16) * 3) - 1

                BookTable2.Columns(0).Width = ((BookTable.Width / 16) * 3) - 1
                BookTable2.Columns(1).Width = ((BookTable.Width / 16) * 6) - 1
                BookTable2.Columns(2).Width = ((BookTable.Width / 16) * 2) - 1
                BookTable2.Columns(3).Width = ((BookTable.Width / 16) * 2) - 1
                BookTable2.Columns(4).Width = ((BookTable.Width / 16) * 3) - 1
        End Select
    End Sub

#Region "Livre"

#End Region

#Region "Retour"

    ''' <summary>
    ''' Lists the books whose latest move has StatusID 4, the status RefreshPrincipal labels as
    ''' borrowed. It then empties every field of the return form and disables its inputs.
    ''' </summary>
    Private Sub RefreshReturn()
        ' The INNER JOIN on the subquery matches each book to its single most recent move, so
        ' books with no move at all drop out. The WHERE clause then tests only that latest status.
        BookData = Biblio.BookFillDataset("SELECT Book.BookID AS ID, Book.BookTitle AS Titre, Author.AuthorName AS Auteur, Status.StatusName AS Status, COALESCE(NULLIF(Emprunteur.Name || ' ' || Emprunteur.FirstName, ' '), Emprunteur.Pseudo) AS Emprunteur, Moves.MoveDate AS Date FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID LEFT JOIN Status ON Moves.StatusID = Status.StatusID LEFT JOIN Emprunteur ON Moves.EmprunteurID = Emprunteur.EmprunteurID WHERE Moves.StatusID = 4")
        ReturnTable.DataSource = BookData.Tables(0).DefaultView

        ' The width is split into 64 parts: 3, 16, 16, 6, 13 and 10. For a width of 640, a part is
        ' 10, giving 29, 159, 159, 59, 129 and 99.
        ReturnTable.Columns(0).Width = ((ReturnTable.Width / 64) * 3) - 1
        ReturnTable.Columns(1).Width = ((ReturnTable.Width / 64) * 16) - 1
        ReturnTable.Columns(2).Width = ((ReturnTable.Width / 64) * 16) - 1
        ReturnTable.Columns(3).Width = ((ReturnTable.Width / 64) * 6) - 1
        ReturnTable.Columns(4).Width = ((ReturnTable.Width / 64) * 13) - 1
        ReturnTable.Columns(5).Width = ((ReturnTable.Width / 64) * 10) - 1

        ' Binding selects a row by default. Clearing the selection keeps the grid in line with the
        ' emptied detail fields below.
        ReturnTable.ClearSelection()

        ' The Tags on the title and borrower fields are reset to "" along with their text.
        ReturnBookTitleValue.Tag = ""
        ReturnBookTitleValue.Text = ""
        ReturnBookAuthorValue.Text = ""
        ReturnBookEditorValue.Text = ""
        ReturnBookGenreValue.Text = ""
        ReturnBookLocValue.Text = ""
        ReturnBookDeweyValue.Text = ""
        ReturnBookStateValue.Text = ""
        ReturnBookStateDetailValue.Text = ""
        ReturnBookNewStateDetailValue.Text = ""
        ReturnBookRefValue.Text = ""
        ReturnBorrowerValue.Text = ""
        ReturnBorrowerValue.Tag = ""
        ReturnBookNewStateDetailValue.Text = ""
        ' The new-state inputs and the confirm button are left disabled after each refresh.
        ReturnBookNewStateValue.SelectedIndex = -1
        ReturnBookNewStateValue.Text = ""
        ReturnBookNewStateValue.Enabled = False
        ReturnBookNewStateDetailValue.Enabled = False
        ReturnBookConfirm.Enabled = False

        ReturnBookIDValue.Text = ""
    End Sub
#End Region

#Region "NavTree"

    ''' <summary>
    ''' Rebuilds BiblioTree in the layout named by UserSettings.Tree_User. Any value other than the
    ''' two cases leaves the tree untouched.
    ''' </summary>
    Sub RefreshTree()
        Select Case UserSettings.Tree_User
            Case "Par Livre"
                ' Three statements fill BookData.Tables(0) to (2): books whose latest move is not
                ' StatusID 6 (counted as cancelled on the home page), all authors, and the same
                ' authors' detail columns.
                BookData = Biblio.BookFillDataset("SELECT Book.BookID AS BookID, Book.BookTitle AS BookTitle, Book.BookAuthorID AS BookAuthorID FROM Book INNER JOIN Moves ON MovesID = (SELECT Moves.MovesID FROM Moves WHERE Moves.BookID = Book.BookID ORDER BY Moves.MovesID DESC LIMIT 1) WHERE Moves.StatusID <> 6 ORDER BY Book.BookTitle ASC; SELECT AuthorID, AuthorName FROM Author ORDER BY AuthorName ASC; SELECT AuthorID, AuthorBirthDate, AuthorBirthPlace, AuthorDeathDate, AuthorDeathPlace, AuthorNationality, AuthorWikiLink FROM Author;")
                ' Relations.Add without the createConstraints argument also adds key constraints.
                ' It throws if a book's BookAuthorID, when not null, has no author row. Table 1
                ' here has every author, including 0.
                BookData.Relations.Add("BookRelation", BookData.Tables(1).Columns("AuthorID"), BookData.Tables(0).Columns("BookAuthorID"))
                BookData.Relations.Add("AuthorRelation", BookData.Tables(1).Columns("AuthorID"), BookData.Tables(2).Columns("AuthorID"))

                ' The tree is cleared before rebuilding, so it never gets duplicate roots.
                BiblioTree.Nodes.Clear()

                Dim BookTable As DataTable = BookData.Tables(0)
                Dim BiblioNode As TreeNode = New TreeNode("Livres")
                BiblioNode.NodeFont = New Font("Arial", 9, FontStyle.Bold)
                BiblioTree.Nodes.Add(BiblioNode)
                BiblioNode.Text = "Livres"

                Dim AuthorFont As Font = New Font("Arial", 9, FontStyle.Bold)

                Dim BookCount As Integer = 0

                ' Nodes.Add appends, so BookCount always holds the index of the book node just
                ' added under "Livres". Its Tag carries BookID.
                For Each BookRow As DataRow In BookTable.Rows
                    BiblioNode.Nodes.Add(BookRow(1))
                    BiblioNode.Nodes.Item(BookCount).Name = "Livre"
                    BiblioNode.Nodes.Item(BookCount).Tag = BookRow(0)

                    ' AuthorID is unique, so a book has at most one parent author, and its author
                    ' node is always child 0. A book with a null BookAuthorID gets no children.
                    For Each AuthorsRow In BookRow.GetParentRows("BookRelation")
                        BiblioNode.Nodes.Item(BookCount).Nodes.Add("Auteur : " & AuthorsRow(1))
                        BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Name = "Auteur"
                        BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Tag = AuthorsRow(0)
                        BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).NodeFont = AuthorFont

                        BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Nodes.Add("Detail")
                        BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Nodes.Item(0).NodeFont = AuthorFont

                        ' Each author matches its own detail row once. The six lines are added in
                        ' order, so the link line is child 5 of "Detail".
                        For Each AuthorRow In AuthorsRow.GetChildRows("AuthorRelation")
                            BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Nodes.Item(0).Nodes.Add("Date de Naissance : " & AuthorRow(1))
                            BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Nodes.Item(0).Nodes.Add("Lieu de Naissance : " & AuthorRow(2))
                            BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Nodes.Item(0).Nodes.Add("Date de Décès : " & AuthorRow(3))
                            BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Nodes.Item(0).Nodes.Add("Lieu de Décès : " & AuthorRow(4))
                            BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Nodes.Item(0).Nodes.Add("Nationalité : " & AuthorRow(5))
                            BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Nodes.Item(0).Nodes.Add("Lien Wikipedia : " & AuthorRow(6))
                            ' Name and Tag store the raw link on this node, separate from the
                            ' "Lien Wikipedia : " display text.
                            BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Nodes.Item(0).Nodes.Item(5).Name = "Wiki"
                            BiblioNode.Nodes.Item(BookCount).Nodes.Item(0).Nodes.Item(0).Nodes.Item(5).Tag = AuthorRow(6)
                        Next
                    Next
                    BookCount += 1
                Next
            Case "Par Auteur"
                ' Here the author and detail tables both stop at AuthorID > 0, so their keys still
                ' match one-to-one.
                BookData = Biblio.BookFillDataset("SELECT AuthorID, AuthorName FROM Author WHERE AuthorID > 0 ORDER BY AuthorName ASC; SELECT Book.BookID AS BookID, Book.BookTitle AS BookTitle, Book.BookAuthorID AS BookAuthorID FROM Book INNER JOIN Moves ON MovesID = (SELECT Moves.MovesID FROM Moves WHERE Moves.BookID = Book.BookID ORDER BY Moves.MovesID DESC LIMIT 1) WHERE Moves.StatusID <> 6 ORDER BY Book.BookTitle ASC; SELECT AuthorID, AuthorBirthDate, AuthorBirthPlace, AuthorDeathDate, AuthorDeathPlace, AuthorNationality, AuthorWikiLink FROM Author WHERE AuthorID > 0;")
                ' Here the author list stops at AuthorID > 0, so this relation makes no constraint:
                ' a listed book with the placeholder author 0 is simply under no author.
                BookData.Relations.Add("BookRelation", BookData.Tables(0).Columns("AuthorID"), BookData.Tables(1).Columns("BookAuthorID"), False)
                ' This relation does add constraints; it holds because both tables were filtered
                ' the same way.
                BookData.Relations.Add("AuthorRelation", BookData.Tables(0).Columns("AuthorID"), BookData.Tables(2).Columns("AuthorID"))

                BiblioTree.Nodes.Clear()

                Dim AuthorTable As DataTable = BookData.Tables(0)
                Dim AuthorNode As TreeNode = New TreeNode("Auteurs")
                AuthorNode.NodeFont = New Font("Arial", 9, FontStyle.Bold)
                BiblioTree.Nodes.Add(AuthorNode)
                AuthorNode.Text = "Auteurs"

                Dim BookFont As Font = New Font("Arial", 9, FontStyle.Bold)

                Dim AuthorCount As Integer = 0

                ' Each author node gets "Détails" as child 0 and "Bibliographie" as child 1, in
                ' that order, which is what the fixed indexes below rely on.
                For Each AuthorRow As DataRow In AuthorTable.Rows
                    AuthorNode.Nodes.Add(AuthorRow(1))
                    AuthorNode.Nodes.Item(AuthorCount).Name = "Auteur"
                    AuthorNode.Nodes.Item(AuthorCount).Tag = AuthorRow(0)

                    AuthorNode.Nodes.Item(AuthorCount).Nodes.Add("Détails")
                    AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(0).NodeFont = BookFont

                    For Each AuthorRow2 In AuthorRow.GetChildRows("AuthorRelation")
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(0).Nodes.Add("Date de Naissance : " & AuthorRow2(1))
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(0).Nodes.Add("Lieu de Naissance : " & AuthorRow2(2))
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(0).Nodes.Add("Date de Décès : " & AuthorRow2(3))
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(0).Nodes.Add("Lieu de Décès : " & AuthorRow2(4))
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(0).Nodes.Add("Nationalité : " & AuthorRow2(5))
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(0).Nodes.Add("Lien Wikipedia : " & AuthorRow2(6))
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(0).Nodes.Item(5).Name = "Wiki"
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(0).Nodes.Item(5).Tag = AuthorRow2(6)
                    Next

                    AuthorNode.Nodes.Item(AuthorCount).Nodes.Add("Bibliographie")
                    AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(1).NodeFont = BookFont
                    ' BookCount restarts for each author because it indexes that author's
                    ' "Bibliographie" children.
                    Dim BookCount As Integer = 0

                    For Each AuthorRow2 In AuthorRow.GetChildRows("BookRelation")
                        ' The child rows come from the book table, so column 1 is the title and
                        ' column 0, kept in the Tag, is BookID.
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(1).Nodes.Add("Titre : " & AuthorRow2(1))
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(1).Nodes.Item(BookCount).Name = "Livre"
                        AuthorNode.Nodes.Item(AuthorCount).Nodes.Item(1).Nodes.Item(BookCount).Tag = AuthorRow2(0)
                        BookCount += 1
                    Next

                    AuthorCount += 1
                Next
        End Select
    End Sub
#End Region

#Region "Home"
    ''' <summary>
    ''' Each count query replaces BookData before its label is written. The plural is chosen by
    ''' comparing the count's text with 1; with late binding VB converts the string to a number, so
    ''' "0" and "1" take the singular and "3" the plural.
    ''' </summary>
    Sub RefreshPrincipal()
        'Info Livre
        BookData = Biblio.BookFillDataset("SELECT COUNT(*) FROM Author")
        InfoAuthorLabel.Text = "Il y a " & BookData.Tables(0).Rows(0).Item(0).ToString & " " & If(BookData.Tables(0).Rows(0).Item(0).ToString <= 1, "Auteur", "Auteurs") & " dans la base de données"

        BookData = Biblio.BookFillDataset("SELECT COUNT(*) FROM Book")
        InfoBookLabel.Text = "Il y a " & BookData.Tables(0).Rows(0).Item(0).ToString & " " & If(BookData.Tables(0).Rows(0).Item(0).ToString <= 1, "Livre", "Livres") & " dans la base de données dont :"

        ' Each status line counts books by their latest move only. StatusID 1 has no line, and
        ' books with no move are in no line, so the lines need not add up to the book total.
        BookData = Biblio.BookFillDataset("SELECT COUNT(*) FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) WHERE Moves.StatusID = 2")
        InfoStockLabel.Text = "--> " & BookData.Tables(0).Rows(0).Item(0).ToString & " " & If(BookData.Tables(0).Rows(0).Item(0).ToString <= 1, "Livre", "Livres") & " avec le status : Stock"

        BookData = Biblio.BookFillDataset("SELECT COUNT(*) FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) WHERE Moves.StatusID = 3")
        InfoNoLocLabel.Text = "--> " & BookData.Tables(0).Rows(0).Item(0).ToString & " " & If(BookData.Tables(0).Rows(0).Item(0).ToString <= 1, "Livre", "Livres") & " avec le status : Non Localisé"

        BookData = Biblio.BookFillDataset("SELECT COUNT(*) FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) WHERE Moves.StatusID = 4")
        InfoBorrowLabel.Text = "--> " & BookData.Tables(0).Rows(0).Item(0).ToString & " " & If(BookData.Tables(0).Rows(0).Item(0).ToString <= 1, "Livre", "Livres") & " avec le status : Emprunté"

        BookData = Biblio.BookFillDataset("SELECT COUNT(*) FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) WHERE Moves.StatusID = 5")
        InfoReturnLabel.Text = "--> " & BookData.Tables(0).Rows(0).Item(0).ToString & " " & If(BookData.Tables(0).Rows(0).Item(0).ToString <= 1, "Livre", "Livres") & " avec le status : Retourné"

        BookData = Biblio.BookFillDataset("SELECT COUNT(*) FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) WHERE Moves.StatusID = 6")
        InfoCancelLabel.Text = "--> " & BookData.Tables(0).Rows(0).Item(0).ToString & " " & If(BookData.Tables(0).Rows(0).Item(0).ToString <= 1, "Livre", "Livres") & " avec le status : Annulé"
    End Sub
#End Region

    ''' <summary>
    ''' Sets the user's background colour on the form and its panels, the user's text colour on the
    ''' tree and the form, and passes both book grids to cModule.applyMyTheme.
    ''' </summary>
    Sub RefreshColors()
        Me.BackColor = UserSettings.Color_User

        PaneauGauche.BackColor = UserSettings.Color_User
        Separateur.BackColor = UserSettings.Color_User
        PaneauPrincipal.BackColor = UserSettings.Color_User

        LivrePage1.BackColor = UserSettings.Color_User
        LivrePage2.BackColor = UserSettings.Color_User

        PaneauAuteur.BackColor = UserSettings.Color_User
        PaneauRecherche.BackColor = UserSettings.Color_User

        PaneauEmprunt.BackColor = UserSettings.Color_User
        PaneauRetour.BackColor = UserSettings.Color_User

        PaneauInventaire.BackColor = UserSettings.Color_User
        PaneauTableau.BackColor = UserSettings.Color_User

        BiblioTree.BackColor = UserSettings.Color_User
        BiblioTree.ForeColor = UserSettings.ColorText_User

        Me.ForeColor = UserSettings.ColorText_User

        cModule.applyMyTheme(BookTable)
        cModule.applyMyTheme(BookTable2)
    End Sub

#Region "Main"

#End Region

    ''' <summary>
    ''' There is no Handles clause, so this handler runs only for controls it is attached to at run
    ''' time.
    ''' </summary>
    Private Sub OnlyNumber_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Only backspace and the digits '0' to '9' (48 to 57) get through. Text set in code or
        ' pasted from the context menu does not pass through this handler.
        If Not Asc(e.KeyChar) = Keys.Back Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any text in the death-year box, even spaces, checks AuthorDead; only an empty box unchecks
    ''' it. It has no Handles clause, so it runs only where it is attached.
    ''' </summary>
    Private Sub Death_Changed(sender As Object, e As EventArgs)
        If AuthorDeathYearValue.Text <> "" Then
            AuthorDead.Checked = True
        Else
            AuthorDead.Checked = False
        End If
    End Sub
End Class
