Partial Public Class Form1
    Inherits Form

#Region "Ecrans de l'Inventaire"
    ''' <summary>
    ''' Shows PaneauInventaire alone, usable and empty; Tag names the screen that
    ''' PaneauInventaireLayout lays out.
    ''' </summary>
    Private Sub ShowInventaire(Screen As String)
        ShowScreen(PaneauInventaire)
        PaneauInventaire.Enabled = True
        ' No screen is laid out while the old one is half removed.
        PaneauInventaire.Tag = Nothing
        PaneauInventaire.Controls.Clear()
        PaneauInventaire.Tag = Screen
    End Sub

    ''' <summary>
    ''' A label of the inventory screens, white on the panel's colour.
    ''' </summary>
    Private Function InventoryLabel(Name As String, Text As String) As Label
        Return New Label With {.Name = Name, .Text = Text, .ForeColor = Color.White, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft}
    End Function

    ''' <summary>
    ''' The launch screen: statuses and fonds to count, the whole stock or a range (of locations,
    ''' Dewey values or both, as the management mode says), and the progress of the launch.
    ''' </summary>
    Private Sub InitialiserInventaireToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InitialiserInventaireToolStripMenuItem.Click
        ShowInventaire("Init")
        Dim Screen As New List(Of Control) From {
            InventoryLabel("InitInventaireTitle", "Initialisation de l'inventaire"),
            InventoryLabel("ModeGestionLabel", "Mode Gestion :"),
            InventoryLabel("ModeGestionValue", If(UserSettings.Gestion_User, "Activé", "Désactivé") & " - " & UserSettings.GestionLoc_User),
            New Label With {.Name = "InitInventaireSeparator", .BorderStyle = BorderStyle.Fixed3D},
            InventoryLabel("InitInventaireOptions", "Options de l'inventaire"),
            InventoryLabel("InventoryStatusLabel", "Status à inventorier"),
            New ListBox With {.Name = "InventoryStatusValue", .SelectionMode = SelectionMode.MultiSimple, .DataSource = Biblio.BookFillDataset("SELECT StatusID, StatusName FROM Status WHERE StatusID > 1;").Tables(0), .ValueMember = "StatusID", .DisplayMember = "StatusName"},
            InventoryLabel("InventoryFondLabel", "Fonds à inventorier"),
            New ListBox With {.Name = "InventoryFondValue", .SelectionMode = SelectionMode.MultiSimple, .DataSource = Biblio.BookFillDataset("SELECT FondID, FondName FROM Fond;").Tables(0), .ValueMember = "FondID", .DisplayMember = "FondName"},
            InventoryLabel("InventoryRangeLabel", "Etendue"),
            New RadioButton With {.Name = "RangeRadio1", .Text = "Inventaire complet", .Checked = True, .ForeColor = Color.White, .BackColor = Color.Transparent},
            New RadioButton With {.Name = "RangeRadio2", .BackColor = Color.Transparent},
            InventoryLabel("InitInventaireWarning", "Pendant l'inventaire, les livres ne peuvent être ni ajoutés, ni empruntés, ni rendus."),
            BackHomeInventaire}
        If UserSettings.GestionLoc_User <> "Cotation DEWEY" Then
            Screen.AddRange({InventoryLabel("FromEmlbl", "Emplacement de"), New TextBox With {.Name = "FromEmValue"}, InventoryLabel("ToEmlbl", "à"), New TextBox With {.Name = "ToEmValue"}})
        End If
        If UserSettings.GestionLoc_User <> "Emplacement" Then
            Dim FromDewey As New Button With {.Name = "FromDewey", .BackgroundImage = My.Resources.dewey, .BackgroundImageLayout = ImageLayout.Stretch}
            Dim ToDewey As New Button With {.Name = "ToDewey", .BackgroundImage = My.Resources.dewey, .BackgroundImageLayout = ImageLayout.Stretch}
            AddHandler FromDewey.Click, AddressOf FillFromDewey
            AddHandler ToDewey.Click, AddressOf FillToDewey
            Screen.AddRange({InventoryLabel("Fromlbl", "Cotation de"), New TextBox With {.Name = "FromValue"}, FromDewey, InventoryLabel("Tolbl", "à"), New TextBox With {.Name = "ToValue"}, ToDewey})
        End If
        If UserSettings.GestionLoc_User = "Les Deux" Then
            Screen.AddRange({New CheckBox With {.Name = "Emchk", .BackColor = Color.Transparent}, New CheckBox With {.Name = "Cotchk", .BackColor = Color.Transparent}})
        End If
        Dim LaunchInventory As New Button With {.Name = "LaunchInventory", .Text = "LANCER L'INVENTAIRE", .UseVisualStyleBackColor = True, .FlatStyle = FlatStyle.System}
        AddHandler LaunchInventory.Click, AddressOf InventoryStart
        ' The form's InventoryProgress shows the launch, then the printing of the lists.
        InventoryProgress = New ProgressBar With {.Name = "InventoryProgress"}
        Dim ProgressBarPanel As New Panel With {.Name = "ProgressBarPanel", .Visible = False, .BackColor = UserSettings.Color_User, .BorderStyle = BorderStyle.Fixed3D}
        ProgressBarPanel.Controls.AddRange(New Control() {InventoryLabel("ProgressBarlbl", "Initialisation de l'inventaire"), InventoryProgress})
        AddHandler ProgressBarPanel.Layout, AddressOf ProgressBarPanelLayout
        Screen.AddRange({LaunchInventory, ProgressBarPanel})
        PaneauInventaire.Controls.AddRange(Screen.ToArray)
        ' The lists start with nothing chosen, not with the first row their binding selects.
        DirectCast(PaneauInventaire.Controls("InventoryStatusValue"), ListBox).ClearSelected()
        DirectCast(PaneauInventaire.Controls("InventoryFondValue"), ListBox).ClearSelected()
    End Sub

    ''' <summary>
    ''' The correction screen starts with one line; its + button adds the next ones.
    ''' </summary>
    Private Sub CorrectionInventaireToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CorrectionInventaireToolStripMenuItem.Click
        ShowInventaire("Correct")
        Dim ConfirmCorrection As New Button With {.Name = "ConfirmCorrection", .Text = "CONFIRMER LES CORRECTIONS", .UseVisualStyleBackColor = True, .FlatStyle = FlatStyle.System}
        AddHandler ConfirmCorrection.Click, AddressOf SubmitCorrection
        PaneauInventaire.Controls.AddRange(New Control() {
            InventoryLabel("TitleLabel", "Correction de l'inventaire"),
            InventoryLabel("AvertissementLabel", "Indiquez le numéro de ligne des listes imprimées, choisissez l'élément à corriger et sa nouvelle valeur."),
            InventoryLabel("LigneLabel", "Ligne"),
            InventoryLabel("ElementLabel", "Elément"),
            InventoryLabel("ValeurLabel", "Valeur"),
            ConfirmCorrection, BackHomeInventaire})
        InventoryCorrectionAddLine(New Button With {.Name = "AddLigne_0"}, e)
    End Sub

    ''' <summary>
    ''' The corrections waiting to be applied; the ticked ones are applied by SubmitInventory.
    ''' </summary>
    Private Sub FinaliserInventaireToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FinaliserInventaireToolStripMenuItem.Click
        ShowInventaire("Finalize")
        InventoryChangeGridView = New DataGridView With {.Name = "InventoryChangeGridView", .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
        applyRetourTheme(InventoryChangeGridView)
        Dim FinalizeButton As New Button With {.Name = "FinalizeButton", .Text = "FINALISER L'INVENTAIRE", .UseVisualStyleBackColor = True, .FlatStyle = FlatStyle.System}
        AddHandler FinalizeButton.Click, AddressOf SubmitInventory
        AddHandler InventoryChangeGridView.Resize, AddressOf InventoryChangeGridViewResize
        PaneauInventaire.Controls.AddRange(New Control() {
            InventoryLabel("TitleLabel", "Finalisation de l'inventaire"),
            InventoryLabel("AvertissementLabel", "Cochez les corrections à appliquer, puis finalisez : l'inventaire se clôture si toutes réussissent."),
            InventoryChangeGridView, FinalizeButton, BackHomeInventaire})
        InventoryChangeGridView.DataSource = Biblio.BookFillDataset("SELECT Inventory.InventoryID AS Ligne, Book.BookTitle AS Titre, Inventory.ColumnForUser AS 'Element à modifier', Inventory.NewValueForUser AS 'Nouvelle Valeur' FROM Inventory LEFT JOIN Book ON Inventory.BookID = Book.BookID WHERE Inventory.Change = 1;").Tables(0)
        For Each Column As DataGridViewColumn In InventoryChangeGridView.Columns
            Column.ReadOnly = True
        Next
        InventoryChangeGridView.Columns.Insert(0, New DataGridViewCheckBoxColumn With {.Name = "Check", .HeaderText = ""})
        InventoryChangeGridViewResize(InventoryChangeGridView, e)
    End Sub
#End Region

End Class
