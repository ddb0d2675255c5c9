Imports Book_Share

Public Class SearchTests

    ''' <summary>Opens the search screen and waits for its index to be built.</summary>
    Private Shared Sub OpenSearch(form As Form1)
        Library.Click(form, "ChercherLivreToolStripMenuItem")
        Dim field = Library.Field(Of TextBox)(form, "SearchField")
        Dim limit = Now.AddSeconds(30)
        Do Until field.Enabled OrElse Now > limit
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>Searches as the user does and returns the result links' texts.</summary>
    Private Shared Function Search(form As Form1, kind As String, text As String) As List(Of String)
        Library.Field(Of RadioButton)(form, kind).Checked = True
        Library.Field(Of TextBox)(form, "SearchField").Text = text
        Library.Click(form, "SearchButton")
        Return Links(form).Where(Function(l) l.Name <> "MoreValue" AndAlso l.Name <> "LessValue").Select(Function(l) l.Text).ToList()
    End Function

    Private Shared Function Links(form As Form1) As List(Of LinkLabel)
        Return Library.Field(Of Panel)(form, "PaneauRecherche").Controls.OfType(Of LinkLabel)().ToList()
    End Function

    Private Shared Sub Follow(link As LinkLabel)
        Library.Call(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
    End Sub

    <Fact>
    Public Sub AuthorSearchPagesThroughNineResultsAtATime()
        Using books As New Library
            Dim form = books.Start()
            For n = 1 To 12
                form.Biblio.AddAuthor(0, "Auteur" & n.ToString("00") & " Dupont", 0, 0, 0, "AD", 0, 0, 0, "AD", False, "", "", "", "", "", "")
            Next
            OpenSearch(form)

            Dim first = Search(form, "AuthorSearch", "Dupont")
            Assert.Equal(9, first.Count)
            Assert.Equal("Pertinence : 100 %", Library.Field(Of Panel)(form, "PaneauRecherche").Controls.OfType(Of Label)().First(Function(l) l.Name.StartsWith("Lbl3_")).Text)
            Assert.DoesNotContain(Links(form), Function(l) l.Name = "LessValue")

            Follow(Links(form).Single(Function(l) l.Name = "MoreValue"))
            Dim second = Links(form).Where(Function(l) l.Name.Length < 4).Select(Function(l) l.Text).ToList()
            Assert.Equal({"Auteur10 Dupont", "Auteur11 Dupont", "Auteur12 Dupont"}, second)
            Assert.DoesNotContain(Links(form), Function(l) l.Name = "MoreValue")

            Follow(Links(form).Single(Function(l) l.Name = "LessValue"))
            Assert.Equal(first, Links(form).Where(Function(l) l.Name.Length < 4).Select(Function(l) l.Text).ToList())

            Follow(Links(form).First(Function(l) l.Text = "Auteur01 Dupont"))
            Assert.True(Library.Field(Of Panel)(form, "PaneauAuteur").Visible)
            Assert.Equal("Auteur01 Dupont", Library.Field(Of TextBox)(form, "AuthorNameValue").Text)
        End Using
    End Sub

    <Fact>
    Public Sub BookSearchFindsTitlesAndTagsAndOpensTheBook()
        Using books As New Library
            Dim form = books.Start()
            form.Biblio.AddAuthor(0, "Antoine de Saint-Exupéry", 0, 0, 0, "AD", 0, 0, 0, "AD", False, "", "", "", "", "", "")
            form.Biblio.AddBook(0, "Le Petit Prince", 1, "", "", "", "Conte", "", "/", "", "", "", "", "Neuf", "", 0, "aviateur, désert", "", "", "")
            form.Biblio.AddBook(0, "Vol de nuit", 1, "", "", "", "Roman", "", "/", "", "", "", "", "Neuf", "", 0, "aviateur", "", "", "")
            OpenSearch(form)

            Assert.Equal({"Le Petit Prince"}, Search(form, "BookSearch", "Prince"))
            Library.Call(form, "CategoryClick", Library.Field(Of PictureBox)(form, "SearchCategoryTag"), EventArgs.Empty)
            Assert.Equal({"Le Petit Prince", "Vol de nuit"}, Search(form, "BookSearch", "aviateur").OrderBy(Function(t) t))

            Follow(Links(form).First(Function(l) l.Text = "Vol de nuit"))
            Assert.True(Library.Field(Of TabControl)(form, "TabLivre").Visible)
            Assert.Equal("Vol de nuit", Library.Field(Of TextBox)(form, "BookTitreValue").Text)
        End Using
    End Sub

    <Fact>
    Public Sub BorrowerSearchShowsTheLentBooks()
        Using books As New Library
            Dim form = books.Start()
            form.Biblio.AddAuthor(0, "Victor Hugo", 0, 0, 0, "AD", 0, 0, 0, "AD", False, "", "", "", "", "", "")
            form.Biblio.AddBook(0, "Les Misérables", 1, "", "", "", "Roman", "", "/", "", "", "", "", "Neuf", "", 0, "", "", "", "")
            form.Biblio.AddEmprunteur("jdupont", "Dupont", "Jean", 11, "", Nothing, "CM2")
            form.Biblio.AddEmprunteur("lmartin", "Martin", "Léa", 10, "", Nothing, "CM1")
            form.Biblio.BorrowBook(1, 4, 3, "2026-12-01 10:00:00")
            OpenSearch(form)

            Assert.Equal({"Dupont Jean"}, Search(form, "UserSearch", "Dupont"))
            Dim lent = Library.Field(Of Panel)(form, "PaneauRecherche").Controls.OfType(Of Panel)().Single().Controls.OfType(Of DataGridView)().Single()
            Assert.Equal("Les Misérables", lent.Rows(0).Cells("Titre").Value)
            Library.Call(lent, "OnCellMouseDoubleClick", New DataGridViewCellMouseEventArgs(1, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)))
            Assert.Equal("Les Misérables", Library.Field(Of TextBox)(form, "BookTitreValue").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ShortSearchIsRefusedAndTheIndexFollowsTheLibrary()
        Using books As New Library
            Dim form = books.Start()
            OpenSearch(form)
            Assert.Empty(Search(form, "AuthorSearch", "Hu"))
            Assert.Equal("Il faut 3 charactères au minimum pour lancer une recherche", books.Messages.Single())
            ' Words all shorter than 3 characters are refused the same way, whatever the kind.
            For Each kind In {"AuthorSearch", "BookSearch", "UserSearch"}
                Assert.Empty(Search(form, kind, "de la"))
                Assert.StartsWith("Il faut 3 charactères au minimum pour lancer une recherche", books.Messages.Last())
            Next
            Assert.Equal(4, books.Messages.Count)

            form.Biblio.AddAuthor(0, "Victor Hugo", 0, 0, 0, "AD", 0, 0, 0, "AD", False, "", "", "", "", "", "")
            Assert.Empty(Search(form, "AuthorSearch", "Hugo"))
            OpenSearch(form)
            Assert.Equal({"Victor Hugo"}, Search(form, "AuthorSearch", "Hugo"))
        End Using
    End Sub
End Class
