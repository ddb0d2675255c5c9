' Repositions and resizes the book-detail controls on LivrePage2 whenever that page lays out,
' using fractions of the page's current width and height so the controls scale with the form.
' Columns are quarters of the width: labels sit in the first quarter, values start at the second,
' and a right-hand group starts just past the middle. Rows are placed on a grid of 96ths of the
' height. Each value control is laid out before its label, because the label copies the value's
' height after AutoSize has wrapped it. Every font is rebuilt at a size from FindNewSize with base
' 8.25 and the page.
Partial Public Class Form1
    Inherits Form

#Region "Couches de Livre"
    Private Sub LivrePage2Layout(sender As Object, e As LayoutEventArgs) Handles LivrePage2.Layout
        'T2,R2,L2 (R16+R32)
        If LivrePage2.Controls.Count > 0 And Not WindowState = FormWindowState.Minimized And TabLivre.Visible = True Then
            ' Each / gives a Double that is converted to the Integer property, so the fractions
            ' are rounded rather than truncated.
            With BookRefValue
                .Width = LivrePage2.Width / 4
                .Left = LivrePage2.Width / 4
                ' This row starts at 25/96 of the height, just below the summary box, which ends
                ' at 22/96 (2/96 top plus 20/96 height).
                .Top = LivrePage2.Height / 96 * 25
                .Font = New Font(BookRefValue.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Regular)
                ' Equal minimum and maximum widths with a zero height pin the width. AutoSize can
                ' then only grow the control downward as its text wraps.
                .MinimumSize = New Size(LivrePage2.Width / 4, 0)
                .MaximumSize = New Size(LivrePage2.Width / 4, 0)
                .AutoSize = True
            End With
            With BookRefLabel
                .Left = 0
                .Top = LivrePage2.Height / 96 * 25
                .Font = New Font(BookRefLabel.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Bold)
                .Width = LivrePage2.Width / 4
                ' The label takes the value's height as AutoSize has just computed it, which is
                ' why the value block must come first.
                .Height = BookRefValue.Height
            End With

            ' The summary box runs from W/4 to W minus W/35, keeping the same right margin as the
            ' other wide controls. Its height is fixed at 20/96 and it has no AutoSize.
            With BookResumeValue
                .Width = LivrePage2.Width / 4 * 3 - LivrePage2.Width / 35
                .Left = LivrePage2.Width / 4
                .Height = LivrePage2.Height / 24 * 5
                .Top = LivrePage2.Height / 48
                .Font = New Font(BookResumeValue.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Regular)
            End With
            With BookResumeLabel
                .Left = 0
                .Top = LivrePage2.Height / 48
                .Font = New Font(BookTitreLabel.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Bold)
                .Width = LivrePage2.Width / 4
                .Height = BookRefValue.Height
            End With

            With BookCotationValue
                ' Worked example with a width of 1120: W/4 is 280 and W/35 is 32, so this value
                ' starts at 770 and is 248 wide, ending at 1018.
                .Width = LivrePage2.Width / 4 - LivrePage2.Width / 35
                .Left = LivrePage2.Width / 16 * 11
                .Top = LivrePage2.Height / 96 * 25
                .Font = New Font(BookCotationValue.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage2.Width / 4 - LivrePage2.Width / 35, 0)
                .MaximumSize = New Size(LivrePage2.Width / 4 - LivrePage2.Width / 35, 0)
                .AutoSize = True
            End With
            With BookCotationLabel
                ' The +1 and -2 leave one pixel on each side. The label runs from W/2+1 to
                ' 11W/16-1, just short of the value at 11W/16.
                .Left = LivrePage2.Width / 2 + 1
                .Top = LivrePage2.Height / 96 * 25
                .Font = New Font(BookCotationLabel.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Bold)
                .Width = LivrePage2.Width / 16 * 3 - 2
                .Height = BookCotationValue.Height
            End With
            With BookDewey
                ' Dewey ends at 15W/16 - W/70 + W/16 - W/70 = W - W/35, the shared right margin.
                ' With a width of 1120 it sits at 1034, is 54 wide and ends at 1088. Only its font
                ' is left unchanged here.
                .Left = LivrePage2.Width / 16 * 15 - LivrePage2.Width / 70
                .Top = LivrePage2.Height / 96 * 25
                .Width = LivrePage2.Width / 16 - LivrePage2.Width / 70
                .Height = BookCotationValue.Height
            End With

            With BookStateValue
                .Width = LivrePage2.Width / 4
                .Left = LivrePage2.Width / 4
                .Top = LivrePage2.Height / 96 * 32
                .Font = New Font(BookStateValue.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage2.Width / 4, 0)
                .MaximumSize = New Size(LivrePage2.Width / 4, 0)
                .AutoSize = True
            End With
            With BookStateLabel
                .Width = LivrePage2.Width / 4
                .Left = 0
                .Top = LivrePage2.Height / 96 * 32
                .Font = New Font(BookStateLabel.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Bold)
                .Height = BookStateValue.Height
            End With
            ' The detail box has a fixed height of H/8 (12/96), spanning 32/96 to 44/96. That ends
            ' it before the tag row at 46/96. Horizontally it spans 9W/16 to W - W/35.
            With BookStateDetailValue
                .Width = LivrePage2.Width / 16 * 7 - LivrePage2.Width / 35
                .Left = LivrePage2.Width / 16 * 9
                .Height = LivrePage2.Height / 8
                .Top = LivrePage2.Height / 96 * 32
                .Font = New Font(BookStateDetailValue.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Regular)
            End With
            With BookStateDetailLabel
                .Left = LivrePage2.Width / 2 + 1
                .Top = LivrePage2.Height / 96 * 32
                .Font = New Font(BookStateDetailLabel.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Bold)
                ' W/2+1 plus W/16-2 ends the label at 9W/16-1, one pixel before the detail box.
                ' Its height is not set here.
                .Width = LivrePage2.Width / 16 - 2
            End With

            With BookFondValue
                .Width = LivrePage2.Width / 4
                .Left = LivrePage2.Width / 4
                .Top = LivrePage2.Height / 96 * 39
                .Font = New Font(BookFondValue.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage2.Width / 4, 0)
                .MaximumSize = New Size(LivrePage2.Width / 4, 0)
                .AutoSize = True
            End With
            With BookFondLabel
                .Top = LivrePage2.Height / 96 * 39
                .Left = 0
                .Font = New Font(BookFondLabel.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Bold)
                .Width = LivrePage2.Width / 4
                .Height = BookFondValue.Height
            End With

            ' Both tag rows span from W/4 to the right margin.
            With BookTagValue
                .Width = LivrePage2.Width / 4 * 3 - LivrePage2.Width / 35
                .Left = LivrePage2.Width / 4
                .Top = LivrePage2.Height / 96 * 46
                .Font = New Font(BookTagValue.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage2.Width / 4 * 3 - LivrePage2.Width / 35, 0)
                .MaximumSize = New Size(LivrePage2.Width / 4 * 3 - LivrePage2.Width / 35, 0)
                .AutoSize = True
            End With
            With BookTagLabel
                .Left = 0
                .Top = LivrePage2.Height / 96 * 46
                .Font = New Font(BookTagLabel.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Bold)
                .Width = LivrePage2.Width / 4
                .Height = BookTagValue.Height
            End With
            ' The child tag row sits 6/96 below the tag row, a closer step than the 7/96 spacing
            ' of the rows above.
            With BookChildTagValue
                .Width = LivrePage2.Width / 4 * 3 - LivrePage2.Width / 35
                .Left = LivrePage2.Width / 4
                .Top = LivrePage2.Height / 96 * 52
                .Font = New Font(BookTagValue.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage2.Width / 4 * 3 - LivrePage2.Width / 35, 0)
                .MaximumSize = New Size(LivrePage2.Width / 4 * 3 - LivrePage2.Width / 35, 0)
                .AutoSize = True
            End With
            With BookChildTagLabel
                .Left = 0
                .Top = LivrePage2.Height / 96 * 52
                .Font = New Font(BookTagLabel.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Bold)
                .Width = LivrePage2.Width / 4
                .Height = BookTagValue.Height
            End With

            'Submit (L14+R16+L32)
            With SubmitBook2
                ' The button sits in the value column at 58/96 (29/48) of the height and is W/70
                ' narrower than a quarter.
                .Width = LivrePage2.Width / 4 - LivrePage2.Width / 70
                .Left = LivrePage2.Width / 4
                .Top = LivrePage2.Height / 48 * 29
                .Font = New Font(SubmitBook2.Font.Name, FindNewSize(8.25, LivrePage2), FontStyle.Regular)
                .MinimumSize = New Size(LivrePage2.Width / 4 - LivrePage2.Width / 70, 0)
                .MaximumSize = New Size(LivrePage2.Width / 4 - LivrePage2.Width / 70, 0)
                .AutoSize = True
            End With

            With BookTable2
                ' Only the height (a third of the page) and the font are set. The table's position
                ' and width are left as they are.
                .Height = LivrePage2.Height / 48 * 16
                .Font = New Font(BookTable2.Font.Name, FindNewSize(8.25, LivrePage2))
            End With
        End If
    End Sub
#End Region 'Couches de livre

End Class
