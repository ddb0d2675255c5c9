Imports Book_Share

Public Class BooksTests

    ''' <summary>Creates an author through the Nouvel Auteur screen, as the user does.</summary>
    Friend Shared Sub AddAuthor(form As Form1, name As String, Optional via As String = "NouvelAuteurToolStripMenuItem")
        Library.Click(form, via)
        Library.Field(Of TextBox)(form, "AuthorNameValue").Text = name
        Library.Click(form, "ButtonAuthor")
    End Sub

    ''' <summary>Fills the new-book form with a title, an author, a genre, a state and a tome, then saves it.</summary>
    Friend Shared Sub AddBook(form As Form1, title As String, author As String, Optional cover As String = "")
        Library.Click(form, "NouveauLivreToolStripMenuItem")
        Library.Field(Of PictureBox)(form, "BookCover").ImageLocation = cover
        Library.Field(Of TextBox)(form, "BookTitreValue").Text = title
        Library.Field(Of ComboBox)(form, "BookAuthorValue").Text = author
        Library.Field(Of ComboBox)(form, "BookGenreValue").Text = "Roman"
        Library.Field(Of ComboBox)(form, "BookStateValue").Text = "Neuf"
        Library.Field(Of TextBox)(form, "BookTomeValue").Text = "1"
        Library.Field(Of TextBox)(form, "BookTomeTotValue").Text = "3"
        Library.Click(form, "SubmitBook")
    End Sub

    <Fact>
    Public Sub NewBookOpensAnEmptyFormAndSavesTheBookWithItsCover()
        Using books As New Library
            Dim form = books.Start()
            AddAuthor(form, "Victor Hugo")
            Library.Click(form, "NouveauLivreToolStripMenuItem")
            Assert.True(Library.Field(Of TabControl)(form, "TabLivre").Visible)
            Assert.False(Library.Field(Of Panel)(form, "PaneauAuteur").Visible)
            Assert.False(Library.Field(Of TextBox)(form, "BookTitreValue").ReadOnly)
            Assert.Equal("Choisir ou Ecrire Genre", Library.Field(Of ComboBox)(form, "BookGenreValue").Text)
            Assert.Equal("ENREGISTRER", Library.Field(Of Button)(form, "SubmitBook2").Text)
            Assert.False(Library.Field(Of Button)(form, "BorrowBook").Visible)

            Dim covers = Path.Combine(books.Home, "BookShare", "covers")
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cover.png"), Path.Combine(covers, "BookShare_Book_0.png"))
            AddBook(form, "Les Misérables", "Victor Hugo", covers & "\BookShare_Book_0.png")

            Assert.Equal({"Auteur Ajouté avec succès", "Livre Ajouté avec succès"}, books.Messages)
            Dim book = books.Query("SELECT BookTitle, AuthorName, GenreName, StateName, BookTome, BookCover, FondID FROM Book JOIN Author ON AuthorID = BookAuthorID JOIN Genre ON GenreID = BookGenreID JOIN State ON StateID = BookStateID JOIN Fond ON FondID = BookFondID").Single()
            Assert.Equal(New Object() {"Les Misérables", "Victor Hugo", "Roman", "Neuf", "1/3", "BookShare_Book_1.png", 1L}, book)
            Assert.True(File.Exists(Path.Combine(covers, "BookShare_Book_1.png")))
            Assert.Equal({1L, 3L}, books.Query("SELECT StatusID FROM Moves ORDER BY MovesID").Select(Function(r) r(0)))
            Assert.Equal("Les Misérables", Library.Field(Of TreeView)(form, "BiblioTree").Nodes(0).Nodes(0).Text)
            Assert.StartsWith("Il y a 1 Livre", Library.Field(Of Label)(form, "InfoBookLabel").Text)
            Assert.Equal("", Library.Field(Of TextBox)(form, "BookTitreValue").Text)

            ' A new book opened from a shown book lists every book, whoever comes first among the authors.
            AddAuthor(form, "Alexandre Dumas")
            AddBook(form, "Les Trois Mousquetaires", "Alexandre Dumas")
            Library.Call(form, "ShowBook", 1)
            Library.Click(form, "NouveauLivreToolStripMenuItem")
            Assert.Equal(2, Library.Field(Of DataGridView)(form, "BookTable").Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub NewAuthorFromTheBookFormGoesBackToItWithTheAuthorChosen()
        Using books As New Library
            Dim form = books.Start()
            Library.Click(form, "NouveauLivreToolStripMenuItem")
            Library.Field(Of TextBox)(form, "BookTitreValue").Text = "Germinal"
            AddAuthor(form, "Emile Zola", "NewAuthor")

            Assert.True(Library.Field(Of TabControl)(form, "TabLivre").Visible)
            Assert.False(Library.Field(Of Panel)(form, "PaneauAuteur").Visible)
            Assert.Equal("Emile Zola", Library.Field(Of ComboBox)(form, "BookAuthorValue").Text)
            Assert.Equal("Germinal", Library.Field(Of TextBox)(form, "BookTitreValue").Text)
            Assert.Equal("Emile Zola", books.Query("SELECT AuthorName FROM Author WHERE AuthorID > 0").Single()(0))
        End Using
    End Sub

    ''' <summary>A picture of its own, put where the picture menu copies the picked file.</summary>
    Private Shared Function NewPicture(folder As String, name As String, width As Integer) As Byte()
        Using picture As New Drawing.Bitmap(width, 2)
            picture.Save(Path.Combine(folder, name), Drawing.Imaging.ImageFormat.Png)
        End Using
        Return File.ReadAllBytes(Path.Combine(folder, name))
    End Function

    <Fact>
    Public Sub EditUnlocksTheBookThenSavesIt()
        Using books As New Library
            Dim form = books.Start()
            Dim covers = Path.Combine(books.Home, "BookShare", "covers")
            AddAuthor(form, "Victor Hugo")
            NewPicture(covers, "BookShare_Book_0.png", 3)
            AddBook(form, "Les Miserables", "Victor Hugo", covers & "\BookShare_Book_0.png")
            Library.Call(form, "ShowBook", 1)
            Dim title = Library.Field(Of TextBox)(form, "BookTitreValue")
            Assert.True(title.ReadOnly)
            Assert.Equal("1", Library.Field(Of TextBox)(form, "BookTomeValue").Text)
            Assert.Equal("Aucun Fond", Library.Field(Of ComboBox)(form, "BookFondValue").Text)

            Library.Click(form, "SubmitBook")
            Assert.False(title.ReadOnly)
            title.Text = "Les Misérables"
            ' A new cover picked while editing replaces the book's cover.
            Dim cover = NewPicture(covers, "BookShare_Book_0.png", 5)
            Library.Field(Of PictureBox)(form, "BookCover").ImageLocation = covers & "\BookShare_Book_0.png"
            Library.Click(form, "SubmitBook2")

            Assert.Equal(New Object() {"Les Misérables", "BookShare_Book_1.png", "1"}, books.Query("SELECT BookTitle, BookCover, BookFondID FROM Book").Single())
            Assert.Equal(cover, File.ReadAllBytes(Path.Combine(covers, "BookShare_Book_1.png")))
            Assert.Equal("Aucun Fond", Library.Field(Of ComboBox)(form, "BookFondValue").Text)
            Assert.Equal(1L, books.Query("SELECT COUNT(*) FROM Book").Single()(0))
            Assert.True(title.ReadOnly)
            Assert.Equal("EDITER", Library.Field(Of Button)(form, "SubmitBook").Text)
        End Using
    End Sub

    <Fact>
    Public Sub EditSavesTheAuthorWithItsNewPhotoAndTheNextAuthorIsANewOne()
        Using books As New Library
            Dim form = books.Start()
            Dim photos = Path.Combine(books.Home, "BookShare", "auteurs")
            Dim name = Library.Field(Of TextBox)(form, "AuthorNameValue")
            Dim pic = Library.Field(Of PictureBox)(form, "AuthorPic")
            Library.Click(form, "NouvelAuteurToolStripMenuItem")
            name.Text = "Victor Hugo"
            NewPicture(photos, "BookShare_Author_0.png", 3)
            pic.ImageLocation = photos & "\BookShare_Author_0.png"
            Library.Click(form, "ButtonAuthor")
            ' The next author typed on the card has no picture, and his edit is saved.
            name.Text = "Alexandre Dumas"
            Library.Click(form, "ButtonAuthor")
            Library.Call(form, "ShowAuthor", 2)
            Assert.Equal("", pic.ImageLocation)
            Library.Click(form, "ButtonAuthor")
            Library.Field(Of TextBox)(form, "AuthorBirthPlaceValue").Text = "Villers-Cotterets"
            Library.Click(form, "ButtonAuthor")

            Library.Call(form, "ShowAuthor", 1)
            Library.Click(form, "ButtonAuthor")
            name.Text = "Victor Marie Hugo"
            Dim photo = NewPicture(photos, "BookShare_Author_0.png", 5)
            pic.ImageLocation = photos & "\BookShare_Author_0.png"
            Library.Click(form, "ButtonAuthor")
            Assert.Equal("Auteur Edité avec succès", books.Messages.Last())

            name.Text = "Emile Zola"
            Library.Click(form, "ButtonAuthor")
            Assert.Equal({New Object() {1L, "Victor Marie Hugo", "BookShare_Author_1.png", ""}, New Object() {2L, "Alexandre Dumas", "", "Villers-Cotterets"}, New Object() {3L, "Emile Zola", "", ""}}, books.Query("SELECT AuthorID, AuthorName, AuthorPic, AuthorBirthPlace FROM Author WHERE AuthorID > 0 ORDER BY AuthorID"))
            Assert.Equal(photo, File.ReadAllBytes(Path.Combine(photos, "BookShare_Author_1.png")))
        End Using
    End Sub

    <Fact>
    Public Sub DeweyPickerGivesTheChosenValueToTheBookForm()
        Using books As New Library
            Dim form = books.Start()
            AddAuthor(form, "Victor Hugo")
            Library.Click(form, "NouveauLivreToolStripMenuItem")
            Library.Field(Of ComboBox)(form, "BookAuthorValue").Text = "Victor Hugo"
            Dim shown As String = Nothing
            books.Dialogs.Enqueue(Sub(picker)
                                      Dim list = picker.Controls.OfType(Of DataGridView)().Single()
                                      list.CurrentCell = list.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "840").Cells(0)
                                      shown = picker.Controls.OfType(Of Label)().Single().Text
                                      picker.AcceptButton.PerformClick()
                                  End Sub)
            Library.Click(form, "BookDewey")

            Assert.Equal("840-HUG", Library.Field(Of TextBox)(form, "BookCotationValue").Text)
            Assert.Equal("Littérature > Littératures des langues romanes, littérature française", shown)
        End Using
    End Sub

    <Fact>
    Public Sub AddBookRefusesAnIncompleteBook()
        Using books As New Library
            Dim form = books.Start()
            AddAuthor(form, "Victor Hugo")
            books.Messages.Clear()
            Dim add = Function(title As String, author As Integer, genre As String, year As String, place As String, dewey As String, state As String) form.Biblio.AddBook(0, title, author, "", year, "", genre, "", "/", place, "", "", dewey, state, "", 0, "", "", "", "")

            Assert.False(add("", 1, "Roman", "", "", "", "Neuf"))
            Assert.False(add("Titre", 0, "Roman", "", "", "", "Neuf"))
            Assert.False(add("Titre", 1, "Choisir ou Ecrire Genre", "", "", "", "Neuf"))
            Assert.False(add("Titre", 1, "Roman", CStr(Year(Today) + 1), "", "", "Neuf"))
            Assert.False(add("Titre", 1, "Roman", "", "", "999-HUG", "Neuf"))
            Assert.False(add("Titre", 1, "Roman", "", "", "", "Choisir ou Ecrire Etat du Livre"))
            form.UserSettings.Gestion_User = True
            Assert.False(add("Titre", 1, "Roman", "", "", "", "Neuf"))
            Assert.True(add("Titre", 1, "Roman", "", "Etagère 1", "", "Neuf"))
            ' A failed insert, here a page count that is no number, adds nothing.
            Assert.False(form.Biblio.AddBook(0, "Titre 2", 1, "", "", "", "Roman", "abc", "/", "Etagère 1", "", "", "", "Neuf", "", 0, "", "", "", ""))
            Assert.Equal(2, books.Query("SELECT * FROM Moves").Count)

            Assert.Equal({"Le Titre ne peut être vide", "Aucun Auteur Sélectionné", "Le Genre ne peut être vide", "L'année de Parution ne peut être dans le futur"}, books.Messages.Take(4))
            Assert.StartsWith("La Valeur de Cotation n'est pas définie", books.Messages(4))
            Assert.Equal("Le Champ Etat du Livre ne peut être vide", books.Messages(5))
            Assert.StartsWith("Le Mode Gestion est activé avec [Emplacement]", books.Messages(6))
            Assert.Equal(2L, books.Query("SELECT StatusID FROM Moves ORDER BY MovesID DESC").First()(0))
        End Using
    End Sub
End Class
