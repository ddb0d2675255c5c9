Imports System.IO.Compression

Partial Public Class Form1
    Inherits Form

#Region "Fichier, Options et Aide"
    Private Sub FermerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FermerToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The prefix that names the database's pictures: its file name up to the first dot.
    ''' </summary>
    Private Function DatabasePrefix() As String
        Return Split(UserSettings.Database_User, ".")(0)
    End Function

    ''' <summary>
    ''' Writes the database file and its covers and author photos into one zip archive in ZipDir,
    ''' under database/, covers/ and auteurs/.
    ''' </summary>
    Private Sub ExporterBaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExporterBaseToolStripMenuItem.Click
        Dim Archive As String = ZipDir & "\" & DatabasePrefix() & "_" & Now.ToString("yyyyMMdd_HHmmss") & ".zip"
        Using Zip As ZipArchive = ZipFile.Open(Archive, ZipArchiveMode.Create)
            Zip.CreateEntryFromFile(DataDir & "\" & UserSettings.Database_User, "database/" & UserSettings.Database_User)
            For Each Folder As String() In {({CoverDir, "covers/", "_Book_"}), ({AuthorDir, "auteurs/", "_Author_"})}
                For Each Picture As String In My.Computer.FileSystem.GetFiles(Folder(0), FileIO.SearchOption.SearchTopLevelOnly, DatabasePrefix() & Folder(2) & "*")
                    Zip.CreateEntryFromFile(Picture, Folder(1) & IO.Path.GetFileName(Picture))
                Next
            Next
        End Using
        MsgBox("La base de données a été exportée dans l'archive :" & vbNewLine & Archive)
    End Sub

    ''' <summary>
    ''' Brings back an exported archive: its database goes into the database folder, its pictures
    ''' into covers and auteurs, and the program goes on with that database.
    ''' </summary>
    Private Sub ImporterBaseStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImporterBaseStripMenuItem.Click
        Dim Browse As New OpenFileDialog With {.InitialDirectory = ZipDir, .Filter = "Archives BookShare (*.zip)|*.zip", .Title = "Choisir l'archive à importer"}
        If Browse.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Using Zip As ZipArchive = ZipFile.OpenRead(Browse.FileName)
            Dim Database As ZipArchiveEntry = Zip.Entries.FirstOrDefault(Function(Entry) Entry.FullName.StartsWith("database/") And Entry.Name <> "")
            If Database Is Nothing Then
                MsgBox("Cette archive ne contient pas de base de données.")
                Exit Sub
            End If
            Biblio.RenameDatabase("Release", 0, "")
            For Each Entry As ZipArchiveEntry In Zip.Entries.Where(Function(Item) Item.Name <> "")
                Select Case Split(Entry.FullName, "/")(0)
                    Case "database"
                        Entry.ExtractToFile(DataDir & "\" & Entry.Name, True)
                    Case "covers"
                        Entry.ExtractToFile(CoverDir & "\" & Entry.Name, True)
                    Case "auteurs"
                        Entry.ExtractToFile(AuthorDir & "\" & Entry.Name, True)
                End Select
            Next
            Biblio.RenameDatabase("Database", 0, DataDir & "\" & Database.Name)
            UserSettings.Database_User = Database.Name
        End Using
        UserSettings.Save()
        RefreshTree()
        RefreshPrincipal()
        MsgBox("La base de données " & UserSettings.Database_User & " a été importée.")
    End Sub

    ''' <summary>
    ''' Renames the database file and every picture named after it, then goes on with the new file.
    ''' </summary>
    Private Sub RenommerBaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenommerBaseToolStripMenuItem.Click
        Dim NewName As String = InputBox("Nouveau nom de la base de données", "Renommer Base", DatabasePrefix())
        If NewName = "" Then Exit Sub
        If My.Computer.FileSystem.FileExists(DataDir & "\" & NewName & ".db") Or Not Biblio.IsValidFileNameOrPath(DataDir & "\" & NewName & ".db") Then
            MsgBox("Une base de données porte déjà ce nom, ou ce nom n'est pas valide.")
            Exit Sub
        End If
        Dim OldPrefix As String = DatabasePrefix()
        Dim Covers As DataTable = Biblio.BookFillDataset("SELECT BookID, BookCover FROM Book WHERE BookCover <> '';").Tables(0)
        Dim Photos As DataTable = Biblio.BookFillDataset("SELECT AuthorID, AuthorPic FROM Author WHERE AuthorPic <> '';").Tables(0)
        Biblio.RenameDatabase("Release", 0, "")
        My.Computer.FileSystem.RenameFile(DataDir & "\" & UserSettings.Database_User, NewName & ".db")
        Biblio.RenameDatabase("Database", 0, DataDir & "\" & NewName & ".db")
        UserSettings.Database_User = NewName & ".db"
        UserSettings.Save()
        For Each Picture As Object() In {({Covers, CoverDir, "Book"}), ({Photos, AuthorDir, "Author"})}
            For Each Row As DataRow In DirectCast(Picture(0), DataTable).Rows
                Dim OldFile As String = Row(1).ToString
                If Not OldFile.StartsWith(OldPrefix & "_") Then Continue For
                Dim NewFile As String = NewName & OldFile.Substring(OldPrefix.Length)
                If My.Computer.FileSystem.FileExists(Picture(1) & "\" & OldFile) Then My.Computer.FileSystem.RenameFile(Picture(1) & "\" & OldFile, NewFile)
                Biblio.RenameDatabase(Picture(2), Row(0), NewFile)
            Next
        Next
        RefreshTree()
        RefreshPrincipal()
        MsgBox("La base de données s'appelle maintenant " & UserSettings.Database_User)
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsToolStripMenuItem.Click
        Using Dialog As New Options
            If Dialog.ShowDialog(Me) = DialogResult.OK Then
                UserSettings.Save()
                RefreshColors()
                RefreshTree()
            End If
        End Using
    End Sub

    Private Sub VoirAideToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VoirAideToolStripMenuItem.Click
        ShowHelpTopic()
    End Sub
#End Region

End Class
