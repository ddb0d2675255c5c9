Partial Public Class Form1
    Inherits Form

#Region "Livres et Auteurs"
    ''' <summary>
    ''' Shows one screen, the book tabs or one of the panels, and hides the others.
    ''' </summary>
    Private Sub ShowScreen(Screen As Control)
        For Each Shown As Control In {TabLivre, PaneauPrincipal, PaneauAuteur, PaneauEmprunt, PaneauRecherche, PaneauInventaire, PaneauRetour, PaneauTableau}
            Shown.Visible = Shown Is Screen
        Next
    End Sub

    ''' <summary>
    ''' Opens the book tabs empty and writable for a new book; SubmitBook then adds it.
    ''' </summary>
    Private Sub NouveauLivreToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NouveauLivreToolStripMenuItem.Click
        ShowScreen(TabLivre)
        TabLivre.SelectedIndex = 0

        ' Tag 0 marks a new book before the lists reload, so the author list shows every book.
        BookTitreValue.Tag = 0
        RefreshBook(1, 0)
        BookAuthorValue.SelectedValue = 0L
        For Each Field As TextBox In {BookTitreValue, BookEditorValue, BookReleaseValue, BookAcquisitionValue, BookPagesValue, BookTomeValue, BookTomeTotValue, BookLocValue, BookResumeValue, BookRefValue, BookCotationValue, BookStateDetailValue, BookTagValue, BookChildTagValue}
            Field.Text = ""
        Next
        BookGenreValue.Text = "Choisir ou Ecrire Genre"
        BookStateValue.Text = "Choisir ou Ecrire Etat du Livre"
        BookCover.ImageLocation = ""
        BookCover.Image = My.Resources.emptycover
        UnlockBook()

        SubmitBook.Tag = "Add"
        SubmitBook.Text = "ENREGISTRER"
        SubmitBook2.Tag = "Add"
        SubmitBook2.Text = "ENREGISTRER"
        BorrowBook.Visible = False
        EditReady = False
    End Sub

    ''' <summary>
    ''' Makes the book form writable: the reverse of what ShowBook locks.
    ''' </summary>
    Private Sub UnlockBook()
        For Each Field As TextBox In {BookTitreValue, BookEditorValue, BookReleaseValue, BookPagesValue, BookAcquisitionValue, BookTomeValue, BookTomeTotValue, BookLocValue, BookResumeValue, BookRefValue, BookCotationValue, BookStateDetailValue, BookTagValue, BookChildTagValue}
            Field.ReadOnly = False
        Next
        For Each Field As Control In {BookAuthorValue, BookGenreValue, BookStateValue, BookFondValue, BookDewey, NewAuthor, BookCover}
            Field.Enabled = True
        Next
    End Sub

    ''' <summary>
    ''' Add saves a new book; Edit unlocks the shown book on the first click and saves it on the
    ''' second, as ButtonAuthor_Click does for an author.
    ''' </summary>
    Private Sub SubmitBook_Click(sender As Object, e As EventArgs)
        Select Case SubmitBook.Tag
            Case "Add"
                If SaveBook(0) Then
                    MsgBox("Livre Ajouté avec succès")
                    NouveauLivreToolStripMenuItem_Click(sender, e)
                End If
            Case "Edit"
                If EditReady = False Then
                    UnlockBook()
                    SubmitBook.Text = "ENREGISTRER"
                    SubmitBook2.Text = "ENREGISTRER"
                    EditReady = True
                ElseIf SaveBook(TextBoxToInt(BookTitreValue.Tag)) Then
                    MsgBox("Livre Edité avec succès")
                    ShowBook(TextBoxToInt(BookTitreValue.Tag))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Hands the form's values to Biblio.AddBook (ID 0 adds), then refreshes the tree and the home
    ''' counts. AddBook shows why a book is refused and the form stays as typed.
    ''' </summary>
    Private Function SaveBook(ID As Integer) As Boolean
        If Not Biblio.AddBook(ID, BookTitreValue.Text, TextBoxToInt(BookAuthorValue.SelectedValue), BookEditorValue.Text, BookReleaseValue.Text, BookAcquisitionValue.Text, BookGenreValue.Text, BookPagesValue.Text, BookTomeValue.Text & "/" & BookTomeTotValue.Text, BookLocValue.Text, BookResumeValue.Text, BookRefValue.Text, BookCotationValue.Text, BookStateValue.Text, BookStateDetailValue.Text, TextBoxToInt(BookFondValue.SelectedValue), BookTagValue.Text, BookChildTagValue.Text, System.IO.Path.GetFileName(BookCover.ImageLocation), CoverDir) Then Return False
        RefreshTree()
        RefreshPrincipal()
        Return True
    End Function

    ''' <summary>
    ''' Opens the author card empty and writable for a new author. From the book form's NEW
    ''' button, ButtonAuthor_Click goes back to the book form with the new author chosen.
    ''' </summary>
    Private Sub NouvelAuteurToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NouvelAuteurToolStripMenuItem.Click
        FromBook = sender Is NewAuthor
        ShowScreen(PaneauAuteur)

        AuthorNameValue.Tag = 0
        For Each Field As TextBox In {AuthorNameValue, AuthorBirthDayValue, AuthorBirthMonthValue, AuthorBirthYearValue, AuthorBirthPlaceValue, AuthorDeathDayValue, AuthorDeathMonthValue, AuthorDeathYearValue, AuthorDeathPlaceValue, AuthorNationalityValue, AuthorWikiValue}
            Field.Text = ""
            Field.ReadOnly = False
        Next
        AuthorBirthEraValue.SelectedIndex = 0
        AuthorDeathEraValue.SelectedIndex = 0
        AuthorDead.Checked = False
        For Each Field As Control In {AuthorBirthEraValue, AuthorDeathEraValue, AuthorDead, AuthorPic}
            Field.Enabled = True
        Next
        AuthorPic.ImageLocation = ""
        AuthorPic.Image = My.Resources.emptyauthor

        ButtonAuthor.Tag = "Add"
        ButtonAuthor.Text = "ENREGISTRER"
        EditReady = False
    End Sub
#End Region

End Class
