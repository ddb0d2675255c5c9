' Repositions and rescales the children of the inventory panel whenever that panel raises its
' Layout event, so each inventory screen keeps its proportions at any window size. The panel's Tag
' names the screen currently built into it, and a Select Case on that value picks which named
' controls are placed; the back button is placed on every screen. Each position, size and font
' comes from the panel's current Width and Height as a fraction, with font sizes taken from
' FindNewSize given a base point size and the panel. Several controls are placed relative to
' another control's Right or Height, so results within one pass depend on the order of
' PaneauInventaire.Controls. The Init screen also reads UserSettings.GestionLoc_User to choose
' which range-entry controls to lay out.
Imports System.Data.SQLite
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Xml.Serialization
Imports System.IO.Compression

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Runs on each Layout of PaneauInventaire and matches children by their Name property, so a
    ''' control is only moved if its Name is exactly one of the strings below; anything else keeps
    ''' its current bounds. Every computation uses /, which yields a Double, and assigning it to the
    ''' Integer properties rounds to the nearest pixel, ties to even: a 1000-pixel-wide panel gives
    ''' Width / 14 = 71.43, stored as 71.
    ''' </summary>
    Private Sub PaneauInventaireLayout(sender As Object, e As LayoutEventArgs) Handles PaneauInventaire.Layout

        ' Skips the whole pass when the panel has no children, is hidden, or the form is
        ' minimized, so no sizes are computed from the panel in those states. The conditions are
        ' joined with And, so all three are evaluated each time.
        If PaneauInventaire.Controls.Count > 0 And WindowState <> FormWindowState.Minimized And PaneauInventaire.Visible Then
            ' The back button is placed before the Tag is examined, so it is positioned on every
            ' screen, including under a Tag value that none of the cases below recognises.
            With BackHomeInventaire
                ' Example for a 700 by 500 panel: Top 10, Width 50, Height 50 and Left 10, a
                ' square button in the top-left corner.
                .Top = PaneauInventaire.Height / 50
                .Width = PaneauInventaire.Width / 14
                .Height = PaneauInventaire.Height / 10
                .Left = PaneauInventaire.Width / 70
            End With
            ' Tag holds the name of the screen currently loaded into the panel; only Remise, Init,
            ' Correct and Finalize have layouts here, and any other value leaves every control
            ' except the back button where it is.
            Select Case PaneauInventaire.Tag
                ' Remise screen: a label, a grid and a button stacked from top to bottom.
                Case "Remise"
                    For Each contr As Control In PaneauInventaire.Controls
                        If contr.Name = "RemiseStockLabel" Then
                            With contr
                                ' The label starts at one eighth of the width (5/40) and spans
                                ' 13/16 of it, ending at 15/16; for a 700-pixel panel that is Left
                                ' 88 (87.5 rounds to the even 88) and Width 569 (568.75).
                                .Left = PaneauInventaire.Width / 40 * 5
                                .Top = PaneauInventaire.Height / 100 * 6
                                .Width = PaneauInventaire.Width / 16 * 13
                                ' FindNewSize receives the base size 14 and the panel and returns
                                ' the size used for the new font; the control keeps its font
                                ' family, and each pass builds a new Font with the style given
                                ' here.
                                .Font = New Font(contr.Font.Name, FindNewSize(14, PaneauInventaire), FontStyle.Italic)
                                ' Setting MinimumSize and MaximumSize to the same width with
                                ' height 0 pins the width while leaving the height unconstrained,
                                ' so with AutoSize on the control keeps the computed width and
                                ' grows only in height to fit its text. The same pattern recurs
                                ' for most text controls below.
                                .MinimumSize = New Size(PaneauInventaire.Width / 16 * 13, 0)
                                .MaximumSize = New Size(PaneauInventaire.Width / 16 * 13, 0)
                                .AutoSize = True
                            End With
                        ElseIf contr.Name = "RemiseStockGrid" Then
                            With contr
                                ' The grid fills from 5/32 to 29/32 of the height (Top plus Height
                                ' 24/32), leaving the band below for the button; on a
                                ' 640-pixel-high panel that is Top 100 and Height 480, so its
                                ' bottom edge is at 580.
                                .Top = PaneauInventaire.Height / 32 * 5
                                .Left = PaneauInventaire.Width / 70
                                .Height = PaneauInventaire.Height / 32 * 24
                                ' Left W/70 equals 4/280 of the width, so with Width 269/280 the
                                ' grid's right edge lands at 273/280 of the panel width, e.g. 273
                                ' on a 280-pixel panel.
                                .Width = PaneauInventaire.Width / 280 * 269
                                .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                            End With
                        ElseIf contr.Name = "RemiseStockButton" Then
                            With contr
                                ' Top at 59/64 of the height (about 92%) puts the button just
                                ' below the grid's bottom at 58/64; Left 93/128 plus Width 32/128
                                ' ends it at 125/128 of the width.
                                .Top = PaneauInventaire.Height / 64 * 59
                                .Width = PaneauInventaire.Width / 4
                                .Left = PaneauInventaire.Width / 128 * 93
                                .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                .MinimumSize = New Size(PaneauInventaire.Width / 4, 0)
                                .MaximumSize = New Size(PaneauInventaire.Width / 4, 0)
                                .AutoSize = True
                            End With
                        End If
                    Next
                ' Init screen: each control is first matched by name for the fixed part of the
                ' form, then matched again inside the GestionLoc_User switch for the range-entry
                ' controls that depend on that setting.
                Case "Init"
                    For Each contr As Control In PaneauInventaire.Controls
                        Select Case contr.Name
                            ' Same geometry as the Remise label: one eighth from the left, 6% from
                            ' the top, 13/16 wide.
                            Case "InitInventaireTitle"
                                With contr
                                    .Left = PaneauInventaire.Width / 40 * 5
                                    .Top = PaneauInventaire.Height / 100 * 6
                                    .Width = PaneauInventaire.Width / 16 * 13
                                    .Font = New Font(contr.Font.Name, FindNewSize(14, PaneauInventaire), FontStyle.Italic)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 16 * 13, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 16 * 13, 0)
                                    .AutoSize = True
                                End With
                            ' Sits in the second quarter of the width (Left W/4, Width W/4) at 20%
                            ' of the height; its resulting Height is reused as the row height by
                            ' several labels and controls below.
                            Case "ModeGestionValue"
                                With contr
                                    .Width = PaneauInventaire.Width / 4
                                    .Left = PaneauInventaire.Width / 4
                                    .Top = PaneauInventaire.Height / 50 * 10
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .AutoSize = True
                                End With
                            ' No Left is set here, so this label keeps whatever Left it already
                            ' has; its Height is copied from ModeGestionValue so label and value
                            ' line up in the 10/50 row.
                            Case "ModeGestionLabel"
                                With contr
                                    .Top = PaneauInventaire.Height / 50 * 10
                                    .Width = PaneauInventaire.Width / 4
                                    ' Controls("ModeGestionValue") is a lookup by key in the
                                    ' panel's collection, so that control must exist on this
                                    ' screen: a missing key yields Nothing and reading Height
                                    ' would throw. The height read is the one it has at this point
                                    ' of the loop, which already reflects this pass only if it was
                                    ' visited earlier in Controls order.
                                    .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Bold)
                                End With
                            Case "InitInventaireSeparator"
                                With contr
                                    ' The separator spans the full panel width at 28% of the
                                    ' height and keeps a fixed height of 4 pixels whatever the
                                    ' panel size.
                                    .Top = PaneauInventaire.Height / 50 * 14
                                    .Width = PaneauInventaire.Width
                                    .Height = 4
                                End With
                            Case "InitInventaireOptions"
                                With contr
                                    .Top = PaneauInventaire.Height / 50 * 17
                                    .Width = PaneauInventaire.Width / 4
                                    ' Uses base size 12 with underline, against 8.25 for ordinary
                                    ' fields and 14 for the title, so FindNewSize receives a
                                    ' different base for each text tier.
                                    .Font = New Font(contr.Font.Name, FindNewSize(12, PaneauInventaire), FontStyle.Underline)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .AutoSize = True
                                End With
                            Case "InventoryStatusValue"
                                With contr
                                    .Top = PaneauInventaire.Height / 50 * 21
                                    .Width = PaneauInventaire.Width / 4
                                    ' The value box is 9/50 of the height tall, covering 42% to
                                    ' 60% of the height, while its label at the same Top takes
                                    ' only the ModeGestionValue row height.
                                    .Height = PaneauInventaire.Height / 50 * 9
                                    .Left = PaneauInventaire.Width / 4
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                End With
                            Case "InventoryStatusLabel"
                                With contr
                                    .Top = PaneauInventaire.Height / 50 * 21
                                    .Width = PaneauInventaire.Width / 4
                                    .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Bold)
                                End With
                            Case "InventoryFondValue"
                                With contr
                                    .Top = PaneauInventaire.Height / 50 * 21
                                    .Width = PaneauInventaire.Width / 4
                                    .Height = PaneauInventaire.Height / 50 * 9
                                    ' Left 11/16 is exactly where InventoryFondLabel ends (Left
                                    ' 8/16 plus Width 3/16), so label and value sit side by side:
                                    ' on an 800-pixel panel the label spans 400 to 550 and the
                                    ' value starts at 550 and is 200 wide.
                                    .Left = PaneauInventaire.Width / 16 * 11
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                End With
                            Case "InventoryFondLabel"
                                With contr
                                    .Top = PaneauInventaire.Height / 50 * 21
                                    .Width = PaneauInventaire.Width / 16 * 3
                                    .Left = PaneauInventaire.Width / 2
                                    .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Bold)
                                End With
                            ' Starts the range row at 64% of the height; RangeRadio1 shares this
                            ' Top and sits in the second quarter, like the other value controls.
                            Case "InventoryRangeLabel"
                                With contr
                                    .Top = PaneauInventaire.Height / 50 * 32
                                    .Width = PaneauInventaire.Width / 4
                                    .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Bold)
                                End With
                            Case "RangeRadio1"
                                With contr
                                    .Top = PaneauInventaire.Height / 50 * 32
                                    .Left = PaneauInventaire.Width / 4
                                    .Width = PaneauInventaire.Width / 4
                                    .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                End With
                            ' RangeRadio2's text is cleared on every pass and AutoSize is on, so
                            ' the control shrinks to little more than its radio glyph and its
                            ' Right edge marks where the range-entry controls below begin.
                            Case "RangeRadio2"
                                With contr
                                    ' 177/250 is 70.8% of the height, slightly below the 35/50
                                    ' (70%) row used by the range labels and boxes; on a 500-pixel
                                    ' panel that is 354 against 350.
                                    .Top = PaneauInventaire.Height / 250 * 177
                                    .Left = PaneauInventaire.Width / 4
                                    .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                    .Text = ""
                                    .AutoSize = True
                                End With
                            Case "InitInventaireWarning"
                                With contr
                                    ' Placed at 86% of the height with Left W/35, twice the back
                                    ' button's W/70 margin; AutoSize is on with no width limit, so
                                    ' its width follows its text.
                                    .Top = PaneauInventaire.Height / 50 * 43
                                    .Left = PaneauInventaire.Width / 35
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Bold)
                                    .AutoSize = True
                                End With
                            Case "LaunchInventory"
                                With contr
                                    ' The launch button occupies 12/16 to 15/16 of the width at
                                    ' 92% of the height, the same band ConfirmCorrection uses on
                                    ' the Correct screen.
                                    .Top = PaneauInventaire.Height / 50 * 46
                                    .Width = PaneauInventaire.Width / 16 * 3
                                    .Left = PaneauInventaire.Width / 16 * 12
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 16 * 3, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 16 * 3, 0)
                                    .AutoSize = True
                                End With
                            Case "ProgressBarPanel"
                                With contr
                                    ' The progress panel is centred: Left 1/16 and Width 14/16
                                    ' leave 1/16 on each side, and Top 7/16 with Height 2/16
                                    ' covers 7/16 to 9/16 of the height.
                                    .Top = PaneauInventaire.Height / 16 * 7
                                    .Height = PaneauInventaire.Height / 16 * 2
                                    .Left = PaneauInventaire.Width / 16
                                    .Width = PaneauInventaire.Width / 16 * 14
                                End With
                        End Select
                        ' This second switch runs for every control in the loop, including those
                        ' already handled above, and only positions the range-entry controls that
                        ' match the active GestionLoc_User value; an unrecognised value leaves
                        ' them untouched.
                        Select Case UserSettings.GestionLoc_User
                            ' Emplacement: one row at 70% of the height built as a left-to-right
                            ' chain FromEmlbl, FromEmValue, ToEmlbl, ToEmValue starting at
                            ' RangeRadio2's right edge.
                            Case "Emplacement"
                                Select Case contr.Name
                                    Case "FromEmlbl"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            ' Each Left in the chain reads the previous control's
                                            ' Right, so the chain is consistent within one pass
                                            ' only when Controls holds these controls in chain
                                            ' order; otherwise a control is placed against its
                                            ' neighbour's position from the earlier pass.
                                            .Left = PaneauInventaire.Controls("RangeRadio2").Right
                                            ' Chain widths are 10/70 for the first label, 1/8 for
                                            ' each value box and 9/70 for the second label, e.g.
                                            ' 100, 88, 90 and 88 pixels on a 700-pixel panel.
                                            .Width = PaneauInventaire.Width / 70 * 10
                                            .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                        End With
                                    Case "FromEmValue"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            .Left = PaneauInventaire.Controls("FromEmlbl").Right
                                            .Width = PaneauInventaire.Width / 8
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                            .MinimumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .MaximumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .AutoSize = True
                                        End With
                                    Case "ToEmlbl"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            .Left = PaneauInventaire.Controls("FromEmValue").Right
                                            .Width = PaneauInventaire.Width / 70 * 9
                                            .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                        End With
                                    Case "ToEmValue"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            .Left = PaneauInventaire.Controls("ToEmlbl").Right
                                            .Width = PaneauInventaire.Width / 8
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                            .MinimumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .MaximumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .AutoSize = True
                                        End With
                                End Select
                            ' Cotation DEWEY: the same 70% row as Emplacement but with six
                            ' controls, each value box followed by a small FromDewey or ToDewey
                            ' control.
                            Case "Cotation DEWEY"
                                Select Case contr.Name
                                    Case "Fromlbl"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            .Left = PaneauInventaire.Controls("RangeRadio2").Right
                                            .Width = PaneauInventaire.Width / 70 * 8
                                            .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                        End With
                                    Case "FromValue"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            .Left = PaneauInventaire.Controls("Fromlbl").Right
                                            .Width = PaneauInventaire.Width / 8
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                            .MinimumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .MaximumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .AutoSize = True
                                        End With
                                    Case "FromDewey"
                                        With contr
                                            .Left = PaneauInventaire.Controls("FromValue").Right
                                            ' 346/500 is 69.2% of the height, just above the 70%
                                            ' row, and Height 26/500 is 5.2%; on a 500-pixel panel
                                            ' the control spans 346 to 372 while its neighbours
                                            ' start at 350.
                                            .Top = PaneauInventaire.Height / 500 * 346
                                            ' Width 30/700 of the panel, i.e. 30 pixels on a
                                            ' 700-pixel panel; ToDewey below uses the same size.
                                            .Width = PaneauInventaire.Width / 700 * 30
                                            .Height = PaneauInventaire.Height / 500 * 26
                                        End With
                                    Case "Tolbl"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            ' Tolbl continues the chain from FromDewey, so the
                                            ' second half of the row only follows this pass's
                                            ' positions when FromDewey was visited first.
                                            .Left = PaneauInventaire.Controls("FromDewey").Right
                                            .Width = PaneauInventaire.Width / 700 * 71
                                            .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                        End With
                                    Case "ToValue"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            .Left = PaneauInventaire.Controls("Tolbl").Right
                                            .Width = PaneauInventaire.Width / 8
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                            .MinimumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .MaximumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .AutoSize = True
                                        End With
                                    Case "ToDewey"
                                        With contr
                                            .Left = PaneauInventaire.Controls("ToValue").Right
                                            .Top = PaneauInventaire.Height / 500 * 346
                                            .Width = PaneauInventaire.Width / 700 * 30
                                            .Height = PaneauInventaire.Height / 500 * 26
                                        End With
                                End Select
                            ' Les Deux: both ranges are shown, the Emplacement row at 35/50
                            ' preceded by the Emchk box and the Dewey row at 38/50 preceded by
                            ' Cotchk, each row chaining from its check box instead of RangeRadio2.
                            Case "Les Deux"
                                Select Case contr.Name
                                    Case "Emchk"
                                        With contr
                                            ' Emchk uses the same 177/250 Top as RangeRadio2 and
                                            ' starts one W/70 margin to its right, so the first
                                            ' row begins after both the radio button and the check
                                            ' box.
                                            .Top = PaneauInventaire.Height / 250 * 177
                                            .Left = PaneauInventaire.Controls("RangeRadio2").Right + (PaneauInventaire.Width / 70)
                                            .AutoSize = True
                                        End With
                                    Case "FromEmlbl"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            .Left = PaneauInventaire.Controls("Emchk").Right
                                            .Width = PaneauInventaire.Width / 70 * 10
                                            .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                        End With
                                    Case "FromEmValue"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            .Left = PaneauInventaire.Controls("FromEmlbl").Right
                                            .Width = PaneauInventaire.Width / 8
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                            .MinimumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .MaximumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .AutoSize = True
                                        End With
                                    Case "ToEmlbl"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            .Left = PaneauInventaire.Controls("FromEmValue").Right
                                            .Width = PaneauInventaire.Width / 70 * 9
                                            .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                        End With
                                    Case "ToEmValue"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 35
                                            .Left = PaneauInventaire.Controls("ToEmlbl").Right
                                            .Width = PaneauInventaire.Width / 8
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                            .MinimumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .MaximumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .AutoSize = True
                                        End With
                                    Case "Cotchk"
                                        With contr
                                            ' 192/250 is 76.8% of the height, 0.8% below the 38/50
                                            ' (76%) second row, the same offset Emchk has from the
                                            ' first row.
                                            .Top = PaneauInventaire.Height / 250 * 192
                                            .Left = PaneauInventaire.Controls("RangeRadio2").Right + (PaneauInventaire.Width / 70)
                                            .AutoSize = True
                                        End With
                                    Case "Fromlbl"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 38
                                            ' The key lookup on a ControlCollection ignores case,
                                            ' so "CotChk" finds the control named Cotchk.
                                            .Left = PaneauInventaire.Controls("CotChk").Right
                                            .Width = PaneauInventaire.Width / 70 * 8
                                            .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                        End With
                                    Case "FromValue"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 38
                                            .Left = PaneauInventaire.Controls("Fromlbl").Right
                                            .Width = PaneauInventaire.Width / 8
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                            .MinimumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .MaximumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .AutoSize = True
                                        End With
                                    Case "FromDewey"
                                        With contr
                                            .Left = PaneauInventaire.Controls("FromValue").Right
                                            ' 376/500 is 75.2%, the same 0.8% lift above the 76%
                                            ' row that 346/500 gives above the 70% row in the
                                            ' single-range layout.
                                            .Top = PaneauInventaire.Height / 500 * 376
                                            .Width = PaneauInventaire.Width / 700 * 30
                                            .Height = PaneauInventaire.Height / 500 * 26
                                        End With
                                    Case "Tolbl"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 38
                                            .Left = PaneauInventaire.Controls("FromDewey").Right
                                            .Width = PaneauInventaire.Width / 700 * 71
                                            .Height = PaneauInventaire.Controls("ModeGestionValue").Height
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                        End With
                                    Case "ToValue"
                                        With contr
                                            .Top = PaneauInventaire.Height / 50 * 38
                                            .Left = PaneauInventaire.Controls("Tolbl").Right
                                            .Width = PaneauInventaire.Width / 8
                                            .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                            .MinimumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .MaximumSize = New Size(PaneauInventaire.Width / 8, 0)
                                            .AutoSize = True
                                        End With
                                    Case "ToDewey"
                                        With contr
                                            .Left = PaneauInventaire.Controls("ToValue").Right
                                            .Top = PaneauInventaire.Height / 500 * 376
                                            .Width = PaneauInventaire.Width / 700 * 30
                                            .Height = PaneauInventaire.Height / 500 * 26
                                        End With
                                End Select
                        End Select
                    Next
                ' Correct screen: fixed header controls, then numbered rows whose controls are
                ' named Prefix_n, with n giving the row they belong to.
                Case "Correct"
                    For Each contr As Control In PaneauInventaire.Controls
                        Select Case contr.Name
                            Case "TitleLabel"
                                With contr
                                    .Left = PaneauInventaire.Width / 40 * 5
                                    ' The title sits at 3% of the height here rather than 6% as on
                                    ' Remise and Init, leaving room for AvertissementLabel at 8%
                                    ' beneath it.
                                    .Top = PaneauInventaire.Height / 100 * 3
                                    .Width = PaneauInventaire.Width / 16 * 13
                                    .Font = New Font(contr.Font.Name, FindNewSize(14, PaneauInventaire), FontStyle.Italic)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 16 * 13, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 16 * 13, 0)
                                    .AutoSize = True
                                End With
                            Case "AvertissementLabel"
                                With contr
                                    .Top = PaneauInventaire.Height / 100 * 8
                                    ' AvertissementLabel spans from a quarter (10/40) to 15/16 of
                                    ' the width: Left 4/16 plus Width 11/16.
                                    .Left = PaneauInventaire.Width / 40 * 10
                                    .Width = PaneauInventaire.Width / 16 * 11
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Italic)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 16 * 11, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 16 * 11, 0)
                                    .AutoSize = True
                                End With
                            ' Column headers sit at 16% of the height (4/25); LigneLabel keeps its
                            ' Left and is W/16 wide, ElementLabel covers 1/16 to 5/16, and
                            ' ValeurLabel covers 5/16 to the right edge.
                            Case "LigneLabel"
                                With contr
                                    .Top = PaneauInventaire.Height / 25 * 4
                                    .Width = PaneauInventaire.Width / 16
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Bold)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 16, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 16, 0)
                                    .AutoSize = True
                                End With
                            Case "ElementLabel"
                                With contr
                                    .Top = PaneauInventaire.Height / 25 * 4
                                    .Left = PaneauInventaire.Width / 16
                                    .Width = PaneauInventaire.Width / 4
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Bold)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .AutoSize = True
                                End With
                            Case "ValeurLabel"
                                With contr
                                    .Top = PaneauInventaire.Height / 25 * 4
                                    .Left = PaneauInventaire.Width / 16 * 5
                                    .Width = PaneauInventaire.Width / 16 * 11
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Bold)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 16 * 11, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 16 * 11, 0)
                                    .AutoSize = True
                                End With
                            ' ConfirmCorrection shares the 92% band with LaunchInventory but sits
                            ' on the left at the W/70 margin.
                            Case "ConfirmCorrection"
                                With contr
                                    .Top = PaneauInventaire.Height / 50 * 46
                                    .Width = PaneauInventaire.Width / 4
                                    .Left = PaneauInventaire.Width / 70
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .AutoSize = True
                                End With
                        End Select
                        ' The name is split at underscores and its first part picks the row
                        ' template; names without an underscore, such as the headers above, yield
                        ' a single element that matches none of these cases, so the second part is
                        ' only read for prefixed names. That second part is converted to a number
                        ' implicitly, so every control with one of these prefixes must carry a
                        ' numeric row suffix.
                        Select Case Split(contr.Name, "_")(0)
                            Case "Ligne"
                                With contr
                                    ' Rows start at 20% of the height and step by 6/50 (12%) per
                                    ' row: on a 500-pixel panel row 1 has Top 100, row 2 Top 160
                                    ' and row 3 Top 220.
                                    .Top = (PaneauInventaire.Height / 5) + (PaneauInventaire.Height / 50 * 6) * (Split(contr.Name, "_")(1) - 1)
                                    .Left = PaneauInventaire.Width / 350
                                    .Width = PaneauInventaire.Width / 70 * 4
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 70 * 4, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 70 * 4, 0)
                                    .AutoSize = True
                                End With
                            Case "Element"
                                With contr
                                    .Top = (PaneauInventaire.Height / 5) + (PaneauInventaire.Height / 50 * 6) * (Split(contr.Name, "_")(1) - 1)
                                    .Left = PaneauInventaire.Width / 16
                                    .Width = PaneauInventaire.Width / 4
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .AutoSize = True
                                End With
                            Case "ElementTextBox"
                                With contr
                                    .Top = (PaneauInventaire.Height / 5) + (PaneauInventaire.Height / 50 * 6) * (Split(contr.Name, "_")(1) - 1)
                                    .Left = PaneauInventaire.Width / 16
                                    .Font = New Font(contr.Font.Name, FindNewSize(9, PaneauInventaire), FontStyle.Regular)
                                    ' The text box takes the Element column's W/4 minus W*20/700;
                                    ' for a 700-pixel panel that is 175 - 20 = 155 pixels. Its
                                    ' font uses base size 9 instead of 8.25.
                                    .Width = PaneauInventaire.Width / 4 - (PaneauInventaire.Width / 700 * 20)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 4 - (PaneauInventaire.Width / 700 * 20), 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 4 - (PaneauInventaire.Width / 700 * 20), 0)
                                    .AutoSize = True
                                End With
                            ' AddLigne_n sits on the lower line of row n in the Ligne column and
                            ' is 24/700 of the width wide.
                            Case "AddLigne"
                                With contr
                                    .Top = (PaneauInventaire.Height / 50 * 13) + (PaneauInventaire.Height / 50 * 6) * (Split(contr.Name, "_")(1) - 1)
                                    .Left = PaneauInventaire.Width / 350
                                    .Width = PaneauInventaire.Width / 700 * 24
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 700 * 24, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 700 * 24, 0)
                                    .AutoSize = True
                                End With
                            Case "AncienValue"
                                With contr
                                    ' AncienValue_n fills 9/16 to 15/16 of the width on the upper
                                    ' line of its row, to the right of its Ancien_n label.
                                    .Left = PaneauInventaire.Width / 16 * 9
                                    .Width = PaneauInventaire.Width / 16 * 6
                                    .Top = (PaneauInventaire.Height / 5) + (PaneauInventaire.Height / 50 * 6) * (Split(contr.Name, "_")(1) - 1)
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 16 * 6, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 16 * 6, 0)
                                    .AutoSize = True
                                End With
                            ' Ancien_n has no width pinning and takes its Height from
                            ' AncienValue_n of the same row, so that control must exist for every
                            ' Ancien_n; the label matches the height the value has at this point
                            ' in the loop.
                            Case "Ancien"
                                With contr
                                    .Left = PaneauInventaire.Width / 16 * 5
                                    .Width = PaneauInventaire.Width / 4
                                    .Top = (PaneauInventaire.Height / 5) + (PaneauInventaire.Height / 50 * 6) * (Split(contr.Name, "_")(1) - 1)
                                    .Height = PaneauInventaire.Controls("AncienValue_" & Split(contr.Name, "_")(1)).Height
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Bold)
                                End With
                            Case "New"
                                With contr
                                    .Left = PaneauInventaire.Width / 16 * 5
                                    .Width = PaneauInventaire.Width / 4
                                    .Top = (PaneauInventaire.Height / 50 * 13) + (PaneauInventaire.Height / 50 * 6) * (Split(contr.Name, "_")(1) - 1)
                                    ' New_n also copies its Height from AncienValue_n, not from
                                    ' NewValue_n, so both labels of a row share one height.
                                    .Height = PaneauInventaire.Controls("AncienValue_" & Split(contr.Name, "_")(1)).Height
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Bold)
                                End With
                            Case "NewValue"
                                With contr
                                    .Left = PaneauInventaire.Width / 16 * 9
                                    .Width = PaneauInventaire.Width / 16 * 6
                                    ' NewValue_n mirrors AncienValue_n on the lower line of the
                                    ' row, 9/16 to 15/16 of the width.
                                    .Top = (PaneauInventaire.Height / 50 * 13) + (PaneauInventaire.Height / 50 * 6) * (Split(contr.Name, "_")(1) - 1)
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 16 * 6, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 16 * 6, 0)
                                    .AutoSize = True
                                End With
                            Case "CotationButton"
                                ' For a row with a CotationButton, NewValue_n is set to 11/32 of
                                ' the width instead of the 12/32 (6/16) the NewValue case gives
                                ' it, leaving room for the button; which width stays depends on
                                ' which of the two controls comes later in Controls order.
                                With PaneauInventaire.Controls("NewValue_" & Split(contr.Name, "_")(1))
                                    .Width = PaneauInventaire.Width / 32 * 11
                                    .MinimumSize = New Size(PaneauInventaire.Width / 32 * 11, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 32 * 11, 0)
                                    .AutoSize = True
                                End With
                                With contr
                                    ' The button starts 2/700 of the width past NewValue_n's right
                                    ' edge: on a 700-pixel panel NewValue has Left 394 (393.75)
                                    ' and Width 241 (240.625), so Right is 635 and the button's
                                    ' Left 637.
                                    .Left = PaneauInventaire.Controls("NewValue_" & Split(contr.Name, "_")(1)).Right + (PaneauInventaire.Width / 700 * 2)
                                    ' 128/500 (25.6%) is 0.4% above the 26% lower line, and the
                                    ' button is 22/500 tall and 22/700 wide; on a 500-pixel panel
                                    ' row 1 gives Top 128 against NewValue's 130.
                                    .Top = (PaneauInventaire.Height / 500 * 128) + (PaneauInventaire.Height / 50 * 6) * (Split(contr.Name, "_")(1) - 1)
                                    .Width = PaneauInventaire.Width / 700 * 22
                                    .Height = PaneauInventaire.Height / 500 * 22
                                End With
                        End Select
                    Next
                ' Finalize screen: the Correct screen's title and warning labels above a grid and
                ' button placed exactly like RemiseStockGrid and RemiseStockButton.
                Case "Finalize"
                    For Each contr As Control In PaneauInventaire.Controls
                        Select Case contr.Name
                            Case "TitleLabel"
                                With contr
                                    .Left = PaneauInventaire.Width / 40 * 5
                                    .Top = PaneauInventaire.Height / 100 * 3
                                    .Width = PaneauInventaire.Width / 16 * 13
                                    .Font = New Font(contr.Font.Name, FindNewSize(14, PaneauInventaire), FontStyle.Italic)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 16 * 13, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 16 * 13, 0)
                                    .AutoSize = True
                                End With
                            Case "AvertissementLabel"
                                With contr
                                    .Top = PaneauInventaire.Height / 100 * 8
                                    .Left = PaneauInventaire.Width / 40 * 10
                                    .Width = PaneauInventaire.Width / 16 * 11
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Italic)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 16 * 11, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 16 * 11, 0)
                                    .AutoSize = True
                                End With
                            Case "InventoryChangeGridView"
                                With contr
                                    ' Same bounds as RemiseStockGrid: 5/32 to 29/32 of the height
                                    ' and 1/70 to 273/280 of the width.
                                    .Top = PaneauInventaire.Height / 32 * 5
                                    .Left = PaneauInventaire.Width / 70
                                    .Height = PaneauInventaire.Height / 32 * 24
                                    .Width = PaneauInventaire.Width / 280 * 269
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                End With
                            Case "FinalizeButton"
                                With contr
                                    ' Same placement as RemiseStockButton: 59/64 of the height,
                                    ' spanning 93/128 to 125/128 of the width.
                                    .Top = PaneauInventaire.Height / 64 * 59
                                    .Width = PaneauInventaire.Width / 4
                                    .Left = PaneauInventaire.Width / 128 * 93
                                    .Font = New Font(contr.Font.Name, FindNewSize(8.25, PaneauInventaire), FontStyle.Regular)
                                    .MinimumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .MaximumSize = New Size(PaneauInventaire.Width / 4, 0)
                                    .AutoSize = True
                                End With
                        End Select
                    Next
            End Select
        End If
    End Sub

End Class
