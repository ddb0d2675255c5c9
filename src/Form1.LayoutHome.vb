' Lays out the home panel and the first book page in proportion to their current size each time
' WinForms raises Layout, and sets column widths for two book grids. Every position and size is a
' fixed fraction of the container's width or height, and font sizes come from FindNewSize, given a
' base point size and the container. Labels get equal minimum and maximum widths with AutoSize on,
' so the width stays fixed while the height follows the text. Other controls then copy those
' heights, so a label must be laid out before any control that reads it. The home panel's Paint
' handler draws a frame around the info labels, and its Resize handler forces a repaint so the
' frame follows the new size.
Imports System.Data.SQLite
Imports System.Resources
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Soap

Partial Public Class Form1
    Inherits Form

#Region "Var/Proc"
#Region "Element graphique"
#Region "Main"
#End Region

#Region "Info"
#End Region

#Region "Livre"

#Region "Panneau"
#End Region

#End Region

#End Region
#End Region

#Region "Element Graphique"

#Region "Principal"


    ''' <summary>
    ''' Runs on every Layout of the home panel. It does nothing while the form is minimized, the
    ''' panel is hidden, or the panel has no children, so zero or stale sizes are never applied. The
    ''' "/" operator yields a Double that is rounded when stored in an Integer property: for an
    ''' 800×500 panel, Width / 16 * 3 gives 150 and Height / 10 * 3 gives 150.
    ''' </summary>
    Private Sub PaneauPrincipalLayout(sender As Object, e As LayoutEventArgs) Handles PaneauPrincipal.Layout
        If PaneauPrincipal.Controls.Count > 0 And WindowState <> FormWindowState.Minimized And PaneauPrincipal.Visible Then

            ' The seven info labels share one column, from 3/16 to 13/16 of the width. Their tops
            ' step down from 0.30, 0.38 and 0.44 through 0.48, 0.52 and 0.56 to 0.60 of the
            ' height. This keeps them inside the frame that PaneauPrincipalPaint draws.
            With InfoAuthorLabel
                .Top = PaneauPrincipal.Height / 10 * 3
                .Font = New Font(InfoAuthorLabel.Font.Name, FindNewSize(14, PaneauPrincipal), FontStyle.Italic)
                .Left = PaneauPrincipal.Width / 16 * 3
                .Width = PaneauPrincipal.Width / 16 * 10
                ' Setting MinimumSize and MaximumSize to the same width, with a height of 0 (no
                ' height limit), pins the width while AutoSize lets a long text wrap and grow the
                ' label downward.
                .MinimumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .MaximumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .AutoSize = True
            End With

            With InfoBookLabel
                .Top = PaneauPrincipal.Height / 50 * 19
                .Font = New Font(InfoAuthorLabel.Font.Name, FindNewSize(14, PaneauPrincipal), FontStyle.Italic)
                .Left = PaneauPrincipal.Width / 16 * 3
                .Width = PaneauPrincipal.Width / 16 * 10
                .MinimumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .MaximumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .AutoSize = True
            End With

            With InfoStockLabel
                .Top = PaneauPrincipal.Height / 25 * 11
                .Font = New Font(InfoStockLabel.Font.Name, FindNewSize(12, PaneauPrincipal), FontStyle.Italic)
                .Left = PaneauPrincipal.Width / 16 * 3
                .Width = PaneauPrincipal.Width / 16 * 10
                .MinimumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .MaximumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .AutoSize = True
            End With

            With InfoNoLocLabel
                .Top = PaneauPrincipal.Height / 25 * 12
                .Font = New Font(InfoStockLabel.Font.Name, FindNewSize(12, PaneauPrincipal), FontStyle.Italic)
                .Left = PaneauPrincipal.Width / 16 * 3
                .Width = PaneauPrincipal.Width / 16 * 10
                .MinimumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .MaximumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .AutoSize = True
            End With

            With InfoBorrowLabel
                .Top = PaneauPrincipal.Height / 25 * 13
                .Font = New Font(InfoStockLabel.Font.Name, FindNewSize(12, PaneauPrincipal), FontStyle.Italic)
                .Left = PaneauPrincipal.Width / 16 * 3
                .Width = PaneauPrincipal.Width / 16 * 10
                .MinimumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .MaximumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .AutoSize = True
            End With

            With InfoReturnLabel
                .Top = PaneauPrincipal.Height / 25 * 14
                .Font = New Font(InfoStockLabel.Font.Name, FindNewSize(12, PaneauPrincipal), FontStyle.Italic)
                .Left = PaneauPrincipal.Width / 16 * 3
                .Width = PaneauPrincipal.Width / 16 * 10
                .MinimumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .MaximumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .AutoSize = True
            End With

            With InfoCancelLabel
                .Top = PaneauPrincipal.Height / 5 * 3
                .Font = New Font(InfoStockLabel.Font.Name, FindNewSize(12, PaneauPrincipal), FontStyle.Italic)
                .Left = PaneauPrincipal.Width / 16 * 3
                .Width = PaneauPrincipal.Width / 16 * 10
                .MinimumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .MaximumSize = New Size(PaneauPrincipal.Width / 16 * 10, 0)
                .AutoSize = True
            End With

            ' The five buttons are each 1/6 of the width, with gaps of 1/36. The i-th button
            ' starts at i×W/36 + (i−1)×W/6, which leaves an equal W/36 margin at the right. With W
            ' = 720 the lefts are 20, 160, 300, 440 and 580, and the last button ends at 700.
            With PrincipalNewBook
                .Top = PaneauPrincipal.Height / 25
                .Width = PaneauPrincipal.Width / 6
                .Left = PaneauPrincipal.Width / 6 / 6
                ' Uses InfoBookLabel's height after the AutoSize pass above, so the buttons match
                ' the current text height. Moving this block before the label would pick up the
                ' previous height.
                .Height = InfoBookLabel.Height
            End With
            With PrincipalNewAuthor
                .Top = PaneauPrincipal.Height / 25
                .Width = PaneauPrincipal.Width / 6
                .Left = (PaneauPrincipal.Width / 6 / 6 * 2) + (PaneauPrincipal.Width / 6)
                .Height = InfoBookLabel.Height
            End With
            With PrincipalNewBorrower
                .Top = PaneauPrincipal.Height / 25
                .Width = PaneauPrincipal.Width / 6
                .Left = (PaneauPrincipal.Width / 6 / 6 * 3) + (PaneauPrincipal.Width / 6 * 2)
                .Height = InfoBookLabel.Height
            End With
            With PrincipalSearch
                .Top = PaneauPrincipal.Height / 25
                .Width = PaneauPrincipal.Width / 6
                .Left = (PaneauPrincipal.Width / 6 / 6 * 4) + (PaneauPrincipal.Width / 6 * 3)
                .Height = InfoBookLabel.Height
            End With
            With PrincipalHelp
                .Top = PaneauPrincipal.Height / 25
                .Width = PaneauPrincipal.Width / 6
                .Left = (PaneauPrincipal.Width / 6 / 6 * 5) + (PaneauPrincipal.Width / 6 * 4)
                .Height = InfoBookLabel.Height
            End With
        End If
    End Sub

    ''' <summary>
    ''' Draws the blue frame from 2/16 to 14/16 of the width and from 0.28 to 0.68 of the height.
    ''' That is 1/16 of the width outside the label column on each side, and it spans the label tops
    ''' from 0.30 to 0.60. The Double results are converted to Single for DrawRectangle.
    ''' </summary>
    Private Sub PaneauPrincipalPaint(sender As Object, e As PaintEventArgs) Handles PaneauPrincipal.Paint
        e.Graphics.DrawRectangle(Pens.Blue, Convert.ToSingle(PaneauPrincipal.Width / 16 * 2), Convert.ToSingle(PaneauPrincipal.Height / 25 * 7), Convert.ToSingle(PaneauPrincipal.Width / 16 * 12), Convert.ToSingle(PaneauPrincipal.Height / 5 * 2))
    End Sub

    ''' <summary>
    ''' Refresh invalidates the whole panel and repaints at once. Without it only newly exposed
    ''' areas would be redrawn, and pieces of the frame drawn at the old size could stay on screen.
    ''' </summary>
    Private Sub PaneauPrincipalResize(sender As Object, e As EventArgs) Handles PaneauPrincipal.Resize
        PaneauPrincipal.Refresh()
    End Sub

#End Region

#Region "Livre"

    ''' <summary>
    ''' Lays out the first book page only when the form is not minimized, TabLivre is visible and
    ''' the page has children. Field rows use a 48-part height grid and start at 1, 5, 9, 13, 17,
    ''' 21, 25 and 29 forty-eighths, so rows are 4/48 apart. Captions sit at the left edge with
    ''' width W/4, and values start at W/4.
    ''' </summary>
    Private Sub LivrePage1Layout(sender As Object, e As LayoutEventArgs) Handles LivrePage1.Layout
        If LivrePage1.Controls.Count > 0 And WindowState <> FormWindowState.Minimized And TabLivre.Visible Then
            With BackHomeBook
                .Top = LivrePage1.Height / 48
                .Width = LivrePage1.Width / 14
                .Height = LivrePage1.Height / 10
                .Left = LivrePage1.Width / 70
            End With
            ' The title value takes the rest of the width minus a W/35 right margin. It is laid
            ' out before its caption because the caption copies its wrapped height.
            With BookTitreValue
                .Width = LivrePage1.Width / 4 * 3 - LivrePage1.Width / 35
                .Left = LivrePage1.Width / 4
                .Top = LivrePage1.Height / 48
                .Font = New Font(BookTitreValue.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 4 * 3 - LivrePage1.Width / 35, 0)
                .MaximumSize = New Size(LivrePage1.Width / 4 * 3 - LivrePage1.Width / 35, 0)
                .AutoSize = True
            End With
            With BookTitreLabel
                .Left = 0
                .Top = LivrePage1.Height / 48
                .Font = New Font(BookTitreLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = LivrePage1.Width / 4
                ' Copying the value's height keeps the bold caption aligned with a value that
                ' wrapped onto several lines.
                .Height = BookTitreValue.Height
            End With
            With BookAuthorValue
                ' The author value is W/7 narrower than the title value to leave room for
                ' NewAuthor. With W = 700 the author value spans 175 to 600.
                .Width = LivrePage1.Width / 4 * 3 - LivrePage1.Width / 7
                .Left = LivrePage1.Width / 4
                .Top = LivrePage1.Height / 48 * 5
                .Font = New Font(BookAuthorValue.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 4 * 3 - LivrePage1.Width / 7, 0)
                .MaximumSize = New Size(LivrePage1.Width / 4 * 3 - LivrePage1.Width / 7, 0)
                .AutoSize = True
            End With
            With BookAuthorLabel
                .Left = 0
                .Top = LivrePage1.Height / 48 * 5
                .Font = New Font(BookAuthorLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = LivrePage1.Width / 4
                .Height = BookAuthorValue.Height
            End With
            With NewAuthor
                .Width = LivrePage1.Width / 10
                ' Placed W/70 right of the author value's current Right, so this block must stay
                ' after BookAuthorValue. With W = 700 it spans 610 to 680. The top is one pixel
                ' higher than the row.
                .Left = BookAuthorValue.Right + LivrePage1.Width / 70
                .Top = (LivrePage1.Height / 48 * 5) - 1
                .Font = New Font(NewAuthor.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 10, 0)
                .MaximumSize = New Size(LivrePage1.Width / 10, 0)
                .AutoSize = True
            End With
            With BookEditorValue
                .Width = LivrePage1.Width / 4
                .Left = LivrePage1.Width / 4
                .Top = LivrePage1.Height / 48 * 9
                .Font = New Font(BookEditorValue.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 4, 0)
                .MaximumSize = New Size(LivrePage1.Width / 4, 0)
                .AutoSize = True
            End With
            With BookEditorLabel
                .Left = 0
                .Top = LivrePage1.Height / 48 * 9
                .Font = New Font(BookEditorLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = LivrePage1.Width / 4
                .Height = BookEditorValue.Height
            End With
            With BookGenreValue
                .Width = LivrePage1.Width / 4
                .Left = LivrePage1.Width / 4
                .Top = LivrePage1.Height / 48 * 13
                .Font = New Font(BookGenreValue.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 4, 0)
                .MaximumSize = New Size(LivrePage1.Width / 4, 0)
                .AutoSize = True
            End With
            With BookGenreLabel
                .Left = 0
                .Top = LivrePage1.Height / 48 * 13
                .Font = New Font(BookGenreLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = LivrePage1.Width / 4
                .Height = BookGenreValue.Height
            End With
            ' Release date and page count share row 17. The release value covers W/4 to 5W/16, the
            ' pages caption 5W/16+1 to 7W/16−1, and the pages value starts at 7W/16. The +1 and −2
            ' leave a one-pixel gap on each side of the caption.
            With BookReleaseValue
                .Width = LivrePage1.Width / 16
                .Left = LivrePage1.Width / 4
                .Top = LivrePage1.Height / 48 * 17
                .Font = New Font(BookReleaseValue.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 16, 0)
                .MaximumSize = New Size(LivrePage1.Width / 16, 0)
                .AutoSize = True
            End With
            With BookReleaseLabel
                .Left = 0
                .Top = LivrePage1.Height / 48 * 17
                .Font = New Font(BookReleaseLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = LivrePage1.Width / 4
                .Height = BookReleaseValue.Height
            End With
            With BookPagesValue
                .Width = LivrePage1.Width / 16
                .Left = LivrePage1.Width / 16 * 7
                .Top = LivrePage1.Height / 48 * 17
                .Font = New Font(BookPagesValue.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 16, 0)
                .MaximumSize = New Size(LivrePage1.Width / 16, 0)
                .AutoSize = True
            End With
            With BookPagesLabel
                .Left = LivrePage1.Width / 16 * 5 + 1
                .Top = LivrePage1.Height / 48 * 17
                .Font = New Font(BookPagesLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = (LivrePage1.Width / 8) - 2
                .Height = BookPagesValue.Height
            End With
            ' Row 21 packs five controls on a 64-part grid that ends exactly at W/2, where the
            ' cover column begins. With W = 640 the spans are 160–200 (acquisition value), 201–269
            ' (tome caption), 270–290 (tome value), 291–299 (total caption) and 300–320 (total
            ' value).
            With BookAcquisitionValue
                .Width = LivrePage1.Width / 16
                .Left = LivrePage1.Width / 4
                .Top = LivrePage1.Height / 48 * 21
                .Font = New Font(BookAcquisitionValue.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 16, 0)
                .MaximumSize = New Size(LivrePage1.Width / 16, 0)
                .AutoSize = True
            End With
            With BookAcquisitionLabel
                .Left = 0
                .Top = LivrePage1.Height / 48 * 21
                .Font = New Font(BookAcquisitionLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = LivrePage1.Width / 4
                .Height = BookAcquisitionValue.Height
            End With
            With BookTomeValue
                .Width = LivrePage1.Width / 32
                .Left = LivrePage1.Width / 64 * 27
                .Top = LivrePage1.Height / 48 * 21
                .Font = New Font(BookTomeValue.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 32, 0)
                .MaximumSize = New Size(LivrePage1.Width / 32, 0)
                .AutoSize = True
            End With
            With BookTomeLabel
                .Left = LivrePage1.Width / 16 * 5 + 1
                .Top = LivrePage1.Height / 48 * 21
                .Font = New Font(BookTomeLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = (LivrePage1.Width / 64 * 7) - 2
                .Height = BookTomeValue.Height
            End With
            With BookTomeTotValue
                .Width = LivrePage1.Width / 32
                .Left = LivrePage1.Width / 32 * 15
                .Top = LivrePage1.Height / 48 * 21
                .Font = New Font(BookTomeTotValue.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 32, 0)
                .MaximumSize = New Size(LivrePage1.Width / 32, 0)
                .AutoSize = True
            End With
            With BookTomeTotLabel
                .Left = LivrePage1.Width / 64 * 29 + 1
                .Top = LivrePage1.Height / 48 * 21
                .Font = New Font(BookTomeTotLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = (LivrePage1.Width / 64) - 2
                .Height = BookTomeTotValue.Height
            End With
            With BookLocValue
                .Width = LivrePage1.Width / 4
                .Left = LivrePage1.Width / 4
                .Top = LivrePage1.Height / 48 * 25
                .Font = New Font(BookLocValue.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage1.Width / 4, 0)
                .MaximumSize = New Size(LivrePage1.Width / 4, 0)
                .AutoSize = True
            End With
            With BookLocLabel
                .Left = 0
                .Top = LivrePage1.Height / 48 * 25
                .Font = New Font(BookLocLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = LivrePage1.Width / 4
                .Height = BookLocValue.Height
            End With
            ' The cover caption fills the right half on the editor row and takes the editor
            ' value's height. It therefore depends on BookEditorValue having been laid out earlier
            ' in this pass.
            With BookCoverLabel
                .Left = LivrePage1.Width / 2
                .Top = LivrePage1.Height / 48 * 9
                .Font = New Font(BookCoverLabel.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Bold)
                .Width = LivrePage1.Width / 2
                .Height = BookEditorValue.Height
            End With
            ' The cover is W/4 wide from 5W/8 to 7W/8, centred in the right half. It runs from
            ' 13/48 to 31/48 of the height, beside the genre through location rows.
            With BookCover
                .Top = LivrePage1.Height / 48 * 13
                .Width = LivrePage1.Width / 4
                .Left = (LivrePage1.Width / 2) + (LivrePage1.Width / 8)
                .Height = LivrePage1.Height / 48 * 18
            End With
            With SubmitBook
                ' Both action buttons on row 29 share the width W/4 − W/70 and lock it with equal
                ' minimum and maximum sizes. AutoSize can then only change their height.
                .Width = (LivrePage1.Width / 4) - (LivrePage1.Width / 70)
                .Left = LivrePage1.Width / 4
                .Top = LivrePage1.Height / 48 * 29
                .Font = New Font(SubmitBook.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size((LivrePage1.Width / 4) - (LivrePage1.Width / 70), 0)
                .MaximumSize = New Size((LivrePage1.Width / 4) - (LivrePage1.Width / 70), 0)
                .AutoSize = True
            End With
            With BorrowBook
                .Width = (LivrePage1.Width / 4) - (LivrePage1.Width / 70)
                .Left = LivrePage1.Width / 35
                .Top = LivrePage1.Height / 48 * 29
                .Font = New Font(BorrowBook.Font.Name, FindNewSize(8.25, LivrePage1), FontStyle.Regular)
                .MinimumSize = New Size((LivrePage1.Width / 4) - (LivrePage1.Width / 70), 0)
                .MaximumSize = New Size((LivrePage1.Width / 4) - (LivrePage1.Width / 70), 0)
                .AutoSize = True
            End With
            ' Only the grid's height (16/48 of the page) and font are set here. Its position and
            ' width are not set in this method.
            With BookTable
                .Height = LivrePage1.Height / 48 * 16
                .Font = New Font(BookTable.Font.Name, FindNewSize(8.25, LivrePage1))
            End With
        End If
    End Sub



    ''' <summary>
    ''' Splits each grid's width into sixteenths and takes one pixel off every column. The split
    ''' depends on whether BorrowBook is visible, and both layouts add up to 16 sixteenths. Only
    ''' BookTable's column count is checked, but columns 0 to 4 of both BookTable and BookTable2 are
    ''' accessed, so both grids need at least five columns here.
    ''' </summary>
    Private Sub BookTableResize(sender As Object, e As EventArgs)
        If BookTable.ColumnCount > 0 Then
            If BorrowBook.Visible = True Then
                ' With BorrowBook visible the split is 3/6/2/2/3, so a 640-pixel grid gets columns
                ' of 119, 239, 79, 79 and 119 pixels.
                BookTable.Columns(0).Width = (BookTable.Width / 16 * 3) - 1
                BookTable.Columns(1).Width = (BookTable.Width / 16 * 6) - 1
                BookTable.Columns(2).Width = (BookTable.Width / 16 * 2) - 1
                BookTable.Columns(3).Width = (BookTable.Width / 16 * 2) - 1
                BookTable.Columns(4).Width = (BookTable.Width / 16 * 3) - 1
                BookTable2.Columns(0).Width = (BookTable2.Width / 16 * 3) - 1
                BookTable2.Columns(1).Width = (BookTable2.Width / 16 * 6) - 1
                BookTable2.Columns(2).Width = (BookTable2.Width / 16 * 2) - 1
                BookTable2.Columns(3).Width = (BookTable2.Width / 16 * 2) - 1
                BookTable2.Columns(4).Width = (BookTable2.Width / 16 * 3) - 1
            Else
                ' Otherwise the split is 6/3/3/2/2: the first column widens to 6/16 and the second
                ' shrinks to 3/16. A 640-pixel grid gets 239, 119, 119, 79 and 79 pixels.
                BookTable.Columns(0).Width = (BookTable.Width / 16 * 6) - 1
                BookTable.Columns(1).Width = (BookTable.Width / 16 * 3) - 1
                BookTable.Columns(2).Width = (BookTable.Width / 16 * 3) - 1
                BookTable.Columns(3).Width = (BookTable.Width / 16 * 2) - 1
                BookTable.Columns(4).Width = (BookTable.Width / 16 * 2) - 1
                BookTable2.Columns(0).Width = (BookTable2.Width / 16 * 6) - 1
                BookTable2.Columns(1).Width = (BookTable2.Width / 16 * 3) - 1
                BookTable2.Columns(2).Width = (BookTable2.Width / 16 * 3) - 1
                BookTable2.Columns(3).Width = (BookTable2.Width / 16 * 2) - 1
                BookTable2.Columns(4).Width = (BookTable2.Width / 16 * 2) - 1
            End If
        End If
    End Sub

#End Region

#End Region
End Class
