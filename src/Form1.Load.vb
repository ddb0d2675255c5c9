' Builds the whole main window in code when the form loads. It works out the per-user folders
' under Documents and loads the saved user options, or seeds them from the application defaults on
' a first run. It then opens the Biblio data store, creates every panel and control, and wires
' their events to handlers defined elsewhere in Form1. The controls, UserSettings, Biblio and the
' folder paths are class-level state that the rest of the form reads. Order matters: UserSettings
' must exist before any colour is applied, Biblio before the search collections are filled, and
' every control before the tree, main panel and book view are refreshed at the end.
Imports System.ComponentModel

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Load runs before the form first appears, so everything built here is in place before the
    ''' user can interact. Each block follows the same pattern: create a group of controls, set
    ''' their properties, wire handlers, then add the group to its parent. A control must be created
    ''' before any line here refers to it.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' F1 help comes from a compiled HTML help file expected next to the executable. Only its
        ' path is stored here, and the file is opened only when help is requested, so a missing
        ' file raises nothing at load time.
        BookShareHelp = New HelpProvider
        Dim Helpfile As String
        Helpfile = System.IO.Path.Combine(Application.StartupPath, "booksharehelp.chm")
        BookShareHelp.HelpNamespace = Helpfile

        FromBook = False

        ' FirstRun stays False unless the settings branch below runs. It is then passed to the
        ' Biblio constructor along with the database path.
        Dim FirstRun As Boolean = False

        ' All four working folders sit side by side under Documents\<application title>, for
        ' example ...\Documents\<title>\covers and ...\Documents\<title>\database. The paths are
        ' built by joining strings with a backslash. The title comes from the assembly's Title
        ' information, so changing it moves every folder.
        CoverDir = My.Computer.FileSystem.SpecialDirectories.MyDocuments.ToString + "\" + My.Application.Info.Title + "\covers"
        AuthorDir = My.Computer.FileSystem.SpecialDirectories.MyDocuments.ToString + "\" + My.Application.Info.Title + "\auteurs"
        ZipDir = My.Computer.FileSystem.SpecialDirectories.MyDocuments.ToString + "\" + My.Application.Info.Title + "\archived"
        DataDir = My.Computer.FileSystem.SpecialDirectories.MyDocuments.ToString + "\" + My.Application.Info.Title + "\database"
        ' The first-run test right after this reads Database_User as soon as the constructor
        ' returns, so UserOption must have its value for DataDir by then.
        UserSettings = New UserOption(DataDir)

        ' An empty database name is the only first-run signal. Every start that finds
        ' Database_User empty copies the defaults from My.Settings, creates the folders, saves,
        ' and hands FirstRun = True to Biblio.
        If UserSettings.Database_User = "" Then
            UserSettings.Database_User = My.Settings.Database_app
            FirstRun = True
            UserSettings.Color_User = My.Settings.Color_app
            UserSettings.ColorText_User = My.Settings.ColorText_app
            UserSettings.Gestion_User = My.Settings.Gestion_app
            ' GestionLoc_app and Tree_app are indexed with (0), so only their first element is
            ' taken. Gestion_app and both colours are copied whole.
            UserSettings.GestionLoc_User = My.Settings.GestionLoc_app(0)
            ' Inventory is forced off here, so a first run always takes the non-inventory branch
            ' near the end of this method, which disables the inventory correction and finalise
            ' menu items.
            UserSettings.Inventory = False
            UserSettings.Tree_User = My.Settings.Tree_app(0)


            ' Folders are created only in this first-run branch.
            ' My.Computer.FileSystem.CreateDirectory creates any missing parent folders and does
            ' not fail when a folder already exists, so these calls do no harm if some of the
            ' folders are already there.
            My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments.ToString + "\" + My.Application.Info.Title)
            My.Computer.FileSystem.CreateDirectory(CoverDir)
            My.Computer.FileSystem.CreateDirectory(AuthorDir)
            My.Computer.FileSystem.CreateDirectory(ZipDir)
            My.Computer.FileSystem.CreateDirectory(DataDir)

            ' Save comes after the folders are made, so DataDir, the path UserOption was built
            ' with, exists by the time Save runs.
            UserSettings.Save()

        End If

        ' The colours come from UserSettings, so on a first run they are the My.Settings defaults
        ' just copied. Each panel, tab page and the tree below also sets its BackColor from the
        ' same value explicitly.
        Me.BackColor = UserSettings.Color_User
        Me.ForeColor = UserSettings.ColorText_User
        ' The database path is DataDir, a backslash, then Database_User. For a name such as lib.db
        ' it becomes ...\<title>\database\lib.db. Biblio is needed from here on:
        ' FillSearchCollection is called on it twice below, and ValidTable decides near the end
        ' whether start-up carries on.
        Biblio = New Biblio(DataDir + "\" + UserSettings.Database_User, FirstRun)

        ' The panels, the tab control, its two pages and the shared context menu are all created
        ' before any of them is configured, because later With blocks and AddRange calls refer to
        ' several of them at once.
        PaneauGauche = New Panel
        Separateur = New Splitter
        PaneauPrincipal = New Panel
        PaneauAuteur = New Panel
        PaneauRecherche = New Panel
        PaneauTableau = New Panel
        PaneauEmprunt = New Panel
        PaneauRetour = New Panel
        PaneauInventaire = New Panel
        TabLivre = New TabControl
        LivrePage1 = New TabPage
        LivrePage2 = New TabPage
        MyContextMenu = New ContextMenuStrip


        ' One ContextMenuStrip is shared by BookCover and AuthorPic. The two double-click lambdas
        ' below also call MyContextMenuItem_Clicked directly, so that one handler serves both
        ' right-click menu picks and double-clicks.
        AddHandler MyContextMenu.Opening, AddressOf MyContextMenu_Opening
        AddHandler MyContextMenu.ItemClicked, AddressOf MyContextMenuItem_Clicked
        ' Under Mono the preview holds a ToolBar whose Print button does not print by itself.
        Dim PreviewBar As ToolBar = TryCast(previewdialog.Controls(0), ToolBar)
        ' TryCast yields Nothing instead of throwing when the preview's first child is not a
        ' ToolBar. In that case no handler is added and PreviewPrint is never wired.
        If PreviewBar IsNot Nothing Then AddHandler PreviewBar.ButtonClick, AddressOf PreviewPrint

        ' The caption shows the major version as-is and pads the minor version to two digits with
        ' {1:00}. Version 2.5 gives "<title> - Version 2.05" and 3.12 gives "Version 3.12". Build
        ' and revision numbers are not shown.
        Me.Text = My.Application.Info.Title + " - " + String.Format("Version {0}.{1:00}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
        ' The tree panel starts 300 pixels wide. The Splitter docked beside it lets the user drag
        ' that width.
        With PaneauGauche
            .Name = "PaneauGauche"
            .Dock = DockStyle.Left
            .BorderStyle = BorderStyle.Fixed3D
            .BackColor = UserSettings.Color_User
            .Width = 300
        End With
        ' TabStop is off, so the Tab key never lands on the three-pixel splitter.
        With Separateur
            .Dock = DockStyle.Left
            .Width = 3
            .BackColor = UserSettings.Color_User
            .TabStop = False
        End With
        ' PaneauPrincipal is the only Fill-docked view left visible, so it is what shows beside
        ' the tree at start-up.
        With PaneauPrincipal
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.Fixed3D
            .BackColor = UserSettings.Color_User
        End With
        With LivrePage1
            .Name = "LivrePage1"
            .Text = "Général"
            .BackColor = UserSettings.Color_User
        End With
        With LivrePage2
            .Name = "LivrePage2"
            .Text = "Détails"
            .BackColor = UserSettings.Color_User
        End With
        ' TabLivre holds the two book pages, captioned Général and Détails. It starts hidden like
        ' the other Fill views.
        With TabLivre
            .Name = "TabLivre"
            .Dock = DockStyle.Fill

            .TabPages.Add(LivrePage1)
            .TabPages.Add(LivrePage2)
            .Visible = False
        End With
        ' PaneauAuteur and the four panels after it are Fill-docked over the same area as
        ' PaneauPrincipal. Each starts hidden, so at start-up only PaneauPrincipal covers that
        ' area.
        With PaneauAuteur
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.Fixed3D
            .BackColor = UserSettings.Color_User
            .Visible = False
        End With
        With PaneauRecherche
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.Fixed3D
            .BackColor = UserSettings.Color_User
            .Visible = False
        End With
        With PaneauTableau
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.Fixed3D
            .BackColor = UserSettings.Color_User
            .Visible = False
        End With
        With PaneauEmprunt
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.Fixed3D
            .BackColor = UserSettings.Color_User
            .Visible = False
        End With
        With PaneauRetour
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.Fixed3D
            .BackColor = UserSettings.Color_User
            .Visible = False
        End With
        With PaneauInventaire
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.Fixed3D
            .BackColor = UserSettings.Color_User
            .Visible = False
        End With
        ' The order of this array sets the z-order, and WinForms lays out docked controls from the
        ' back of the z-order forward. PaneauGauche, added last, is docked left first. Separateur
        ' is then docked left against it, so dragging it resizes that panel, and the Fill controls
        ' take what remains. Moving PaneauGauche or Separateur earlier in the array would change
        ' which control the splitter resizes.
        Me.Controls.AddRange(New Control() {PaneauPrincipal, TabLivre, PaneauAuteur, PaneauRecherche, PaneauTableau, PaneauEmprunt, PaneauRetour, PaneauInventaire, Separateur, PaneauGauche})

        ' SendToBack moves MenuStrip1 to the end of the form's z-order. It is then laid out before
        ' the panels just added, so its docked space is kept clear of them.
        MenuStrip1.SendToBack()


        ' The library tree fills the left panel and uses the user's text colour as well as the
        ' background colour. Its double-click, selection and key-press events reach the rest of
        ' the form through the three handlers wired here.
        BiblioTree = New TreeView
        With BiblioTree
            .Name = "BiblioTree"
            .Dock = DockStyle.Fill
            .BackColor = UserSettings.Color_User
            .ForeColor = UserSettings.ColorText_User
        End With
        AddHandler BiblioTree.NodeMouseDoubleClick, AddressOf BiblioTree_NodeDoubleClick
        AddHandler BiblioTree.AfterSelect, AddressOf BiblioTree_AfterSelect
        AddHandler BiblioTree.KeyPress, AddressOf BiblioTree_KeyPress

        ' Five home buttons share one image and the same enter/leave handlers, but each Click
        ' calls a different method.
        BackHomeBook = New Button
        BackHomeAuthor = New Button
        BackHomeSearch = New Button
        BackHomeRetour = New Button
        BackHomeInventaire = New Button
        With BackHomeBook
            ' Every home button gets Name "6", while the main-panel buttons get "1" to "5".
            ' PrincipalButtonEnter and PrincipalButtonLeave receive the button as sender, and the
            ' five home buttons are indistinguishable by Name.
            .Name = "6"
            .BackgroundImage = My.Resources.homeup
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            ' Flat style with a zero border and transparent hover and press colours removes the
            ' usual button chrome, so only the background image shows. The same settings repeat on
            ' every image button in this method.
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .UseVisualStyleBackColor = False
            .BackColor = Color.Transparent
        End With
        AddHandler BackHomeBook.MouseEnter, AddressOf PrincipalButtonEnter
        AddHandler BackHomeBook.MouseLeave, AddressOf PrincipalButtonLeave
        ' Each home button calls its own parameterless method through a lambda that drops sender
        ' and e. The book page calls ShowHomePanel while the other four call four different
        ' methods, so a change to what going home does must be checked in each one.
        AddHandler BackHomeBook.Click, Sub() ShowHomePanel()

        With BackHomeAuthor
            .Name = "6"
            .BackgroundImage = My.Resources.homeup
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .UseVisualStyleBackColor = False
            .BackColor = Color.Transparent
        End With
        AddHandler BackHomeAuthor.MouseEnter, AddressOf PrincipalButtonEnter
        AddHandler BackHomeAuthor.MouseLeave, AddressOf PrincipalButtonLeave
        AddHandler BackHomeAuthor.Click, Sub() ResetToHomePanel()

        With BackHomeSearch
            .Name = "6"
            .BackgroundImage = My.Resources.homeup
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .UseVisualStyleBackColor = False
            .BackColor = Color.Transparent
        End With
        AddHandler BackHomeSearch.MouseEnter, AddressOf PrincipalButtonEnter
        AddHandler BackHomeSearch.MouseLeave, AddressOf PrincipalButtonLeave
        AddHandler BackHomeSearch.Click, Sub() ShowHomeView()

        With BackHomeRetour
            .Name = "6"
            .BackgroundImage = My.Resources.homeup
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .UseVisualStyleBackColor = False
            .BackColor = Color.Transparent
        End With
        AddHandler BackHomeRetour.MouseEnter, AddressOf PrincipalButtonEnter
        AddHandler BackHomeRetour.MouseLeave, AddressOf PrincipalButtonLeave
        AddHandler BackHomeRetour.Click, Sub() RestoreHomePanel()

        With BackHomeInventaire
            .Name = "6"
            .BackgroundImage = My.Resources.homeup
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .UseVisualStyleBackColor = False
            .BackColor = Color.Transparent
        End With
        AddHandler BackHomeInventaire.MouseEnter, AddressOf PrincipalButtonEnter
        AddHandler BackHomeInventaire.MouseLeave, AddressOf PrincipalButtonLeave
        AddHandler BackHomeInventaire.Click, Sub() ShowStartPanel()

        ' The tree is the left panel's only child, so with Dock Fill it takes the whole panel.
        PaneauGauche.Controls.AddRange(New Control() {BiblioTree})

        ' Topic navigation with this keyword makes F1 on the left panel open the page "Panneau
        ' Gauche.html" inside the help file set at the top. SetShowHelp turns the lookup on for
        ' that panel.
        BookShareHelp.SetHelpNavigator(PaneauGauche, HelpNavigator.Topic)
        BookShareHelp.SetHelpKeyword(PaneauGauche, "Panneau Gauche.html")
        BookShareHelp.SetShowHelp(PaneauGauche, True)

        ' Seven info labels are created here and placed on PaneauPrincipal further down. Their
        ' text is not set in this method.
        InfoAuthorLabel = New Label
        InfoBookLabel = New Label
        InfoStockLabel = New Label
        InfoNoLocLabel = New Label
        InfoBorrowLabel = New Label
        InfoReturnLabel = New Label
        InfoCancelLabel = New Label

        ' The five main-panel buttons carry Names "1" to "5", and each shows its own image. Four
        ' of them call the same handlers as the matching menu items, so a button and its menu item
        ' share one code path.
        PrincipalNewBook = New Button
        PrincipalNewAuthor = New Button
        PrincipalNewBorrower = New Button
        PrincipalSearch = New Button
        PrincipalHelp = New Button

        With PrincipalNewBook
            .Name = "1"
            .BackgroundImage = My.Resources.nouveaulivreup
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .UseVisualStyleBackColor = False
            .BackColor = Color.Transparent
        End With
        AddHandler PrincipalNewBook.MouseEnter, AddressOf PrincipalButtonEnter
        AddHandler PrincipalNewBook.MouseLeave, AddressOf PrincipalButtonLeave
        AddHandler PrincipalNewBook.Click, AddressOf NouveauLivreToolStripMenuItem_Click

        With PrincipalNewAuthor
            .Name = "2"
            .BackgroundImage = My.Resources.nouvelauteurup
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .UseVisualStyleBackColor = False
            .BackColor = Color.Transparent
        End With
        AddHandler PrincipalNewAuthor.MouseEnter, AddressOf PrincipalButtonEnter
        AddHandler PrincipalNewAuthor.MouseLeave, AddressOf PrincipalButtonLeave
        AddHandler PrincipalNewAuthor.Click, AddressOf NouvelAuteurToolStripMenuItem_Click

        With PrincipalNewBorrower
            .Name = "3"
            .BackgroundImage = My.Resources.nouvelemprunteurup
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .UseVisualStyleBackColor = False
            .BackColor = Color.Transparent
        End With
        AddHandler PrincipalNewBorrower.MouseEnter, AddressOf PrincipalButtonEnter
        AddHandler PrincipalNewBorrower.MouseLeave, AddressOf PrincipalButtonLeave
        AddHandler PrincipalNewBorrower.Click, AddressOf NouvelEmprunteurToolStripMenuItem_Click

        With PrincipalSearch
            .Name = "4"
            .BackgroundImage = My.Resources.rechercheup
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .UseVisualStyleBackColor = False
            .BackColor = Color.Transparent
        End With
        AddHandler PrincipalSearch.MouseEnter, AddressOf PrincipalButtonEnter
        AddHandler PrincipalSearch.MouseLeave, AddressOf PrincipalButtonLeave
        AddHandler PrincipalSearch.Click, AddressOf ChercherLivreToolStripMenuItem_Click

        With PrincipalHelp
            .Name = "5"
            .BackgroundImage = My.Resources.helpup
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .UseVisualStyleBackColor = False
            .BackColor = Color.Transparent
        End With
        AddHandler PrincipalHelp.MouseEnter, AddressOf PrincipalButtonEnter
        AddHandler PrincipalHelp.MouseLeave, AddressOf PrincipalButtonLeave
        ' Help is the only main-panel button whose Click goes through a lambda, to the
        ' parameterless ShowHelpTopic.
        AddHandler PrincipalHelp.Click, Sub() ShowHelpTopic()

        ' AutoSize is off on every info label, so each keeps the size it is given instead of
        ' shrinking to its text. No label size or position is set in this method.
        With InfoAuthorLabel
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        With InfoBookLabel
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        ' The author and book info labels are centred, while the five from InfoStockLabel on are
        ' right-aligned.
        With InfoStockLabel
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
        End With
        With InfoNoLocLabel
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
        End With
        With InfoBorrowLabel
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
        End With
        With InfoReturnLabel
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
        End With
        With InfoCancelLabel
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
        End With

        ' Same F1 setup as the left panel, pointing at "Panneau Principal.html".
        BookShareHelp.SetHelpNavigator(PaneauPrincipal, HelpNavigator.Topic)
        BookShareHelp.SetHelpKeyword(PaneauPrincipal, "Panneau Principal.html")
        BookShareHelp.SetShowHelp(PaneauPrincipal, True)

        ' All main-panel buttons and info labels are children of PaneauPrincipal, so hiding that
        ' one panel hides them all together.
        PaneauPrincipal.Controls.AddRange(New Control() {PrincipalNewBook, PrincipalNewAuthor, PrincipalNewBorrower, PrincipalSearch, PrincipalHelp, InfoAuthorLabel, InfoBookLabel, InfoStockLabel, InfoNoLocLabel, InfoBorrowLabel, InfoReturnLabel, InfoCancelLabel})

        BookTitreLabel = New Label
        BookAuthorLabel = New Label
        BookEditorLabel = New Label
        BookGenreLabel = New Label
        BookCoverLabel = New Label
        BookReleaseLabel = New Label
        BookAcquisitionLabel = New Label
        BookPagesLabel = New Label
        BookTomeLabel = New Label
        BookTomeTotLabel = New Label
        BookLocLabel = New Label
        BookTitreValue = New TextBox
        BookEditorValue = New TextBox
        BookReleaseValue = New TextBox
        BookAcquisitionValue = New TextBox
        BookPagesValue = New TextBox
        BookTomeValue = New TextBox
        BookTomeTotValue = New TextBox
        BookLocValue = New TextBox
        BookAuthorValue = New ComboBox
        BookGenreValue = New ComboBox
        BookTable = New DataGridView
        NewAuthor = New Button
        SubmitBook = New Button
        BorrowBook = New Button
        BookCover = New PictureBox
        TagToolTip = New ToolTip
        ' EditeurCollection is filled from Biblio with the string argument "Null". Biblio must
        ' already be constructed, which is why this comes after the settings and database block.
        EditeurCollection = Biblio.FillSearchCollection("Null")

        ' Book labels are right-aligned with AutoSize off, so their text hugs the right edge of
        ' whatever width they are given. Only the cover label and the tome slash are centred.
        With BookTitreLabel
            .Name = "TitreLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Titre"
        End With
        With BookAuthorLabel
            .Name = "AuthorLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Auteur"
        End With
        With BookEditorLabel
            .Name = "EditorLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Editeur"
        End With
        With BookGenreLabel
            .Name = "GenreLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Genre"
        End With
        With BookCoverLabel
            .Name = "CoverLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "Couverture"
        End With
        With BookReleaseLabel
            .Name = "ReleaseLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Année de Parution"
        End With
        With BookLocLabel
            .Name = "LocLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Emplacement"
        End With
        With BookTitreValue
            .Name = "TitreValue"
        End With
        With BookEditorValue
            .Name = "EditorValue"
            .AutoCompleteSource = AutoCompleteSource.CustomSource
            .AutoCompleteMode = AutoCompleteMode.Suggest
        End With
        With BookReleaseValue
            .Name = "ReleaseValue"
            ' Year boxes take at most four characters and route KeyPress through
            ' OnlyNumber_KeyPress, the handler shared by every numeric box in this method. If only
            ' digits get through, the largest year is 9999.
            .MaxLength = 4
        End With
        AddHandler BookReleaseValue.KeyPress, AddressOf OnlyNumber_KeyPress
        With BookAcquisitionLabel
            .Name = "AcquisitionLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Année D'acquisition"
        End With
        With BookAcquisitionValue
            .Name = "AcquisitionValue"
            .MaxLength = 4
        End With
        AddHandler BookAcquisitionValue.KeyPress, AddressOf OnlyNumber_KeyPress
        With BookLocValue
            .Name = "LocValue"
        End With
        With BookTomeLabel
            .Name = "TomeLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Tome"
        End With
        With BookTomeValue
            .Name = "TomeValue"
            ' Tome and total tomes each take at most three characters, up to 999 if only digits
            ' pass, with the centred "/" label between them.
            .MaxLength = 3
        End With
        AddHandler BookTomeValue.KeyPress, AddressOf OnlyNumber_KeyPress

        With BookTomeTotLabel
            .Name = "TomeTotLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "/"
        End With
        With BookTomeTotValue
            .Name = "TomeTotValue"
            .MaxLength = 3
        End With
        AddHandler BookTomeTotValue.KeyPress, AddressOf OnlyNumber_KeyPress

        With BookPagesLabel
            .Name = "PagesLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Pages"
        End With
        With BookPagesValue
            .Name = "ReleaseValue"
            ' Pages allow five characters, up to 99999 if only digits pass OnlyNumber_KeyPress.
            .MaxLength = 5
        End With
        AddHandler BookPagesValue.KeyPress, AddressOf OnlyNumber_KeyPress
        ' DropDownList means only listed authors can be chosen; nothing can be typed. ValueMember
        ' and DisplayMember only name columns. Once a data source with AuthorID and AuthorName is
        ' bound, the box shows names and SelectedValue returns the ID.
        With BookAuthorValue
            .Name = "AuthorValue"
            .DropDownStyle = ComboBoxStyle.DropDownList
            .ValueMember = "AuthorID"
            .DisplayMember = "AuthorName"
        End With
        ' SelectedValueChanged is also raised by changes made from code, such as binding a new
        ' DataSource or setting SelectedValue, not only by user picks.
        AddHandler BookAuthorValue.SelectedValueChanged, AddressOf RefreshBookTableIfEnabled
        ' Unlike the author box, the genre box keeps the default editable style, so free text can
        ' be typed into it as well as picked from the bound GenreName list.
        With BookGenreValue
            .Name = "GenreValue"
            .ValueMember = "GenreID"
            .DisplayMember = "GenreName"
        End With
        With NewAuthor
            .Name = "NewAuthor"
            .Text = "NEW"
            .UseVisualStyleBackColor = True
            .FlatStyle = FlatStyle.System
        End With
        ' NEW on the book page runs the same handler as the new-author menu item and the
        ' main-panel button.
        AddHandler NewAuthor.Click, AddressOf NouvelAuteurToolStripMenuItem_Click
        With SubmitBook
            .Name = "SubmitBook"
            .UseVisualStyleBackColor = True
            .FlatStyle = FlatStyle.System
        End With
        ' SubmitBook on the first tab and SubmitBook2 on the second share SubmitBook_Click, so
        ' either tab submits through one code path. Inventory mode disables both.
        AddHandler SubmitBook.Click, AddressOf SubmitBook_Click
        With BorrowBook
            .Name = "BorrowBook"
            .Text = "EMPRUNTER"
            .UseVisualStyleBackColor = True
            .FlatStyle = FlatStyle.System
        End With
        AddHandler BorrowBook.Click, AddressOf BorrowBook_Click

        ' ApplyMyTheme runs first, so the grid settings in the With block below override anything
        ' it set for the same properties. The second book grid follows the same order.
        ApplyMyTheme(BookTable)
        With BookTable
            .Name = "BookTable"
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            ' Docked to the bottom of its tab page, the read-only grid spans the page width. Its
            ' size changes go to BookTableResize, which BookTable2 shares.
            .Dock = DockStyle.Bottom
            .ReadOnly = True
            .AllowUserToAddRows = False
            .RowHeadersVisible = False
            .Update()
        End With
        AddHandler BookTable.Resize, AddressOf BookTableResize

        ' The cover box starts with the emptycover image and zooms any image to fit while keeping
        ' its proportions. Right-click opens the shared context menu.
        With BookCover
            .Name = "BookCover"
            .ContextMenuStrip = MyContextMenu
            .SizeMode = PictureBoxSizeMode.Zoom
            .BackColor = Color.Transparent
            .Image = My.Resources.emptycover
        End With

        ' This ToolStripMenuItem never appears in any menu. Only its Name is set, to the same
        ' string as the cover box's Name, and it is wrapped in click args so a double-click can be
        ' fed to the context-menu handler.
        Dim MenuItemCover As New ToolStripMenuItem
        MenuItemCover.Name = "BookCover"

        Dim MenuClickCover As New ToolStripItemClickedEventArgs(MenuItemCover)

        ' The lambda captures MenuItemCover and MenuClickCover, so every double-click passes those
        ' same two objects. MyContextMenuItem_Clicked sees the dummy item both as sender and as
        ' ClickedItem.
        AddHandler BookCover.DoubleClick, Sub() MyContextMenuItem_Clicked(MenuItemCover, MenuClickCover)

        ' Everything on the Général tab, including the home button and the bottom-docked grid, is
        ' added in one call.
        LivrePage1.Controls.AddRange(New Control() {BackHomeBook, BookTitreLabel, BookAuthorLabel, BookEditorLabel, BookGenreLabel, BookCoverLabel, BookReleaseLabel, BookAcquisitionLabel, BookPagesLabel, BookTomeLabel, BookTomeTotLabel, BookLocLabel, BookTitreValue, BookAuthorValue, NewAuthor, BookEditorValue, BookGenreValue, BookReleaseValue, BookAcquisitionValue, BookPagesValue, BookTomeValue, BookTomeTotValue, BookLocValue, BookCover, SubmitBook, BorrowBook, BookTable})

        ' The Détails tab is made the selected page while its controls are still being created.
        ' The end of this method switches TabLivre back to the first page.
        TabLivre.SelectedIndex = 1

        BookResumeLabel = New Label
        BookRefLabel = New Label
        BookTagLabel = New Label
        BookChildTagLabel = New Label
        BookCotationLabel = New Label
        BookStateLabel = New Label
        BookStateDetailLabel = New Label
        BookFondLabel = New Label
        BookResumeValue = New TextBox
        BookRefValue = New TextBox
        BookTagValue = New TextBox
        BookChildTagValue = New TextBox
        BookCotationValue = New TextBox
        BookStateDetailValue = New TextBox
        BookFondValue = New ComboBox
        BookStateValue = New ComboBox
        BookDewey = New Button
        SubmitBook2 = New Button
        BookTable2 = New DataGridView

        With BookResumeLabel
            .Name = "ResumeLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Résumé"
        End With
        With BookResumeValue
            .Name = "ResumeValue"
            .Multiline = True
            ' The summary box is multi-line with a vertical scroll bar and caps typed or pasted
            ' text at 8192 characters.
            .MaxLength = 8192
            .ScrollBars = ScrollBars.Vertical
        End With
        With BookRefLabel
            .Name = "RefLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Référence"
        End With
        With BookRefValue
            .Name = "RefValue"
        End With
        With BookCotationLabel
            .Name = "CotationLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Cotation DEWEY"
        End With
        With BookCotationValue
            .Name = "CotationValue"
        End With
        ' BookDewey shows only its image and runs ShowDewey when clicked. The DEWEY code itself is
        ' kept as plain text in BookCotationValue.
        With BookDewey
            .Name = "BookDewey"
            .BackgroundImage = My.Resources.dewey
            .BackgroundImageLayout = ImageLayout.Stretch
        End With
        AddHandler BookDewey.Click, AddressOf ShowDewey
        With BookTagLabel
            .Name = "LocLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Mots Clés Adulte"
        End With
        With BookChildTagLabel
            .Name = "ChildTagLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Mots Clés Enfant"
        End With
        With BookStateLabel
            .Name = "StateLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Etat du Livre"
        End With
        With BookFondLabel
            .Name = "FondLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Fond"
        End With
        ' Fond is a DropDownList keyed by FondID and shown by FondName, so only listed values can
        ' be chosen. The state box below keeps the editable style.
        With BookFondValue
            .Name = "FondValue"
            .DropDownStyle = ComboBoxStyle.DropDownList
            .ValueMember = "FondID"
            .DisplayMember = "FondName"
        End With
        With BookTagValue
            .Name = "TagValue"
        End With
        With BookChildTagValue
            .Name = "BookChildTagValue"
        End With
        With BookStateValue
            .Name = "StateValue"
            .ValueMember = "StateID"
            .DisplayMember = "StateName"
        End With
        With BookStateDetailLabel
            .Name = "StateDetailLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Détail"
        End With
        With BookStateDetailValue
            .Name = "StateDetailValue"
            .Multiline = True
        End With

        With SubmitBook2
            .Name = "SubmitBook2"
            .UseVisualStyleBackColor = True
            .FlatStyle = FlatStyle.System

        End With
        AddHandler SubmitBook2.Click, AddressOf SubmitBook_Click
        ' The tooltip, titled as help on keywords, says keywords must be separated by a comma. It
        ' is attached to both keyword labels and both keyword boxes, so hovering over any of them
        ' shows it.
        With TagToolTip
            .ToolTipTitle = "Aide Mots Clés"
            .SetToolTip(BookTagLabel, "Les Mots Clés doivent être séparés par une virgule")
            .SetToolTip(BookTagValue, "Les Mots Clés doivent être séparés par une virgule")
            .SetToolTip(BookChildTagLabel, "Les Mots Clés doivent être séparés par une virgule")
            .SetToolTip(BookChildTagValue, "Les Mots Clés doivent être séparés par une virgule")
        End With
        ' The Détails grid gets the same theme and grid settings as BookTable. It is also
        ' bottom-docked and shares BookTableResize.
        ApplyMyTheme(BookTable2)

        With BookTable2
            .Name = "BookTable2"
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .Dock = DockStyle.Bottom
            .ReadOnly = True
            .AllowUserToAddRows = False
            .RowHeadersVisible = False
            .Update()
        End With
        AddHandler BookTable2.Resize, AddressOf BookTableResize


        ' LivrePage2 has no home button; BackHomeBook sits on the Général page only.
        LivrePage2.Controls.AddRange(New Control() {BookResumeLabel, BookRefLabel, BookCotationLabel, BookTagLabel, BookChildTagLabel, BookStateLabel, BookFondLabel, BookResumeValue, BookRefValue, BookCotationValue, BookTagValue, BookChildTagValue, BookStateValue, BookFondValue, BookStateDetailLabel, BookStateDetailValue, BookDewey, SubmitBook2, BookTable2})

        ' Author dates are split into separate day, month and year boxes, with an AD/BC era
        ' picker, for both birth and death.
        AuthorNameLabel = New Label
        AuthorBirthDateLabel = New Label
        AuthorBirthPlaceLabel = New Label
        AuthorDeathDateLabel = New Label
        AuthorDeathPlaceLabel = New Label
        AuthorNationalityLabel = New Label
        AuthorWikiLabel = New Label
        AuthorPicLabel = New Label
        DateSeparatorLabel1 = New Label
        DateSeparatorLabel2 = New Label
        DateSeparatorLabel3 = New Label
        DateSeparatorLabel4 = New Label
        AuthorNameValue = New TextBox
        AuthorBirthDayValue = New TextBox
        AuthorBirthMonthValue = New TextBox
        AuthorBirthYearValue = New TextBox
        AuthorBirthPlaceValue = New TextBox
        AuthorDeathDayValue = New TextBox
        AuthorDeathMonthValue = New TextBox
        AuthorDeathYearValue = New TextBox
        AuthorDeathPlaceValue = New TextBox
        AuthorNationalityValue = New TextBox
        AuthorWikiValue = New TextBox
        AuthorBirthEraValue = New ComboBox
        AuthorDeathEraValue = New ComboBox
        AuthorDead = New CheckBox
        AuthorPic = New PictureBox
        ButtonAuthor = New System.Windows.Forms.Button


        With AuthorNameLabel
            .Name = "AuthorNameLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Nom"
        End With
        With AuthorBirthDateLabel
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Date de Naissance"
        End With
        With AuthorPicLabel
            .Name = "AuthorPicLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "Photo"
        End With
        With AuthorBirthPlaceLabel
            .Name = "AuthorBirthPlaceLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Lieu de Naissance"
        End With
        With AuthorDeathDateLabel
            .Name = "AuthorDeathDateLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Date de Décès"
        End With
        With AuthorDeathPlaceLabel
            .Name = "AuthorDeathPlaceLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Lieu de Décès"
        End With
        With AuthorNationalityLabel
            .Name = "AuthorNationalityLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Nationalité"
        End With
        With AuthorWikiLabel
            .Name = "AuthorWikiLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Page Wikipedia"
        End With
        With AuthorNameValue
            .Name = "AuthorNameValue"
        End With
        With AuthorBirthDayValue
            .Name = "AuthorBirthDayValue"
            ' Day and month allow two characters and years four, all filtered by
            ' OnlyNumber_KeyPress. Nothing in this method combines the three parts into a date.
            .MaxLength = 2
        End With
        AddHandler AuthorBirthDayValue.KeyPress, AddressOf OnlyNumber_KeyPress
        With DateSeparatorLabel1
            .Name = "DateSeparatorLabel1"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "/"
        End With
        With AuthorBirthMonthValue
            .Name = "AuthorBirthMonthValue"
            .MaxLength = 2
        End With
        AddHandler AuthorBirthMonthValue.KeyPress, AddressOf OnlyNumber_KeyPress
        With DateSeparatorLabel2
            .Name = "DateSeparatorLabel2"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "/"
        End With
        With AuthorBirthYearValue
            .Name = "AuthorBirthYearValue"
            .MaxLength = 4
        End With
        AddHandler AuthorBirthYearValue.KeyPress, AddressOf OnlyNumber_KeyPress
        ' Items are added before SelectedIndex is set, because setting index 0 on an empty
        ' ComboBox throws ArgumentOutOfRangeException. Both era boxes start on "AD" and keep the
        ' default editable style.
        With AuthorBirthEraValue
            .Name = "AuthorBirthEraValue"
            .Items.Add("AD")
            .Items.Add("BC")
            .SelectedIndex = 0
        End With
        With AuthorBirthPlaceValue
            .Name = "AuthorBirthPlaceValue"
        End With
        With AuthorDeathDayValue
            .Name = "AuthorDeathDayValue"
            .MaxLength = 2
        End With
        AddHandler AuthorDeathDayValue.KeyPress, AddressOf OnlyNumber_KeyPress

        With DateSeparatorLabel3
            .Name = "DateSeparatorLabel3"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "/"
        End With
        With AuthorDeathMonthValue
            .Name = "AuthorDeathMonthValue"
            .MaxLength = 2
        End With
        AddHandler AuthorDeathMonthValue.KeyPress, AddressOf OnlyNumber_KeyPress

        With DateSeparatorLabel4
            .Name = "DateSeparatorLabel4"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "/"
        End With
        With AuthorDeathYearValue
            .Name = "AuthorDeathYearValue"
            .MaxLength = 4
        End With
        AddHandler AuthorDeathYearValue.KeyPress, AddressOf OnlyNumber_KeyPress
        ' Only the death year raises Death_Changed, on every change to its text. Edits to the
        ' death day or month do not raise it.
        AddHandler AuthorDeathYearValue.TextChanged, AddressOf Death_Changed
        With AuthorDeathEraValue
            .Name = "AuthorDeathEraValue"
            .Items.Add("AD")
            .Items.Add("BC")
            .SelectedIndex = 0
        End With
        With AuthorDeathPlaceValue
            .Name = "AuthorDeathPlaceValue"
        End With
        With AuthorNationalityValue
            .Name = "AuthorNationalityValue"
        End With
        With AuthorWikiValue
            .Name = "AuthorWikiValue"
        End With
        ' Double-clicking the wiki page field calls OpenAuthorWebsite, while single clicks only
        ' place the caret for editing.
        AddHandler AuthorWikiValue.DoubleClick, AddressOf OpenAuthorWebsite
        With AuthorDead
            .Name = "AuthorDead"
        End With
        With ButtonAuthor
            .Name = "ButtonAuthor"
            .UseVisualStyleBackColor = True
            .FlatStyle = FlatStyle.System
        End With
        AddHandler ButtonAuthor.Click, AddressOf ButtonAuthor_Click
        ' The author photo box mirrors the book cover: an empty placeholder image, zoom sizing and
        ' the shared context menu.
        With AuthorPic
            .Name = "AuthorPic"
            .ContextMenuStrip = MyContextMenu
            .SizeMode = PictureBoxSizeMode.Zoom
            .BackColor = Color.Transparent
            .Image = My.Resources.emptyauthor
        End With

        Dim MenuItemAuthor As New ToolStripMenuItem
        MenuItemAuthor.Name = "AuthorPic"

        Dim MenuClickAuthor As New ToolStripItemClickedEventArgs(MenuItemAuthor)

        ' Same dummy-item pattern as the cover, with Name "AuthorPic", so
        ' MyContextMenuItem_Clicked gets a sender whose Name matches the author picture box.
        AddHandler AuthorPic.DoubleClick, Sub() MyContextMenuItem_Clicked(MenuItemAuthor, MenuClickAuthor)
        PaneauAuteur.Controls.AddRange(New Control() {BackHomeAuthor, AuthorNameLabel, AuthorBirthDateLabel, DateSeparatorLabel1, DateSeparatorLabel2, DateSeparatorLabel3, DateSeparatorLabel4, AuthorBirthPlaceLabel, AuthorDeathDateLabel, AuthorDeathPlaceLabel, AuthorNationalityLabel, AuthorWikiLabel, AuthorPicLabel, AuthorNameValue, AuthorBirthDayValue, AuthorBirthMonthValue, AuthorBirthYearValue, AuthorBirthEraValue, AuthorDeathDayValue, AuthorDeathMonthValue, AuthorDeathYearValue, AuthorDeathEraValue, AuthorBirthPlaceValue, AuthorDeathPlaceValue, AuthorNationalityValue, AuthorWikiValue, AuthorDead, ButtonAuthor, AuthorPic})


        SearchField = New TextBox
        AuthorSearch = New RadioButton
        BookSearch = New RadioButton
        UserSearch = New RadioButton
        SearchCategoryTitle = New PictureBox
        SearchCategoryResume = New PictureBox
        SearchCategoryTag = New PictureBox
        SearchCategoryChildTag = New PictureBox
        LoadingPic = New PictureBox
        CategoryToolTip = New ToolTip
        SearchButton = New NoFocusCuesButton
        ' SearchCollection comes from its own FillSearchCollection call with the same "Null"
        ' argument and becomes the search field's suggestion list.
        SearchCollection = Biblio.FillSearchCollection("Null")

        With SearchField
            .AutoCompleteCustomSource = SearchCollection
            .AutoCompleteSource = AutoCompleteSource.CustomSource
            .AutoCompleteMode = AutoCompleteMode.Suggest
        End With
        ' KeyDown passes SearchFieldSubmit the key code of each key pressed, including
        ' non-character keys such as Enter.
        AddHandler SearchField.KeyDown, AddressOf SearchFieldSubmit
        ' The three radio buttons share PaneauRecherche as their parent, so WinForms keeps at most
        ' one of them checked. AuthorSearch starts checked, and every Click goes to
        ' RadioSearchClick.
        With AuthorSearch
            .Name = "AuthorSearch"
            .BackColor = Color.Transparent
            .ForeColor = Color.White
            .Text = "Auteur"
            .Checked = True
        End With
        AddHandler AuthorSearch.Click, AddressOf RadioSearchClick
        With BookSearch
            .Name = "BookSearch"
            .BackColor = Color.Transparent
            .ForeColor = Color.White
            .Text = "Livre"
        End With
        AddHandler BookSearch.Click, AddressOf RadioSearchClick
        With UserSearch
            .Name = "UserSearch"
            .BackColor = Color.Transparent
            .ForeColor = Color.White
            .Text = "Emprunteur"
        End With
        AddHandler UserSearch.Click, AddressOf RadioSearchClick
        With SearchButton
            .BackgroundImage = My.Resources.searchicon
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .BackColor = Color.Transparent
            .FlatAppearance.MouseOverBackColor = Color.Transparent
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .FlatAppearance.CheckedBackColor = Color.Transparent
        End With
        ' The search icon button runs RunDefaultSearch through a lambda. NoFocusCuesButton is used
        ' here and for the ID search on the return view.
        AddHandler SearchButton.Click, Sub() RunDefaultSearch()

        ' The loading animation is created hidden and stretched to whatever size it is given.
        With LoadingPic
            .Name = "LoadingPic"
            .SizeMode = PictureBoxSizeMode.StretchImage
            .Image = My.Resources.LoadingPic
            .Visible = False
        End With

        With SearchCategoryTitle
            .Name = "SearchCategoryTitle"
            ' Tag starts as the String "False", not a Boolean, together with the grey flag image.
            ' Any code reading this state must compare text or convert it. All four category
            ' filters start this way and share CategoryEnter, CategoryLeave and CategoryClick.
            .Tag = "False"
            .SizeMode = PictureBoxSizeMode.StretchImage
            .Image = My.Resources.grayflag
            .BackColor = Color.Transparent
        End With
        AddHandler SearchCategoryTitle.MouseEnter, AddressOf CategoryEnter
        AddHandler SearchCategoryTitle.MouseLeave, AddressOf CategoryLeave
        AddHandler SearchCategoryTitle.MouseClick, AddressOf CategoryClick
        With SearchCategoryResume
            .Name = "SearchCategoryResume"
            .Tag = "False"
            .SizeMode = PictureBoxSizeMode.StretchImage
            .Image = My.Resources.grayflag
            .BackColor = Color.Transparent
        End With
        AddHandler SearchCategoryResume.MouseEnter, AddressOf CategoryEnter
        AddHandler SearchCategoryResume.MouseLeave, AddressOf CategoryLeave
        AddHandler SearchCategoryResume.MouseClick, AddressOf CategoryClick
        With SearchCategoryTag
            .Name = "SearchCategoryTag"
            .Tag = "False"
            .SizeMode = PictureBoxSizeMode.StretchImage
            .Image = My.Resources.grayflag
            .BackColor = Color.Transparent
        End With
        AddHandler SearchCategoryTag.MouseEnter, AddressOf CategoryEnter
        AddHandler SearchCategoryTag.MouseLeave, AddressOf CategoryLeave
        AddHandler SearchCategoryTag.MouseClick, AddressOf CategoryClick

        With SearchCategoryChildTag
            .Name = "SearchCategoryChildTag"
            .Tag = "False"
            .SizeMode = PictureBoxSizeMode.StretchImage
            .Image = My.Resources.grayflag
            .BackColor = Color.Transparent
        End With
        AddHandler SearchCategoryChildTag.MouseEnter, AddressOf CategoryEnter
        AddHandler SearchCategoryChildTag.MouseLeave, AddressOf CategoryLeave
        AddHandler SearchCategoryChildTag.MouseClick, AddressOf CategoryClick

        ' Each filter flag gets a tooltip naming its field (title, summary, keywords or child
        ' keywords) and prompting a click to activate it.
        With CategoryToolTip
            .ToolTipTitle = "Filtre de Recherche :"
            .SetToolTip(SearchCategoryTitle, "Recherche filtrée sur Titre." & vbNewLine & "Cliquez pour activer")
            .SetToolTip(SearchCategoryResume, "Recherche filtrée sur Résumé." & vbNewLine & "Cliquez pour activer")
            .SetToolTip(SearchCategoryTag, "Recherche filtrée sur Mots clés." & vbNewLine & "Cliquez pour activer")
            .SetToolTip(SearchCategoryChildTag, "Recherche filtrée sur Mots clés Enfant." & vbNewLine & "Cliquez pour activer")
        End With
        PaneauRecherche.Controls.AddRange(New Control() {SearchField, AuthorSearch, BookSearch, UserSearch, SearchButton, LoadingPic, SearchCategoryTitle, SearchCategoryResume, SearchCategoryTag, SearchCategoryChildTag, BackHomeSearch})

        ' The borrow view is split into two GroupBoxes, book details and borrower details, each
        ' filled further down. The print and validate buttons sit directly on PaneauEmprunt.
        BorrowedGroupBook = New GroupBox
        BorrowedGroupEmprunt = New GroupBox
        BorrowPrint = New Button
        BorrowButton = New Button
        With BorrowedGroupBook
            .Text = "Détail du Livre"
        End With
        With BorrowedGroupEmprunt
            .Text = "Détail de L'emprunteur"
        End With
        With BorrowPrint
            .Name = "BorrowPrint"
            .UseVisualStyleBackColor = True
            .FlatStyle = FlatStyle.System
            .Text = "IMPRIMER"
        End With
        AddHandler BorrowPrint.Click, AddressOf PrintEmprunt
        With BorrowButton
            .Name = "BorrowButton"
            .UseVisualStyleBackColor = True
            .FlatStyle = FlatStyle.System
            .Text = "VALIDER"
        End With
        AddHandler BorrowButton.Click, AddressOf BorrowSubmit

        PaneauEmprunt.Controls.AddRange(New Control() {BorrowedGroupBook, BorrowedGroupEmprunt, BorrowPrint, BorrowButton})

        BorrowedBookTitleLabel = New Label
        BorrowedBookAuthorLabel = New Label
        BorrowedBookEditorLabel = New Label
        BorrowedBookGenreLabel = New Label
        BorrowedBookLocLabel = New Label
        BorrowedBookDeweyLabel = New Label
        BorrowedBookStateLabel = New Label
        BorrowedBookStateDetailLabel = New Label
        BorrowedBookRefLabel = New Label
        BorrowedBookTitleValue = New TextBox
        BorrowedBookAuthorValue = New TextBox
        BorrowedBookEditorValue = New TextBox
        BorrowedBookGenreValue = New TextBox
        BorrowedBookLocValue = New TextBox
        BorrowedBookDeweyValue = New TextBox
        BorrowedBookStateValue = New TextBox
        BorrowedBookStateDetailValue = New TextBox
        BorrowedBookRefValue = New TextBox

        With BorrowedBookTitleLabel
            .Name = "BorrowedTitleLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Titre"
        End With
        With BorrowedBookAuthorLabel
            .Name = "BorrowedAuthorLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Auteur"
        End With
        With BorrowedBookEditorLabel
            .Name = "BorrowedEditorLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Editeur"
        End With
        With BorrowedBookGenreLabel
            .Name = "BorrowedGenreLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Genre"
        End With
        With BorrowedBookLocLabel
            .Name = "BorrowedLocLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Emplacement"
        End With
        With BorrowedBookDeweyLabel
            .Name = "BorrowedDeweyLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Cotation Dewey"
        End With
        With BorrowedBookStateLabel
            .Name = "BorrowedStateLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Etat Du Livre"
        End With
        With BorrowedBookStateDetailLabel
            .Name = "BorrowedStateDetailLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Détail Etat"
        End With
        With BorrowedBookRefLabel
            .Name = "BorrowedRefLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Référence"
        End With
        ' Every book field in the borrow view is a disabled TextBox. It shows text set from code
        ' but cannot be focused or edited, and WinForms draws it greyed.
        With BorrowedBookTitleValue
            .Name = "BorrowedTitleValue"
            .Enabled = False
        End With
        With BorrowedBookAuthorValue
            .Name = "BorrowedAuthorValue"
            .Enabled = False
        End With
        With BorrowedBookEditorValue
            .Name = "BorrowedEditorValue"
            .Enabled = False
        End With
        With BorrowedBookGenreValue
            .Name = "BorrowedGenreValue"
            .Enabled = False
        End With
        With BorrowedBookLocValue
            .Name = "BorrowedLocValue"
            .Enabled = False
        End With
        With BorrowedBookDeweyValue
            .Name = "BorrowedDeweyValue"
            .Enabled = False
        End With
        With BorrowedBookStateValue
            .Name = "BorrowedStateValue"
            .Enabled = False
        End With
        With BorrowedBookStateDetailValue
            .Name = "BorrowedStateDetailValue"
            .Multiline = True
            .Enabled = False
        End With
        With BorrowedBookRefValue
            .Name = "BorrowedRefValue"
            .Enabled = False
        End With
        BorrowedGroupBook.Controls.AddRange(New Control() {BorrowedBookTitleLabel, BorrowedBookAuthorLabel, BorrowedBookEditorLabel, BorrowedBookGenreLabel, BorrowedBookLocLabel, BorrowedBookDeweyLabel, BorrowedBookStateLabel, BorrowedBookStateDetailLabel, BorrowedBookRefLabel, BorrowedBookTitleValue, BorrowedBookAuthorValue, BorrowedBookEditorValue, BorrowedBookGenreValue, BorrowedBookLocValue, BorrowedBookDeweyValue, BorrowedBookStateValue, BorrowedBookStateDetailValue, BorrowedBookRefValue})

        BorrowerLabel = New Label
        BorrowerPseudoLabel = New Label
        BorrowerAgeLabel = New Label
        BorrowerSexeLabel = New Label
        BorrowerRoleLabel = New Label
        BorrowerClassLabel = New Label
        BorrowerRoleValue = New TextBox
        BorrowerClassValue = New TextBox
        BorrowerAgeValue = New TextBox
        BorrowerSexeValue = New TextBox
        BorrowerValue = New ComboBox
        BorrowerPseudoValue = New ComboBox

        With BorrowerLabel
            .Name = "BorrowerLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Emprunteur"
        End With

        With BorrowerPseudoLabel
            .Name = "BorrowerPseudoLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Pseudo"
        End With

        With BorrowerAgeLabel
            .Name = "BorrowerAgeLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Age"
        End With

        With BorrowerSexeLabel
            .Name = "BorrowerSexeLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Sexe"
        End With

        With BorrowerRoleLabel
            .Name = "BorrowerRoleLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Role"
        End With

        With BorrowerClassLabel
            .Name = "BorrowerClassLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Classe"
        End With

        ' A borrower can be picked by full entry or by pseudo. Both combos use EmprunteurID as
        ' their value with different display columns, suggest from their own list items as the
        ' user types, and raise BorrowerChange when their selected value changes.
        With BorrowerValue
            .Name = "BorrowerValue"
            .ValueMember = "EmprunteurID"
            .DisplayMember = "EmprunteurData"
            .AutoCompleteMode = AutoCompleteMode.Suggest
            .AutoCompleteSource = AutoCompleteSource.ListItems
        End With
        AddHandler BorrowerValue.SelectedValueChanged, AddressOf BorrowerChange

        With BorrowerPseudoValue
            .Name = "BorrowerPseudoValue"
            .ValueMember = "EmprunteurID"
            .DisplayMember = "EmprunteurPseudo"
            .AutoCompleteMode = AutoCompleteMode.Suggest
            .AutoCompleteSource = AutoCompleteSource.ListItems
        End With
        AddHandler BorrowerPseudoValue.SelectedValueChanged, AddressOf BorrowerChange

        With BorrowerAgeValue
            .Name = "BorrowerAgeValue"
            .Enabled = False
        End With
        With BorrowerSexeValue
            .Name = "BorrowerAgeValue"
            .Enabled = False
        End With
        With BorrowerRoleValue
            .Name = "BorrowerRoleValue"
            .Enabled = False
        End With
        With BorrowerClassValue
            .Name = "BorrowerClassValue"
            .Enabled = False
        End With

        BorrowedGroupEmprunt.Controls.AddRange(New Control() {BorrowerLabel, BorrowerPseudoLabel, BorrowerAgeLabel, BorrowerSexeLabel, BorrowerRoleLabel, BorrowerClassLabel, BorrowerValue, BorrowerPseudoValue, BorrowerAgeValue, BorrowerSexeValue, BorrowerRoleValue, BorrowerClassValue})


        ' Per its info text, the return view takes a book either by typed ID and the search button
        ' or by a pick in ReturnTable. The current-state fields are display-only, while the new
        ' state, its detail and the confirm button start disabled, and nothing in this method
        ' enables them.
        ReturnBookIDLabel = New Label
        ReturnInfoLabel = New Label
        ReturnBookTitleLabel = New Label
        ReturnBookAuthorLabel = New Label
        ReturnBookEditorLabel = New Label
        ReturnBookGenreLabel = New Label
        ReturnBookLocLabel = New Label
        ReturnBookDeweyLabel = New Label
        ReturnBookStateLabel = New Label
        ReturnBookStateDetailLabel = New Label
        ReturnBookRefLabel = New Label
        ReturnBorrowerLabel = New Label
        ReturnSeparatorLabel = New Label
        ReturnBookNewStateLabel = New Label
        ReturnBookNewStateDetailLabel = New Label
        ReturnBookIDValue = New TextBox
        ReturnBookTitleValue = New TextBox
        ReturnBookAuthorValue = New TextBox
        ReturnBookEditorValue = New TextBox
        ReturnBookGenreValue = New TextBox
        ReturnBookLocValue = New TextBox
        ReturnBookDeweyValue = New TextBox
        ReturnBookStateValue = New TextBox
        ReturnBookStateDetailValue = New TextBox
        ReturnBookRefValue = New TextBox
        ReturnBorrowerValue = New TextBox
        ReturnBookNewStateDetailValue = New TextBox
        ReturnBookNewStateValue = New ComboBox
        ReturnTable = New DataGridView
        ReturnBookIDSearch = New NoFocusCuesButton
        ReturnBookConfirm = New Button

        With ReturnInfoLabel
            .Name = "ReturnInfoLabel"
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "Introduire l'identifiant du livre ou Choisir le livre dans le tableau"
            .BackColor = Color.Transparent
            .ForeColor = Color.White
        End With
        With ReturnBookIDLabel
            .Name = "ReturnBookIDLabel"
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Identifiant Livre"
            .AutoSize = False
            .BackColor = Color.Transparent
            .ForeColor = Color.White
        End With
        With ReturnBookIDValue
            .Name = "ReturnBookIDValue"
        End With
        ' The book ID box uses the shared numeric KeyPress handler; ReturnBookSearch is run from
        ' the search icon beside it.
        AddHandler ReturnBookIDValue.KeyPress, AddressOf OnlyNumber_KeyPress
        With ReturnBookIDSearch
            .BackgroundImage = My.Resources.searchicon
            .BackgroundImageLayout = ImageLayout.Stretch
            .FlatStyle = FlatStyle.Flat
            .BackColor = Color.Transparent
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseDownBackColor = Color.Transparent
            .FlatAppearance.MouseOverBackColor = Color.Transparent

        End With
        AddHandler ReturnBookIDSearch.Click, AddressOf ReturnBookSearch

        ' ReturnTable gets ApplyRetourTheme rather than ApplyMyTheme, then full-row single
        ' selection, so a click marks one whole row.
        ApplyRetourTheme(ReturnTable)
        With ReturnTable
            .Name = "ReturnTable"
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            .ReadOnly = True
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .MultiSelect = False
            .AllowUserToAddRows = False
            .RowHeadersVisible = False
            .Update()
        End With
        ' CellClick fires for a click on any cell, header cells included, where RowIndex is -1.
        ' ReturnRowClick gets the row and column through its event args.
        AddHandler ReturnTable.CellClick, AddressOf ReturnRowClick
        AddHandler ReturnTable.Resize, AddressOf ReturnTableResize

        With ReturnBookTitleLabel
            .Name = "ReturnBookTitleLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Titre"
        End With

        With ReturnBookAuthorLabel
            .Name = "ReturnBookAuthorLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Auteur"
        End With

        With ReturnBookEditorLabel
            .Name = "ReturnBookEditorLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Editeur"
        End With

        With ReturnBookGenreLabel
            .Name = "ReturnBookGenreLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Genre"
        End With

        With ReturnBookLocLabel
            .Name = "ReturnBookLocLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Emplacement"
        End With

        With ReturnBookDeweyLabel
            .Name = "ReturnBookDeweyLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Cotation Dewey"
        End With

        With ReturnBookStateLabel
            .Name = "ReturnBookStateLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Etat Du Livre"
        End With
        With ReturnBookStateDetailLabel
            .Name = "ReturnBookStateDetailLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Détail Etat"
        End With
        With ReturnBookRefLabel
            .Name = "ReturnBookRefLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Référence"
        End With
        With ReturnBorrowerLabel
            .Name = "ReturnBorrowerLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Emprunteur"
        End With
        With ReturnBookTitleValue
            .Name = "ReturnBookTitleValue"
            .Enabled = False
        End With


        With ReturnBookAuthorValue
            .Name = "ReturnBookAuthorValue"
            .Enabled = False
        End With


        With ReturnBookEditorValue
            .Name = "ReturnBookEditorValue"
            .Enabled = False
        End With


        With ReturnBookGenreValue
            .Name = "ReturnBookGenreValue"
            .Enabled = False
        End With


        With ReturnBookLocValue
            .Name = "ReturnBookLocValue"
            .Enabled = False
        End With


        With ReturnBookDeweyValue
            .Name = "ReturnBookDeweyValue"
            .Enabled = False
        End With


        With ReturnBookStateValue
            .Name = "ReturnBookStateValue"
            .Enabled = False
        End With
        With ReturnBookStateDetailValue
            .Name = "ReturnBookStateDetailValue"
            .Multiline = True
            .Enabled = False
        End With

        With ReturnBookRefValue
            .Name = "ReturnBookRefValue"
            .Enabled = False
        End With

        With ReturnBorrowerValue
            .Name = "ReturnBorrowerValue"
            .Enabled = False
        End With

        With ReturnSeparatorLabel
            .Name = "ReturnSeparatorLabel"
            .AutoSize = False
            .BorderStyle = BorderStyle.Fixed3D
            ' Assigning the Integer 0 to Text relies on implicit conversion, which compiles only
            ' with Option Strict Off and yields "0". With a Fixed3D border and AutoSize off, the
            ' label shows a sunken border at whatever size it is given.
            .Text = 0
        End With
        With ReturnBookNewStateLabel
            .Name = "ReturnBookNewStateLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Nouvel Etat du Livre"
        End With
        With ReturnBookNewStateDetailLabel
            .Name = "ReturnBookNewStateDetailLabel"
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Détail Etat"
        End With
        ' The new-state combo is keyed by StateID and shown by StateName, like BookStateValue. It
        ' starts disabled along with its detail box and the confirm button.
        With ReturnBookNewStateValue
            .Name = "ReturnBookNewStateValue"
            .ValueMember = "StateID"
            .DisplayMember = "StateName"
            .Enabled = False
        End With
        With ReturnBookNewStateDetailValue
            .Name = "ReturnBookNewStateDetailValue"
            .Multiline = True
            .Enabled = False
        End With
        With ReturnBookConfirm
            .Name = "ReturnBookConfirm"
            .Text = "CONFIRMER RETOUR"
            .UseVisualStyleBackColor = True
            .Enabled = False
            .FlatStyle = FlatStyle.System
        End With
        AddHandler ReturnBookConfirm.Click, AddressOf ReturnBookSubmit

        ' All return-view controls, including the table and the home button, sit directly on
        ' PaneauRetour rather than inside group boxes as in the borrow view.
        PaneauRetour.Controls.AddRange(New Control() {ReturnInfoLabel, ReturnBookIDLabel, ReturnBookIDValue, ReturnBookIDSearch, ReturnTable, ReturnBookTitleLabel, ReturnBookAuthorLabel, ReturnBookEditorLabel, ReturnBookGenreLabel, ReturnBookLocLabel, ReturnBookDeweyLabel, ReturnBookStateLabel, ReturnBookStateDetailLabel, ReturnBookRefLabel, ReturnBorrowerLabel, ReturnBookTitleValue, ReturnBookAuthorValue, ReturnBookEditorValue, ReturnBookGenreValue, ReturnBookLocValue, ReturnBookDeweyValue, ReturnBookStateValue, ReturnBookStateDetailValue, ReturnBookRefValue, ReturnBorrowerValue, ReturnSeparatorLabel, ReturnBookNewStateLabel, ReturnBookNewStateDetailLabel, ReturnBookNewStateValue, ReturnBookNewStateDetailValue, ReturnBookConfirm, BackHomeRetour})

        ' ValidTable decides whether start-up carries on. When it is False, the user sees a
        ' message that the application will close, Biblio is cleared and the form is asked to
        ' close. The worker, tree, main panel and inventory settings are set up only when it is
        ' True.
        If Not Biblio.ValidTable Then
            MsgBox("Erreur de Base de Données." & vbNewLine & "L'application va fermer")
            Biblio = Nothing
            Me.Close()
        Else
            ' The deploy BackgroundWorker is created and wired here but not started. Once
            ' RunWorkerAsync is called, WrkDeployDoWork runs on a pool thread, and
            ' WrkDeployCompleted is raised back on the UI thread that created the worker.
            wrkDeploy = New BackgroundWorker
            AddHandler wrkDeploy.DoWork, AddressOf WrkDeployDoWork
            AddHandler wrkDeploy.RunWorkerCompleted, AddressOf WrkDeployCompleted

            ' RefreshTree and RefreshPrincipal run only after every control above exists and the
            ' database check has passed.
            RefreshTree()
            RefreshPrincipal()

            ' In inventory mode, new books, borrowing, returning, restocking and starting another
            ' inventory are blocked in the menus and on the book view, while correction and
            ' finalisation become available. Outside inventory mode, only correction and
            ' finalisation are switched off, and the other items keep the state they already had.
            If UserSettings.Inventory Then
                NouveauLivreToolStripMenuItem.Enabled = False
                PrincipalNewBook.Enabled = False
                RendreUnLivreToolStripMenuItem.Enabled = False
                EmprunterUnLivreToolStripMenuItem.Enabled = False
                RemiseEnStockDesLivresRetournésToolStripMenuItem.Enabled = False
                InitialiserInventaireToolStripMenuItem.Enabled = False
                CorrectionInventaireToolStripMenuItem.Enabled = True
                FinaliserInventaireToolStripMenuItem.Enabled = True
                BorrowBook.Enabled = False
                SubmitBook.Enabled = False
                SubmitBook2.Enabled = False
            Else
                CorrectionInventaireToolStripMenuItem.Enabled = False
                FinaliserInventaireToolStripMenuItem.Enabled = False
            End If
        End If

        ' TabLivre is made visible while RefreshBook(1, 0) runs, then brought to the front,
        ' switched to the Général tab and hidden again. It therefore ends hidden on its first
        ' page, with PaneauPrincipal still the visible view.
        TabLivre.Visible = True
        RefreshBook(1, 0)

        ' BringToFront puts TabLivre at the front of the form's z-order, so when it is shown later
        ' it draws over the other Fill panels that share its area.
        TabLivre.BringToFront()
        TabLivre.SelectedIndex = 0
        TabLivre.Visible = False

        PaneauPrincipal.Select()

    End Sub

End Class
