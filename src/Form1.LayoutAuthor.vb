' Lays out the author details panel in proportion to its current size and paints a rounded indigo
' band on the search panel. Whenever PaneauAuteur raises Layout, every child gets a position,
' width and font computed as fractions of the panel's width W and height H. Labels sit in a left
' column (0 to W/4) and values in the column starting at W/4. Each value label fixes its width and
' lets AutoSize choose its height, and its caption label then copies that height, so each value
' must be placed before its caption. The Paint handler recomputes its rectangle from the search
' panel's size on every repaint.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Layout"


    ''' <summary>
    ''' Skips layout while the panel has no children, the form is minimized or the panel is hidden.
    ''' Every "/" gives a Double, and the property assignments convert it to Integer with rounding
    ''' to nearest (ties to even), so edges can shift by a pixel between sizes.
    ''' </summary>
    Private Sub PaneauAuteurLayout(sender As Object, e As LayoutEventArgs) Handles PaneauAuteur.Layout
        If PaneauAuteur.Controls.Count > 0 And Me.WindowState <> FormWindowState.Minimized And PaneauAuteur.Visible = True Then
            ' The back button sits in the top-left corner, with a W/70 margin that matches the
            ' side margin kept by the name value.
            With BackHomeAuthor
                .Top = PaneauAuteur.Height / 50
                .Width = PaneauAuteur.Width / 14
                .Height = PaneauAuteur.Height / 10
                .Left = PaneauAuteur.Width / 70
            End With


            ' For example, with W = 700 the name value gets width 525 - 20 = 505 and starts at
            ' 175, so it ends at 680.
            With AuthorNameValue
                .Width = PaneauAuteur.Width / 4 * 3 - PaneauAuteur.Width / 35  '(1 / 35 = 1 /70 * 2 = Balance Left / right
                .Left = PaneauAuteur.Width / 4
                .Top = PaneauAuteur.Height / 50
                ' A new Font is built on every layout pass: regular for values and bold for
                ' captions, with the size returned by FindNewSize for base size 8.25 and this
                ' panel.
                .Font = New Font(AuthorNameValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                ' Setting MinimumSize and MaximumSize to the same width pins the width. A height
                ' of 0 leaves the height unbounded, so AutoSize can only grow the control downward
                ' to wrap long text.
                .MinimumSize = New Size(PaneauAuteur.Width / 4 * 3 - PaneauAuteur.Width / 35, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 4 * 3 - PaneauAuteur.Width / 35, 0)
                .AutoSize = True
            End With

            With AuthorNameLabel
                .Left = 0
                .Top = PaneauAuteur.Height / 50
                .Font = New Font(AuthorNameLabel.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 4
                ' Copies the value's height, which AutoSize has just settled, so the caption stays
                ' as tall as its wrapped value.
                .Height = AuthorNameValue.Height
            End With


            ' The date row is built on a W/64 grid. Day is 16 to 18, separator 18 to 19, month 19
            ' to 21, separator 21 to 22, year 22 to 26 and era 28 to 32, all in sixty-fourths of
            ' W. With W = 640 that is day 160 to 180, month 190 to 210, year 220 to 260 and era
            ' 280 to 320.
            With AuthorBirthDayValue
                .Width = PaneauAuteur.Width / 32
                .Left = PaneauAuteur.Width / 4
                .Top = PaneauAuteur.Height / 10
                .Font = New Font(AuthorBirthDayValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 32, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 32, 0)
                .AutoSize = True
            End With

            With AuthorBirthDateLabel
                ' The Name property is assigned again on every layout pass.
                .Name = "AuthorBirthDateLabel"
                .Left = 0
                .Top = PaneauAuteur.Height / 10
                .Font = New Font(AuthorBirthDateLabel.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 4
                .Height = AuthorBirthDayValue.Height
            End With

            With AuthorBirthMonthValue
                .Width = PaneauAuteur.Width / 32
                .Left = PaneauAuteur.Width / 64 * 19
                .Top = PaneauAuteur.Height / 10
                .Font = New Font(AuthorBirthMonthValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 32, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 32, 0)
                .AutoSize = True
            End With

            With DateSeparatorLabel1
                ' The +1 offset and the -2 width leave a one-pixel gap on each side of the
                ' separator inside its W/64 slot. With W = 640 it spans 181 to 189.
                .Left = PaneauAuteur.Width / 64 * 18 + 1
                .Top = PaneauAuteur.Height / 10
                .Font = New Font(DateSeparatorLabel1.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 64 - 2
                .Height = AuthorBirthMonthValue.Height
            End With

            With AuthorBirthYearValue
                .Width = PaneauAuteur.Width / 16
                ' 11W/32 equals 22W/64, right after the second separator's slot.
                .Left = PaneauAuteur.Width / 32 * 11
                .Top = PaneauAuteur.Height / 10
                .Font = New Font(AuthorBirthYearValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 16, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 16, 0)
                .AutoSize = True
            End With

            With DateSeparatorLabel2
                .Left = PaneauAuteur.Width / 64 * 21 + 1
                .Top = PaneauAuteur.Height / 10
                .Font = New Font(DateSeparatorLabel2.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 64 - 2
                .Height = AuthorBirthYearValue.Height
            End With

            With AuthorBirthEraValue
                .Width = PaneauAuteur.Width / 16
                ' 14W/32 equals 28W/64, which leaves a gap of two sixty-fourths after the year
                ' with no separator. The era value ends exactly at W/2.
                .Left = PaneauAuteur.Width / 32 * 14
                .Top = PaneauAuteur.Height / 10
                .Font = New Font(AuthorBirthEraValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 16, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 16, 0)
                .AutoSize = True
            End With

            ' Takes the right half of the birth date row, inset one pixel on each side, and uses
            ' the year value's height.
            With AuthorPicLabel
                .Left = PaneauAuteur.Width / 2 + 1
                .Top = PaneauAuteur.Height / 10
                .Font = New Font(AuthorPicLabel.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 2 - 2
                .Height = AuthorBirthYearValue.Height
            End With

            With AuthorBirthPlaceValue
                .Width = PaneauAuteur.Width / 4
                .Left = PaneauAuteur.Width / 4
                ' From here on, rows step down by 4H/50: at 9, 13, 17, 21, 25 (H/2) and 29
                ' fiftieths of H.
                .Top = PaneauAuteur.Height / 50 * 9
                .Font = New Font(AuthorBirthPlaceValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 4, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 4, 0)
                .AutoSize = True
            End With

            With AuthorBirthPlaceLabel
                .Left = 0
                .Top = PaneauAuteur.Height / 50 * 9
                .Font = New Font(AuthorBirthPlaceLabel.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 4
                .Height = AuthorBirthPlaceValue.Height
            End With

            With AuthorPic
                .Top = PaneauAuteur.Height / 50 * 9
                .Width = PaneauAuteur.Width / 4
                ' Starts at 5W/8 with width W/4, so the picture is centred in the right half,
                ' around 3W/4. It runs from 9H/50 (18H/100) down to 61H/100, beside the birth
                ' place, death date, death place and nationality rows.
                .Left = PaneauAuteur.Width / 2 + PaneauAuteur.Width / 8
                .Height = PaneauAuteur.Height / 100 * 43
            End With

            With AuthorDeathDayValue
                .Width = PaneauAuteur.Width / 32
                .Left = PaneauAuteur.Width / 4
                .Top = PaneauAuteur.Height / 50 * 13
                .Font = New Font(AuthorDeathDayValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 32, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 32, 0)
                .AutoSize = True
            End With

            With AuthorDeathDateLabel
                .Left = 0
                .Top = PaneauAuteur.Height / 50 * 13
                .Font = New Font(AuthorDeathDateLabel.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 4
                .Height = AuthorDeathDayValue.Height
            End With

            With AuthorDeathMonthValue
                .Width = PaneauAuteur.Width / 32
                .Left = PaneauAuteur.Width / 64 * 19
                .Top = PaneauAuteur.Height / 50 * 13
                .Font = New Font(AuthorDeathMonthValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 32, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 32, 0)
                .AutoSize = True
            End With

            With DateSeparatorLabel3
                .Left = PaneauAuteur.Width / 64 * 18 + 1
                .Top = PaneauAuteur.Height / 50 * 13
                .Font = New Font(DateSeparatorLabel3.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 64 - 2
                .Height = AuthorDeathMonthValue.Height
            End With

            With AuthorDeathYearValue
                .Width = PaneauAuteur.Width / 16
                .Left = PaneauAuteur.Width / 32 * 11
                .Top = PaneauAuteur.Height / 50 * 13
                .Font = New Font(AuthorDeathYearValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 16, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 16, 0)
                .AutoSize = True
            End With

            With DateSeparatorLabel4
                .Left = PaneauAuteur.Width / 64 * 21 + 1
                .Top = PaneauAuteur.Height / 50 * 13
                .Font = New Font(DateSeparatorLabel4.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 64 - 2
                .Height = AuthorDeathYearValue.Height
            End With

            With AuthorDeathEraValue
                .Width = PaneauAuteur.Width / 16
                .Left = PaneauAuteur.Width / 32 * 14
                .Top = PaneauAuteur.Height / 50 * 13
                .Font = New Font(AuthorDeathEraValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 16, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 16, 0)
                .AutoSize = True
            End With

            ' Placed at 33W/64, just right of the midpoint on the death date row, one sixty-fourth
            ' past where the era value ends. Its height follows the death era value, which is laid
            ' out just above.
            With AuthorDead
                .Left = PaneauAuteur.Width / 64 * 33
                .Width = PaneauAuteur.Width / 32
                .Top = PaneauAuteur.Height / 50 * 13
                ' The death era value must already be auto-sized here, or this control takes its
                ' previous height.
                .Height = AuthorDeathEraValue.Height
            End With

            With AuthorDeathPlaceValue
                .Width = PaneauAuteur.Width / 4
                .Left = PaneauAuteur.Width / 4
                .Top = PaneauAuteur.Height / 50 * 17
                .Font = New Font(AuthorDeathPlaceValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 4, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 4, 0)
                .AutoSize = True
            End With

            With AuthorDeathPlaceLabel
                .Left = 0
                .Top = PaneauAuteur.Height / 50 * 17
                .Font = New Font(AuthorDeathPlaceLabel.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 4
                .Height = AuthorDeathPlaceValue.Height
            End With

            With AuthorNationalityValue
                .Width = PaneauAuteur.Width / 4
                .Left = PaneauAuteur.Width / 4
                .Top = PaneauAuteur.Height / 50 * 21
                .Font = New Font(AuthorNationalityValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 4, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 4, 0)
                .AutoSize = True
            End With

            With AuthorNationalityLabel
                .Left = 0
                .Top = PaneauAuteur.Height / 50 * 21
                .Font = New Font(AuthorNationalityLabel.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 4
                .Height = AuthorNationalityValue.Height
            End With


            ' H/2 equals 25H/50, so this row keeps the 4H/50 spacing.
            With AuthorWikiValue
                .Width = PaneauAuteur.Width / 4
                .Left = PaneauAuteur.Width / 4
                .Top = PaneauAuteur.Height / 2
                .Font = New Font(AuthorWikiValue.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 4, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 4, 0)
                .AutoSize = True
            End With

            With AuthorWikiLabel
                .Left = 0
                .Top = PaneauAuteur.Height / 2
                .Font = New Font(AuthorWikiLabel.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Bold)
                .Width = PaneauAuteur.Width / 4
                .Height = AuthorWikiValue.Height
            End With

            ' The button follows the same pinned-width, auto-height rule as the value labels, in
            ' the value column of the last row at 29H/50.
            With ButtonAuthor
                .Width = PaneauAuteur.Width / 4
                .Left = PaneauAuteur.Width / 4
                .Top = PaneauAuteur.Height / 50 * 29
                .Font = New Font(ButtonAuthor.Font.Name, FindNewSize(8.25F, PaneauAuteur), FontStyle.Regular)
                .MinimumSize = New Size(PaneauAuteur.Width / 4, 0)
                .MaximumSize = New Size(PaneauAuteur.Width / 4, 0)
                .AutoSize = True
            End With

        End If
    End Sub

    ''' <summary>
    ''' Runs on every repaint of the search panel, so the band follows the current size without any
    ''' separate resize handling.
    ''' </summary>
    Private Sub PaneauRecherchePaint(sender As Object, e As PaintEventArgs) Handles PaneauRecherche.Paint
        ' The band starts at W/10 and H/50 and is 7W/8 wide and H/8 tall (14/16 and 5/40). Its
        ' right edge is at 39W/40, so the left gap is four times the right gap. With W = 800 and H
        ' = 400 the rectangle is x 80, y 8, width 700, height 50. The Double results are converted
        ' to the Integer arguments of Rectangle, and the 10 is passed unchanged to
        ' FillRoundedRectangle.
        FillRoundedRectangle(e.Graphics, New Rectangle(PaneauRecherche.Width / 10, PaneauRecherche.Height / 50, PaneauRecherche.Width / 16 * 14, PaneauRecherche.Height / 40 * 5), Brushes.Indigo, 10)
    End Sub
#End Region


End Class
