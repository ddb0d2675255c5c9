Imports Book_Share

Public Class InventoryTests

    ''' <summary>Three books: Les Misérables (1) and Germinal (2) in Stock, Nana (3) lent to borrower 3.</summary>
    Private Shared Function Stocked(books As Library) As Form1
        Dim form = books.Start()
        form.Biblio.AddAuthor(0, "Emile Zola", 0, 0, 0, "AD", 0, 0, 0, "AD", False, "", "", "", "", "", "")
        For Each book In {({"Les Misérables", "A1"}), ({"Germinal", "B2"}), ({"Nana", "C3"})}
            form.Biblio.AddBook(0, book(0), 1, "", "", "", "Roman", "", "/", book(1), "", "", "", "Neuf", "", 0, "", "", "", "")
        Next
        form.Biblio.AddEmprunteur("jdupont", "Dupont", "Jean", 11, "", Nothing, "CM2")
        form.Biblio.BorrowBook(3, 4, 3, "2026-12-01 10:00:00")
        Return form
    End Function

    ''' <summary>
    ''' Lines 1 to 3 of the inventory, as the Init screen's launch makes them; the program is started
    ''' again, in inventory mode.
    ''' </summary>
    Private Shared Function Launched(books As Library, form As Form1) As Form1
        form.InventoryProgress = New ProgressBar
        form.Biblio.LaunchInventory(New List(Of Integer) From {2, 4}, New List(Of Integer) From {1}, True, "", "", "0", "0", False, False)
        form.UserSettings.Inventory = True
        books.Stop()
        Return books.Start()
    End Function

    Private Shared Function Screen(form As Form1) As Panel
        Return Library.Field(Of Panel)(form, "PaneauInventaire")
    End Function

    <Fact>
    Public Sub InitialiserLaunchesTheInventoryAndPrintsItsLists()
        Using books As New Library
            Dim form = Stocked(books)
            Library.Click(form, "InitialiserInventaireToolStripMenuItem")
            Library.Press(Screen(form), "LANCER L'INVENTAIRE")
            Assert.Equal("L'inventaire ne peut être lancé." & vbCrLf & "Aucun Status ou Fond Sélectionné", books.Messages.Last().Replace(vbLf, vbCrLf).Replace(vbCr & vbCr, vbCr))

            Dim statuses = DirectCast(Screen(form).Controls("InventoryStatusValue"), ListBox)
            statuses.SetSelected(0, True)
            statuses.SetSelected(2, True)
            DirectCast(Screen(form).Controls("InventoryFondValue"), ListBox).SetSelected(0, True)
            books.Answers.Enqueue(DialogResult.Yes)
            books.Dialogs.Enqueue(Sub(dialog) Library.Press(dialog, "OK"))
            books.Dialogs.Enqueue(Sub(preview)
                                      Dim bar = preview.Controls.OfType(Of ToolBar)().Single()
                                      Library.Call(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(bar.Buttons(0)))
                                  End Sub)
            Library.Press(Screen(form), "LANCER L'INVENTAIRE")

            Assert.Equal({New Object() {1L, 2L}, New Object() {2L, 2L}, New Object() {3L, 4L}}, books.Query("SELECT BookID, StatusID FROM Inventory ORDER BY InventoryID"))
            Assert.True(form.UserSettings.Inventory)
            Assert.False(form.NouveauLivreToolStripMenuItem.Enabled)
            Assert.True(form.CorrectionInventaireToolStripMenuItem.Enabled)
            Assert.Equal("INVENTAIRE EN COURS", Screen(form).Controls("ProgressBarPanel").Controls("ProgressBarlbl").Text)
        End Using
    End Sub

    <Fact>
    Public Sub CorrigerRecordsTheCorrectionsOfEachLine()
        Using books As New Library
            Dim form = Launched(books, Stocked(books))
            Library.Click(form, "CorrectionInventaireToolStripMenuItem")
            Dim line = Sub(number As Integer, element As String)
                           Dim id = DirectCast(Screen(form).Controls("Ligne_" & number), TextBox)
                           id.Text = number.ToString
                           Library.Call(id, "OnKeyUp", New KeyEventArgs(Keys.D1))
                           Dim choice = DirectCast(Screen(form).Controls("Element_" & number), ComboBox)
                           Library.Call(form, "ElementTextBoxHide", choice, EventArgs.Empty)
                           choice.SelectedValue = element
                           Library.Call(form, "ElementValueChanged", choice, EventArgs.Empty)
                       End Sub
            ' A year that is no number gets the message, not a crash.
            line(1, "Book.BookReleaseYear")
            Screen(form).Controls("NewValue_1").Text = "18a2"
            Library.Press(Screen(form), "CONFIRMER LES CORRECTIONS")
            Assert.StartsWith("L'année indiquée dans le champ Nouvelle Valeur de la Ligne 1", books.Messages.Last())
            ' An old shelf mark without a dash takes the author's letters.
            books.Query("UPDATE Book SET BookCotation = '840' WHERE BookID = 1")
            line(1, "Book.BookCotation")
            books.Dialogs.Enqueue(Sub(picker)
                                      Dim list = picker.Controls.OfType(Of DataGridView)().Single()
                                      list.CurrentCell = list.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "800").Cells(0)
                                      picker.AcceptButton.PerformClick()
                                  End Sub)
            Library.Call(Screen(form).Controls("CotationButton_1"), "OnClick", EventArgs.Empty)
            Assert.Equal("800-ZOL", Screen(form).Controls("NewValue_1").Text)
            ' A line number that is not in the inventory clears the line, its Dewey button too.
            Dim wrong = DirectCast(Screen(form).Controls("Ligne_1"), TextBox)
            wrong.Text = "99"
            Library.Call(wrong, "OnKeyUp", New KeyEventArgs(Keys.D9))
            Assert.False(Screen(form).Controls.ContainsKey("CotationButton_1"))
            line(1, "Book.BookTitle")
            Screen(form).Controls("NewValue_1").Text = "Les Misérables, tome 1"
            Library.Press(Screen(form), "+")
            line(2, "Status.StatusName")
            DirectCast(Screen(form).Controls("NewValue_2"), ComboBox).Text = "Emprunté"
            Library.Press(Screen(form), "CONFIRMER LES CORRECTIONS")

            Assert.StartsWith("Les Corrections ont été enregistrées.", books.Messages.Last())
            Assert.Equal({New Object() {1L, "Titre du Livre", "Les Misérables, tome 1", "Les Misérables, tome 1"}, New Object() {2L, "Status", "Emprunté", "4"}}, books.Query("SELECT InventoryID, ColumnForUser, NewValueForUser, NewValue FROM Inventory WHERE Change = 1"))
        End Using
    End Sub

    <Fact>
    Public Sub FinaliserAppliesTheTickedCorrectionsAndClosesTheInventory()
        Using books As New Library
            Dim form = Launched(books, Stocked(books))
            form.Biblio.CorrectInventory(1, "Book.BookTitle", "Titre du Livre", "Les Misérables, tome 1", "Les Misérables, tome 1")
            form.Biblio.CorrectInventory(2, "Status.StatusName", "Status", "Emprunté", "4")
            form.Biblio.CorrectInventory(3, "Status.StatusName", "Status", "Annulé", "6")
            Library.Click(form, "FinaliserInventaireToolStripMenuItem")
            Dim grid = Library.Field(Of DataGridView)(form, "InventoryChangeGridView")
            Assert.Equal(3, grid.Rows.Count)
            ' Lines 2 and 3 ticked, and no borrower given for line 2: the message names line 2 alone.
            grid.Rows(1).Cells(0).Value = True
            grid.Rows(2).Cells(0).Value = True
            books.Dialogs.Enqueue(Sub(dialog) Library.Press(dialog, "Annuler"))
            books.Dialogs.Enqueue(Sub(dialog) Library.Press(dialog, "Non"))
            Library.Press(Screen(form), "FINALISER L'INVENTAIRE")
            Assert.Contains("Ligne 2 ", books.Messages.Last())
            Assert.DoesNotContain("Ligne 3", books.Messages.Last())

            For Each row As DataGridViewRow In grid.Rows
                row.Cells(0).Value = True
            Next
            books.Dialogs.Enqueue(Sub(dialog) Library.Press(dialog, "OK"))
            books.Dialogs.Enqueue(Sub(dialog) Library.Press(dialog, "Non"))
            Library.Press(Screen(form), "FINALISER L'INVENTAIRE")

            Assert.Equal("Inventaire Terminé", books.Messages.Last())
            Assert.Equal("Les Misérables, tome 1", books.Query("SELECT BookTitle FROM Book WHERE BookID = 1").Single()(0))
            Assert.Equal(New Object() {4L, 3L}, books.Query("SELECT StatusID, EmprunteurID FROM Moves WHERE BookID = 2 ORDER BY MovesID DESC LIMIT 1").Single())
            Assert.Equal(New Object() {6L, "Perdu"}, books.Query("SELECT StatusID, StateName FROM Moves JOIN Book ON Book.BookID = Moves.BookID JOIN State ON StateID = BookStateID WHERE Moves.BookID = 3 ORDER BY MovesID DESC LIMIT 1").Single())
            Assert.Empty(books.Query("SELECT name FROM sqlite_master WHERE name = 'Inventory'"))
            Assert.False(form.UserSettings.Inventory)
            Assert.True(form.NouveauLivreToolStripMenuItem.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ThePrintAfterThePreviewListsTheSamePages()
        Using books As New Library
            Dim form = books.Start()
            form.Biblio.AddAuthor(0, "Emile Zola", 0, 0, 0, "AD", 0, 0, 0, "AD", False, "", "", "", "", "", "")
            For n = 1 To 25
                form.Biblio.AddBook(0, "Les Rougon-Macquart " & n, 1, "", "", "", "Roman", "", "/", "A" & n, "", "", "", "Neuf", "", 0, "", "", "", "")
            Next
            form.InventoryProgress = New ProgressBar
            form.Biblio.LaunchInventory(New List(Of Integer) From {2}, New List(Of Integer) From {1}, True, "", "", "0", "0", False, False)
            Library.Field(Of List(Of Integer))(form, "InventorySelectedStatus").Add(2)
            Dim controller As New Drawing.Printing.PreviewPrintController
            Dim document As New Drawing.Printing.PrintDocument With {.PrintController = controller}
            AddHandler document.PrintPage, Sub(sender, e) Library.Call(form, "DoPrintInventory", sender, e)
            Dim pages = Function()
                            document.Print()
                            Return controller.GetPreviewPageInfo().Length
                        End Function
            Dim previewed = pages()
            Assert.True(previewed > 1)
            Assert.Equal(previewed, pages())
        End Using
    End Sub

    <Fact>
    Public Sub LaunchInventoryTakesTheChosenStatusesAndTheRangeEitherWay()
        Using books As New Library
            Dim form = Stocked(books)
            form.InventoryProgress = New ProgressBar
            form.Biblio.LaunchInventory(New List(Of Integer) From {2}, New List(Of Integer) From {1}, False, "C9", "B1", "0", "0", False, False)
            Assert.Equal({2L}, books.Query("SELECT BookID FROM Inventory").Select(Function(r) r(0)))
        End Using
    End Sub
End Class
