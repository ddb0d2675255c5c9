' Shared helpers for the main form: toggling search-category flag icons, scaling a size to a panel
' or tab page, finding a control by name among a parent's direct children, probing a URL, and
' building and filling rounded-rectangle paths. FillRoundedRectangle gets its outline from
' RoundedRectangle and puts the caller's smoothing mode back afterwards. Closing the form saves
' user settings, and the designer section builds the menu strip and frees components on dispose.
Imports System.Drawing.Text
Imports System.Data.SQLite
Imports System.IO
Imports System.Type
Imports System.Threading.Thread
Imports System.Drawing.Drawing2D


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "CommonFunctions"

    ''' <summary>
    ''' The PictureBox Tag holds the state as the string "True" or "False". Each click flips it,
    ''' shows a coloured flag when on or the gray flag when off, and rewrites the tooltip. Any Tag
    ''' other than "False" counts as on, so that click turns it off. Senders that are not
    ''' PictureBoxes, and names not listed, are left unchanged.
    ''' </summary>
    Private Sub CategoryClick(ByVal sender As Object, ByVal e As EventArgs)

        If TypeOf sender Is PictureBox Then
            Dim clickedcat As PictureBox = sender
            If clickedcat.Tag = "False" Then
                Select Case clickedcat.Name
                    Case Is = "SearchCategoryTitle"
                        clickedcat.Image = My.Resources.greenflag
                        clickedcat.Tag = "True"
                        CategoryToolTip.SetToolTip(SearchCategoryTitle, "Recherche filtrée sur Titre." & vbNewLine & "Cliquez pour désactiver")
                    Case Is = "SearchCategoryResume"
                        clickedcat.Image = My.Resources.redflag
                        clickedcat.Tag = "True"
                        CategoryToolTip.SetToolTip(SearchCategoryResume, "Recherche filtrée sur Résumé." & vbNewLine & "Cliquez pour désactiver")
                    Case Is = "SearchCategoryTag"
                        clickedcat.Image = My.Resources.yellowflag
                        clickedcat.Tag = "True"
                        CategoryToolTip.SetToolTip(SearchCategoryTag, "Recherche filtrée sur Mots Clés." & vbNewLine & "Cliquez pour désactiver")
                    Case Is = "SearchCategoryChildTag"
                        clickedcat.Image = My.Resources.purpleflag
                        clickedcat.Tag = "True"
                        CategoryToolTip.SetToolTip(SearchCategoryChildTag, "Recherche filtrée sur Mots Clés Enfant." & vbNewLine & "Cliquez pour désactiver")
                End Select

            Else
                Select Case clickedcat.Name
                    Case Is = "SearchCategoryTitle"
                        clickedcat.Image = My.Resources.grayflag
                        clickedcat.Tag = "False"
                        CategoryToolTip.SetToolTip(SearchCategoryTitle, "Recherche filtrée sur Titre." & vbNewLine & "Cliquez pour activer")
                    Case Is = "SearchCategoryResume"
                        clickedcat.Image = My.Resources.grayflag
                        clickedcat.Tag = "False"
                        CategoryToolTip.SetToolTip(SearchCategoryResume, "Recherche filtrée sur Résumé." & vbNewLine & "Cliquez pour activer")
                    Case Is = "SearchCategoryTag"
                        clickedcat.Image = My.Resources.grayflag
                        clickedcat.Tag = "False"
                        CategoryToolTip.SetToolTip(SearchCategoryTag, "Recherche filtrée sur Mots Clés." & vbNewLine & "Cliquez pour activer")
                    Case Is = "SearchCategoryChildTag"
                        clickedcat.Image = My.Resources.grayflag
                        clickedcat.Tag = "False"
                        CategoryToolTip.SetToolTip(SearchCategoryChildTag, "Recherche filtrée sur Mots Clés Enfant." & vbNewLine & "Cliquez pour activer")
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Scales DesiredSize by the smaller of the width and height ratios against a reference size:
    ''' 705x513 for panels, 300 wide for PaneauGauche, and 697x487 for tab pages.
    ''' </summary>
    Private Function FindNewSize(DesiredSize As Single,
                                 sender As Object) As Single
        Dim AreaWidth As Single
        Dim AreaHeight As Single
        ' TabPage derives from Panel, so the IsNot test is what sends tab pages to the second
        ' branch; that branch expects a TabPage.
        If TypeOf sender Is Panel And TypeOf sender IsNot TabPage Then
            Dim RefPanelWidth As Integer = 705
            Dim RefPanelHeight As Integer = 513
            Dim senderPanel As Panel = sender
            If sender.Name = "PaneauGauche" Then
                RefPanelWidth = 300
            End If


            AreaWidth = senderPanel.Width / RefPanelWidth
            AreaHeight = senderPanel.Height / RefPanelHeight
        Else
            Dim RefTabWidth As Integer = 697
            Dim RefTabHeight As Integer = 487
            Dim senderTab As TabPage = sender
            AreaWidth = senderTab.Width / RefTabWidth
            AreaHeight = senderTab.Height / RefTabHeight
        End If
        Dim NewSize As Single


        ' The smaller ratio keeps the result within both dimensions. Example: PaneauGauche at
        ' 450x1026 gives ratios 1.5 and 2, so DesiredSize 10 becomes 15.
        NewSize = DesiredSize * Math.Min(AreaWidth, AreaHeight)

        Return NewSize
    End Function


    ''' <summary>
    ''' Only direct children are searched, so controls nested inside a child container are not
    ''' found.
    ''' </summary>
    Public Function CntrlExistsIn(ctrlName As String,
        parent As Control) As Boolean

        Dim childCtrl As Control

        For Each childCtrl In parent.Controls

            ' Check if the current control has the specified name

            If childCtrl.Name = ctrlName Then

                Return True

            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns True only when a response comes back without an exception. A bad URI, a network
    ''' failure or an error status all give False. The call blocks the calling thread until it
    ''' finishes.
    ''' </summary>
    Public Function CheckAddress(ByVal URL As String) As Boolean
        Try
            Dim ObjReq As System.Net.WebRequest
            Dim ObjRes As System.Net.WebResponse

            ObjReq = System.Net.WebRequest.Create(URL)
            ObjRes = ObjReq.GetResponse()
            ObjRes.Close()
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    Public Sub FillRoundedRectangle(ByVal g As System.Drawing.Graphics,
ByVal r As System.Drawing.Rectangle, ByVal b As System.Drawing.Brush,
    ByVal radius As Integer)


        ' Only the Graphics argument is checked; the rectangle, brush and radius are used as
        ' given.
        If (IsNothing(g)) Then

            Throw New ArgumentException("graphics")
        End If

        ' do this so we can restore it to the previous mode.
        Dim prevSmoothingMode As System.Drawing.Drawing2D.SmoothingMode =
  g.SmoothingMode

        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias

        ' Using disposes the temporary path once it has been filled.
        Using path As System.Drawing.Drawing2D.GraphicsPath = RoundedRectangle(r, radius)

            g.FillPath(b, path)
        End Using

        ' Restores the caller's mode so anti-aliasing does not leak into later drawing.
        g.SmoothingMode = prevSmoothingMode
    End Sub

    ''' <summary>
    ''' ofs is the corner diameter and also the size of each arc's bounding box. Example: radius 5
    ''' draws every corner in a 10x10 box. The caller owns the returned path and must dispose it.
    ''' </summary>
    Public Function RoundedRectangle(ByVal r As System.Drawing.Rectangle, ByVal radius As Integer) _
As System.Drawing.Drawing2D.GraphicsPath

        Dim path As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
        Dim ofs = (radius * 2)

        ' top line
        path.AddLine(r.Left + ofs, r.Top, r.Right - ofs, r.Top)

        ' top right corner
        path.AddArc(System.Drawing.Rectangle.FromLTRB(r.Right - ofs, r.Top, r.Right, r.Top + ofs),
            -90.0F, 90.0F)


        ' The right edge runs between the two right-hand arc boxes.
        path.AddLine(r.Right, r.Top + ofs, r.Right, r.Bottom - ofs)

        ' bottom right corner
        path.AddArc(System.Drawing.Rectangle.FromLTRB(r.Right - ofs, r.Bottom - ofs, r.Right, r.Bottom),
            0.0F, 90.0F)

        ' bottom line
        path.AddLine(r.Right - ofs, r.Bottom, r.Left + ofs, r.Bottom)


        ' Bottom-left corner, sweeping from 90 to 180 degrees.
        path.AddArc(System.Drawing.Rectangle.FromLTRB(r.Left, r.Bottom - ofs, r.Left + ofs, r.Bottom),
            90.0F, 90.0F)

        ' left line
        path.AddLine(r.Left, r.Bottom - ofs, r.Left, r.Top + ofs)

        ' Top-left corner, sweeping from 180 to 270 degrees, which brings the outline back to the
        ' top line.
        path.AddArc(System.Drawing.Rectangle.FromLTRB(r.Left, r.Top, r.Left + ofs, r.Top + ofs),
            180.0F, 90.0F)

        ' Closing the figure joins the last arc to the start of the top line, so the outline has
        ' no gap when filled.
        path.CloseFigure()

        Return path
    End Function

    ''' <summary>
    ''' Saves user settings each time the form starts to close.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closing
        UserSettings.Save()

    End Sub

#End Region

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base class is disposed even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FichierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenommerBaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImporterBaseStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExporterBaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.FermerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NouveauLivreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NouvelAuteurToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NouvelEmprunteurToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ChercherLivreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.EmprunterUnLivreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RendreUnLivreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InventaireToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemiseEnStockDesLivresRetournésToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.InitialiserInventaireToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CorrectionInventaireToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FinaliserInventaireToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLivreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableAuteursToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableEmprunteursToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableDeweyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestionEmprunteursToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VoirAideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Gray
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FichierToolStripMenuItem, Me.ActionsToolStripMenuItem, Me.InventaireToolStripMenuItem, Me.VueToolStripMenuItem, Me.AideToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FichierToolStripMenuItem
        '
        Me.FichierToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RenommerBaseToolStripMenuItem, Me.ImporterBaseStripMenuItem, Me.ExporterBaseToolStripMenuItem, Me.ToolStripSeparator1, Me.FermerToolStripMenuItem})
        Me.FichierToolStripMenuItem.Name = "FichierToolStripMenuItem"
        Me.FichierToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
        Me.FichierToolStripMenuItem.Text = "Fichier"
        '
        'RenommerBaseToolStripMenuItem
        '
        Me.RenommerBaseToolStripMenuItem.Name = "RenommerBaseToolStripMenuItem"
        Me.RenommerBaseToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.RenommerBaseToolStripMenuItem.Text = "Renommer Base"
        '
        'ImporterBaseStripMenuItem
        '
        Me.ImporterBaseStripMenuItem.Name = "ImporterBaseStripMenuItem"
        Me.ImporterBaseStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ImporterBaseStripMenuItem.Text = "Importer Base"
        '
        'ExporterBaseToolStripMenuItem
        '
        Me.ExporterBaseToolStripMenuItem.Name = "ExporterBaseToolStripMenuItem"
        Me.ExporterBaseToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ExporterBaseToolStripMenuItem.Text = "Exporter Base"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(157, 6)
        '
        'FermerToolStripMenuItem
        '
        Me.FermerToolStripMenuItem.Name = "FermerToolStripMenuItem"
        Me.FermerToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.FermerToolStripMenuItem.Text = "Fermer"
        '
        'ActionsToolStripMenuItem
        '
        Me.ActionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NouveauLivreToolStripMenuItem, Me.NouvelAuteurToolStripMenuItem, Me.NouvelEmprunteurToolStripMenuItem, Me.ToolStripSeparator2, Me.ChercherLivreToolStripMenuItem, Me.ToolStripSeparator3, Me.EmprunterUnLivreToolStripMenuItem, Me.RendreUnLivreToolStripMenuItem})
        Me.ActionsToolStripMenuItem.Name = "ActionsToolStripMenuItem"
        Me.ActionsToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ActionsToolStripMenuItem.Text = "Actions"
        '
        'NouveauLivreToolStripMenuItem
        '
        Me.NouveauLivreToolStripMenuItem.Name = "NouveauLivreToolStripMenuItem"
        Me.NouveauLivreToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.NouveauLivreToolStripMenuItem.Text = "Nouveau Livre"
        '
        'NouvelAuteurToolStripMenuItem
        '
        Me.NouvelAuteurToolStripMenuItem.Name = "NouvelAuteurToolStripMenuItem"
        Me.NouvelAuteurToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.NouvelAuteurToolStripMenuItem.Text = "Nouvel Auteur"
        '
        'NouvelEmprunteurToolStripMenuItem
        '
        Me.NouvelEmprunteurToolStripMenuItem.Name = "NouvelEmprunteurToolStripMenuItem"
        Me.NouvelEmprunteurToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.NouvelEmprunteurToolStripMenuItem.Text = "Nouvel Emprunteur"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(175, 6)
        '
        'ChercherLivreToolStripMenuItem
        '
        Me.ChercherLivreToolStripMenuItem.Name = "ChercherLivreToolStripMenuItem"
        Me.ChercherLivreToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.ChercherLivreToolStripMenuItem.Text = "Recherche"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(175, 6)
        '
        'EmprunterUnLivreToolStripMenuItem
        '
        Me.EmprunterUnLivreToolStripMenuItem.Name = "EmprunterUnLivreToolStripMenuItem"
        Me.EmprunterUnLivreToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.EmprunterUnLivreToolStripMenuItem.Text = "Emprunter un Livre"
        '
        'RendreUnLivreToolStripMenuItem
        '
        Me.RendreUnLivreToolStripMenuItem.Name = "RendreUnLivreToolStripMenuItem"
        Me.RendreUnLivreToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.RendreUnLivreToolStripMenuItem.Text = "Rendre un Livre"
        '
        'InventaireToolStripMenuItem
        '
        Me.InventaireToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemiseEnStockDesLivresRetournésToolStripMenuItem, Me.ToolStripSeparator6, Me.InitialiserInventaireToolStripMenuItem, Me.CorrectionInventaireToolStripMenuItem, Me.FinaliserInventaireToolStripMenuItem})
        Me.InventaireToolStripMenuItem.Name = "InventaireToolStripMenuItem"
        Me.InventaireToolStripMenuItem.Size = New System.Drawing.Size(71, 20)
        Me.InventaireToolStripMenuItem.Text = "Inventaire"
        '
        'RemiseEnStockDesLivresRetournésToolStripMenuItem
        '
        Me.RemiseEnStockDesLivresRetournésToolStripMenuItem.Name = "RemiseEnStockDesLivresRetournésToolStripMenuItem"
        Me.RemiseEnStockDesLivresRetournésToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.RemiseEnStockDesLivresRetournésToolStripMenuItem.Text = "Mise en stock des retours"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(204, 6)
        '
        'InitialiserInventaireToolStripMenuItem
        '
        Me.InitialiserInventaireToolStripMenuItem.Name = "InitialiserInventaireToolStripMenuItem"
        Me.InitialiserInventaireToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.InitialiserInventaireToolStripMenuItem.Text = "Initialiser inventaire"
        '
        'CorrectionInventaireToolStripMenuItem
        '
        Me.CorrectionInventaireToolStripMenuItem.Name = "CorrectionInventaireToolStripMenuItem"
        Me.CorrectionInventaireToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.CorrectionInventaireToolStripMenuItem.Text = "Corriger inventaire"
        '
        'FinaliserInventaireToolStripMenuItem
        '
        Me.FinaliserInventaireToolStripMenuItem.Name = "FinaliserInventaireToolStripMenuItem"
        Me.FinaliserInventaireToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.FinaliserInventaireToolStripMenuItem.Text = "Finaliser inventaire"
        '
        'VueToolStripMenuItem
        '
        Me.VueToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TableLivreToolStripMenuItem, Me.TableAuteursToolStripMenuItem, Me.TableEmprunteursToolStripMenuItem, Me.TableDeweyToolStripMenuItem, Me.GestionEmprunteursToolStripMenuItem})
        Me.VueToolStripMenuItem.Name = "VueToolStripMenuItem"
        Me.VueToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.VueToolStripMenuItem.Text = "Vue"
        '
        'TableLivreToolStripMenuItem
        '
        Me.TableLivreToolStripMenuItem.Name = "TableLivreToolStripMenuItem"
        Me.TableLivreToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.TableLivreToolStripMenuItem.Text = "Table Livres"
        '
        'TableAuteursToolStripMenuItem
        '
        Me.TableAuteursToolStripMenuItem.Name = "TableAuteursToolStripMenuItem"
        Me.TableAuteursToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.TableAuteursToolStripMenuItem.Text = "Table Auteurs"
        '
        'TableEmprunteursToolStripMenuItem
        '
        Me.TableEmprunteursToolStripMenuItem.Name = "TableEmprunteursToolStripMenuItem"
        Me.TableEmprunteursToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.TableEmprunteursToolStripMenuItem.Text = "Table Emprunteurs"
        '
        'TableDeweyToolStripMenuItem
        '
        Me.TableDeweyToolStripMenuItem.Name = "TableDeweyToolStripMenuItem"
        Me.TableDeweyToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.TableDeweyToolStripMenuItem.Text = "Table Dewey"
        '
        'GestionEmprunteursToolStripMenuItem
        '
        Me.GestionEmprunteursToolStripMenuItem.Name = "GestionEmprunteursToolStripMenuItem"
        Me.GestionEmprunteursToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.GestionEmprunteursToolStripMenuItem.Text = "Gestion Emprunteurs"
        '
        'AideToolStripMenuItem
        '
        Me.AideToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VoirAideToolStripMenuItem, Me.ToolStripSeparator4, Me.OptionsToolStripMenuItem})
        Me.AideToolStripMenuItem.Name = "AideToolStripMenuItem"
        Me.AideToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.AideToolStripMenuItem.Text = "Aide"
        '
        'VoirAideToolStripMenuItem
        '
        Me.VoirAideToolStripMenuItem.Name = "VoirAideToolStripMenuItem"
        Me.VoirAideToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.VoirAideToolStripMenuItem.Text = "Voir Aide"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(149, 6)
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1008, 537)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
