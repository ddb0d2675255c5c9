Imports Book_Share

Public Class ViewsTests

    ''' <summary>Two authors, three books (one lent then returned, one lent now) and two borrowers.</summary>
    Private Shared Function Filled(books As Library) As Form1
        Dim form = books.Start()
        For Each name In {"Victor Hugo", "Emile Zola"}
            form.Biblio.AddAuthor(0, name, 0, 0, 0, "AD", 0, 0, 0, "AD", False, "", "", "", "", "", "")
        Next
        form.Biblio.AddValue("Fond", "Jeunesse")
        form.Biblio.AddBook(0, "Les Misérables", 1, "", "", "", "Roman", "", "/", "Etagère 1", "", "", "", "Neuf", "", 2, "", "", "", "")
        form.Biblio.AddBook(0, "Germinal", 2, "", "", "", "Roman", "", "/", "", "", "", "", "Neuf", "", 0, "", "", "", "")
        form.Biblio.AddBook(0, "Nana", 2, "", "", "", "Roman", "", "/", "", "", "", "", "Neuf", "", 0, "", "", "", "")
        form.Biblio.AddEmprunteur("jdupont", "Dupont", "Jean", 11, "", Nothing, "CM2")
        form.Biblio.AddEmprunteur("lmartin", "Martin", "Léa", 10, "", Nothing, "CM1")
        form.Biblio.BorrowBook(2, 4, 3, "2026-11-01 10:00:00")
        form.Biblio.BorrowBook(2, 5, 3, "2026-11-20 10:00:00")
        form.Biblio.BorrowBook(3, 4, 3, "2026-12-01 10:00:00")
        Return form
    End Function

    <Fact>
    Public Sub BookTableFiltersHidesColumnsAndOpensABook()
        Using books As New Library
            Dim form = Filled(books)
            Library.Click(form, "TableLivreToolStripMenuItem")
            Dim bookGrid = Library.Field(Of DataGridView)(form, "BookGrid")
            Assert.Equal(3, bookGrid.Rows.Count)
            Assert.Equal(16, bookGrid.Columns.Count)
            Dim loans = Function() bookGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("Emprunt 12 mois").Value).ToList()
            Assert.Equal(New Object() {DBNull.Value, 1L, 1L}, loans())

            Dim panel = Library.Field(Of Panel)(form, "PaneauTableau")
            Dim statusFilter = DirectCast(panel.Controls("StatusFilter"), ComboBox)
            Assert.False(statusFilter.Enabled)
            DirectCast(panel.Controls("StatusFilterCheck"), CheckBox).Checked = True
            statusFilter.SelectedValue = 4L
            Assert.Equal({"Nana"}, bookGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("Titre").Value))
            Assert.Equal(New Object() {1L}, loans())
            DirectCast(panel.Controls("StatusFilterCheck"), CheckBox).Checked = False
            DirectCast(panel.Controls("FondFilterCheck"), CheckBox).Checked = True
            DirectCast(panel.Controls("FondFilter"), ComboBox).SelectedValue = 2L
            Assert.Equal({"Les Misérables"}, bookGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("Titre").Value))

            Dim menu = Library.Field(Of ContextMenuStrip)(form, "MyContextMenu")
            ' A right click tells the menu which grid it opens on; Mono keeps that in source_control.
            GetType(ContextMenuStrip).GetField("source_control", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(menu, bookGrid)
            menu.Show(bookGrid, New Drawing.Point(5, 5))
            Library.Call(menu, "OnItemClicked", New ToolStripItemClickedEventArgs(menu.Items("BookEditor")))
            menu.Close()
            Assert.False(bookGrid.Columns(3).Visible)

            Library.Call(form, "BookGridClick", bookGrid, New DataGridViewCellMouseEventArgs(1, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Assert.Equal("Les Misérables", Library.Field(Of TextBox)(form, "BookTitreValue").Text)
        End Using
    End Sub

    <Fact>
    Public Sub AuthorTableListsTheAuthorsAndOpensOne()
        Using books As New Library
            Dim form = Filled(books)
            Library.Click(form, "TableAuteursToolStripMenuItem")
            Dim authorGrid = Library.Field(Of DataGridView)(form, "AuthorGrid")
            Assert.Equal({"Emile Zola", "Victor Hugo"}, authorGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(1).Value))
            Assert.Equal("ID", authorGrid.Columns(0).Name)
            Assert.Equal(8, authorGrid.Columns.Count)
            authorGrid.Rows(0).Cells(0).Selected = True
            Library.Call(form, "AuthorGridClick", authorGrid, New DataGridViewCellMouseEventArgs(1, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Assert.Equal("Emile Zola", Library.Field(Of TextBox)(form, "AuthorNameValue").Text)
        End Using
    End Sub

    <Fact>
    Public Sub BorrowerTableOpensTheLoansAndTheHistoryOfARow()
        Using books As New Library
            Dim form = Filled(books)
            Library.Click(form, "TableEmprunteursToolStripMenuItem")
            Dim master = DirectCast(form.EmprunteurGrid, DataGridView)
            Assert.Equal({"Dupont Jean", "Martin Léa"}, master.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(1).Value))
            Library.Call(master, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(1, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))

            Assert.True(form.EmprunteurGrid.childView.Visible)
            Dim lent = form.EmprunteurGrid.childView.childGrid(0)
            Dim history = form.EmprunteurGrid.childView.childGrid(1)
            Assert.Equal({"Nana"}, lent.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("Titre").Value))
            Assert.Equal({"Emprunté", "Retourné", "Emprunté"}, history.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("Status").Value))
            Assert.Equal(4, lent.Columns.Count)
            Assert.Equal(5, history.Columns.Count)
        End Using
    End Sub

    <Fact>
    Public Sub UntickedBorrowerLeavesTheLendingList()
        Using books As New Library
            Dim form = Filled(books)
            Library.Click(form, "GestionEmprunteursToolStripMenuItem")
            Dim gestion = Library.Field(Of DataGridView)(form, "GestionEmprunteurGrid")
            Assert.Equal(7, gestion.Columns.Count)
            Assert.Equal(True, gestion.Rows(1).Cells(0).Value)
            gestion.CurrentCell = gestion.Rows(1).Cells(0)
            gestion.Rows(1).Cells(0).Value = False

            Assert.Equal(0L, books.Query("SELECT Active FROM Emprunteur WHERE EmprunteurID = 4").Single()(0))
            Library.Call(form, "LendBook", 1)
            Assert.Equal({"Dupont Jean"}, DirectCast(Library.Field(Of ComboBox)(form, "BorrowerValue").DataSource, DataTable).Rows.Cast(Of DataRow)().Select(Function(r) r("EmprunteurData")))
        End Using
    End Sub

    <Fact>
    Public Sub DeweyTableKeepsTheSeedAndTakesNewValues()
        Using books As New Library
            Dim form = books.Start()
            Library.Click(form, "TableDeweyToolStripMenuItem")
            Dim panel = Library.Field(Of Panel)(form, "PaneauTableau")
            Dim dewey = DirectCast(panel.Controls("DeweyGrid"), DataGridView)
            ' The edit is left with Enter or Tab, as the user does.
            Dim edit = Sub(row As Integer, column As Integer, text As String, key As Keys)
                           dewey.CurrentCell = dewey.Rows(row).Cells(column)
                           dewey.BeginEdit(True)
                           dewey.EditingControl.Text = text
                           Library.Call(dewey, "ProcessDialogKey", key)
                           Application.DoEvents()
                       End Sub
            Dim value = Function(sql As String) books.Query(sql).Select(Function(r) r(0)).ToList()

            edit(1, 1, "011", Keys.Enter)
            Assert.StartsWith("Les Valeurs par défaut de la colonne Value ne peuvent être modifiées.", books.Messages.Last())
            Assert.Equal({"010"}, value("SELECT Value FROM Dewey WHERE DeweyID = 2"))
            edit(1, 2, "Bibliographies et catalogues", Keys.Enter)
            Assert.Equal({"Bibliographies et catalogues"}, value("SELECT Definition FROM Dewey WHERE DeweyID = 2"))

            Library.Press(panel, "AJOUTER UNE COTATION")
            edit(dewey.Rows.Count - 1, 1, "12", Keys.Tab)
            Assert.StartsWith("Format de la valeur pour la colonne Value erroné.", books.Messages.Last())
            Library.Press(panel, "AJOUTER UNE COTATION")
            edit(dewey.Rows.Count - 1, 1, "123.456", Keys.Tab)
            Assert.Equal({"123.456"}, value("SELECT Value FROM Dewey WHERE DeweyID > 107"))

            Dim delete = Sub(row As Integer)
                             dewey.CurrentCell = dewey.Rows(row).Cells(1)
                             Library.Call(dewey, "OnKeyDown", New KeyEventArgs(Keys.Delete))
                         End Sub
            delete(1)
            Assert.StartsWith("Les Valeurs par défaut de la table [Dewey] ne peuvent être supprimées.", books.Messages.Last())
            delete(dewey.Rows.Count - 1)
            Assert.Equal(107L, books.Query("SELECT COUNT(*) FROM Dewey").Single()(0))
            Assert.Equal({"010"}, value("SELECT Value FROM Dewey WHERE DeweyID = 2"))
        End Using
    End Sub
End Class
