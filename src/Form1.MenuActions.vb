' Event handlers for the main form. They save grid edits to SQLite through the shared Biblio
' adapter and dataset, and report duplicate values in the Dewey table's Value column. They also
' load a book when a return row is clicked, and open book or author details from a grid row. A
' context menu picks or clears cover and author images, copied under a name based on the database
' user, and shows or hides BookGrid and AuthorGrid columns by menu item name. ExportToCSV writes
' every BookGrid column and row to a quoted CSV file.
Imports System.Data.SQLite
Imports System.Xml.XPath
Imports System.IO

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Pushes every pending insert, edit and delete in TableauDataSet to the database in one Update
    ''' call. It then marks the whole dataset as saved.
    ''' </summary>
    Private Sub UpdateDelete(sender As Object, e As DataGridViewRowEventArgs)

        ' Creating the builder attaches it to the adapter, so Update can generate INSERT, UPDATE
        ' and DELETE statements from the adapter's select command. The variable itself is never
        ' read again.
        Dim commandBuilder As New SQLiteCommandBuilder(Me.Biblio.TableauDataAdapter)

        ' If Update throws, AcceptChanges below is never reached, and the rows keep their pending
        ' state for the next attempt.
        Me.Biblio.TableauDataAdapter.Update(Me.Biblio.TableauDataSet)
        ' Marks all rows Unchanged, so a later Update resends none of the rows saved here.
        Me.Biblio.TableauDataSet.AcceptChanges()
    End Sub
    ''' <summary>
    ''' Only ConstraintException gets the French message and has its rethrow turned off. Every other
    ''' error type leaves ThrowException untouched.
    ''' </summary>
    Private Sub CheckErrors(sender As Object, e As DataGridViewDataErrorEventArgs)
        If TypeOf e.Exception Is ConstraintException Then
            MsgBox("Les Valeurs de la colonne Value de la table [Dewey] doivent être unique." & vbCrLf & "Vous ne pouvez ajouter ou modifier vers une valeur existante")
            e.ThrowException = False
        End If
    End Sub

    ''' <summary>
    ''' A RowIndex of -1 is the header row, so header clicks do nothing. Otherwise the first cell's
    ''' text becomes the book ID, and ReturnBookSearch runs with the same sender and event
    ''' arguments.
    ''' </summary>
    Private Sub ReturnRowClick(sender As Object, e As DataGridViewCellEventArgs)
        If e.RowIndex <> -1 Then
            ReturnBookIDValue.Text = ReturnTable.Rows(e.RowIndex).Cells(0).Value.ToString
            Call ReturnBookSearch(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' One handler for every context-menu item, chosen by the clicked item's Name. Image items open
    ''' a file picker; column items flip a check mark and the matching column's visibility together.
    ''' </summary>
    Private Sub MyContextMenuItem_Clicked(sender As Object, e As ToolStripItemClickedEventArgs)
        ' The cast requires each item in this menu to be a ToolStripMenuItem. Any other item type
        ' fails the CType conversion.
        Dim MenuItem As ToolStripMenuItem = CType(e.ClickedItem, ToolStripMenuItem)

        ' The picker is set up on every click, even for column toggles that never show it.
        Dim myBrowse As New OpenFileDialog()

        myBrowse.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyPictures
        myBrowse.Filter = "Images Files (*.bmp, *.jpg, *.png)|*.bmp;*.jpg;*.png"
        myBrowse.FilterIndex = 1
        myBrowse.Multiselect = False

        Select Case MenuItem.Name
            Case "BookCover"
                myBrowse.Title = "Choisir Couverture"
                If myBrowse.ShowDialog() = DialogResult.OK Then
                    ' The copy goes to CoverDir\<part of Database_User before its first
                    ' dot>_Book_0.<text after the file name's last dot>, overwriting any file of
                    ' that name. Example: user "maison.db" and picture "photo.jpeg" give
                    ' CoverDir\maison_Book_0.jpeg. A picture with no dot in its name keeps its
                    ' whole name as the "extension".
                    My.Computer.FileSystem.CopyFile(myBrowse.FileName, CoverDir + "\" + Split(UserSettings.Database_User, ".")(0) + "_Book_0." + Split(Path.GetFileName(myBrowse.FileName), ".")(Split(Path.GetFileName(myBrowse.FileName), ".").Length - 1), True)
                    ' Builds the same path as the copy above, so the PictureBox loads the copy
                    ' rather than the original. Both expressions must stay identical.
                    BookCover.ImageLocation = CoverDir + "\" + Split(UserSettings.Database_User, ".")(0) + "_Book_0." + Split(Path.GetFileName(myBrowse.FileName), ".")(Split(Path.GetFileName(myBrowse.FileName), ".").Length - 1)
                End If
            ' Clears the stored location and shows the built-in placeholder. Any copied file on
            ' disk is left in place.
            Case "RemoveBookCover"
                BookCover.ImageLocation = ""
                BookCover.Image = My.Resources.emptycover
            Case "AuthorPic"
                myBrowse.Title = "Choisir Photo Auteur"
                If myBrowse.ShowDialog() = DialogResult.OK Then
                    ' Same naming as the cover copy, in AuthorDir with "_Author_0" as the fixed
                    ' suffix.
                    My.Computer.FileSystem.CopyFile(myBrowse.FileName, AuthorDir + "\" + Split(UserSettings.Database_User, ".")(0) + "_Author_0." + Split(Path.GetFileName(myBrowse.FileName), ".")(Split(Path.GetFileName(myBrowse.FileName), ".").Length - 1), True)
                    AuthorPic.ImageLocation = AuthorDir + "\" + Split(UserSettings.Database_User, ".")(0) + "_Author_0." + Split(Path.GetFileName(myBrowse.FileName), ".")(Split(Path.GetFileName(myBrowse.FileName), ".").Length - 1)
                End If
            ' Clears the location and shows the empty-author placeholder; the copied file stays on
            ' disk.
            Case "RemoveAuthorPic"
                AuthorPic.ImageLocation = ""
                AuthorPic.Image = My.Resources.emptyauthor
            ' BookGrid toggles map each item Name to a fixed column index, 0 to 15. Reordering the
            ' grid's columns changes which column each item controls. The header height is
            ' recomputed after each change because the set of visible headers differs.
            Case "BookID"
                ' The check mark is read before it is flipped, so the mark and the column's
                ' Visible value stay equal after every click.
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(0).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(0).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "BookTitle"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(1).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(1).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "AuthorName"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(2).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(2).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "BookEditor"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(3).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(3).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "BookReleaseYear"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(4).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(4).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "BookAcquisitionYear"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(5).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(5).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "GenreName"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(6).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(6).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "BookReference"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(7).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(7).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "BookPages"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(8).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(8).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "BookLocation"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(9).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(9).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "BookCotation"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(10).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(10).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "FondName"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(11).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(11).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "StateName"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(12).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(12).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "StatusName"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(13).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(13).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "Date"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(14).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(14).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "Stats"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    BookGrid.Columns(15).Visible = False
                    BookGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    BookGrid.Columns(15).Visible = True
                    BookGrid.AutoResizeColumnHeadersHeight()
                End If
            ' AuthorGrid toggles start at column 1; column 0 has no menu entry here. A distinct
            ' name is needed because Select Case takes the first matching Case. A second
            ' "AuthorName" would always reach the BookGrid column 2 branch.
            Case "Author.AuthorName"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    AuthorGrid.Columns(1).Visible = False
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    AuthorGrid.Columns(1).Visible = True
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "AuthorBirthDate"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    AuthorGrid.Columns(2).Visible = False
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    AuthorGrid.Columns(2).Visible = True
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "AuthorBirthPlace"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    AuthorGrid.Columns(3).Visible = False
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    AuthorGrid.Columns(3).Visible = True
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "AuthorDeathDate"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    AuthorGrid.Columns(4).Visible = False
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    AuthorGrid.Columns(4).Visible = True
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "AuthorDeathPlace"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    AuthorGrid.Columns(5).Visible = False
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    AuthorGrid.Columns(5).Visible = True
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                End If
            Case "AuthorNationality"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    AuthorGrid.Columns(6).Visible = False
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    AuthorGrid.Columns(6).Visible = True
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                End If
            ' Column 7 is the last AuthorGrid column this menu controls.
            Case "AuthorWiki"
                If MenuItem.Checked Then
                    MenuItem.Checked = False
                    AuthorGrid.Columns(7).Visible = False
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                Else
                    MenuItem.Checked = True
                    AuthorGrid.Columns(7).Visible = True
                    AuthorGrid.AutoResizeColumnHeadersHeight()
                End If
        End Select


    End Sub


    ''' <summary>
    ''' The whole file is built in memory first and written in a single call. A failure while rows
    ''' are being built therefore writes no text to the file.
    ''' </summary>
    Private Sub ExportToCSV()
        Dim SaveDialog As New SaveFileDialog

        ' Reset returns the dialog to its defaults before the settings below are applied.
        SaveDialog.Reset()
        SaveDialog.AutoUpgradeEnabled = False
        SaveDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        SaveDialog.Filter = "CSVFiles (*.csv)|*.csv"
        SaveDialog.FilterIndex = 1
        ' A name typed without an extension gets ".csv" added.
        SaveDialog.AddExtension = True
        SaveDialog.DefaultExt = "csv"
        ' The user confirms before an existing file is chosen; the writer below then truncates it.
        SaveDialog.OverwritePrompt = True
        SaveDialog.Title = "Veuillez indiquer le nom du fichier CSV"
        SaveDialog.ValidateNames = True

        If SaveDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' With append set to False, an existing file is replaced. The text is written as
                ' UTF-8 without a byte-order mark.
                Using csvFileWriter As New StreamWriter(SaveDialog.FileName, False)
                    Dim CSVData As New Text.StringBuilder()
                    ' Cast takes every column in collection order, including columns hidden
                    ' through the context menu, so hidden columns are exported too.
                    Dim columns As IEnumerable(Of DataGridViewColumn) = BookGrid.Columns.Cast(Of DataGridViewColumn)()
                    CSVData.AppendLine("sep=,") 'This is a special Instruction for EXCEL that ensures the correct Seperator is being used

                    ' Each header is wrapped in double quotes, with its own quotes doubled, so commas
                    ' and quotes inside it do not split the field.
                    CSVData.AppendLine(String.Join(",", columns.Select(Function(column) """" & Replace(column.HeaderText & "", """", """""") & """").ToArray()))


                    ' Rows are written in the grid's current order, one CSV line each. Example: a
                    ' cell holding say "hi", ok is written as "say ""hi"", ok", and the comma
                    ' stays inside the field.
                    For Each row As DataGridViewRow In BookGrid.Rows
                        Dim cells As IEnumerable(Of DataGridViewCell) = row.Cells.Cast(Of DataGridViewCell)()
                        ' A cell with no value concatenates as an empty string, so it exports as
                        ' "". Quotes in a value are doubled.
                        CSVData.AppendLine(String.Join(",", cells.Select(Function(cell) """" & Replace(cell.Value & "", """", """""") & """").ToArray()))

                    Next
                    ' The built text reaches the file only here, after every row has been added.
                    csvFileWriter.Write(CSVData)

                End Using

            Catch ioEx As IOException
                ' Only IOException is caught. Errors of other types, such as
                ' UnauthorizedAccessException for a protected folder, are not handled here.
                ' Cancelling the dialog skips the export with no message.
                MsgBox("Il y a eu un problème lors de l'écriture du fichier." + vbCrLf + ioEx.Message + vbCrLf + "Opération Abandonnée")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Header clicks report -1 for the row or column index and are ignored. The book ID is read by
    ''' the column name "ID", so it works whatever the column's position or visibility.
    ''' </summary>
    Private Sub BookGridClick(sender As Object, e As DataGridViewCellMouseEventArgs)

        If (e.RowIndex >= 0) AndAlso (e.ColumnIndex >= 0) Then
            ShowBook(BookGrid.Rows(e.RowIndex).Cells("ID").Value)
        End If
    End Sub
    ''' <summary>
    ''' Same guard as BookGridClick. The "ID" cell of the clicked AuthorGrid row is passed to
    ''' ShowAuthor as its raw value.
    ''' </summary>
    Private Sub AuthorGridClick(sender As Object, e As DataGridViewCellMouseEventArgs)

        If (e.RowIndex >= 0) AndAlso (e.ColumnIndex >= 0) Then
            ShowAuthor(AuthorGrid.Rows(e.RowIndex).Cells("ID").Value)
        End If
    End Sub

End Class
