' Lays out the return panel and the lend panel by computing every control's position, size and
' font from the current width and height of its panel, so both forms scale with the window. The
' two Layout handlers are the entry points, and each skips its work while the panel is empty,
' hidden or the form is minimized. On the return panel each value control is sized before its
' caption label, because the label copies the value's height. On the lend panel the group boxes
' are placed before the lend button, whose left edge is taken from the lower group's right edge.
' ReturnTableResize splits the grid's width among its columns.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.IO.Compression
Imports System.Drawing.Image


Partial Public Class Form1
    Inherits Form


    ''' <summary>
    ''' Runs on every size change of the return panel. Refresh invalidates the panel and its
    ''' children and repaints them at once, instead of waiting for the next paint message.
    ''' </summary>
    Private Sub PaneauRetourResize(sender As Object, e As EventArgs) Handles PaneauRetour.Resize
        PaneauRetour.Refresh()
    End Sub

    ''' <summary>
    ''' Splits the grid width in 64ths as 3, 16, 16, 6, 13 and 10 shares, which add up to 64, minus
    ''' one pixel per column. For example, a width of 640 gives 29, 159, 159, 59, 129 and 99, which
    ''' is 634 in total.
    ''' </summary>
    Private Sub ReturnTableResize(sender As Object, e As EventArgs)
        ' Skips grids that have no columns yet. Once any column exists, indexes 0 through 5
        ' require at least six columns.
        If ReturnTable.ColumnCount > 0 Then
            ' The / operator yields a Double, and assigning it to the Integer Width rounds to the
            ' nearest whole pixel, with halves going to the even number.
            ReturnTable.Columns(0).Width = ReturnTable.Width / 64 * 3 - 1
            ReturnTable.Columns(1).Width = ReturnTable.Width / 64 * 16 - 1
            ReturnTable.Columns(2).Width = ReturnTable.Width / 64 * 16 - 1
            ReturnTable.Columns(3).Width = ReturnTable.Width / 64 * 6 - 1
            ReturnTable.Columns(4).Width = ReturnTable.Width / 64 * 13 - 1
            ReturnTable.Columns(5).Width = ReturnTable.Width / 64 * 10 - 1
        End If
    End Sub

    ''' <summary>
    ''' Places the return form on a grid of fractions of the panel. Captions sit in the first
    ''' quarter of the width and values start at W/4. Rows step down by 3/50 of the height, and a
    ''' font size is taken from FindNewSize for each control.
    ''' </summary>
    Private Sub PaneauRetourLayout(sender As Object, e As LayoutEventArgs) Handles PaneauRetour.Layout
        ' With no child controls, a hidden panel or a minimized window there is nothing useful to
        ' size, so the whole pass is skipped. And evaluates all three tests before deciding.
        If PaneauRetour.Controls.Count > 0 And WindowState <> FormWindowState.Minimized And PaneauRetour.Visible Then

            ' Back button in the top-left corner. Its W/70 left margin reappears as the right
            ' margin subtracted from the wide value fields below.
            With BackHomeRetour
                .Top = PaneauRetour.Height / 50
                .Width = PaneauRetour.Width / 14
                .Height = PaneauRetour.Height / 10
                .Left = PaneauRetour.Width / 70
            End With


            ' Spans from W/8 to W/8 + 13W/16 = 15W/16 and sits at 3% of the height, above the book
            ' ID row at 9%.
            With ReturnInfoLabel
                .Left = PaneauRetour.Width / 40 * 5
                .Top = PaneauRetour.Height / 100 * 3
                .Width = PaneauRetour.Width / 16 * 13
                ' Uses a base size of 14 instead of the 8.25 used for every other control in this
                ' panel.
                .Font = New Font(ReturnInfoLabel.Font.Name, FindNewSize(14, PaneauRetour), FontStyle.Italic)
                ' Setting the minimum and maximum widths to the same value, with height 0, pins
                ' the width while AutoSize is free to grow the height, so long text wraps
                ' downward.
                .MinimumSize = New Size(PaneauRetour.Width / 16 * 13, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 16 * 13, 0)
                .AutoSize = True
            End With


            ' The book ID value covers 15W/40 to 25W/40, which leaves a W/40 gap before the search
            ' button at 26W/40. It is set before its label, which reads its height.
            With ReturnBookIDValue
                .Width = PaneauRetour.Width / 4
                .Left = PaneauRetour.Width / 40 * 15
                .Top = PaneauRetour.Height / 100 * 9
                .Font = New Font(ReturnBookIDValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4, 0)
                .AutoSize = True
            End With


            With ReturnBookIDLabel
                .Left = PaneauRetour.Width / 40 * 5
                .Top = PaneauRetour.Height / 100 * 9
                .Font = New Font(ReturnBookIDLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 1
                ' Copies the value's auto-sized height so the bold caption stays level with a
                ' value that has wrapped onto several lines.
                .Height = ReturnBookIDValue.Height
            End With


            With ReturnBookIDSearch
                .Left = PaneauRetour.Width / 40 * 26
                .Width = PaneauRetour.Width / 16
                .Height = PaneauRetour.Height / 100 * 5
                ' 33/400 of the height is 8.25%, just above the 9% row top, and the button is 5%
                ' of the height tall.
                .Top = PaneauRetour.Height / 400 * 33
            End With


            ' Top at 4/25 = 8/50 and height 11/50, so the grid ends at 19/50, one fiftieth above
            ' the title row at 2/5 = 20/50. Left is not changed here.
            With ReturnTable
                .Top = PaneauRetour.Height / 25 * 4
                .Height = PaneauRetour.Height / 50 * 11
                .Width = PaneauRetour.Width - 4 'size horiz
                .Font = New Font(ReturnTable.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
            End With

            '#############title
            With ReturnBookTitleValue
                ' Wide values run from W/4 to the right edge minus W/70. With W = 700 that gives
                ' 525 - 10 = 515 wide, ending at 690.
                .Width = PaneauRetour.Width / 4 * 3 - PaneauRetour.Width / 70
                .Left = PaneauRetour.Width / 4
                ' Row tops in fiftieths of the height: title 20, author 23, editor and genre 26,
                ' location and Dewey 29, state 32, ref 35, borrower 38, separator 41, new state
                ' 43, confirm 46.
                .Top = PaneauRetour.Height / 5 * 2
                .Font = New Font(ReturnBookTitleValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4 * 3 - PaneauRetour.Width / 70, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4 * 3 - PaneauRetour.Width / 70, 0)
                .AutoSize = True
            End With
            With ReturnBookTitleLabel
                .Left = 0
                .Top = PaneauRetour.Height / 5 * 2
                .Font = New Font(ReturnBookTitleLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 1
                .Height = ReturnBookTitleValue.Height
            End With

            '##############author
            With ReturnBookAuthorValue
                .Width = PaneauRetour.Width / 4 * 3 - PaneauRetour.Width / 70
                .Left = PaneauRetour.Width / 4
                .Top = PaneauRetour.Height / 50 * 23
                .Font = New Font(ReturnBookAuthorValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4 * 3 - PaneauRetour.Width / 70, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4 * 3 - PaneauRetour.Width / 70, 0)
                .AutoSize = True
            End With
            With ReturnBookAuthorLabel
                .Left = 0
                .Top = PaneauRetour.Height / 50 * 23
                .Font = New Font(ReturnBookAuthorLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 1
                .Height = ReturnBookAuthorValue.Height
            End With

            '############editor
            With ReturnBookEditorValue
                ' Rows with two fields put the first value in the second quarter of the width and
                ' a second caption and value pair in the right half.
                .Width = PaneauRetour.Width / 4
                .Left = PaneauRetour.Width / 4
                .Top = PaneauRetour.Height / 50 * 26
                .Font = New Font(ReturnBookEditorValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4, 0)
                .AutoSize = True
            End With
            With ReturnBookEditorLabel
                .Left = 0
                .Top = PaneauRetour.Height / 50 * 26
                .Font = New Font(ReturnBookEditorLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 1
                .Height = ReturnBookEditorValue.Height
            End With

            '########genre
            With ReturnBookGenreValue
                ' The right-column value starts at 3W/4 and stops W/70 short of the panel edge,
                ' matching the wide values.
                .Width = PaneauRetour.Width / 4 - PaneauRetour.Width / 70
                .Left = PaneauRetour.Width / 4 * 3
                .Top = PaneauRetour.Height / 50 * 26
                .Font = New Font(ReturnBookGenreValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4 - PaneauRetour.Width / 70, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4 - PaneauRetour.Width / 70, 0)
                .AutoSize = True
            End With
            With ReturnBookGenreLabel
                ' Right-column captions start at W/2 + 1 and are W/4 - 2 wide, so they end at 3W/4
                ' - 1, one pixel before their value.
                .Left = PaneauRetour.Width / 2 + 1
                .Top = PaneauRetour.Height / 50 * 26
                .Font = New Font(ReturnBookGenreLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 2
                .Height = ReturnBookGenreValue.Height
            End With


            '###############loc
            With ReturnBookLocValue
                .Width = PaneauRetour.Width / 4
                .Left = PaneauRetour.Width / 4
                .Top = PaneauRetour.Height / 50 * 29
                .Font = New Font(ReturnBookLocValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4, 0)
                .AutoSize = True
            End With
            With ReturnBookLocLabel
                .Left = 0
                .Top = PaneauRetour.Height / 50 * 29
                .Font = New Font(ReturnBookLocLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 1
                .Height = ReturnBookLocValue.Height
            End With
            '##############dewey
            With ReturnBookDeweyValue
                .Width = PaneauRetour.Width / 4 - PaneauRetour.Width / 70
                .Left = PaneauRetour.Width / 4 * 3
                .Top = PaneauRetour.Height / 50 * 29
                .Font = New Font(ReturnBookDeweyValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4 - PaneauRetour.Width / 70, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4 - PaneauRetour.Width / 70, 0)
                .AutoSize = True
            End With
            With ReturnBookDeweyLabel
                .Left = PaneauRetour.Width / 2 + 1
                .Top = PaneauRetour.Height / 50 * 29
                .Font = New Font(ReturnBookDeweyLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 2
                .Height = ReturnBookDeweyValue.Height
            End With

            '##################################################################
            'Status info block
            '                 state

            With ReturnBookStateValue
                .Width = PaneauRetour.Width / 4
                .Left = PaneauRetour.Width / 4
                ' 16/25 equals 32/50, which continues the 3/50 spacing after the location row at
                ' 29/50.
                .Top = PaneauRetour.Height / 25 * 16
                .Font = New Font(ReturnBookStateValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4, 0)
                .AutoSize = True
            End With
            With ReturnBookStateLabel
                .Left = 0
                .Top = PaneauRetour.Height / 25 * 16
                .Font = New Font(ReturnBookStateLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 1
                .Height = ReturnBookStateValue.Height
            End With

            '               state ref

            With ReturnBookRefValue
                .Width = PaneauRetour.Width / 4
                .Left = PaneauRetour.Width / 4
                .Top = PaneauRetour.Height / 50 * 35
                .Font = New Font(ReturnBookRefValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4, 0)
                .AutoSize = True
            End With
            With ReturnBookRefLabel
                .Left = 0
                .Top = PaneauRetour.Height / 50 * 35
                .Font = New Font(ReturnBookRefLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 1
                .Height = ReturnBookRefValue.Height
            End With
            '               state Detail

            With ReturnBookStateDetailValue
                ' Unlike the other values, this box has a fixed height of H/10 rather than
                ' AutoSize. From 32/50 it reaches 37/50 in the right half, alongside the ref row.
                .Width = PaneauRetour.Width / 8 * 3 - PaneauRetour.Width / 70
                .Left = PaneauRetour.Width / 8 * 5
                .Font = New Font(ReturnBookStateDetailValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .Top = PaneauRetour.Height / 25 * 16
                .Height = PaneauRetour.Height / 10
            End With
            With ReturnBookStateDetailLabel
                .Left = PaneauRetour.Width / 2 + 1
                .Top = PaneauRetour.Height / 25 * 16
                .Font = New Font(ReturnBookStateDetailLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 8 - 2
                ' Takes its height from the state value on the left, because the detail value's
                ' own height is the fixed H/10.
                .Height = ReturnBookStateValue.Height
            End With

            '###############
            'Borrower Info
            With ReturnBorrowerValue
                .Width = PaneauRetour.Width / 4 * 3 - PaneauRetour.Width / 70
                .Left = PaneauRetour.Width / 4
                ' 19/25 equals 38/50, one 3/50 step below the ref row at 35/50.
                .Top = PaneauRetour.Height / 25 * 19
                .Font = New Font(ReturnBorrowerValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4 * 3 - PaneauRetour.Width / 70, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4 * 3 - PaneauRetour.Width / 70, 0)
                .AutoSize = True
            End With
            With ReturnBorrowerLabel
                .Left = 0
                .Top = PaneauRetour.Height / 25 * 19
                .Font = New Font(ReturnBorrowerLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 1
                .Height = ReturnBorrowerValue.Height
            End With


            '####Separators
            With ReturnSeparatorLabel
                ' A 4-pixel strip across the full width at 41/50, dividing the current-state and
                ' borrower rows from the new-state inputs at 43/50. Left is not changed here.
                .Width = PaneauRetour.Width 'size horiz
                .Height = 4
                .Top = PaneauRetour.Height / 50 * 41
            End With

            '###############
            ' newstate
            ' Set the position and size of the combo box.

            With ReturnBookNewStateValue
                .Width = PaneauRetour.Width / 4
                .Left = PaneauRetour.Width / 4
                .Top = PaneauRetour.Height / 50 * 43
                .Font = New Font(ReturnBookNewStateValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRetour.Width / 4, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4, 0)
                .AutoSize = True
            End With
            With ReturnBookNewStateLabel
                .Left = 0
                .Top = PaneauRetour.Height / 50 * 43
                .Font = New Font(ReturnBookNewStateLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 4 - 1
                .Height = ReturnBookNewStateValue.Height
            End With

            'new state details

            With ReturnBookNewStateDetailValue
                ' Same geometry as the current-state detail box, from 5W/8 to the W/70 right
                ' margin, with a fixed H/10 height. From 43/50 it reaches 48/50.
                .Width = PaneauRetour.Width / 8 * 3 - PaneauRetour.Width / 70
                .Left = PaneauRetour.Width / 8 * 5
                .Font = New Font(ReturnBookNewStateDetailValue.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)
                .Top = PaneauRetour.Height / 50 * 43
                .Height = PaneauRetour.Height / 10
            End With
            With ReturnBookNewStateDetailLabel
                .Left = PaneauRetour.Width / 2 + 1
                .Top = PaneauRetour.Height / 50 * 43
                .Font = New Font(ReturnBookNewStateDetailLabel.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Bold)
                .Width = PaneauRetour.Width / 8 - 2
                .Height = ReturnBookNewStateValue.Height
            End With
            ' Confirm

            With ReturnBookConfirm
                .Width = PaneauRetour.Width / 4
                .Left = PaneauRetour.Width / 4
                ' 23/25 equals 46/50. The button sits in the second quarter of the width, so it
                ' clears the new-state detail box, which starts at 5W/8.
                .Top = PaneauRetour.Height / 25 * 23
                .Font = New Font(ReturnBookConfirm.Font.Name, FindNewSize(8.25, PaneauRetour), FontStyle.Regular)

                .MinimumSize = New Size(PaneauRetour.Width / 4, 0)
                .MaximumSize = New Size(PaneauRetour.Width / 4, 0)
                .AutoSize = True
            End With

        End If
    End Sub

    ''' <summary>
    ''' Stacks two full-width group boxes and a row of two buttons on the lend panel, under the same
    ''' guard as the return panel.
    ''' </summary>
    Private Sub PaneauEmpruntLayout(sender As Object, e As LayoutEventArgs) Handles PaneauEmprunt.Layout
        If PaneauEmprunt.Controls.Count > 0 And WindowState <> FormWindowState.Minimized And PaneauEmprunt.Visible Then


            With BorrowedGroupBook
                .Top = PaneauEmprunt.Height / 50
                .Left = PaneauEmprunt.Width / 70
                ' A left edge of W/70 and a width of W minus W/35 leave equal W/70 margins on both
                ' sides.
                .Width = PaneauEmprunt.Width - PaneauEmprunt.Width / 35
                .Height = PaneauEmprunt.Height / 6 * 3

                .Font = New Font(BorrowedGroupBook.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
            End With

            With BorrowedGroupEmprunt
                ' With H = 600, the upper group covers 12 to 312 and this one starts at 324 and
                ' ends at 524. The buttons start at 5H/6 + 3H/50 = 536, which leaves H/50 of space
                ' below it.
                .Top = PaneauEmprunt.Height / 6 * 3 + PaneauEmprunt.Height / 25
                .Left = PaneauEmprunt.Width / 70
                .Width = PaneauEmprunt.Width - PaneauEmprunt.Width / 35
                .Height = PaneauEmprunt.Height / 6 * 2

                .Font = New Font(BorrowedGroupEmprunt.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
            End With

            With BorrowPrint
                ' Both buttons share this top and a width of W/4. Print is aligned to the left
                ' margin, and the lend button is aligned to the right.
                .Top = PaneauEmprunt.Height / 6 * 5 + PaneauEmprunt.Height / 50 * 3
                .Left = PaneauEmprunt.Width / 70
                .Width = PaneauEmprunt.Width / 4

                .Font = New Font(BorrowPrint.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(PaneauEmprunt.Width / 4, 0)
                .MaximumSize = New Size(PaneauEmprunt.Width / 4, 0)
                .AutoSize = True

            End With

            With BorrowButton
                .Top = PaneauEmprunt.Height / 6 * 5 + PaneauEmprunt.Height / 50 * 3
                .Width = PaneauEmprunt.Width / 4
                ' Right-aligns the button with the lower group box by reading its Right. This only
                ' holds because BorrowedGroupEmprunt is positioned earlier in the same pass.
                .Left = BorrowedGroupEmprunt.Right - PaneauEmprunt.Width / 4

                .Font = New Font(BorrowButton.Font.Name, FindNewSize(8.25, PaneauEmprunt), FontStyle.Regular)
                .MinimumSize = New Size(PaneauEmprunt.Width / 4, 0)
                .MaximumSize = New Size(PaneauEmprunt.Width / 4, 0)
                .AutoSize = True

            End With

        End If
    End Sub
End Class
