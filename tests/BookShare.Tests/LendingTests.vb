Imports Book_Share

Public Class LendingTests

    ''' <summary>A library with one book (ID 1), the role Elève and one borrower with it (ID 3).</summary>
    Private Shared Function BookAndBorrower(books As Library) As Form1
        Dim form = books.Start()
        BooksTests.AddAuthor(form, "Victor Hugo")
        BooksTests.AddBook(form, "Les Misérables", "Victor Hugo")
        form.Biblio.AddValue("Role", "Elève")
        form.Biblio.AddEmprunteur("jdupont", "Dupont", "Jean", 11, "Masculin", "1", "CM2")
        books.Messages.Clear()
        Return form
    End Function

    Private Shared Function LastMove(books As Library) As Object()
        Return books.Query("SELECT StatusID, EmprunteurID FROM Moves ORDER BY MovesID DESC LIMIT 1").Single()
    End Function

    <Fact>
    Public Sub NewBorrowerDialogStaysOpenOnARefusalAndSavesTheBorrower()
        Using books As New Library
            Dim form = books.Start()
            form.Biblio.AddValue("Role", "Elève")
            Dim stayedOpen As Boolean
            books.Dialogs.Enqueue(Sub(dialog)
                                      Library.Press(dialog, "ENREGISTRER")
                                      stayedOpen = dialog.Visible AndAlso dialog.DialogResult = DialogResult.None
                                      Dim fields = dialog.Controls.OfType(Of TextBox)().ToList()
                                      fields(1).Text = "Martin"
                                      fields(2).Text = "Léa"
                                      fields(3).Text = "10"
                                      Library.Press(dialog, "ENREGISTRER")
                                  End Sub)
            Library.Click(form, "NouvelEmprunteurToolStripMenuItem")

            Assert.True(stayedOpen)
            Assert.StartsWith("Erreur de Validation du Formulaire Emprunteur", books.Messages.Single())
            Assert.Equal(New Object() {"Martin", "Léa", "", 10L, 1L, 1L}, books.Query("SELECT Name, FirstName, Pseudo, Age, RoleID, Active FROM Emprunteur WHERE EmprunteurID > 2").Single())
        End Using
    End Sub

    <Fact>
    Public Sub LendFromTheBookFormPrintsTheSlipAndBooksTheLoan()
        Using books As New Library
            Dim form = BookAndBorrower(books)
            Library.Call(form, "ShowBook", 1)
            Library.Click(form, "BorrowBook")
            Assert.True(Library.Field(Of Panel)(form, "PaneauEmprunt").Visible)
            Assert.Equal("Les Misérables", Library.Field(Of TextBox)(form, "BorrowedBookTitleValue").Text)
            Dim borrower = Library.Field(Of ComboBox)(form, "BorrowerValue")
            Assert.Equal("Choisir ou Trouver un Emprunteur", borrower.Text)

            Library.Field(Of ComboBox)(form, "BorrowerPseudoValue").SelectedIndex = 0
            Assert.Equal("Dupont Jean", borrower.Text)
            Assert.Equal("Elève", Library.Field(Of TextBox)(form, "BorrowerRoleValue").Text)

            books.Dialogs.Enqueue(Sub(dialog) Library.Press(dialog, "OK"))
            books.Dialogs.Enqueue(Sub(preview)
                                      Dim bar = preview.Controls.OfType(Of ToolBar)().Single()
                                      Library.Call(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(bar.Buttons(0)))
                                  End Sub)
            Library.Click(form, "BorrowPrint")
            Assert.True(Library.Field(Of Boolean)(form, "BorrowPrinted"))

            Library.Click(form, "BorrowButton")
            Assert.Empty(books.Messages)
            Assert.Equal(New Object() {4L, 3L}, LastMove(books))
            Assert.True(Library.Field(Of Panel)(form, "PaneauPrincipal").Visible)
            Assert.StartsWith("--> 1 Livre avec le status : Emprunté", Library.Field(Of Label)(form, "InfoBorrowLabel").Text)

            ' A second loan in the same session, from the menu, to a borrower chosen by name.
            BooksTests.AddBook(form, "Quatrevingt-treize", "Victor Hugo")
            form.Biblio.AddEmprunteur("lmartin", "Martin", "Léa", 10, "Féminin", "1", "CM1")
            books.Dialogs.Enqueue(Sub(box)
                                      box.Controls.OfType(Of TextBox)().Single().Text = "2"
                                      Library.Press(box, "OK")
                                  End Sub)
            Library.Click(form, "EmprunterUnLivreToolStripMenuItem")
            borrower.SelectedIndex = 1
            Assert.Equal("lmartin", Library.Field(Of ComboBox)(form, "BorrowerPseudoValue").Text)
            Assert.Equal("10", Library.Field(Of TextBox)(form, "BorrowerAgeValue").Text)
            books.Answers.Enqueue(DialogResult.Yes)
            Library.Click(form, "BorrowButton")
            Assert.Equal(New Object() {4L, 4L}, LastMove(books))
        End Using
    End Sub

    <Fact>
    Public Sub OnlyABookInStockCanBeLentAndAnUnprintedSlipAsksFirst()
        Using books As New Library
            Dim form = BookAndBorrower(books)
            books.Dialogs.Enqueue(Sub(box)
                                      box.Controls.OfType(Of TextBox)().Single().Text = "1"
                                      Library.Press(box, "OK")
                                  End Sub)
            Library.Click(form, "EmprunterUnLivreToolStripMenuItem")
            Assert.True(Library.Field(Of Panel)(form, "PaneauEmprunt").Visible)

            Library.Click(form, "BorrowButton")
            Assert.Equal("Veuillez d'abord choisir un emprunteur", books.Messages.Last())
            Library.Field(Of ComboBox)(form, "BorrowerValue").SelectedIndex = 0
            books.Answers.Enqueue(DialogResult.No)
            Library.Click(form, "BorrowButton")
            Assert.StartsWith("La fiche d'emprunt n'a pas été imprimée.", books.Messages.Last())
            Assert.Equal(3L, LastMove(books)(0))
            books.Answers.Enqueue(DialogResult.Yes)
            Library.Click(form, "BorrowButton")
            Assert.Equal(4L, LastMove(books)(0))

            Library.Call(form, "ShowBook", 1)
            Library.Click(form, "BorrowBook")
            Assert.StartsWith("Ce livre ne peut être emprunté", books.Messages.Last())
            Assert.False(Library.Field(Of Panel)(form, "PaneauEmprunt").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ReturnNeedsANewStateAndBooksTheReturn()
        Using books As New Library
            Dim form = BookAndBorrower(books)
            form.Biblio.BorrowBook(1, 4, 3, "2026-12-01 10:00:00")
            Library.Click(form, "RendreUnLivreToolStripMenuItem")
            Dim table = Library.Field(Of DataGridView)(form, "ReturnTable")
            Assert.Equal("Les Misérables", table.Rows(0).Cells("Titre").Value)
            Library.Call(form, "ReturnRowClick", table, New DataGridViewCellEventArgs(1, 0))
            Assert.Equal("Dupont Jean", Library.Field(Of TextBox)(form, "ReturnBorrowerValue").Text)

            Library.Click(form, "ReturnBookConfirm")
            Assert.Equal("Veuillez choisir ou écrire le nouvel état du livre", books.Messages.Single())
            Library.Field(Of ComboBox)(form, "ReturnBookNewStateValue").Text = "Abîmé"
            Library.Click(form, "ReturnBookConfirm")

            Assert.Equal(New Object() {5L, 3L}, LastMove(books))
            Assert.Equal("Abîmé", books.Query("SELECT StateName FROM Book JOIN State ON StateID = BookStateID").Single()(0))
            Assert.Equal(0, table.Rows.Count)
            Assert.StartsWith("--> 1 Livre avec le status : Retourné", Library.Field(Of Label)(form, "InfoReturnLabel").Text)
        End Using
    End Sub

    <Fact>
    Public Sub RestockPutsTheTickedReturnsBack()
        Using books As New Library
            Dim form = BookAndBorrower(books)
            form.Biblio.BorrowBook(1, 5, 3, "2026-12-01 10:00:00")
            Library.Click(form, "RemiseEnStockDesLivresRetournésToolStripMenuItem")
            Dim grid = Library.Field(Of DataGridView)(form, "RemiseStockGridView")
            Assert.Equal(1, grid.Rows.Count)
            grid.Rows(0).Cells("Check").Value = True
            Library.Press(Library.Field(Of Panel)(form, "PaneauInventaire"), "CONFIRMER")

            Assert.Equal(New Object() {3L, 1L}, LastMove(books))
            Assert.Equal(0, Library.Field(Of DataGridView)(form, "RemiseStockGridView").Rows.Count)
            Assert.StartsWith("--> 1 Livre avec le status : Non Localisé", Library.Field(Of Label)(form, "InfoNoLocLabel").Text)
        End Using
    End Sub
End Class
