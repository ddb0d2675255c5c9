Partial Public Class Form1
    Inherits Form

#Region "Vues en Tableau"
    ''' <summary>
    ''' Shows PaneauTableau alone and empty; Tag names the view that PaneauTableauLayout lays out.
    ''' </summary>
    Private Sub ShowTableau(View As String)
        ShowScreen(PaneauTableau)
        ' No view is laid out while the old one is half removed.
        PaneauTableau.Tag = Nothing
        PaneauTableau.Controls.Clear()
        PaneauTableau.Tag = View
    End Sub

    ''' <summary>
    ''' Every book with the filter row above it: the fond and status filters are used once their
    ''' box is ticked.
    ''' </summary>
    Private Sub TableLivreToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TableLivreToolStripMenuItem.Click
        ShowTableau("Livre")
        BookGrid = New DataGridView With {.Name = "BookGrid", .Dock = DockStyle.Bottom, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False, .ContextMenuStrip = MyContextMenu}
        applyMyTheme(BookGrid)
        AddHandler BookGrid.CellMouseClick, AddressOf BookGridClick
        AddHandler BookGrid.Resize, AddressOf BookGridResize

        Dim FilterLbl As New Label With {.Name = "FilterLbl", .Text = "Filtrer par :", .TextAlign = ContentAlignment.MiddleRight, .ForeColor = Color.White, .BackColor = Color.Transparent}
        Dim FondFilterCheck As New CheckBox With {.Name = "FondFilterCheck", .Text = "Fond", .ForeColor = Color.White, .BackColor = Color.Transparent}
        Dim StatusFilterCheck As New CheckBox With {.Name = "StatusFilterCheck", .Text = "Status", .ForeColor = Color.White, .BackColor = Color.Transparent}
        Dim FondFilter As New ComboBox With {.Name = "FondFilter", .DropDownStyle = ComboBoxStyle.DropDownList, .ValueMember = "FondID", .DisplayMember = "FondName", .Enabled = False}
        Dim StatusFilter As New ComboBox With {.Name = "StatusFilter", .DropDownStyle = ComboBoxStyle.DropDownList, .ValueMember = "StatusID", .DisplayMember = "StatusName", .Enabled = False}
        Dim ExportGrid As New Button With {.Name = "ExportGrid", .Text = "EXPORTER EN CSV", .UseVisualStyleBackColor = True, .FlatStyle = FlatStyle.System}
        FondFilter.DataSource = Biblio.BookFillDataset("SELECT FondID, FondName FROM Fond;").Tables(0)
        StatusFilter.DataSource = Biblio.BookFillDataset("SELECT StatusID, StatusName FROM Status;").Tables(0)
        AddHandler FondFilterCheck.CheckedChanged, AddressOf ChangeStateFilter
        AddHandler StatusFilterCheck.CheckedChanged, AddressOf ChangeStateFilter
        AddHandler FondFilter.SelectedValueChanged, AddressOf ChangeValueFilter
        AddHandler StatusFilter.SelectedValueChanged, AddressOf ChangeValueFilter
        AddHandler ExportGrid.Click, Sub() ExportToCSV()
        PaneauTableau.Controls.AddRange(New Control() {BookGrid, FilterLbl, FondFilterCheck, FondFilter, StatusFilterCheck, StatusFilter, ExportGrid})

        ' ChangeStateFilter loads the unfiltered books when a box is clear; it only acts on a grid
        ' that already has a source.
        BookGrid.DataSource = New DataTable
        ChangeStateFilter(FondFilterCheck, e)
        BookGridResize(BookGrid, e)
    End Sub

    Private Sub TableAuteursToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TableAuteursToolStripMenuItem.Click
        ShowTableau("Auteur")
        AuthorGrid = New DataGridView With {.Name = "AuthorGrid", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False, .ContextMenuStrip = MyContextMenu}
        applyMyTheme(AuthorGrid)
        AddHandler AuthorGrid.CellMouseClick, AddressOf AuthorGridClick
        AddHandler AuthorGrid.Resize, AddressOf AuthorGridResize
        PaneauTableau.Controls.Add(AuthorGrid)
        AuthorGrid.DataSource = Biblio.BookFillDataset("SELECT AuthorID AS ID, AuthorName AS Nom, AuthorBirthDate AS 'Date de Naissance', AuthorBirthPlace AS 'Lieu de Naissance', AuthorDeathDate AS 'Date de Décès', AuthorDeathPlace AS 'Lieu de Décès', AuthorNationality AS Nationalité, AuthorWikiLink AS Wikipedia FROM Author WHERE AuthorID > 0 ORDER BY AuthorName;").Tables(0)
        AuthorGridResize(AuthorGrid, e)
    End Sub

    ''' <summary>
    ''' The active borrowers; a borrower's row opens the books on loan now and the history.
    ''' </summary>
    Private Sub TableEmprunteursToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TableEmprunteursToolStripMenuItem.Click
        ShowTableau("Emprunteur")
        Dim Data As New DataSet
        For Each View As String() In {
            ({"Emprunteur", "SELECT Emprunteur.EmprunteurID AS ID, COALESCE(NULLIF(Emprunteur.Name || ' ' || Emprunteur.FirstName, ' '), Emprunteur.Pseudo) AS Emprunteur, Emprunteur.Pseudo AS Pseudo, Role.RoleName AS Role, Emprunteur.Age AS Age, Emprunteur.Classe AS Classe FROM Emprunteur LEFT JOIN Role ON Emprunteur.RoleID = Role.RoleID WHERE Emprunteur.EmprunteurID > 2 AND Emprunteur.Active = 1 ORDER BY Emprunteur;"}),
            ({"Emprunts", "SELECT Moves.EmprunteurID AS ID, Book.BookTitle AS Titre, Author.AuthorName AS Auteur, Moves.MoveDate AS Date FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID WHERE Moves.StatusID = 4;"}),
            ({"Historique", "SELECT Moves.EmprunteurID AS ID, Book.BookTitle AS Titre, Author.AuthorName AS Auteur, Status.StatusName AS Status, Moves.MoveDate AS Date FROM Moves INNER JOIN Book ON Moves.BookID = Book.BookID LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID LEFT JOIN Status ON Moves.StatusID = Status.StatusID WHERE Moves.EmprunteurID > 2 ORDER BY Moves.MovesID DESC;"})}
            Dim Table As DataTable = Biblio.BookFillDataset(View(1)).Tables(0).Copy
            Table.TableName = View(0)
            Data.Tables.Add(Table)
        Next
        EmprunteurGrid = New MasterControl(Data) With {.Name = "EmprunteurGrid", .Dock = DockStyle.Fill}
        EmprunteurGrid.childView.Add("Emprunts", "Livres Empruntés")
        EmprunteurGrid.childView.Add("Historique", "Historique des Emprunts")
        PaneauTableau.Controls.Add(EmprunteurGrid)
        EmprunteurGrid.setParentSource("Emprunteur", "ID")
        AddHandler EmprunteurGrid.Resize, AddressOf EmprunteurGridResize
        EmprunteurGridResize(EmprunteurGrid, e)
    End Sub

    ''' <summary>
    ''' The Dewey table, editable: CheckChanges, CheckDelete and CheckErrors keep the seeded values
    ''' and accept new ### or ###.### values. New values come in through the AJOUTER button: Mono's
    ''' grid fails when a row typed into its own new row is added to the table.
    ''' </summary>
    Private Sub TableDeweyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TableDeweyToolStripMenuItem.Click
        ShowTableau("Dewey")
        If Not Biblio.CreateTableau("Dewey") Then Exit Sub
        Dim DeweyGrid As New DataGridView With {.Name = "DeweyGrid", .Dock = DockStyle.Fill, .RowHeadersVisible = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}
        Dim AddDewey As New Button With {.Name = "AddDewey", .Text = "AJOUTER UNE COTATION", .Dock = DockStyle.Top, .UseVisualStyleBackColor = True, .FlatStyle = FlatStyle.System}
        applyGridTheme(DeweyGrid)
        ' CheckChanges saves or rolls back the bound table, so it runs once Mono's grid has moved on.
        AddHandler DeweyGrid.CellEndEdit, Sub(Grid As Object, Cell As DataGridViewCellEventArgs) DeweyGrid.BeginInvoke(New MethodInvoker(Sub() CheckChanges(Grid, Cell)))
        AddHandler DeweyGrid.KeyDown, AddressOf DeweyGridKeyDown
        AddHandler DeweyGrid.DataError, AddressOf CheckErrors
        AddHandler DeweyGrid.Resize, AddressOf DeweyGridResize
        AddHandler AddDewey.Click, Sub()
                                       Biblio.TableauDataSet.Tables(0).Rows.Add()
                                       DeweyGrid.CurrentCell = DeweyGrid.Rows(DeweyGrid.Rows.Count - 1).Cells(1)
                                       DeweyGrid.BeginEdit(True)
                                   End Sub
        PaneauTableau.Controls.AddRange(New Control() {DeweyGrid, AddDewey})
        DeweyGrid.DataSource = Biblio.TableauDataSet.Tables(0)
        DeweyGrid.Columns(0).ReadOnly = True
        DeweyGridResize(DeweyGrid, e)
    End Sub

    ''' <summary>
    ''' The Delete key deletes the current Dewey row through CheckDelete and UpdateDelete: Mono's grid
    ''' deletes its rows without asking UserDeletingRow first.
    ''' </summary>
    Private Sub DeweyGridKeyDown(sender As Object, e As KeyEventArgs)
        Dim DeweyGrid As DataGridView = sender
        If e.KeyCode <> Keys.Delete Or DeweyGrid.CurrentRow Is Nothing Or DeweyGrid.IsCurrentCellInEditMode Then Exit Sub
        Dim Deleting As New DataGridViewRowCancelEventArgs(DeweyGrid.CurrentRow)
        CheckDelete(DeweyGrid, Deleting)
        If Not Deleting.Cancel Then
            DirectCast(Deleting.Row.DataBoundItem, DataRowView).Delete()
            UpdateDelete(DeweyGrid, New DataGridViewRowEventArgs(Deleting.Row))
        End If
    End Sub

    ''' <summary>
    ''' Every borrower with a tick for Active; a change of the tick is saved at once.
    ''' </summary>
    Private Sub GestionEmprunteursToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GestionEmprunteursToolStripMenuItem.Click
        ShowTableau("Gestion")
        Dim Source As DataTable = Biblio.BookFillDataset("SELECT Emprunteur.Active AS Actif, Emprunteur.EmprunteurID AS ID, COALESCE(NULLIF(Emprunteur.Name || ' ' || Emprunteur.FirstName, ' '), Emprunteur.Pseudo) AS Emprunteur, Emprunteur.Pseudo AS Pseudo, Role.RoleName AS Role, Emprunteur.Age AS Age, Emprunteur.Classe AS Classe FROM Emprunteur LEFT JOIN Role ON Emprunteur.RoleID = Role.RoleID WHERE Emprunteur.EmprunteurID > 2 ORDER BY Emprunteur;").Tables(0)
        ' The tick column needs Boolean values, the database holds 1 or 0.
        Dim Borrowers As DataTable = Source.Clone
        Borrowers.Columns("Actif").DataType = GetType(Boolean)
        For Each Row As DataRow In Source.Rows
            Borrowers.ImportRow(Row)
        Next
        GestionEmprunteurGrid = New DataGridView With {.Name = "GestionEmprunteurGrid", .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
        applyMyTheme(GestionEmprunteurGrid)
        PaneauTableau.Controls.Add(GestionEmprunteurGrid)
        GestionEmprunteurGrid.DataSource = Borrowers
        For Each Column As DataGridViewColumn In GestionEmprunteurGrid.Columns
            Column.ReadOnly = Column.Index > 0
        Next
        AddHandler GestionEmprunteurGrid.CellContentClick, Sub() GestionEmprunteurGrid.EndEdit()
        AddHandler GestionEmprunteurGrid.CellValueChanged, AddressOf GestionEmprunteurChanged
        AddHandler GestionEmprunteurGrid.Resize, AddressOf GestionEmprunteurGridResize
        GestionEmprunteurGridResize(GestionEmprunteurGrid, e)
    End Sub

    Private Sub GestionEmprunteurChanged(sender As Object, e As DataGridViewCellEventArgs)
        If e.RowIndex >= 0 And e.ColumnIndex = 0 Then
            Dim Row As DataGridViewRow = GestionEmprunteurGrid.Rows(e.RowIndex)
            Biblio.ChangeEmprunteur(Row.Cells("ID").Value, If(Row.Cells(0).Value, 1, 0))
        End If
    End Sub
#End Region

End Class
