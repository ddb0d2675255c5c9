' Holds the state of the main library window: a large set of labels, text boxes, combo boxes,
' grids, buttons and menu items for books, authors, borrowers, loans, returns and inventory, plus
' paths, flags and print counters. Fields are grouped by screen through shared prefixes (Book,
' Author, Borrowed, Return, Borrower), so one screen's controls can be found by name. Constructing
' the form consists solely of a call to InitializeComponent.
Imports System.Data.SQLite
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Security.Permissions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods of this class handle these controls' events through Handles clauses;
    ''' the Private fields below without WithEvents need AddHandler to get their events wired.
    ''' </summary>
    Private WithEvents Separateur As Splitter
    Private WithEvents PaneauGauche As Panel
    Private WithEvents PaneauPrincipal As Panel
    ''' <summary>
    ''' In a Visual Basic declaration such as "A, B, C As Label", the As clause applies to every
    ''' name in the list, so every name on this line and each grouped line below is a Label, and all
    ''' start as Nothing.
    ''' </summary>
    Private InfoAuthorLabel, InfoBookLabel, InfoStockLabel, InfoNoLocLabel, InfoBorrowLabel, InfoReturnLabel, InfoCancelLabel As Label
    Private BookTitreLabel, BookAuthorLabel, BookEditorLabel, BookGenreLabel, BookCoverLabel, BookReleaseLabel, BookAcquisitionLabel, BookPagesLabel As Label
    Private BookRefLabel, BookTomeLabel, BookTomeTotLabel, BookLocLabel, BookTagLabel, BookChildTagLabel As Label
    Private BookResumeLabel, BookCotationLabel, BookStateLabel, BookStateDetailLabel, BookFondLabel As Label
    Private AuthorNameLabel, AuthorBirthDateLabel, AuthorBirthPlaceLabel, AuthorDeathDateLabel, AuthorDeathPlaceLabel, AuthorNationalityLabel, AuthorWikiLabel, AuthorPicLabel As Label
    Private DateSeparatorLabel1, DateSeparatorLabel2, DateSeparatorLabel3, DateSeparatorLabel4 As Label
    Private BorrowedBookTitleLabel, BorrowedBookAuthorLabel, BorrowedBookEditorLabel, BorrowedBookGenreLabel As Label
    Private BorrowedBookLocLabel, BorrowedBookDeweyLabel, BorrowedBookRefLabel, BorrowedBookStateLabel, BorrowedBookStateDetailLabel As Label
    Private BorrowerLabel, BorrowerPseudoLabel, BorrowerAgeLabel, BorrowerSexeLabel, BorrowerRoleLabel, BorrowerClassLabel As Label
    Private ReturnInfoLabel, ReturnBookIDLabel, ReturnBookTitleLabel, ReturnBookAuthorLabel, ReturnBookEditorLabel, ReturnBookGenreLabel, ReturnBookLocLabel, ReturnBookDeweyLabel As Label
    Private ReturnBookStateLabel, ReturnBookStateDetailLabel, ReturnBookRefLabel, ReturnBorrowerLabel, ReturnSeparatorLabel, ReturnBookNewStateLabel, ReturnBookNewStateDetailLabel As Label
    ''' <summary>
    ''' The Value fields follow the naming of the Label fields above, so a text box such as
    ''' BookTitreValue shares its prefix with the label BookTitreLabel.
    ''' </summary>
    Private BookTitreValue, BookEditorValue, BookReleaseValue, BookAcquisitionValue, BookPagesValue As TextBox
    Private BookRefValue, BookTomeValue, BookTomeTotValue, BookLocValue, BookTagValue, BookChildTagValue As TextBox
    Private BookResumeValue, BookCotationValue, BookStateDetailValue As TextBox
    ''' <summary>
    ''' Author dates are split into separate day, month and year text boxes. Each matching era is a
    ''' ComboBox declared further down.
    ''' </summary>
    Private AuthorNameValue, AuthorBirthDayValue, AuthorBirthMonthValue, AuthorBirthYearValue, AuthorBirthPlaceValue As TextBox
    Private AuthorDeathDayValue, AuthorDeathMonthValue, AuthorDeathYearValue, AuthorDeathPlaceValue, AuthorNationalityValue, AuthorWikiValue As TextBox
    Private SearchField As TextBox
    Private BorrowedBookTitleValue, BorrowedBookAuthorValue, BorrowedBookEditorValue, BorrowedBookGenreValue As TextBox
    Private BorrowedBookLocValue, BorrowedBookDeweyValue, BorrowedBookRefValue, BorrowedBookStateValue, BorrowedBookStateDetailValue As TextBox
    Private BorrowerAgeValue, BorrowerSexeValue, BorrowerRoleValue, BorrowerClassValue As TextBox
    Private ReturnBookIDValue, ReturnBookTitleValue, ReturnBookAuthorValue, ReturnBookEditorValue, ReturnBookGenreValue, ReturnBookLocValue, ReturnBookDeweyValue As TextBox
    Private ReturnBookStateValue, ReturnBookStateDetailValue, ReturnBookRefValue, ReturnBorrowerValue, ReturnBookNewStateDetailValue As TextBox
    ''' <summary>
    ''' These fields use ComboBox rather than TextBox, including the era pickers for author birth
    ''' and death dates and the state, fund and borrower choices.
    ''' </summary>
    Private BookAuthorValue, BookGenreValue, AuthorBirthEraValue, AuthorDeathEraValue, BookStateValue, BookFondValue, BorrowerValue, BorrowerPseudoValue, ReturnBookNewStateValue As ComboBox
    Private AuthorDead As CheckBox
    ''' <summary>
    ''' InventoryProgress is Public, unlike the other controls, so code outside this class can reach
    ''' it.
    ''' </summary>
    Public InventoryProgress As ProgressBar
    Private AuthorSearch, BookSearch, UserSearch As RadioButton
    Private BookTable, BookTable2, ReturnTable As DataGridView
    Private InventoryChangeGridView, RemiseStockGridView As DataGridView
    Private BookGrid, AuthorGrid, GestionEmprunteurGrid As DataGridView
    ''' <summary>
    ''' Friend gives access to code in the same assembly.
    ''' </summary>
    Friend EmprunteurGrid As MasterControl
    'Boutons principaux
    Private NewAuthor, SubmitBook, SubmitBook2, ButtonAuthor, BookDewey, BorrowBook, BorrowPrint, BorrowButton, ReturnBookConfirm As Button
    Private PrincipalNewBook, PrincipalNewAuthor, PrincipalNewBorrower, PrincipalSearch, PrincipalHelp, BackHomeBook, BackHomeAuthor, BackHomeSearch, BackHomeRetour, BackHomeInventaire As Button
    Private SearchButton, ReturnBookIDSearch As NoFocusCuesButton
    'IMAGES
    Private BookCover, AuthorPic As PictureBox
    Private LoadingPic As PictureBox
    Private SearchCategoryTitle, SearchCategoryResume, SearchCategoryTag, SearchCategoryChildTag As PictureBox
    'TOOLTIPS (bulles d'aide)
    Private TagToolTip, CategoryToolTip As ToolTip
    'TREEVIEWS
    Private BiblioTree As TreeView
    Private MyContextMenu As ContextMenuStrip
    Private SearchCollection As AutoCompleteStringCollection
    Private EditeurCollection As AutoCompleteStringCollection
    ''' <summary>
    ''' These directory strings start as Nothing until code assigns them.
    ''' </summary>
    Private CoverDir, AuthorDir, ZipDir As String
    Private DataDir As String
    ''' <summary>
    ''' Boolean fields with no initializer start as False.
    ''' </summary>
    Private EditReady As Boolean
    Private FromBook As Boolean
    Private BorrowPrinted As Boolean
    Private FormLoaded As Boolean = False
    ''' <summary>
    ''' Both lists are created along with the form, so they are empty but never Nothing at first
    ''' use.
    ''' </summary>
    Private InventorySelectedStatus As New List(Of Integer)
    Private InventorySelectedFond As New List(Of Integer)
    ''' <summary>
    ''' Inventory printing starts on page 1 of 1 with a limit of 0. PrintInventoryStatus has no
    ''' initializer, so it starts at 0.
    ''' </summary>
    Private PrintInventoryPage As Integer = 1
    Private PrintInventoryTotalPage As Integer = 1
    Private PrintInventoryLimit As Integer = 0
    Private PrintInventoryStatus As Integer
    ''' <summary>
    ''' At class level a Dim declaration is Private. The preview dialog is created when the form is
    ''' constructed.
    ''' </summary>
    Dim previewdialog As New PrintPreviewDialog
    Public BookShareHelp As HelpProvider
    ''' <summary>
    ''' The DataSet is created when the form is constructed, so BookData starts as an empty DataSet
    ''' rather than Nothing.
    ''' </summary>
    Private BookData As DataSet = New DataSet
    ''' <summary>
    ''' The field has the same name as its type. Visual Basic allows this because the context
    ''' decides which one is meant.
    ''' </summary>
    Public Biblio As Biblio
    Public UserSettings As UserOption
    Private wrkDeploy As BackgroundWorker
    ''' <summary>
    ''' components is the container that designer-generated Windows Forms code uses to hold and
    ''' dispose of non-visual components such as tooltips.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' The menu items are Friend WithEvents, so methods can handle their Click events through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FichierToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImporterBaseStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents FermerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ActionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NouveauLivreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NouvelAuteurToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NouvelEmprunteurToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ChercherLivreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents EmprunterUnLivreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RendreUnLivreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VueToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TableLivreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TableAuteursToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TableEmprunteursToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AideToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VoirAideToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents OptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TableDeweyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InventaireToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RemiseEnStockDesLivresRetournésToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents InitialiserInventaireToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CorrectionInventaireToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FinaliserInventaireToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExporterBaseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenommerBaseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GestionEmprunteursToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' The form's construction consists only of this call to InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
