' Positions the label and value pairs of two group boxes, BorrowedGroupBook and
' BorrowedGroupEmprunt, as fractions of each box's current size, and paints a rounded indigo band
' on PaneauInventaire. Each group box's Layout event runs its own handler, and each handler works
' only while PaneauEmprunt is visible and the form is not minimized. Every field is a
' regular-weight value control paired with a bold caption, and all of their fonts come from
' FindNewSize(8.25, PaneauEmprunt). Each value is placed before its caption because the caption
' copies the value's height. The handlers share no state beyond the controls themselves.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recomputes every control in BorrowedGroupBook on each layout pass, so resizing the form
    ''' rescales the whole grid. VB's / yields a Double, and assigning it to an Integer property
    ''' rounds it to the nearest whole pixel. With Width 680, a label column starts at Width/68 =
    ''' 10, and values start at Width/4 = 170.
    ''' </summary>
    Private Sub BorrowedGroupBookLayout(sender As Object, e As LayoutEventArgs) Handles BorrowedGroupBook.Layout
        ' And does not short-circuit, so all three conditions are evaluated each time. An empty
        ' group, a minimized window or a hidden PaneauEmprunt leaves every control exactly as it
        ' was.
        If BorrowedGroupBook.Controls.Count > 0 And Me.WindowState <> FormWindowState.Minimized And PaneauEmprunt.Visible Then
            With BorrowedBookTitleValue
                ' A full-width value spans from the quarter mark to a right margin of Width/34.
                ' With Width 680 that gives 510 - 20 = 490 pixels, ending at 660, which mirrors
                ' the 20-pixel gutter on the right.
                .Width = BorrowedGroupBook.Width / 4 * 3 - (BorrowedGroupBook.Width / 34)
                .Left = BorrowedGroupBook.Width / 4
                .Top = BorrowedGroupBook.Height / 25 * 2
                ' Each layout pass builds a new Font, so the text size tracks whatever FindNewSize
                ' returns for PaneauEmprunt at that moment.
                .Font = New Font(BorrowedBookTitleValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                ' Nothing converts to 0 for the height, and WinForms treats a 0 dimension in
                ' MinimumSize or MaximumSize as unconstrained. Equal minimum and maximum widths
                ' therefore pin the width while leaving the height free.
                .MinimumSize = New Size(BorrowedGroupBook.Width / 4 * 3 - (BorrowedGroupBook.Width / 34), Nothing)
                .MaximumSize = New Size(BorrowedGroupBook.Width / 4 * 3 - (BorrowedGroupBook.Width / 34), Nothing)
                ' With the width pinned and AutoSize on, only the height follows the content. A
                ' long title grows downward instead of widening past the right margin.
                .AutoSize = True
            End With

            ' Captions sit in the left quarter, from Width/68 to Width/4. With Width 680 that is
            ' 10 to 170, so the caption ends where its value begins.
            With BorrowedBookTitleLabel
                .Left = BorrowedGroupBook.Width / 68
                .Top = BorrowedGroupBook.Height / 25 * 2
                .Font = New Font(BorrowedBookTitleLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                ' This must follow the value's layout: the caption takes the height the value
                ' reached after AutoSize. That height depends on the value's font and text set
                ' just above.
                .Height = BorrowedBookTitleValue.Height
            End With

            With BorrowedBookAuthorValue
                .Width = BorrowedGroupBook.Width / 4 * 3 - (BorrowedGroupBook.Width / 34)
                .Left = BorrowedGroupBook.Width / 4
                ' Rows are placed at fixed fractions of Height. For this box the rows fall at
                ' 2/25, 11/50, 9/25, 1/2, 16/25 and 4/5, which is 20, 55, 90, 125, 160 and 200
                ' with Height 250.
                .Top = BorrowedGroupBook.Height / 50 * 11
                .Font = New Font(BorrowedBookAuthorValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupBook.Width / 4 * 3 - (BorrowedGroupBook.Width / 34), Nothing)
                .MaximumSize = New Size(BorrowedGroupBook.Width / 4 * 3 - (BorrowedGroupBook.Width / 34), Nothing)
                .AutoSize = True
            End With

            With BorrowedBookAuthorLabel
                .Left = BorrowedGroupBook.Width / 68
                .Top = BorrowedGroupBook.Height / 50 * 11
                .Font = New Font(BorrowedBookAuthorLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Height = BorrowedBookAuthorValue.Height
            End With

            ' Half-width rows hold two pairs per line. The left value is only Width/4 - Width/68
            ' wide, so with Width 680 it spans 170 to 330 and leaves room for a second caption at
            ' the midpoint.
            With BorrowedBookEditorValue
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Left = BorrowedGroupBook.Width / 4
                .Top = BorrowedGroupBook.Height / 25 * 9
                .Font = New Font(BorrowedBookEditorValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .MaximumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .AutoSize = True
            End With

            With BorrowedBookEditorLabel
                .Left = BorrowedGroupBook.Width / 68
                .Top = BorrowedGroupBook.Height / 25 * 9
                .Font = New Font(BorrowedBookEditorLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Height = BorrowedBookEditorValue.Height
            End With

            With BorrowedBookGenreValue
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                ' The right-hand value starts at 3/4 of Width less Width/68. With Width 680 it
                ' spans 500 to 660 and ends on the same right edge as the full-width values.
                .Left = BorrowedGroupBook.Width / 4 * 3 - BorrowedGroupBook.Width / 68
                .Top = BorrowedGroupBook.Height / 25 * 9
                .Font = New Font(BorrowedBookGenreValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .MaximumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .AutoSize = True
            End With

            With BorrowedBookGenreLabel
                ' The second caption starts at the midpoint, 340 for Width 680. It is 160 wide and
                ' meets its value at 500.
                .Left = BorrowedGroupBook.Width / 2
                .Top = BorrowedGroupBook.Height / 25 * 9
                .Font = New Font(BorrowedBookGenreLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Height = BorrowedBookGenreValue.Height
            End With

            With BorrowedBookLocValue
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Left = BorrowedGroupBook.Width / 4
                .Top = BorrowedGroupBook.Height / 2
                .Font = New Font(BorrowedBookLocValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .MaximumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .AutoSize = True
            End With

            With BorrowedBookLocLabel
                .Left = BorrowedGroupBook.Width / 68
                .Top = BorrowedGroupBook.Height / 2
                .Font = New Font(BorrowedBookLocLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Height = BorrowedBookLocValue.Height
            End With

            ' The same right-hand position as the genre value, one row lower at Height/2.
            With BorrowedBookDeweyValue
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Left = BorrowedGroupBook.Width / 4 * 3 - BorrowedGroupBook.Width / 68
                .Top = BorrowedGroupBook.Height / 2
                .Font = New Font(BorrowedBookDeweyValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .MaximumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .AutoSize = True
            End With

            With BorrowedBookDeweyLabel
                .Left = BorrowedGroupBook.Width / 2
                .Top = BorrowedGroupBook.Height / 2
                .Font = New Font(BorrowedBookDeweyLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Height = BorrowedBookDeweyValue.Height
            End With

            ' The state row splits unevenly: a quarter-width value on the left and a wider detail
            ' area on the right, all sharing the top Height/25*16.
            With BorrowedBookStateValue
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Left = BorrowedGroupBook.Width / 4
                .Top = BorrowedGroupBook.Height / 25 * 16
                .Font = New Font(BorrowedBookStateValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .MaximumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .AutoSize = True
            End With

            With BorrowedBookStateLabel
                .Left = BorrowedGroupBook.Width / 68
                .Top = BorrowedGroupBook.Height / 25 * 16
                .Font = New Font(BorrowedBookStateLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Height = BorrowedBookStateValue.Height
            End With

            ' Unlike the other values, this one gets a fixed Width and Height and is never
            ' auto-sized. Its text does not change its bounds.
            With BorrowedBookStateDetailValue
                ' 47/136 of Width starting at 5/8 of Width. With Width 680 that is 235 wide from
                ' 425, ending at 660 like the other right-aligned values.
                .Width = BorrowedGroupBook.Width / 136 * 47
                .Left = BorrowedGroupBook.Width / 8 * 5
                .Top = BorrowedGroupBook.Height / 25 * 16
                ' The area is 6/25 of Height tall, so with Height 250 it covers 160 to 220. That
                ' stops just above the next row at 200 only if the content below starts further
                ' down; the reference row begins at 4/5 of Height.
                .Height = BorrowedGroupBook.Height / 25 * 6
                .Font = New Font(BorrowedBookStateDetailValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
            End With

            With BorrowedBookStateDetailLabel
                .Left = BorrowedGroupBook.Width / 2
                .Top = BorrowedGroupBook.Height / 25 * 16
                .Font = New Font(BorrowedBookStateDetailLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                ' The caption fills only the eighth of Width between the midpoint and the detail
                ' area, one pixel short. With Width 680 it is 84 pixels wide, from 340 to 424.
                .Width = (BorrowedGroupBook.Width / 8) - 1
                ' The caption borrows the state value's height, because the detail area beside it
                ' has a fixed height.
                .Height = BorrowedBookStateValue.Height
            End With

            With BorrowedBookRefValue
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Left = BorrowedGroupBook.Width / 4
                ' Height/5*4 and the caption's Height/25*20 are the same fraction (0.8). The two
                ' stay aligned even though they are written differently.
                .Top = BorrowedGroupBook.Height / 5 * 4
                .Font = New Font(BorrowedBookRefValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .MaximumSize = New Size(BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68), Nothing)
                .AutoSize = True
            End With

            With BorrowedBookRefLabel
                .Left = BorrowedGroupBook.Width / 68
                .Top = BorrowedGroupBook.Height / 25 * 20
                .Font = New Font(BorrowedBookRefLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupBook.Width / 4 - (BorrowedGroupBook.Width / 68)
                .Height = BorrowedBookRefValue.Height
            End With


        End If
    End Sub
    ''' <summary>
    ''' Applies the same column scheme to BorrowedGroupEmprunt, under the same guards, but with rows
    ''' spaced in seventeenths of the group's height.
    ''' </summary>
    Private Sub BorrowedGroupEmpruntLayout(sender As Object, e As LayoutEventArgs) Handles BorrowedGroupEmprunt.Layout
        If BorrowedGroupEmprunt.Controls.Count > 0 And Me.WindowState <> FormWindowState.Minimized And PaneauEmprunt.Visible Then
            With BorrowerValue
                .Width = BorrowedGroupEmprunt.Width / 4 * 3 - (BorrowedGroupEmprunt.Width / 34)
                .Left = BorrowedGroupEmprunt.Width / 4
                ' Rows fall at 2/17, 5/17, 8/17 and 11/17 of Height. With Height 170 the tops are
                ' 20, 50, 80 and 110.
                .Top = BorrowedGroupEmprunt.Height / 17 * 2
                .Font = New Font(BorrowerValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupEmprunt.Width / 4 * 3 - (BorrowedGroupEmprunt.Width / 34), Nothing)
                .MaximumSize = New Size(BorrowedGroupEmprunt.Width / 4 * 3 - (BorrowedGroupEmprunt.Width / 34), Nothing)
                .AutoSize = True
            End With

            With BorrowerLabel
                .Left = BorrowedGroupEmprunt.Width / 68
                .Top = BorrowedGroupEmprunt.Height / 17 * 2
                .Font = New Font(BorrowerLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68)
                ' The caption takes its height from BorrowerValue, which was just auto-sized
                ' above, so this order must be kept.
                .Height = BorrowerValue.Height
            End With

            With BorrowerPseudoValue
                .Width = BorrowedGroupEmprunt.Width / 4 * 3 - (BorrowedGroupEmprunt.Width / 34)
                .Left = BorrowedGroupEmprunt.Width / 4
                .Top = BorrowedGroupEmprunt.Height / 17 * 5
                .Font = New Font(BorrowerPseudoValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupEmprunt.Width / 4 * 3 - (BorrowedGroupEmprunt.Width / 34), Nothing)
                .MaximumSize = New Size(BorrowedGroupEmprunt.Width / 4 * 3 - (BorrowedGroupEmprunt.Width / 34), Nothing)
                .AutoSize = True
            End With

            With BorrowerPseudoLabel
                .Left = BorrowedGroupEmprunt.Width / 68
                .Top = BorrowedGroupEmprunt.Height / 17 * 5
                .Font = New Font(BorrowerPseudoLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68)
                .Height = BorrowerPseudoValue.Height
            End With

            ' From this row on, each line holds two half-width pairs: caption and value on the
            ' left, then a second caption at Width/2 and its value ending Width/34 from the right
            ' edge.
            With BorrowerAgeValue
                .Width = BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68)
                .Left = BorrowedGroupEmprunt.Width / 4
                .Top = BorrowedGroupEmprunt.Height / 17 * 8
                .Font = New Font(BorrowerAgeValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68), Nothing)
                .MaximumSize = New Size(BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68), Nothing)
                .AutoSize = True
            End With

            With BorrowerAgeLabel
                .Left = BorrowedGroupEmprunt.Width / 68
                .Top = BorrowedGroupEmprunt.Height / 17 * 8
                .Font = New Font(BorrowerAgeLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68)
                .Height = BorrowerAgeValue.Height
            End With

            With BorrowerSexeValue
                .Width = BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68)
                ' With Width 680 this value spans 500 to 660, directly after the caption that
                ' starts at the midpoint.
                .Left = BorrowedGroupEmprunt.Width / 4 * 3 - BorrowedGroupEmprunt.Width / 68
                .Top = BorrowedGroupEmprunt.Height / 17 * 8
                .Font = New Font(BorrowerSexeValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68), Nothing)
                .MaximumSize = New Size(BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68), Nothing)
                .AutoSize = True
            End With

            With BorrowerSexeLabel
                .Left = BorrowedGroupEmprunt.Width / 2
                .Top = BorrowedGroupEmprunt.Height / 17 * 8
                .Font = New Font(BorrowerSexeLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68)
                .Height = BorrowerSexeValue.Height
            End With

            ' Role and class repeat the age and sexe geometry one row lower, at Height/17*11.
            With BorrowerRoleValue
                .Width = BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68)
                .Left = BorrowedGroupEmprunt.Width / 4
                .Top = BorrowedGroupEmprunt.Height / 17 * 11
                .Font = New Font(BorrowerRoleValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68), Nothing)
                .MaximumSize = New Size(BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68), Nothing)
                .AutoSize = True
            End With

            With BorrowerRoleLabel
                .Left = BorrowedGroupEmprunt.Width / 68
                .Top = BorrowedGroupEmprunt.Height / 17 * 11
                .Font = New Font(BorrowerRoleLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68)
                .Height = BorrowerRoleValue.Height
            End With

            With BorrowerClassValue
                .Width = BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68)
                .Left = BorrowedGroupEmprunt.Width / 4 * 3 - BorrowedGroupEmprunt.Width / 68
                .Top = BorrowedGroupEmprunt.Height / 17 * 11
                .Font = New Font(BorrowerClassValue.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68), Nothing)
                .MaximumSize = New Size(BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68), Nothing)
                .AutoSize = True
            End With

            ' The caption starts at the midpoint, and its height follows BorrowerClassValue, which
            ' was laid out just before.
            With BorrowerClassLabel
                .Left = BorrowedGroupEmprunt.Width / 2
                .Top = BorrowedGroupEmprunt.Height / 17 * 11
                .Font = New Font(BorrowerClassLabel.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Bold)
                .Width = BorrowedGroupEmprunt.Width / 4 - (BorrowedGroupEmprunt.Width / 68)
                .Height = BorrowerClassValue.Height
            End With
        End If
    End Sub
    ''' <summary>
    ''' Repaints a single filled rounded rectangle on every Paint of PaneauInventaire, with all of
    ''' its bounds derived from the panel's current size.
    ''' </summary>
    Private Sub PaneauInventairePaint(sender As Object, e As PaintEventArgs) Handles PaneauInventaire.Paint
        ' The rectangle starts at x = W/10 and y = H/50, is 14/16 of W wide and 5/40 of H tall,
        ' and 10 is passed as the last argument. With a panel of 800 by 600 it spans x 80 to 780
        ' and y 12 to 87.
        FillRoundedRectangle(e.Graphics, New Rectangle(PaneauInventaire.Width / 10, PaneauInventaire.Height / 50, PaneauInventaire.Width / 16 * 14, PaneauInventaire.Height / 40 * 5), Brushes.Indigo, 10)
    End Sub
End Class
