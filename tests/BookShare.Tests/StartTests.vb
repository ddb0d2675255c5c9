Public Class StartTests

    <Fact>
    Public Sub FirstStartCreatesTheLibraryAndSecondStartReopensIt()
        Using books As New Library
            Dim form = books.Start()
            Assert.Equal({"Fichier", "Actions", "Inventaire", "Vue", "Aide"}, form.MenuStrip1.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
            Assert.Equal("Livres", Library.Field(Of TreeView)(form, "BiblioTree").Nodes(0).Text)
            Assert.StartsWith("Il y a 1 Auteur", Library.Field(Of Label)(form, "InfoAuthorLabel").Text)
            Assert.StartsWith("Il y a 0 Livre", Library.Field(Of Label)(form, "InfoBookLabel").Text)
            Assert.Equal(5, Library.Field(Of Panel)(form, "PaneauPrincipal").Controls.OfType(Of Button)().Count())
            Assert.True(File.Exists(Path.Combine(books.DataDir, "userconfig.ini")))
            Assert.Equal(10, books.Query("SELECT name FROM sqlite_master WHERE type='table'").Count)
            Assert.Equal("Littératures des langues romanes, littérature française", books.Query("SELECT Definition FROM Dewey WHERE Value = '840'").Single()(0))
            Assert.Equal(107L, books.Query("SELECT COUNT(*) FROM Dewey").Single()(0))
            books.Stop()

            form = books.Start()
            Assert.Empty(books.Messages)
            Assert.True(form.Biblio.ValidTable)
            Assert.Equal("BookShare.db", form.UserSettings.Database_User)
            Assert.Equal(107L, books.Query("SELECT COUNT(*) FROM Dewey").Single()(0))
        End Using
    End Sub

    <Fact>
    Public Sub DamagedSettingsFileKeepsTheDatabaseName()
        Using books As New Library
            books.Start()
            books.Stop()
            File.WriteAllText(Path.Combine(books.DataDir, "userconfig.ini"), "<settings><database>BookShare.db</database><color>x</color></settings>")

            Dim form = books.Start()
            Assert.Equal(2, books.Messages.Count)
            Assert.StartsWith("Le Nom de la base de donnée a été trouvé", books.Messages(1))
            Assert.Equal("BookShare.db", form.UserSettings.Database_User)
            Assert.True(form.Biblio.ValidTable)
        End Using
    End Sub
End Class
