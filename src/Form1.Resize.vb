' Keeps the main form's grids and panels in proportion to their current size, and swaps button and
' flag images on Enter and Leave. Each grid handler recomputes every column width it sets as a
' fixed fraction of the grid's width on every run, so the proportions hold at any size. The two
' Layout handlers find child controls by Name, then move, size and re-font them, with
' PaneauTableau's Tag choosing which set is laid out. Every font size comes from FindNewSize with
' a base of 8.25. The image handlers come in Enter/Leave pairs that share state only through each
' control's Name and Tag.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Attributes"
#End Region

#Region "Panel resize"
    ''' <summary>
    ''' Refresh invalidates the panel and its children and repaints them at once, on every resize
    ''' step rather than at a later paint.
    ''' </summary>
    Private Sub PaneauInventaireResize(sender As Object, e As EventArgs) Handles PaneauInventaire.Resize
        PaneauInventaire.Refresh()
    End Sub


    ''' <summary>
    ''' Widths are fractions of the grid width in 64ths (2, 4, 14, 14, 14, 7, 7, totalling 62/64),
    ''' each less one pixel. "/" is floating-point division and the result is rounded when stored in
    ''' Width, so a 500-pixel grid gives column 0 500/64*2-1 = 14.625, stored as 15. The guard only
    ''' rules out an empty grid; the code expects at least seven columns.
    ''' </summary>
    Private Sub RemiseStockGridResize(sender As Object, e As EventArgs)
        If RemiseStockGridView.ColumnCount > 0 Then
            RemiseStockGridView.Columns.Item(0).Width = RemiseStockGridView.Width / 64 * 2 - 1
            RemiseStockGridView.Columns.Item(1).Width = RemiseStockGridView.Width / 64 * 4 - 1
            RemiseStockGridView.Columns.Item(2).Width = RemiseStockGridView.Width / 64 * 14 - 1
            RemiseStockGridView.Columns.Item(3).Width = RemiseStockGridView.Width / 64 * 14 - 1
            RemiseStockGridView.Columns.Item(4).Width = RemiseStockGridView.Width / 64 * 14 - 1
            RemiseStockGridView.Columns.Item(5).Width = RemiseStockGridView.Width / 64 * 7 - 1
            RemiseStockGridView.Columns.Item(6).Width = RemiseStockGridView.Width / 64 * 7 - 1
        End If
    End Sub


    ''' <summary>
    ''' Five columns in 64ths (2, 4, 20, 19, 19), totalling the full width before the one-pixel
    ''' cuts. For a 640-pixel grid this gives 19, 39, 199, 189 and 189, or 635 pixels in all.
    ''' </summary>
    Private Sub InventoryChangeGridViewResize(sender As Object, e As EventArgs)
        If InventoryChangeGridView.ColumnCount > 0 Then
            InventoryChangeGridView.Columns.Item(0).Width = InventoryChangeGridView.Width / 64 * 2 - 1
            InventoryChangeGridView.Columns.Item(1).Width = InventoryChangeGridView.Width / 64 * 4 - 1
            InventoryChangeGridView.Columns.Item(2).Width = InventoryChangeGridView.Width / 64 * 20 - 1
            InventoryChangeGridView.Columns.Item(3).Width = InventoryChangeGridView.Width / 64 * 19 - 1
            InventoryChangeGridView.Columns.Item(4).Width = InventoryChangeGridView.Width / 64 * 19 - 1

        End If
    End Sub


    Private Sub PaneauTableauLayout(sender As Object, e As LayoutEventArgs) Handles PaneauTableau.Layout
        ' Skips the work when the panel is empty or hidden, or when the form is minimized and its
        ' sizes are not meaningful; "And" evaluates all three tests.
        If PaneauTableau.Controls.Count > 0 And WindowState <> FormWindowState.Minimized And PaneauTableau.Visible Then
            ' Tag holds the name of the view the panel currently shows. Only "Livre" moves and
            ' sizes controls; "Auteur" and "Dewey" only rescale their grid's font.
            Select Case PaneauTableau.Tag
                Case "Livre"
                    For Each ctrl As Control In PaneauTableau.Controls
                        Select Case ctrl.Name
                            Case "BookGrid"
                                With ctrl
                                    ' The grid takes 45/50 (90%) of the panel height, leaving room
                                    ' above it for the filter row placed at Height/50.
                                    .Height = PaneauTableau.Height / 50 * 45
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauTableau), FontStyle.Regular)
                                End With
                            Case "FilterLbl"
                                With ctrl
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauTableau), FontStyle.Regular)
                                    .Top = PaneauTableau.Height / 50
                                    .Width = PaneauTableau.Width / 8
                                    ' Copies FondFilter's height as it stands at this point of the
                                    ' loop, so whether it already reflects this pass's new font
                                    ' depends on the order of the Controls collection. FondFilter
                                    ' must exist, since Item returns Nothing for an unknown name.
                                    .Height = PaneauTableau.Controls.Item("FondFilter").Height
                                End With
                            Case "FondFilterCheck"
                                With ctrl
                                    .Top = PaneauTableau.Height / 50
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauTableau), FontStyle.Italic)
                                    ' Horizontal slots are in 256ths of the panel width. For a
                                    ' 1024-pixel panel: FilterLbl width 128, this box at 128 width
                                    ' 84, FondFilter at 212 width 192, StatusFilterCheck at 416
                                    ' width 92, StatusFilter at 508 width 192, ExportGrid at 768.
                                    .Width = PaneauTableau.Width / 256 * 21
                                    .Left = PaneauTableau.Width / 8
                                    .Height = PaneauTableau.Controls.Item("FondFilter").Height
                                End With
                            Case "FondFilter"
                                With ctrl
                                    .Top = PaneauTableau.Height / 50
                                    .Left = PaneauTableau.Width / 256 * 53
                                    .Width = PaneauTableau.Width / 16 * 3
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauTableau), FontStyle.Regular)
                                    ' Equal minimum and maximum widths pin the width, and a height
                                    ' of 0 leaves height unconstrained, so AutoSize can change
                                    ' only the height.
                                    .MinimumSize = New Size(PaneauTableau.Width / 16 * 3, 0)
                                    .MaximumSize = New Size(PaneauTableau.Width / 16 * 3, 0)
                                    .AutoSize = True
                                End With
                            Case "StatusFilterCheck"
                                With ctrl
                                    .Top = PaneauTableau.Height / 50
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauTableau), FontStyle.Italic)
                                    .Width = PaneauTableau.Width / 256 * 23
                                    .Left = PaneauTableau.Width / 256 * 104
                                    ' Matches StatusFilter's height the same way the FondFilter
                                    ' pair does, with the same dependence on loop order.
                                    .Height = PaneauTableau.Controls.Item("StatusFilter").Height
                                End With
                            Case "StatusFilter"
                                With ctrl
                                    .Top = PaneauTableau.Height / 50
                                    .Left = PaneauTableau.Width / 256 * 127
                                    .Width = PaneauTableau.Width / 16 * 3
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauTableau), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauTableau.Width / 16 * 3, 0)
                                    .MaximumSize = New Size(PaneauTableau.Width / 16 * 3, 0)
                                    .AutoSize = True
                                End With
                            Case "ExportGrid"
                                With ctrl
                                    .Top = PaneauTableau.Height / 50
                                    .Left = PaneauTableau.Width / 4 * 3
                                    ' Takes the right quarter less a 1/70 margin; at 1024 pixels
                                    ' that is 256 - 14.63 = 241.37, stored as 241.
                                    .Width = PaneauTableau.Width / 4 - PaneauTableau.Width / 70
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauTableau), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauTableau.Width / 4 - PaneauTableau.Width / 70, 0)
                                    .MaximumSize = New Size(PaneauTableau.Width / 4 - PaneauTableau.Width / 70, 0)
                                    .AutoSize = True
                                End With
                        End Select
                    Next
                Case "Auteur"
                    For Each ctrl As Control In PaneauTableau.Controls
                        Select Case ctrl.Name
                            Case "AuthorGrid"
                                With ctrl
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauTableau), FontStyle.Regular)
                                End With
                        End Select
                    Next
                Case "Dewey"
                    For Each ctrl As Control In PaneauTableau.Controls
                        Select Case ctrl.Name
                            Case "DeweyGrid"
                                With ctrl
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauTableau), FontStyle.Regular)
                                End With
                        End Select
                    Next
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Sixteen columns whose fractions, once converted to 64ths, total 125/64 of the grid width, so
    ''' together the columns are wider than the grid.
    ''' </summary>
    Private Sub BookGridResize(sender As Object, e As EventArgs)
        If BookGrid.ColumnCount > 0 Then
            BookGrid.Columns.Item(0).Width = BookGrid.Width / 32 - 1
            BookGrid.Columns.Item(1).Width = BookGrid.Width / 16 * 4 - 1
            BookGrid.Columns.Item(2).Width = BookGrid.Width / 16 * 4 - 1
            BookGrid.Columns.Item(3).Width = BookGrid.Width / 16 * 2 - 1
            BookGrid.Columns.Item(4).Width = BookGrid.Width / 64 * 5 - 1
            BookGrid.Columns.Item(5).Width = BookGrid.Width / 64 * 6 - 1
            BookGrid.Columns.Item(6).Width = BookGrid.Width / 16 * 2 - 1
            BookGrid.Columns.Item(7).Width = BookGrid.Width / 32 * 3 - 1
            BookGrid.Columns.Item(8).Width = BookGrid.Width / 16 - 1
            BookGrid.Columns.Item(9).Width = BookGrid.Width / 16 * 2 - 1
            BookGrid.Columns.Item(10).Width = BookGrid.Width / 64 * 5 - 1
            BookGrid.Columns.Item(11).Width = BookGrid.Width / 16 * 2 - 1
            BookGrid.Columns.Item(12).Width = BookGrid.Width / 16 - 1
            BookGrid.Columns.Item(13).Width = BookGrid.Width / 16 * 2 - 1
            BookGrid.Columns.Item(14).Width = BookGrid.Width / 32 * 5 - 1
            BookGrid.Columns.Item(15).Width = BookGrid.Width / 64 * 11 - 1
            ' Column widths change how header text fits, so the header height is recomputed, and
            ' UpdateRowHeightInfo(0, True) refreshes row height information from row 0 through the
            ' last row.
            BookGrid.AutoResizeColumnHeadersHeight()
            BookGrid.UpdateRowHeightInfo(0, True)

        End If
    End Sub


    ''' <summary>
    ''' Eight columns totalling 108/64 of the grid width (2, 24, 12, 12, 10, 10, 12, 26), each less
    ''' one pixel; only the header height is recomputed afterwards.
    ''' </summary>
    Private Sub AuthorGridResize(sender As Object, e As EventArgs)
        If AuthorGrid.ColumnCount > 0 Then
            AuthorGrid.Columns.Item(0).Width = AuthorGrid.Width / 32 - 1
            AuthorGrid.Columns.Item(1).Width = AuthorGrid.Width / 16 * 6 - 1
            AuthorGrid.Columns.Item(2).Width = AuthorGrid.Width / 64 * 12 - 1
            AuthorGrid.Columns.Item(3).Width = AuthorGrid.Width / 64 * 12 - 1
            AuthorGrid.Columns.Item(4).Width = AuthorGrid.Width / 64 * 10 - 1
            AuthorGrid.Columns.Item(5).Width = AuthorGrid.Width / 64 * 10 - 1
            AuthorGrid.Columns.Item(6).Width = AuthorGrid.Width / 64 * 12 - 1
            AuthorGrid.Columns.Item(7).Width = AuthorGrid.Width / 64 * 26 - 1
            AuthorGrid.AutoResizeColumnHeadersHeight()
        End If
    End Sub

    ''' <summary>
    ''' Column 0 keeps whatever width it already has; columns 1 to 5 take 22, 16, 9, 6 and 6
    ''' sixty-fourths.
    ''' </summary>
    Private Sub EmprunteurGridResize(sender As Object, e As EventArgs)
        If EmprunteurGrid.ColumnCount > 0 Then
            EmprunteurGrid.Columns.Item(1).Width = EmprunteurGrid.Width / 64 * 22 - 1
            EmprunteurGrid.Columns.Item(2).Width = EmprunteurGrid.Width / 64 * 16 - 1
            EmprunteurGrid.Columns.Item(3).Width = EmprunteurGrid.Width / 64 * 9 - 1
            EmprunteurGrid.Columns.Item(4).Width = EmprunteurGrid.Width / 64 * 6 - 1
            EmprunteurGrid.Columns.Item(5).Width = EmprunteurGrid.Width / 64 * 6 - 1
            ' Both child grids are sized from the parent grid's width, not their own. The first
            ' child's columns 1 and 2 use the same 22 and 16 sixty-fourths as the parent, so those
            ' columns line up.
            EmprunteurGrid.childView.childGrid(0).Columns.Item(1).Width = EmprunteurGrid.Width / 64 * 22 - 1
            EmprunteurGrid.childView.childGrid(0).Columns.Item(2).Width = EmprunteurGrid.Width / 64 * 16 - 1
            EmprunteurGrid.childView.childGrid(0).Columns.Item(3).Width = EmprunteurGrid.Width / 64 * 10 - 1
            EmprunteurGrid.childView.childGrid(1).Columns.Item(1).Width = EmprunteurGrid.Width / 64 * 18 - 1
            EmprunteurGrid.childView.childGrid(1).Columns.Item(2).Width = EmprunteurGrid.Width / 64 * 12 - 1
            EmprunteurGrid.childView.childGrid(1).Columns.Item(3).Width = EmprunteurGrid.Width / 64 * 8 - 1
            EmprunteurGrid.childView.childGrid(1).Columns.Item(4).Width = EmprunteurGrid.Width / 64 * 14 - 1
        End If
    End Sub


    Private Sub DeweyGridResize(sender As Object, e As EventArgs)
        ' Takes the grid from sender rather than a field, so the same handler works for any
        ' DataGridView it is attached to; a sender of another type fails the conversion.
        Dim grid As DataGridView = sender
        If grid.ColumnCount > 0 Then
            ' No one-pixel cut here, and column 0 is not touched. A 320-pixel grid gives 30 and
            ' 260.
            grid.Columns.Item(1).Width = grid.Width / 32 * 3
            grid.Columns.Item(2).Width = grid.Width / 32 * 26
        End If
    End Sub


    ''' <summary>
    ''' Column 0 is left as is; columns 1 to 6 take 4, 20, 12, 12, 6 and 8 sixty-fourths (62/64 in
    ''' all), each less one pixel.
    ''' </summary>
    Private Sub GestionEmprunteurGridResize(sender As Object, e As EventArgs)
        If GestionEmprunteurGrid.ColumnCount > 0 Then
            GestionEmprunteurGrid.Columns.Item(1).Width = GestionEmprunteurGrid.Width / 64 * 4 - 1
            GestionEmprunteurGrid.Columns.Item(2).Width = GestionEmprunteurGrid.Width / 64 * 20 - 1
            GestionEmprunteurGrid.Columns.Item(3).Width = GestionEmprunteurGrid.Width / 64 * 12 - 1
            GestionEmprunteurGrid.Columns.Item(4).Width = GestionEmprunteurGrid.Width / 64 * 12 - 1
            GestionEmprunteurGrid.Columns.Item(5).Width = GestionEmprunteurGrid.Width / 64 * 6 - 1
            GestionEmprunteurGrid.Columns.Item(6).Width = GestionEmprunteurGrid.Width / 64 * 8 - 1
        End If
    End Sub


    Private Sub ProgressBarPanelLayout(sender As Object, e As LayoutEventArgs)
        Dim panel As Panel = sender
        ' Uses the same empty/minimized/hidden guard as PaneauTableauLayout.
        If panel.Controls.Count > 0 And WindowState <> FormWindowState.Minimized And panel.Visible Then
            For Each ctrl As Control In panel.Controls
                Select Case ctrl.Name
                    Case "ProgressBarlbl"
                        With ctrl
                            ' The panel height is cut into eighths. For an 80-pixel-high panel,
                            ' the label sits at 10 and the bar at 40 with height 30, ending at 70.
                            .Top = panel.Height / 8
                            .Width = panel.Width
                            ' The font is scaled against PaneauInventaire rather than this panel,
                            ' so the label text tracks the inventory panel's size.
                            .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, Me.PaneauInventaire), FontStyle.Bold)
                            .MinimumSize = New Size(panel.Width, 0)
                            .MaximumSize = New Size(panel.Width, 0)
                            .AutoSize = True
                        End With
                    Case "InventoryProgress"
                        With ctrl
                            .Top = panel.Height / 8 * 4
                            .Left = 10
                            ' Leaves a 10-pixel margin on each side, matching Left = 10.
                            .Width = panel.Width - 20
                            .Height = panel.Height / 8 * 3
                        End With
                End Select
            Next
        End If
    End Sub
#End Region

#Region "Form resize"
    Private Sub Form1Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.Controls.Count > 0 Then
        End If
    End Sub
#End Region

#Region "Form Buttons"
    Private Sub PrincipalButtonEnter(sender As Object, e As EventArgs)
        If TypeOf sender Is Button Then
            Dim currentbtn As Button = sender
            ' Name is a String compared with integer cases, so it is converted to a number.
            ' Buttons wired here are expected to have Names "1" to "6"; a non-numeric Name fails
            ' the conversion.
            Select Case currentbtn.Name
                Case 1
                    ' Enter shows each button's "down" image; the Leave handler restores the
                    ' matching "up" image for the same Name.
                    currentbtn.BackgroundImage = My.Resources.nouveaulivredown
                Case 2
                    currentbtn.BackgroundImage = My.Resources.nouvelauteurdown
                Case 3
                    currentbtn.BackgroundImage = My.Resources.nouvelemprunteurdown
                Case 4
                    currentbtn.BackgroundImage = My.Resources.recherchedown
                Case 5
                    currentbtn.BackgroundImage = My.Resources.helpdown
                Case 6
                    currentbtn.BackgroundImage = My.Resources.homedown
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Mirror of PrincipalButtonEnter: the same Name-to-image mapping, with the "up" images.
    ''' </summary>
    Private Sub PrincipalButtonLeave(sender As Object, e As EventArgs)
        If TypeOf sender Is Button Then
            Dim currentbtn As Button = sender
            Select Case currentbtn.Name
                Case 1
                    currentbtn.BackgroundImage = My.Resources.nouveaulivreup
                Case 2
                    currentbtn.BackgroundImage = My.Resources.nouvelauteurup
                Case 3
                    currentbtn.BackgroundImage = My.Resources.nouvelemprunteurup
                Case 4
                    currentbtn.BackgroundImage = My.Resources.rechercheup
                Case 5
                    currentbtn.BackgroundImage = My.Resources.helpup
                Case 6
                    currentbtn.BackgroundImage = My.Resources.homeup
            End Select
        End If
    End Sub


    Private Sub CategoryEnter(sender As Object, e As EventArgs)
        If TypeOf sender Is PictureBox Then
            Dim curpic As PictureBox = sender
            ' Tag holds "True" or "False" as the flag's on/off state. Enter previews the opposite
            ' state: an off flag shows its colour and an on flag shows gray.
            If curpic.Tag = "False" Then
                ' An off flag whose Name is not listed keeps its current image.
                Select Case curpic.Name
                    Case "SearchCategoryTitle"
                        curpic.Image = My.Resources.greenflag
                    Case "SearchCategoryResume"
                        curpic.Image = My.Resources.redflag
                    Case "SearchCategoryTag"
                        curpic.Image = My.Resources.yellowflag
                    Case "SearchCategoryChildTag"
                        curpic.Image = My.Resources.purpleflag
                End Select
            Else
                ' Any Tag other than "False", including a missing or unexpected value, shows gray.
                curpic.Image = My.Resources.grayflag
            End If
        End If
    End Sub

    Private Sub CategoryLeave(sender As Object, e As EventArgs)
        If TypeOf sender Is PictureBox Then
            Dim curpic As PictureBox = sender
            ' Leave restores the flag's real state: colour when Tag is "True", gray otherwise.
            ' This undoes the preview drawn by CategoryEnter.
            If curpic.Tag = "True" Then
                Select Case curpic.Name
                    Case "SearchCategoryTitle"
                        curpic.Image = My.Resources.greenflag
                    Case "SearchCategoryResume"
                        curpic.Image = My.Resources.redflag
                    Case "SearchCategoryTag"
                        curpic.Image = My.Resources.yellowflag
                    Case "SearchCategoryChildTag"
                        curpic.Image = My.Resources.purpleflag
                End Select
            Else
                ' Any Tag other than "True" ends up gray on Leave.
                curpic.Image = My.Resources.grayflag
            End If
        End If
    End Sub
#End Region

End Class
