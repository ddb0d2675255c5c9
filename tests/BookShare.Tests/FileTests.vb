Imports System.IO.Compression
Imports Book_Share

Public Class FileTests

    ''' <summary>Answers Mono's file dialog with a path, as typed in its file name box.</summary>
    Private Shared Sub ChooseFile(box As Form, path As String)
        Dim dialog = Library.Field(Of FileDialog)(box, "owner")
        Library.Field(Of ComboBox)(dialog, "fileNameComboBox").Text = path
        Library.Field(Of Button)(dialog, "openSaveButton").PerformClick()
    End Sub

    Private Shared Sub Rename(books As Library, form As Form1, name As String)
        books.Dialogs.Enqueue(Sub(box)
                                  box.Controls.OfType(Of TextBox)().Single().Text = name
                                  Library.Press(box, "OK")
                              End Sub)
        Library.Click(form, "RenommerBaseToolStripMenuItem")
    End Sub

    <Fact>
    Public Sub OptionsChangeColoursTreeFondsAndRoles()
        Using books As New Library
            Dim form = books.Start()
            form.Biblio.AddAuthor(0, "Victor Hugo", 0, 0, 0, "AD", 0, 0, 0, "AD", False, "", "", "", "", "", "")
            form.Biblio.AddValue("Fond", "Jeunesse")
            form.Biblio.AddBook(0, "Les Misérables", 1, "", "", "", "Roman", "", "/", "", "", "", "", "Neuf", "", 2, "", "", "", "")
            ' A book left with the placeholder author 0 is under no author in the tree.
            form.Biblio.AddBook(0, "Sans Auteur", 1, "", "", "", "Roman", "", "/", "", "", "", "", "Neuf", "", 0, "", "", "", "")
            books.Query("UPDATE Book SET BookAuthorID = 0 WHERE BookID = 2")
            books.Dialogs.Enqueue(Sub(dialog)
                                      Library.Field(Of Button)(dialog, "BackColorButton").BackColor = Drawing.Color.DarkRed
                                      Library.Field(Of ComboBox)(dialog, "Tree").SelectedItem = "Par Auteur"
                                      Library.Field(Of ListBox)(dialog, "FondList").SelectedIndex = 0
                                      Library.Click(dialog, "RemoveFond")
                                      Library.Field(Of TextBox)(dialog, "FondValue").Text = "Adultes"
                                      Library.Click(dialog, "AddFond")
                                      Library.Field(Of TextBox)(dialog, "RoleValue").Text = "Elève"
                                      Library.Click(dialog, "AddRole")
                                      Library.Click(dialog, "OkButton")
                                  End Sub)
            Library.Click(form, "OptionsToolStripMenuItem")

            Assert.Equal("Suppression Impossible. Ce Fond est déjà utilisé dans la base de données", books.Messages.Single())
            Assert.Equal({"Aucun Fond", "Jeunesse", "Adultes"}, books.Query("SELECT FondName FROM Fond ORDER BY FondID").Select(Function(r) r(0)))
            Assert.Equal("Elève", books.Query("SELECT RoleName FROM Role").Single()(0))
            Assert.Equal(Drawing.Color.DarkRed.ToArgb, Library.Field(Of Panel)(form, "PaneauPrincipal").BackColor.ToArgb)
            Assert.Equal("Auteurs", Library.Field(Of TreeView)(form, "BiblioTree").Nodes(0).Text)
            Assert.Equal("Titre : Les Misérables", Library.Field(Of TreeView)(form, "BiblioTree").Nodes(0).Nodes(0).Nodes(1).Nodes.Cast(Of TreeNode)().Single().Text)
            Assert.Contains("Par Auteur", File.ReadAllText(Path.Combine(books.DataDir, "userconfig.ini")))
        End Using
    End Sub

    <Fact>
    Public Sub ExportRenameAndImportKeepTheDatabaseWithItsCovers()
        Using books As New Library
            Dim form = books.Start()
            Dim covers = Path.Combine(books.Home, "BookShare", "covers")
            BooksTests.AddAuthor(form, "Victor Hugo")
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cover.png"), Path.Combine(covers, "BookShare_Book_0.png"))
            BooksTests.AddBook(form, "Les Misérables", "Victor Hugo", covers & "\BookShare_Book_0.png")

            Library.Click(form, "ExporterBaseToolStripMenuItem")
            Dim archive = Directory.GetFiles(Path.Combine(books.Home, "BookShare", "archived")).Single()
            Using zip = ZipFile.OpenRead(archive)
                Assert.Equal({"covers/BookShare_Book_1.png", "database/BookShare.db"}, zip.Entries.Select(Function(en) en.FullName).OrderBy(Function(n) n))
            End Using

            Rename(books, form, "BookShare")
            Assert.StartsWith("Une base de données porte déjà ce nom", books.Messages.Last())
            Rename(books, form, "club")
            Assert.True(File.Exists(Path.Combine(books.DataDir, "club.db")))
            Assert.False(File.Exists(Path.Combine(books.DataDir, "BookShare.db")))
            Assert.True(File.Exists(Path.Combine(covers, "club_Book_1.png")))
            Assert.Equal("club_Book_1.png", form.Biblio.BookFillDataset("SELECT BookCover FROM Book").Tables(0).Rows(0)(0))
            Assert.Equal("club.db", form.UserSettings.Database_User)

            BooksTests.AddBook(form, "Notre-Dame de Paris", "Victor Hugo")
            books.Dialogs.Enqueue(Sub(box) ChooseFile(box, archive))
            Library.Click(form, "ImporterBaseStripMenuItem")
            Assert.Equal("BookShare.db", form.UserSettings.Database_User)
            Assert.Equal({"Les Misérables"}, form.Biblio.BookFillDataset("SELECT BookTitle FROM Book").Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r(0)))
            Assert.StartsWith("Il y a 1 Livre", Library.Field(Of Label)(form, "InfoBookLabel").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ImportRefusesAnArchiveWithoutDatabase()
        Using books As New Library
            Dim form = books.Start()
            Dim archive = Path.Combine(books.Home, "BookShare", "archived", "vide.zip")
            Using zip = ZipFile.Open(archive, ZipArchiveMode.Create)
                zip.CreateEntry("covers/BookShare_Book_1.png")
            End Using
            books.Dialogs.Enqueue(Sub(box) ChooseFile(box, archive))
            Library.Click(form, "ImporterBaseStripMenuItem")
            Assert.Equal("Cette archive ne contient pas de base de données.", books.Messages.Single())
            Assert.Equal("BookShare.db", form.UserSettings.Database_User)
        End Using
    End Sub

    <Fact>
    Public Sub VoirAideOpensTheHelpFileInTheViewer()
        Using books As New Library
            Dim form = books.Start()
            Dim viewer = Path.Combine(books.Home, "viewer.sh")
            Dim opened = Path.Combine(books.Home, "opened")
            File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$@"" > '" & opened & "'" & vbLf)
            Process.Start("chmod", "+x " & viewer).WaitForExit()
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
            Library.Click(form, "VoirAideToolStripMenuItem")
            Dim limit = Now.AddSeconds(10)
            Do Until File.Exists(opened) OrElse Now > limit
                Threading.Thread.Sleep(100)
            Loop
            Assert.EndsWith("booksharehelp.chm", File.ReadAllText(opened).Trim())
        End Using
    End Sub

    <Fact>
    Public Sub FermerClosesTheProgramAndKeepsTheSettings()
        Using books As New Library
            Dim form = books.Start()
            form.UserSettings.Tree_User = "Par Auteur"
            Library.Click(form, "FermerToolStripMenuItem")
            Assert.True(form.IsDisposed)
            Assert.Equal("Par Auteur", New UserOption(books.DataDir.Replace("/", "\")).Tree_User)
        End Using
    End Sub
End Class
