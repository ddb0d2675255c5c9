' Sizes and places the search page's controls as fractions of the search panel's current width and
' height, so the page scales with the panel. The Layout handler places the fixed controls first.
' It then handles every control whose Tag contains ToDelete: the first underscore-separated
' segment of the Tag names the control's role and the second gives its row index. A resize forces
' a repaint of the panel. A grid handler splits a data grid's width among its columns, and the
' return panel's Paint handler draws a rounded indigo banner scaled the same way.
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Xml.Serialization
Imports System.Drawing.Drawing2D
Partial Public Class Form1
    Inherits Form

    'Variables concernant la page de recherche
    Private WithEvents PaneauRecherche, PaneauRetour As Panel

    ''' <summary>
    ''' Does nothing when the panel is empty, hidden or the form is minimized, so no sizes are
    ''' computed from a collapsed panel. Every division yields a Double, which VB rounds to the
    ''' nearest Integer on assignment. Font sizes come from FindNewSize with a base point size and
    ''' the panel, so text follows the same panel dimensions as the geometry.
    ''' </summary>
    Private Sub PaneauRechercheLayout(sender As Object, e As LayoutEventArgs) Handles PaneauRecherche.Layout
        'le layout d'un controle s'évalue d'abord en extérieur : si c'est le panneau principal, son layout s'évalue avant celui de tous les controles qui le compose


        If PaneauRecherche.Controls.Count > 0 And WindowState <> FormWindowState.Minimized And PaneauRecherche.Visible Then
            'Le panneau de recherche
            With BackHomeSearch 'pour éviter de réécrire le nom du controle
                ' Sits in the top-left corner. For example, a 700x500 panel gives Left 10, Top 10,
                ' Width 50 and Height 50.
                .Top = PaneauRecherche.Height / 50
                .Width = PaneauRecherche.Width / 14
                .Height = PaneauRecherche.Height / 10
                .Left = PaneauRecherche.Width / 70
            End With

            ' Spans from W/8 to 7W/8 of the panel width; with W=800 it gets Left 100 and Width
            ' 600.
            With SearchField
                .Left = PaneauRecherche.Width / 40 * 5
                .Top = PaneauRecherche.Height / 25
                .Width = PaneauRecherche.Width / 16 * 12
                .Font = New Font(SearchField.Font.Name, FindNewSize(8.25, PaneauRecherche), FontStyle.Regular)
                ' Minimum and maximum widths are equal and their heights are 0, which pins the
                ' width while AutoSize may still change the height.
                .MinimumSize = New Size(PaneauRecherche.Width / 16 * 12, 0)
                .MaximumSize = New Size(PaneauRecherche.Width / 16 * 12, 0)
                .AutoSize = True
            End With


            ' The filter row starts at 10% of the height, just under the search field, and is
            ' left-aligned with it. With W=800, author spans 100 to 250, book starts at 360 and is
            ' 59 wide (58.82 rounded), and user spans 600 to 750.
            With AuthorSearch
                .Top = PaneauRecherche.Height / 10
                .Left = PaneauRecherche.Width / 40 * 5
                .Width = PaneauRecherche.Width / 16 * 3
                .Font = New Font(AuthorSearch.Font.Name, FindNewSize(8.25, PaneauRecherche), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRecherche.Width / 16 * 3, 0)
                .MaximumSize = New Size(PaneauRecherche.Width / 16 * 3, 0)
                .AutoSize = True
            End With

            With BookSearch
                .Top = PaneauRecherche.Height / 10
                .Left = PaneauRecherche.Width / 40 * 18
                .Width = PaneauRecherche.Width / 68 * 5
                .Font = New Font(BookSearch.Font.Name, FindNewSize(8.25, PaneauRecherche), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRecherche.Width / 68 * 5, 0)
                .MaximumSize = New Size(PaneauRecherche.Width / 68 * 5, 0)
                .AutoSize = True
            End With

            ' The four category buttons fill adjacent W/34 slots, from 18W/34 to 22W/34, between
            ' 8% and 14% of the height; with W=680 their lefts are 360, 380, 400 and 420, each 20
            ' wide.
            With SearchCategoryTitle
                .Top = PaneauRecherche.Height / 100 * 8
                .Left = PaneauRecherche.Width / 34 * 18
                .Width = PaneauRecherche.Width / 34
                .Height = PaneauRecherche.Height / 100 * 6
            End With

            With SearchCategoryResume
                .Top = PaneauRecherche.Height / 100 * 8
                .Left = PaneauRecherche.Width / 34 * 19
                .Width = PaneauRecherche.Width / 34
                .Height = PaneauRecherche.Height / 100 * 6
            End With

            With SearchCategoryTag
                .Top = PaneauRecherche.Height / 100 * 8
                .Left = PaneauRecherche.Width / 34 * 20
                .Width = PaneauRecherche.Width / 34
                .Height = PaneauRecherche.Height / 100 * 6
            End With

            With SearchCategoryChildTag
                .Top = PaneauRecherche.Height / 100 * 8
                .Left = PaneauRecherche.Width / 34 * 21
                .Width = PaneauRecherche.Width / 34
                .Height = PaneauRecherche.Height / 100 * 6
            End With

            With UserSearch
                .Top = PaneauRecherche.Height / 10
                .Left = PaneauRecherche.Width / 40 * 30
                .Width = PaneauRecherche.Width / 16 * 3
                .Font = New Font(UserSearch.Font.Name, FindNewSize(8.25, PaneauRecherche), FontStyle.Regular)
                .MinimumSize = New Size(PaneauRecherche.Width / 16 * 3, 0)
                .MaximumSize = New Size(PaneauRecherche.Width / 16 * 3, 0)
                .AutoSize = True
            End With

            ' Starts at 90% of the width. Its top at 3.75% plus its height of 5% ends it at 8.75%,
            ' above the filter row at 10%.
            With SearchButton
                .Left = PaneauRecherche.Width / 40 * 36
                .Width = PaneauRecherche.Width / 16
                .Top = PaneauRecherche.Height / 400 * 15
                .Height = PaneauRecherche.Height / 100 * 5
            End With

            ' The picture is a quarter of each panel dimension. Subtracting an eighth (half its
            ' own size) from the panel's centre centres it.
            With LoadingPic
                .Width = PaneauRecherche.Width / 4
                .Height = PaneauRecherche.Height / 4
                .Top = PaneauRecherche.Height / 2 - PaneauRecherche.Height / 8
                .Left = PaneauRecherche.Width / 2 - PaneauRecherche.Width / 8
            End With

            'les titres des résultats
            For Each ctrl As Control In PaneauRecherche.Controls
                ' The Tag is only split when it contains ToDelete. For every role except NextPage
                ' and PreviousPage, segment 1 must be numeric, because it is multiplied into Top.
                If Not String.IsNullOrEmpty(ctrl.Tag) Then 'des fois le tag peut être un nombre
                    If ctrl.Tag.ToString.Contains("ToDelete") Then
                        Select Case Split(ctrl.Tag, "_")(0)
                            ' Each row index moves the title down by 4H/50, that is 8% of the
                            ' height, from a base of 10%. With H=500 and index 2: 50 + 4*2*10 =
                            ' 130.
                            Case "Title" 'Le titre de la fiche livre
                                With ctrl
                                    .Left = PaneauRecherche.Width / 70 * 3
                                    .Top = PaneauRecherche.Height / 10 + 4 * Split(ctrl.Tag, "_")(1) * PaneauRecherche.Height / 50
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(14, PaneauRecherche), FontStyle.Regular)
                                    ' Left 3W/70 plus this width puts the right edge at 3W/4 -
                                    ' 3W/70, exactly where the Pertinence column begins.
                                    .Width = PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 35 * 3
                                    .MinimumSize = New Size(PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 35 * 3, 0)
                                    .MaximumSize = New Size(PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 35 * 3, 0)
                                    .AutoSize = True
                                End With
                            ' Sits 5% of the height below the title of the same index, indented to
                            ' 6W/70. Its narrower width keeps the same right edge as the title.
                            Case "Info"
                                With ctrl
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauRecherche), FontStyle.Italic)
                                    .Left = PaneauRecherche.Width / 35 * 3
                                    .Top = PaneauRecherche.Height / 100 * 15 + 4 * Split(ctrl.Tag, "_")(1) * PaneauRecherche.Height / 50
                                    .Width = PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 70 * 9
                                    .MinimumSize = New Size(PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 70 * 9, 0)
                                    .MaximumSize = New Size(PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 70 * 9, 0)
                                    .AutoSize = True
                                End With
                            ' Shares the title's Top formula, so it sits on the same row in the
                            ' right-hand column, which ends at W - 3W/70.
                            Case "Pertinence"
                                With ctrl
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauRecherche), FontStyle.Bold)
                                    .Width = PaneauRecherche.Width / 4
                                    .Left = PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 70 * 3
                                    .Top = PaneauRecherche.Height / 10 + 4 * Split(ctrl.Tag, "_")(1) * PaneauRecherche.Height / 50
                                    .MinimumSize = New Size(PaneauRecherche.Width / 4, 0)
                                    .MaximumSize = New Size(PaneauRecherche.Width / 4, 0)
                                    .AutoSize = True
                                End With

                            ' Borrower rows use a larger pitch of 8H/35 per index, each role
                            ' pulled up by a different offset. With H=700 and index 1, the offsets
                            ' give name 102, pertinence 113, info 132, then the loans grid at 153.
                            Case "EmprunteurName"
                                With ctrl
                                    .Left = PaneauRecherche.Width / 70 * 3
                                    .Top = 8 * Split(ctrl.Tag, "_")(1) * PaneauRecherche.Height / 35 - PaneauRecherche.Height / 12
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(14, PaneauRecherche), FontStyle.Regular)
                                    .Width = PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 35 * 3
                                    .MinimumSize = New Size(PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 35 * 3, 0)
                                    .MaximumSize = New Size(PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 35 * 3, 0)
                                    .AutoSize = True
                                End With
                            Case "EmprunteurInfo"
                                With ctrl
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauRecherche), FontStyle.Italic)
                                    .Left = PaneauRecherche.Width / 35 * 3
                                    .Top = 8 * Split(ctrl.Tag, "_")(1) * PaneauRecherche.Height / 35 - PaneauRecherche.Height / 25
                                    .Width = PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 70 * 9
                                    .MinimumSize = New Size(PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 70 * 9, 0)
                                    .MaximumSize = New Size(PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 70 * 9, 0)
                                    .AutoSize = True
                                End With
                            Case "EmprunteurPertinence"
                                With ctrl
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauRecherche), FontStyle.Bold)
                                    .Width = PaneauRecherche.Width / 4
                                    .Left = PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 70 * 3
                                    .Top = 8 * Split(ctrl.Tag, "_")(1) * PaneauRecherche.Height / 35 - PaneauRecherche.Height / 15
                                    .MinimumSize = New Size(PaneauRecherche.Width / 4, 0)
                                    .MaximumSize = New Size(PaneauRecherche.Width / 4, 0)
                                    .AutoSize = True
                                End With
                            ' Placed just under its borrower's info line. It is given a fixed
                            ' Height of H/8 instead of AutoSize, so with H=700 it is 88 tall (87.5
                            ' rounded to even).
                            Case "Emprunts"
                                With ctrl
                                    .Width = PaneauRecherche.Width / 8 * 7
                                    .Left = PaneauRecherche.Width / 35 * 3
                                    .Top = 8 * Split(ctrl.Tag, "_")(1) * PaneauRecherche.Height / 35 - PaneauRecherche.Height / 100
                                    .Height = PaneauRecherche.Height / 8
                                End With


                            ' The page buttons do not read a row index. They are pinned at 90% of
                            ' the height: next page in the Pertinence column and previous page
                            ' aligned with the titles.
                            Case "NextPage"
                                With ctrl
                                    .Width = PaneauRecherche.Width / 4
                                    .Left = PaneauRecherche.Width / 4 * 3 - PaneauRecherche.Width / 70 * 3
                                    .Top = PaneauRecherche.Height / 10 * 9
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauRecherche), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauRecherche.Width / 4, 0)
                                    .MaximumSize = New Size(PaneauRecherche.Width / 4, 0)
                                    .AutoSize = True
                                End With
                            Case "PreviousPage"
                                With ctrl
                                    .Width = PaneauRecherche.Width / 4
                                    .Left = PaneauRecherche.Width / 70 * 3
                                    .Top = PaneauRecherche.Height / 10 * 9
                                    .Font = New Font(ctrl.Font.Name, FindNewSize(8.25, PaneauRecherche), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauRecherche.Width / 4, 0)
                                    .MaximumSize = New Size(PaneauRecherche.Width / 4, 0)
                                    .AutoSize = True
                                End With
                        End Select
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Refresh invalidates the panel and its children and redraws them at once, so painted content
    ''' such as rounded shapes matches the new size.
    ''' </summary>
    Private Sub PaneauRechercheResize(sender As Object, e As EventArgs) Handles PaneauRecherche.Resize
        PaneauRecherche.Refresh()
    End Sub


    ''' <summary>
    ''' The sender must be a DataGridView. Once it has columns, it needs at least six, because
    ''' indexes up to 5 are read.
    ''' </summary>
    Private Sub EmpruntTableauResize(sender As Object, e As EventArgs)
        Dim Grille As DataGridView = sender
        If Grille.ColumnCount > 0 Then
            Grille.Columns.Item(0).Visible = False
            ' The visible columns take 4, 4, 3, 2 and 3 sixteenths of the width, which is the
            ' whole width, each minus 1 pixel. With a width of 800 they get 199, 199, 149, 99 and
            ' 149, a total of 795, so rounding cannot push the sum past the grid.
            Grille.Columns.Item(1).Width = Grille.Width / 16 * 4 - 1
            Grille.Columns.Item(2).Width = Grille.Width / 16 * 4 - 1
            Grille.Columns.Item(3).Width = Grille.Width / 16 * 3 - 1
            Grille.Columns.Item(4).Width = Grille.Width / 16 * 2 - 1
            Grille.Columns.Item(5).Width = Grille.Width / 16 * 3 - 1
        End If
    End Sub

    ''' <summary>
    ''' The banner starts at W/10 and H/50, is 7W/8 wide and H/8 tall, so it ends at 97.5% of the
    ''' width; a 400x600 panel gives the rectangle (40, 12, 350, 75).
    ''' </summary>
    Private Sub PaneauRetourPaint(sender As Object, e As PaintEventArgs) Handles PaneauRetour.Paint
        FillRoundedRectangle(e.Graphics, New Rectangle(PaneauRetour.Width / 10, PaneauRetour.Height / 50, PaneauRetour.Width / 16 * 14, PaneauRetour.Height / 40 * 5), Brushes.Indigo, 10)
    End Sub

End Class
