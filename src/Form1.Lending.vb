Partial Public Class Form1
    Inherits Form

#Region "Emprunteurs, Emprunts, Retours"
    Private Sub NouvelEmprunteurToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NouvelEmprunteurToolStripMenuItem.Click
        Using Dialog As New NouvelEmprunteur
            Dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub BorrowBook_Click(sender As Object, e As EventArgs)
        LendBook(BorrowBook.Tag)
    End Sub

    Private Sub EmprunterUnLivreToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EmprunterUnLivreToolStripMenuItem.Click
        Dim ID As String = InputBox("Identifiant du livre à emprunter", "Emprunter un Livre")
        If ID <> "" Then LendBook(CInt(Val(ID)))
    End Sub

    ''' <summary>
    ''' Opens the loan screen for a book whose latest move is Stock (2) or Pas Localisé (3), with
    ''' the active borrowers to choose from and none chosen yet.
    ''' </summary>
    Private Sub LendBook(ID As Integer)
        BookData = Biblio.BookFillDataset("SELECT Book.BookTitle AS BookTitle, Author.AuthorName AS AuthorName, Book.BookEditor AS BookEditor, Genre.GenreName AS GenreName, Book.BookLocation AS BookLocation, Book.BookCotation AS BookCotation, State.StateName AS StateName, Book.BookStateDetail AS BookStateDetail, Book.BookReference AS BookReference, Moves.StatusID AS StatusID FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID LEFT JOIN State ON Book.BookStateID = State.StateID WHERE Book.BookID = @Parameter;", ID.ToString)
        If BookData.Tables(0).Rows.Count = 0 Then
            MsgBox("Aucun livre ne porte l'identifiant " & ID)
            Exit Sub
        End If
        Dim Book As DataRow = BookData.Tables(0).Rows(0)
        If Book("StatusID") <> 2 And Book("StatusID") <> 3 Then
            MsgBox("Ce livre ne peut être emprunté : seul un livre en Stock ou Pas Localisé peut l'être.")
            Exit Sub
        End If

        ShowScreen(PaneauEmprunt)

        BorrowedBookTitleValue.Tag = ID
        BorrowedBookTitleValue.Text = Book("BookTitle").ToString
        BorrowedBookAuthorValue.Text = Book("AuthorName").ToString
        BorrowedBookEditorValue.Text = Book("BookEditor").ToString
        BorrowedBookGenreValue.Text = Book("GenreName").ToString
        BorrowedBookLocValue.Text = Book("BookLocation").ToString
        BorrowedBookDeweyValue.Text = Book("BookCotation").ToString
        BorrowedBookStateValue.Text = Book("StateName").ToString
        BorrowedBookStateDetailValue.Text = Book("BookStateDetail").ToString
        BorrowedBookRefValue.Text = Book("BookReference").ToString

        ' Binding runs BorrowerChange, which fills BookData again: the list is kept apart.
        Dim Borrowers As DataTable = Biblio.BookFillDataset("SELECT EmprunteurID, COALESCE(NULLIF(Name || ' ' || FirstName, ' '), Pseudo) AS EmprunteurData, Pseudo AS EmprunteurPseudo FROM Emprunteur WHERE EmprunteurID > 2 AND Active = 1 ORDER BY EmprunteurData;").Tables(0)
        BorrowerValue.DataSource = Borrowers
        BorrowerPseudoValue.DataSource = Borrowers.Copy
        For Each Borrower As ComboBox In {BorrowerValue, BorrowerPseudoValue}
            Borrower.SelectedIndex = -1
            Borrower.Text = "Choisir ou Trouver un Emprunteur"
        Next
        For Each Field As TextBox In {BorrowerAgeValue, BorrowerSexeValue, BorrowerRoleValue, BorrowerClassValue}
            Field.Text = ""
        Next
        BorrowPrinted = False
    End Sub

    ''' <summary>
    ''' Shows the chosen borrower's details and puts the other list on the same borrower.
    ''' </summary>
    Private Sub BorrowerChange(sender As Object, e As EventArgs)
        Dim Chosen As ComboBox = sender
        If Chosen.SelectedIndex = -1 Then Exit Sub
        Dim Other As ComboBox = If(Chosen Is BorrowerValue, BorrowerPseudoValue, BorrowerValue)
        ' Both lists hold the same rows in the same order.
        If Other.SelectedIndex <> Chosen.SelectedIndex Then Other.SelectedIndex = Chosen.SelectedIndex
        BookData = Biblio.BookFillDataset("SELECT Emprunteur.Age AS Age, Emprunteur.Sexe AS Sexe, Role.RoleName AS RoleName, Emprunteur.Classe AS Classe FROM Emprunteur LEFT JOIN Role ON Emprunteur.RoleID = Role.RoleID WHERE Emprunteur.EmprunteurID = @Parameter;", Chosen.SelectedValue.ToString)
        BorrowerAgeValue.Text = BookData.Tables(0).Rows(0)("Age").ToString
        BorrowerSexeValue.Text = BookData.Tables(0).Rows(0)("Sexe").ToString
        BorrowerRoleValue.Text = BookData.Tables(0).Rows(0)("RoleName").ToString
        BorrowerClassValue.Text = BookData.Tables(0).Rows(0)("Classe").ToString
    End Sub

    ''' <summary>
    ''' Books the loan (status 4) to the chosen borrower; an unprinted slip asks first.
    ''' </summary>
    Private Sub BorrowSubmit(sender As Object, e As EventArgs)
        If BorrowerValue.SelectedIndex = -1 Then
            MsgBox("Veuillez d'abord choisir un emprunteur")
            Exit Sub
        End If
        If Not BorrowPrinted AndAlso MsgBox("La fiche d'emprunt n'a pas été imprimée." & vbNewLine & "Voulez-vous poursuivre ?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        If Biblio.BorrowBook(BorrowedBookTitleValue.Tag, 4, BorrowerValue.SelectedValue, Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)) Then
            RefreshTree()
            ShowHomePanel()
        End If
    End Sub

    ''' <summary>
    ''' The Print button (Tag 0) of Mono's preview toolbar prints the previewed document.
    ''' </summary>
    Private Sub PreviewPrint(sender As Object, e As ToolBarButtonClickEventArgs)
        If Object.Equals(e.Button.Tag, 0) Then
            ' The preview left its own controller on the document, which only draws the preview.
            previewdialog.Document.PrintController = New Printing.StandardPrintController
            previewdialog.Document.Print()
        End If
    End Sub

    Private Sub RendreUnLivreToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RendreUnLivreToolStripMenuItem.Click
        ShowScreen(PaneauRetour)
        RefreshReturn()
    End Sub

    ''' <summary>
    ''' Books the return (status 5) with the book's new state; a new state name is created.
    ''' </summary>
    Private Sub ReturnBookSubmit(sender As Object, e As EventArgs)
        If ReturnBookNewStateValue.Text = "" Or ReturnBookNewStateValue.Text = "Choisir ou Ecrire Etat du Livre" Then
            MsgBox("Veuillez choisir ou écrire le nouvel état du livre")
            Exit Sub
        End If
        If Biblio.ReturnBook(ReturnBookTitleValue.Tag, 5, ReturnBorrowerValue.Tag, Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture), ReturnBookNewStateValue.Text, ReturnBookNewStateDetailValue.Text) Then
            RefreshReturn()
            RefreshPrincipal()
        End If
    End Sub

    Private Sub RemiseEnStockDesLivresRetournésToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemiseEnStockDesLivresRetournésToolStripMenuItem.Click
        ShowInventaire("Remise")
        AddRemiseEnStock()
    End Sub

    ''' <summary>
    ''' Puts every ticked returned book back in stock, then lists the returns again.
    ''' </summary>
    Private Sub RemiseStockConfirm(sender As Object, e As EventArgs)
        For Each Row As DataGridViewRow In RemiseStockGridView.Rows
            If Row.Cells("Check").Value = True Then
                Biblio.StockBook(Row.Cells("ID").Value, Row.Cells("Emplacement").Value.ToString, Row.Cells("Cotation").Value.ToString, Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        RemiseEnStockDesLivresRetournésToolStripMenuItem_Click(sender, e)
        RefreshPrincipal()
    End Sub
#End Region

End Class
