' Reloads the book grid when the fond or status filter is ticked, unticked or changed, builds the
' shared right-click menu for the BookCover, AuthorPic, BookGrid and AuthorGrid controls, and
' guards edits and deletions in the Dewey grid. Both filter handlers run the same sixteen-column
' query with an optional WHERE clause. Each one replaces the shared BookData with the result and
' rebinds BookGrid to the first table's default view. The context menu reads column visibility
' from BookGrid and AuthorGrid by position, so it depends on the column order those queries
' produce. The Dewey handlers compare values with the Dewey_app and Dewey2_app settings lists,
' then either roll back Biblio.TableauDataSet or save it through Biblio.TableauDataAdapter.
Imports System.Data.SQLite

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Handles a check box toggle. The sender's Name picks the filter and its paired combo box,
    ''' which is looked up by name in PaneauTableau's Controls. Ticking enables the combo and
    ''' filters by its current value. Unticking reloads every book and disables the combo, so the
    ''' user can only change a combo while its box is ticked. A sender with any other name does
    ''' nothing.
    ''' </summary>
    Private Sub ChangeStateFilter(sender As Object, e As EventArgs)

        ' Until the grid has been bound once, a toggle does nothing at all: the database is not
        ' queried and the combo is neither enabled nor disabled.
        If Not IsNothing(BookGrid.DataSource) Then
            ' The implicit cast from Object requires the sender to be a CheckBox; any other sender
            ' type throws an InvalidCastException here.
            Dim chk As CheckBox = sender
            Select Case chk.Name
                Case "FondFilterCheck"
                    ' Controls(name) looks only at the panel's direct children and returns Nothing
                    ' when no child has that name, so the combo must sit directly inside
                    ' PaneauTableau.
                    Dim combo As ComboBox = PaneauTableau.Controls("FondFilter")
                    If chk.Checked = True Then
                        combo.Enabled = True
                        ' SelectedValue is Nothing while the combo has no selection or no bound
                        ' list, and an empty string gives no usable key. In either case the combo
                        ' is enabled but the grid keeps its current rows until ChangeValueFilter
                        ' sees a real value.
                        If Not IsNothing(combo.SelectedValue) Then
                            If Not String.IsNullOrEmpty(combo.SelectedValue) Then
                                ' Each book appears once, joined to its latest move, which is the
                                ' Moves row with the highest MovesID. Because that join is INNER,
                                ' a book with no Moves row never appears. Stats counts each book's
                                ' moves with StatusID 4 dated within the last year, in local time.
                                ' The LEFT JOIN leaves that count NULL rather than 0 for books
                                ' without such moves. These sixteen aliases, in this order, are
                                ' the columns that MyContextMenu_Opening reads as indices 0 to 15.
                                BookData = Biblio.BookFillDataset("SELECT Book.BookID AS ID" _
                                                                & ", Book.BookTitle AS Titre" _
                                                                & ", Author.AuthorName AS Auteur" _
                                                                & ", Book.BookEditor AS Editeur" _
                                                                & ", Book.BookReleaseYear AS Parution" _
                                                                & ", Book.BookAcquisitionYear AS Acquisition" _
                                                                & ", Genre.GenreName AS Genre" _
                                                                & ", Book.BookReference AS Reference" _
                                                                & ", Book.BookPages AS Pages" _
                                                                & ", Book.BookLocation AS Emplacement" _
                                                                & ", Book.BookCotation AS 'Cotation DEWEY'" _
                                                                & ", Fond.FondName AS Fond" _
                                                                & ", State.StateName AS 'Etat Livre', Status.StatusName AS Status" _
                                                                & ", Moves.MoveDate AS 'Date Dernier Mouvement'" _
                                                                & ", Stats.Emprunt AS 'Emprunt 12 mois'" _
                                                                & " FROM Book" _
                                                                & " INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1)" _
                                                                & " LEFT JOIN Status ON Moves.StatusID = Status.StatusID" _
                                                                & " LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID" _
                                                                & " LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID" _
                                                                & " LEFT JOIN Fond ON Book.BookFondID = Fond.FondID" _
                                                                & " LEFT JOIN State ON Book.BookStateID = State.StateID" _
                                                                & " LEFT JOIN (SELECT Moves.BookID AS BookID, Count(*) AS Emprunt FROM Moves WHERE Moves.StatusID = 4" _
                                                                & " AND datetime(Moves.MoveDate) BETWEEN datetime('now', '-1 year', 'localtime') AND datetime('now', 'localtime') GROUP BY Moves.BookID) Stats ON Book.BookID = Stats.BookID" _
                                                                & " WHERE Book.BookFondID = '" & Replace(CStr(combo.SelectedValue), "'", "''") & "';")
                                ' BookData is replaced rather than refilled, and the grid is
                                ' rebound to the new table's DefaultView, so any sort on the
                                ' previous view does not carry over.
                                BookGrid.DataSource = BookData.Tables(0).DefaultView
                                ' Clears the selection left by rebinding, so no book starts
                                ' highlighted after the reload.
                                BookGrid.ClearSelection()
                            End If
                        End If
                    Else
                        ' Unticking drops the WHERE clause and returns every book that has at
                        ' least one move. The status filter is not reapplied even if its box is
                        ' still ticked, because each branch builds its query from one combo only.
                        BookData = Biblio.BookFillDataset("SELECT Book.BookID AS ID" _
                                                                & ", Book.BookTitle AS Titre" _
                                                                & ", Author.AuthorName AS Auteur" _
                                                                & ", Book.BookEditor AS Editeur" _
                                                                & ", Book.BookReleaseYear AS Parution" _
                                                                & ", Book.BookAcquisitionYear AS Acquisition" _
                                                                & ", Genre.GenreName AS Genre" _
                                                                & ", Book.BookReference AS Reference" _
                                                                & ", Book.BookPages AS Pages" _
                                                                & ", Book.BookLocation AS Emplacement" _
                                                                & ", Book.BookCotation AS 'Cotation DEWEY'" _
                                                                & ", Fond.FondName AS Fond" _
                                                                & ", State.StateName AS 'Etat Livre', Status.StatusName AS Status" _
                                                                & ", Moves.MoveDate AS 'Date Dernier Mouvement'" _
                                                                & ", Stats.Emprunt AS 'Emprunt 12 mois'" _
                                                                & " FROM Book" _
                                                                & " INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1)" _
                                                                & " LEFT JOIN Status ON Moves.StatusID = Status.StatusID" _
                                                                & " LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID" _
                                                                & " LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID" _
                                                                & " LEFT JOIN Fond ON Book.BookFondID = Fond.FondID" _
                                                                & " LEFT JOIN State ON Book.BookStateID = State.StateID" _
                                                                & " LEFT JOIN (SELECT Moves.BookID AS BookID, Count(*) AS Emprunt FROM Moves WHERE Moves.StatusID = 4" _
                                                                & " AND datetime(Moves.MoveDate) BETWEEN datetime('now', '-1 year', 'localtime') AND datetime('now', 'localtime') GROUP BY Moves.BookID) Stats ON Book.BookID = Stats.BookID;")
                        BookGrid.DataSource = BookData.Tables(0).DefaultView
                        BookGrid.ClearSelection()
                        ' The combo is disabled only after the reload, and its selected value is
                        ' kept. Ticking the box again therefore passes the checks above at once
                        ' and reapplies the same filter.
                        combo.Enabled = False
                    End If
                ' Mirrors the fond branch using the StatusFilter combo. The only difference in the
                ' query is the WHERE clause, which tests the latest move instead of a column of
                ' Book.
                Case "StatusFilterCheck"
                    Dim combo As ComboBox = PaneauTableau.Controls("StatusFilter")
                    If chk.Checked = True Then
                        combo.Enabled = True
                        ' Same guards as the fond branch: with no key selected, the combo is
                        ' enabled and the grid is left unchanged.
                        If Not IsNothing(combo.SelectedValue) Then
                            If Not String.IsNullOrEmpty(combo.SelectedValue) Then
                                ' Moves here is the latest move joined above, so this matches
                                ' books by their current status only, never by an earlier move.
                                ' Single quotes in the value are doubled before it goes inside the
                                ' quoted literal, so a value a'b is sent as 'a''b'.
                                BookData = Biblio.BookFillDataset("SELECT Book.BookID AS ID" _
                                                                & ", Book.BookTitle AS Titre" _
                                                                & ", Author.AuthorName AS Auteur" _
                                                                & ", Book.BookEditor AS Editeur" _
                                                                & ", Book.BookReleaseYear AS Parution" _
                                                                & ", Book.BookAcquisitionYear AS Acquisition" _
                                                                & ", Genre.GenreName AS Genre" _
                                                                & ", Book.BookReference AS Reference" _
                                                                & ", Book.BookPages AS Pages" _
                                                                & ", Book.BookLocation AS Emplacement" _
                                                                & ", Book.BookCotation AS 'Cotation DEWEY'" _
                                                                & ", Fond.FondName AS Fond" _
                                                                & ", State.StateName AS 'Etat Livre', Status.StatusName AS Status" _
                                                                & ", Moves.MoveDate AS 'Date Dernier Mouvement'" _
                                                                & ", Stats.Emprunt AS 'Emprunt 12 mois'" _
                                                                & " FROM Book" _
                                                                & " INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1)" _
                                                                & " LEFT JOIN Status ON Moves.StatusID = Status.StatusID" _
                                                                & " LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID" _
                                                                & " LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID" _
                                                                & " LEFT JOIN Fond ON Book.BookFondID = Fond.FondID" _
                                                                & " LEFT JOIN State ON Book.BookStateID = State.StateID" _
                                                                & " LEFT JOIN (SELECT Moves.BookID AS BookID, Count(*) AS Emprunt FROM Moves WHERE Moves.StatusID = 4" _
                                                                & " AND datetime(Moves.MoveDate) BETWEEN datetime('now', '-1 year', 'localtime') AND datetime('now', 'localtime') GROUP BY Moves.BookID) Stats ON Book.BookID = Stats.BookID" _
                                                                & " WHERE Moves.StatusID = '" & Replace(CStr(combo.SelectedValue), "'", "''") & "';")
                                BookGrid.DataSource = BookData.Tables(0).DefaultView
                                BookGrid.ClearSelection()
                            End If
                        End If
                    Else
                        ' This is the same unfiltered query as in the fond branch, so unticking
                        ' either box leaves the grid showing every book whatever the other box
                        ' says.
                        BookData = Biblio.BookFillDataset("SELECT Book.BookID AS ID" _
                                                                & ", Book.BookTitle AS Titre" _
                                                                & ", Author.AuthorName AS Auteur" _
                                                                & ", Book.BookEditor AS Editeur" _
                                                                & ", Book.BookReleaseYear AS Parution" _
                                                                & ", Book.BookAcquisitionYear AS Acquisition" _
                                                                & ", Genre.GenreName AS Genre" _
                                                                & ", Book.BookReference AS Reference" _
                                                                & ", Book.BookPages AS Pages" _
                                                                & ", Book.BookLocation AS Emplacement" _
                                                                & ", Book.BookCotation AS 'Cotation DEWEY'" _
                                                                & ", Fond.FondName AS Fond" _
                                                                & ", State.StateName AS 'Etat Livre', Status.StatusName AS Status" _
                                                                & ", Moves.MoveDate AS 'Date Dernier Mouvement'" _
                                                                & ", Stats.Emprunt AS 'Emprunt 12 mois'" _
                                                                & " FROM Book" _
                                                                & " INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1)" _
                                                                & " LEFT JOIN Status ON Moves.StatusID = Status.StatusID" _
                                                                & " LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID" _
                                                                & " LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID" _
                                                                & " LEFT JOIN Fond ON Book.BookFondID = Fond.FondID" _
                                                                & " LEFT JOIN State ON Book.BookStateID = State.StateID" _
                                                                & " LEFT JOIN (SELECT Moves.BookID AS BookID, Count(*) AS Emprunt FROM Moves WHERE Moves.StatusID = 4" _
                                                                & " AND datetime(Moves.MoveDate) BETWEEN datetime('now', '-1 year', 'localtime') AND datetime('now', 'localtime') GROUP BY Moves.BookID) Stats ON Book.BookID = Stats.BookID;")
                        BookGrid.DataSource = BookData.Tables(0).DefaultView
                        BookGrid.ClearSelection()
                        ' As with the fond combo, the selected status survives disabling, so
                        ' ticking the box again restores the filter immediately.
                        combo.Enabled = False
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Handles a change in either filter combo, using the combo's Name to choose the WHERE clause.
    ''' Rows are reloaded with only that one filter, so an active filter on the other combo is
    ''' dropped from the grid. The check boxes are not read here. Only the combo's Enabled state
    ''' keeps the user from changing an unticked filter, and a value change raised while a combo is
    ''' disabled would still reload the grid.
    ''' </summary>
    Private Sub ChangeValueFilter(sender As Object, e As EventArgs)
        ' As in ChangeStateFilter, changes raised before the first load are ignored, such as those
        ' raised while the combo's own list is being bound.
        If Not IsNothing(BookGrid.DataSource) Then
            Dim combo As ComboBox = sender
            ' A Nothing or empty key leaves the grid as it is rather than loading an unfiltered
            ' list.
            If Not IsNothing(combo.SelectedValue) Then
                If Not String.IsNullOrEmpty(combo.SelectedValue) Then
                    Select Case combo.Name
                        Case "FondFilter"
                            ' This is the same query and filter as the FondFilterCheck branch of
                            ' ChangeStateFilter. Both copies must produce the same columns in the
                            ' same order, so the context menu's indices hold whichever handler
                            ' loaded the data.
                            BookData = Biblio.BookFillDataset("SELECT Book.BookID AS ID" _
                                                                & ",Book.BookTitle AS Titre" _
                                                                & ", Author.AuthorName AS Auteur" _
                                                                & ", Book.BookEditor AS Editeur" _
                                                                & ", Book.BookReleaseYear AS Parution" _
                                                                & ", Book.BookAcquisitionYear AS Acquisition" _
                                                                & ", Genre.GenreName AS Genre" _
                                                                & ", Book.BookReference AS Reference" _
                                                                & ", Book.BookPages AS Pages" _
                                                                & ", Book.BookLocation AS Emplacement" _
                                                                & ", Book.BookCotation AS 'Cotation DEWEY'" _
                                                                & ", Fond.FondName AS Fond" _
                                                                & ", State.StateName AS 'Etat Livre', Status.StatusName AS Status" _
                                                                & ", Moves.MoveDate AS 'Date Dernier Mouvement'" _
                                                                & ", Stats.Emprunt AS 'Emprunt 12 mois'" _
                                                                & " FROM Book" _
                                                                & " INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1)" _
                                                                & " LEFT JOIN Status ON Moves.StatusID = Status.StatusID" _
                                                                & " LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID" _
                                                                & " LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID" _
                                                                & " LEFT JOIN Fond ON Book.BookFondID = Fond.FondID" _
                                                                & " LEFT JOIN State ON Book.BookStateID = State.StateID" _
                                                                & " LEFT JOIN (SELECT Moves.BookID AS BookID, Count(*) AS Emprunt FROM Moves WHERE Moves.StatusID = 4" _
                                                                & " AND datetime(Moves.MoveDate) BETWEEN datetime('now', '-1 year', 'localtime') AND datetime('now', 'localtime') GROUP BY Moves.BookID) Stats ON Book.BookID = Stats.BookID" _
                                                                & " WHERE Book.BookFondID = '" & Replace(CStr(combo.SelectedValue), "'", "''") & "';")
                            BookGrid.DataSource = BookData.Tables(0).DefaultView
                            BookGrid.ClearSelection()
                        Case "StatusFilter"
                            ' Same as the StatusFilterCheck branch: it filters on the StatusID of
                            ' each book's latest move, with single quotes in the key doubled.
                            BookData = Biblio.BookFillDataset("SELECT Book.BookID AS ID" _
                                                                & ",Book.BookTitle AS Titre" _
                                                                & ", Author.AuthorName AS Auteur" _
                                                                & ", Book.BookEditor AS Editeur" _
                                                                & ", Book.BookReleaseYear AS Parution" _
                                                                & ", Book.BookAcquisitionYear AS Acquisition" _
                                                                & ", Genre.GenreName AS Genre" _
                                                                & ", Book.BookReference AS Reference" _
                                                                & ", Book.BookPages AS Pages" _
                                                                & ", Book.BookLocation AS Emplacement" _
                                                                & ", Book.BookCotation AS 'Cotation DEWEY'" _
                                                                & ", Fond.FondName AS Fond" _
                                                                & ", State.StateName AS 'Etat Livre', Status.StatusName AS Status" _
                                                                & ", Moves.MoveDate AS 'Date Dernier Mouvement'" _
                                                                & ", Stats.Emprunt AS 'Emprunt 12 mois'" _
                                                                & " FROM Book" _
                                                                & " INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1)" _
                                                                & " LEFT JOIN Status ON Moves.StatusID = Status.StatusID" _
                                                                & " LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID" _
                                                                & " LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID" _
                                                                & " LEFT JOIN Fond ON Book.BookFondID = Fond.FondID" _
                                                                & " LEFT JOIN State ON Book.BookStateID = State.StateID" _
                                                                & " LEFT JOIN (SELECT Moves.BookID AS BookID, Count(*) AS Emprunt FROM Moves WHERE Moves.StatusID = 4" _
                                                                & " AND datetime(Moves.MoveDate) BETWEEN datetime('now', '-1 year', 'localtime') AND datetime('now', 'localtime') GROUP BY Moves.BookID) Stats ON Book.BookID = Stats.BookID" _
                                                                & " WHERE Moves.StatusID = '" & Replace(CStr(combo.SelectedValue), "'", "''") & "';")

                            BookGrid.DataSource = BookData.Tables(0).DefaultView
                            ' Clears the row selection after rebinding, as the other reloads do.
                            BookGrid.ClearSelection()
                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the shared context menu every time it opens, choosing items by the Name of the
    ''' control it was opened on. Picture controls get two plain command items. The grids get one
    ''' checkable item per column, ticked when that column is visible. Each item gets a fixed Name
    ''' and French display Text. A source control with any other name leaves the menu empty.
    ''' </summary>
    Private Sub MyContextMenu_Opening(sender As Object, e As EventArgs)
        ' New ToolStripMenuItem objects are created on every opening, so clearing first stops
        ' items from earlier openings piling up.
        MyContextMenu.Items.Clear()
        Select Case MyContextMenu.SourceControl.Name
            Case "BookCover"
                Dim BookCoverMnu As New ToolStripMenuItem
                Dim RemoveBookCoverMnu As New ToolStripMenuItem
                With BookCoverMnu
                    .Name = "BookCover"
                    .Text = "Choisir Couverture"
                End With
                With RemoveBookCoverMnu
                    .Name = "RemoveBookCover"
                    .Text = "Supprimer Couverture"
                End With
                MyContextMenu.Items.AddRange({BookCoverMnu, RemoveBookCoverMnu})
            ' Same two-item pattern as BookCover, for the author picture: a choose item, then a
            ' remove item.
            Case "AuthorPic"
                Dim AuthorPicMnu As New ToolStripMenuItem
                Dim RemoveAuthorPicMnu As New ToolStripMenuItem
                With AuthorPicMnu
                    .Name = "AuthorPic"
                    .Text = "Choisir Photo Auteur"
                End With
                With RemoveAuthorPicMnu
                    .Name = "RemoveAuthorPic"
                    .Text = "Supprimer Photo Auteur"
                End With
                MyContextMenu.Items.AddRange({AuthorPicMnu, RemoveAuthorPicMnu})
            ' One item per book column, in the query's alias order. The item for index n takes its
            ' tick from BookGrid.Columns(n).Visible. The grid must therefore have at least sixteen
            ' columns, or indexing throws ArgumentOutOfRangeException, for example when the menu
            ' opens on a grid that has never been bound.
            Case "BookGrid"
                Dim BookIDMnu As New ToolStripMenuItem
                Dim BookTitleMnu As New ToolStripMenuItem
                Dim BookAuthorMnu As New ToolStripMenuItem
                Dim BookEditorMnu As New ToolStripMenuItem
                Dim BookReleaseYearMnu As New ToolStripMenuItem
                Dim BookAcquisitionYearMnu As New ToolStripMenuItem
                Dim BookGenreMnu As New ToolStripMenuItem
                Dim BookReferenceMnu As New ToolStripMenuItem
                Dim BookPagesMnu As New ToolStripMenuItem
                Dim BookLocationMnu As New ToolStripMenuItem
                Dim BookCotationMnu As New ToolStripMenuItem
                Dim BookFondMnu As New ToolStripMenuItem
                Dim BookStateMnu As New ToolStripMenuItem
                Dim BookStatusMnu As New ToolStripMenuItem
                Dim BookDatemnu As New ToolStripMenuItem
                Dim BookStatsMnu As New ToolStripMenuItem
                ' Every With block below follows this pattern: a fixed Name, a label, and Checked
                ' copied from the Visible flag of the column at the given index.
                With BookIDMnu
                    .Name = "BookID"
                    .Text = "Identifiant du Livre"
                    ' Index 0 is the ID alias, the first column the book query selects.
                    If BookGrid.Columns(0).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookTitleMnu
                    .Name = "BookTitle"
                    .Text = "Titre du Livre"
                    If BookGrid.Columns(1).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookAuthorMnu
                    .Name = "AuthorName"
                    .Text = "Auteur"
                    If BookGrid.Columns(2).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookEditorMnu
                    .Name = "BookEditor"
                    .Text = "Editeur"
                    If BookGrid.Columns(3).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookReleaseYearMnu
                    .Name = "BookReleaseYear"
                    .Text = "Parution"
                    If BookGrid.Columns(4).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookAcquisitionYearMnu
                    .Name = "BookAcquisitionYear"
                    .Text = "Acquisition"
                    If BookGrid.Columns(5).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookGenreMnu
                    .Name = "GenreName"
                    .Text = "Genre"
                    If BookGrid.Columns(6).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookReferenceMnu
                    .Name = "BookReference"
                    .Text = "Reference"
                    If BookGrid.Columns(7).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookPagesMnu
                    .Name = "BookPages"
                    .Text = "Pages"
                    If BookGrid.Columns(8).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookLocationMnu
                    .Name = "BookLocation"
                    .Text = "Emplacement"
                    If BookGrid.Columns(9).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookCotationMnu
                    .Name = "BookCotation"
                    .Text = "Cotation DEWEY"
                    ' Index 10 is the 'Cotation DEWEY' alias, the book's Dewey classification
                    ' column.
                    If BookGrid.Columns(10).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookFondMnu
                    .Name = "FondName"
                    .Text = "Fond"
                    If BookGrid.Columns(11).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookStateMnu
                    .Name = "StateName"
                    .Text = "Etat du Livre"
                    If BookGrid.Columns(12).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With BookStatusMnu
                    .Name = "StatusName"
                    .Text = "Status du Livre"
                    If BookGrid.Columns(13).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                ' Index 14 holds the date of each book's latest move, taken from the Moves row
                ' chosen by the INNER JOIN.
                With BookDatemnu
                    .Name = "Date"
                    .Text = "Date Dernier Mouvement"
                    If BookGrid.Columns(14).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                ' Index 15 holds the Stats count, which is blank rather than zero for books with
                ' no matching moves in the last year.
                With BookStatsMnu
                    .Name = "Stats"
                    .Text = "Emprunt 12 derniers mois"
                    If BookGrid.Columns(15).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                ' Items are added in index order, so the menu lists the columns in the same
                ' sequence as the query's aliases.
                MyContextMenu.Items.AddRange({BookIDMnu, BookTitleMnu, BookAuthorMnu, BookEditorMnu, BookReleaseYearMnu,
                                             BookAcquisitionYearMnu, BookGenreMnu, BookReferenceMnu, BookPagesMnu, BookLocationMnu,
                                              BookCotationMnu, BookFondMnu, BookStateMnu, BookStatusMnu, BookDatemnu, BookStatsMnu})
            ' AuthorGrid items start at column 1. Column 0 has no item, so it cannot be shown or
            ' hidden from this menu. Opening the menu on AuthorGrid requires at least eight
            ' columns.
            Case "AuthorGrid"
                Dim AuthorNameMnu As New ToolStripMenuItem
                Dim AuthorBirthDateMnu As New ToolStripMenuItem
                Dim AuthorBirthPlaceMnu As New ToolStripMenuItem
                Dim AuthorDeathDateMnu As New ToolStripMenuItem
                Dim AuthorDeathPlaceMnu As New ToolStripMenuItem
                Dim AuthorNationalityMnu As New ToolStripMenuItem
                Dim AuthorWikiMnu As New ToolStripMenuItem
                With AuthorNameMnu
                    .Name = "Author.AuthorName"
                    .Text = "Nom de L'auteur"
                    ' Index 1 is the author's name; indices 2 to 7 follow in the order of the
                    ' items below.
                    If AuthorGrid.Columns(1).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With AuthorBirthDateMnu
                    .Name = "AuthorBirthDate"
                    .Text = "Date de Naissance"
                    If AuthorGrid.Columns(2).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With AuthorBirthPlaceMnu
                    .Name = "AuthorBirthPlace"
                    .Text = "Lieu de Naissance"
                    If AuthorGrid.Columns(3).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With AuthorDeathDateMnu
                    .Name = "AuthorDeathDate"
                    .Text = "Date de Décès"
                    If AuthorGrid.Columns(4).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With AuthorDeathPlaceMnu
                    .Name = "AuthorDeathPlace"
                    .Text = "Lieu de Décès"
                    If AuthorGrid.Columns(5).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With AuthorNationalityMnu
                    .Name = "AuthorNationality"
                    .Text = "Nationalité"
                    If AuthorGrid.Columns(6).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
                With AuthorWikiMnu
                    .Name = "AuthorWiki"
                    .Text = "Page Wikipedia"
                    If AuthorGrid.Columns(7).Visible = True Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With

                ' Seven items, covering AuthorGrid columns 1 through 7 in order.
                MyContextMenu.Items.AddRange({AuthorNameMnu, AuthorBirthDateMnu, AuthorBirthPlaceMnu, AuthorDeathDateMnu,
                                             AuthorDeathPlaceMnu, AuthorNationalityMnu, AuthorWikiMnu})
        End Select
    End Sub

    ''' <summary>
    ''' Validates the pending change in Biblio.TableauDataSet for the row at e.RowIndex of the grid
    ''' that raised the event. If the change is accepted it is saved through
    ''' Biblio.TableauDataAdapter; if not, it is rolled back. Modified rows are checked first, and
    ''' added rows only when nothing is modified. Every rejection undoes all pending changes in the
    ''' dataset, not just this row, then refreshes the grid so it redraws the restored values.
    ''' </summary>
    Private Sub CheckChanges(sender As Object, e As DataGridViewCellEventArgs) 'For Dewey
        Dim dgv As DataGridView = sender
        ' Building a SQLiteCommandBuilder on the adapter lets the Update calls below generate
        ' their INSERT and UPDATE commands from the adapter's SELECT. The builder must exist
        ' before Update runs, and that SELECT must return the table's key column.
        Dim SQL As New SQLiteCommandBuilder(Biblio.TableauDataAdapter)
        ' HasChanges(Modified) is true if any row is modified, not necessarily the row at
        ' e.RowIndex. When both modified and added rows exist, this branch runs and the added row
        ' is not validated on this call.
        If Biblio.TableauDataSet.HasChanges(DataRowState.Modified) Then 'If Edit existing Dewey
            ' e.RowIndex is used directly as a table row index, which holds only while the grid
            ' shows the table's rows in their stored order.
            Dim changedRow As DataRow = Biblio.TableauDataSet.Tables(0).Rows(e.RowIndex)
            ' Column 1 is the Value column named in the messages. A cleared cell holds DBNull and
            ' is refused.
            If changedRow(1, DataRowVersion.Current) Is DBNull.Value Then
                MsgBox("La Colonne Doit contenir une valeur !")
                Biblio.TableauDataSet.RejectChanges()
                dgv.Refresh()
            Else
                ' Only a change to column 1 is checked against the defaults. Editing another
                ' column of a default row, such as its definition, skips both loops and is saved.
                If Not changedRow(1, DataRowVersion.Current) = changedRow(1, DataRowVersion.Original) Then
                    ' A row counts as a default when its original value is a substring of any
                    ' entry in Dewey_app. Because Contains tests substrings, an original value 51
                    ' also matches an entry containing 510.
                    For Each str As String In My.Settings.Dewey_app
                        If str.Contains(changedRow(1, DataRowVersion.Original)) Then
                            MsgBox("Les Valeurs par défaut de la colonne Value ne peuvent être modifiées." & vbCrLf _
                                   & "Vous pouvez néanmoins éditer la définition de cette valeur")
                            ' Rejecting restores the original value and leaves the method before
                            ' Update, so nothing is written to the database.
                            Biblio.TableauDataSet.RejectChanges()
                            dgv.Refresh()
                            Exit Sub
                        End If
                    Next
                    ' The second defaults list, checked with the same substring rule; a value
                    ' found in neither list goes on to be saved.
                    For Each str As String In My.Settings.Dewey2_app
                        If str.Contains(changedRow(1, DataRowVersion.Original)) Then
                            MsgBox("Les Valeurs par défaut de la colonne Value ne peuvent être modifiées." & vbCrLf _
                                   & "Vous pouvez néanmoins éditer la définition de cette valeur")
                            Biblio.TableauDataSet.RejectChanges()
                            dgv.Refresh()
                            Exit Sub
                        End If
                    Next
                End If
                ' Update writes every pending change in the dataset, not just this row.
                ' AcceptChanges then marks all rows Unchanged, so the next HasChanges test starts
                ' clean.
                Biblio.TableauDataAdapter.Update(Biblio.TableauDataSet)
                Biblio.TableauDataSet.AcceptChanges()
            End If
        ElseIf Biblio.TableauDataSet.HasChanges(DataRowState.Added) Then ' If Add New existing Dewey
            Dim changedRow As DataRow = Biblio.TableauDataSet.Tables(0).Rows(e.RowIndex)
            ' ToString turns DBNull into an empty string, so an untouched Value cell fails this
            ' test just as a blank one does.
            If String.IsNullOrEmpty(changedRow(1).ToString) Then
                MsgBox("Veuillez d'abord entrer une valeur au format ###[.###] dans la colonne Value pour ajouter une cotation Dewey." & vbCrLf _
                       & "### = Les 3 chiffres de la Cotation" & vbCrLf _
                       & "[.###] = Optionnel, les 3 chiffres décimaux de la Cotation")
                Biblio.TableauDataSet.RejectChanges()
                dgv.Refresh()
            Else
                ' In Like, # matches exactly one digit. 510 and 510.123 pass, while 51, 510.1 and
                ' 510.1234 are refused, so the decimal part must have exactly three digits if
                ' present.
                If changedRow(1) Like "###.###" Or changedRow(1) Like "###" Then
                    ' New values are checked only for format, not against the default lists, so a
                    ' value already present in a list can still be added.
                    Biblio.TableauDataAdapter.Update(Biblio.TableauDataSet)
                    Biblio.TableauDataSet.AcceptChanges()
                Else
                    MsgBox("Format de la valeur pour la colonne Value erroné." & vbCrLf _
                           & "Format ###[.###]" & vbCrLf _
                           & "### = Les 3 chiffres de la Cotation" & vbCrLf _
                           & "[.###] = Optionnel, les 3 chiffres décimaux de la Cotation")
                    ' RejectChanges removes rows whose state is Added, so this discards the new
                    ' row entirely, along with any other pending change.
                    Biblio.TableauDataSet.RejectChanges()
                    dgv.Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancels removal of the row in e when its Value cell, column 1, is a substring of any entry
    ''' in Dewey_app or Dewey2_app. The substring rule matches CheckChanges, so a value 51 is
    ''' protected whenever an entry contains 510. Rows that match nothing are left to the grid's
    ''' normal deletion; this handler saves nothing itself.
    ''' </summary>
    Private Sub CheckDelete(sender As Object, e As DataGridViewRowCancelEventArgs) ' For Dewey
        For Each str As String In My.Settings.Dewey_app
            If str.Contains(e.Row.Cells(1).Value) Then
                MsgBox("Les Valeurs par défaut de la table [Dewey] ne peuvent être supprimées." & vbCrLf _
                       & "Vous pouvez néanmoins éditer la définition de cette valeur")
                ' Setting Cancel keeps the row in the grid, and Exit Sub skips the second list
                ' once a match is found.
                e.Cancel = True
                Exit Sub
            End If
        Next
        ' Reached only when no Dewey_app entry matched; the same test is repeated against the
        ' second defaults list.
        For Each str As String In My.Settings.Dewey2_app
            If str.Contains(e.Row.Cells(1).Value) Then
                MsgBox("Les Valeurs par défaut de la table [Dewey] ne peuvent être supprimées." & vbCrLf _
                       & "Vous pouvez néanmoins éditer la définition de cette valeur")
                e.Cancel = True
                Exit Sub
            End If
        Next
    End Sub

End Class
