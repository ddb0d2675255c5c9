' Adds helper members to Form1. Five routines return the window to its main view: each hides the
' book tab and the other panels, shows PaneauPrincipal and then refreshes it. Small wrappers open
' help, open the author's wiki address, run a default search or refresh the book table. Nested
' handler classes store the values an event needs (menu items and click arguments, one inventory
' line's controls and index, a search score and result index) and forward the event to the Form1
' held in their owner field, which must be set before any handler fires. CachedDelegates keeps
' shared grid selectors, and NoFocusCuesButton is a Button subclass.
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Makes PaneauPrincipal the only visible panel and hides the book tab. RefreshPrincipal runs
    ''' after all visibility changes, so it reloads the panel once it is the one on show.
    ''' </summary>
    Private Sub ShowHomePanel()
        TabLivre.Visible = False
        PaneauPrincipal.Visible = True
        PaneauAuteur.Visible = False
        PaneauEmprunt.Visible = False
        PaneauRecherche.Visible = False
        PaneauInventaire.Visible = False
        PaneauRetour.Visible = False
        PaneauTableau.Visible = False
        RefreshPrincipal()
    End Sub

    ''' <summary>
    ''' Same steps and end state as ShowHomePanel.
    ''' </summary>
    Private Sub ResetToHomePanel()
        TabLivre.Visible = False
        PaneauPrincipal.Visible = True
        PaneauAuteur.Visible = False
        PaneauEmprunt.Visible = False
        PaneauRecherche.Visible = False
        PaneauInventaire.Visible = False
        PaneauRetour.Visible = False
        PaneauTableau.Visible = False
        RefreshPrincipal()
    End Sub

    ''' <summary>
    ''' Same steps and end state as ShowHomePanel.
    ''' </summary>
    Private Sub ShowHomeView()
        TabLivre.Visible = False
        PaneauPrincipal.Visible = True
        PaneauAuteur.Visible = False
        PaneauEmprunt.Visible = False
        PaneauRecherche.Visible = False
        PaneauInventaire.Visible = False
        PaneauRetour.Visible = False
        PaneauTableau.Visible = False
        RefreshPrincipal()
    End Sub

    ''' <summary>
    ''' Same steps and end state as ShowHomePanel.
    ''' </summary>
    Private Sub RestoreHomePanel()
        TabLivre.Visible = False
        PaneauPrincipal.Visible = True
        PaneauAuteur.Visible = False
        PaneauEmprunt.Visible = False
        PaneauRecherche.Visible = False
        PaneauInventaire.Visible = False
        PaneauRetour.Visible = False
        PaneauTableau.Visible = False
        RefreshPrincipal()
    End Sub

    ''' <summary>
    ''' Same steps and end state as ShowHomePanel.
    ''' </summary>
    Private Sub ShowStartPanel()
        TabLivre.Visible = False
        PaneauPrincipal.Visible = True
        PaneauAuteur.Visible = False
        PaneauEmprunt.Visible = False
        PaneauRecherche.Visible = False
        PaneauInventaire.Visible = False
        PaneauRetour.Visible = False
        PaneauTableau.Visible = False
        RefreshPrincipal()
    End Sub

    Private Sub ShowHelpTopic()
        ' Opens the help source named by BookShareHelp.HelpNamespace, with this form as the parent
        ' window.
        Help.ShowHelp(Me, BookShareHelp.HelpNamespace)
    End Sub

    Private Sub RefreshBookTableIfEnabled()
        ' Refreshes only when the author field is enabled and the title field's Tag equals 0. VB's
        ' And does not short-circuit, so the Tag test runs even when the field is disabled.
        If BookAuthorValue.Enabled And BookTitreValue.Tag = 0 Then RefreshBookTable(1, 0)
    End Sub

    Private Sub OpenAuthorWebsite()
        ' Hands the text to Process.Start only after CheckAddress accepts it, so text that fails
        ' the check opens nothing.
        If CheckAddress(AuthorWikiValue.Text) Then Process.Start(AuthorWikiValue.Text)
    End Sub

    Private Sub RunDefaultSearch()
        ' Runs SearchResult with score 0 and result index 0.
        SearchResult(0, 0)
    End Sub

    ''' <summary>
    ''' Keeps two menu items and their click arguments so that parameterless replays can call the
    ''' owner's MyContextMenuItem_Clicked later. The event's own sender and e are ignored, and the
    ''' stored values are passed instead.
    ''' </summary>
    Friend NotInheritable Class ContextMenuHandlers
        Public FirstMenuItem As ToolStripMenuItem
        Public FirstClickArgs As ToolStripItemClickedEventArgs
        Public SecondMenuItem As ToolStripMenuItem
        Public SecondClickArgs As ToolStripItemClickedEventArgs
        Public ContextOwner As Form1

        Friend Sub HandleFirstContextItemClick(sender As Object, e As EventArgs)
            InvokeFirstContextItemClick()
        End Sub

        Friend Sub InvokeFirstContextItemClick()
            ContextOwner.MyContextMenuItem_Clicked(FirstMenuItem, FirstClickArgs)
        End Sub

        Friend Sub HandleSecondContextItemClick(sender As Object, e As EventArgs)
            InvokeSecondContextItemClick()
        End Sub

        Friend Sub InvokeSecondContextItemClick()
            ContextOwner.MyContextMenuItem_Clicked(SecondMenuItem, SecondClickArgs)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the controls of one inventory line, its index and the owning form. The copy
    ''' constructor copies four fields but not InventoryOwner, so a copy needs its owner set before
    ''' ValidateInventoryIdEntry runs.
    ''' </summary>
    Friend NotInheritable Class InventoryIdKeyHandler
        Public InventoryIdTextBox As TextBox
        Public InventoryCombo As ComboBox
        Public ControlIndex As Integer
        Public ResultBox As TextBox
        Public InventoryOwner As Form1

        Public Sub New(other As InventoryIdKeyHandler)
            If other IsNot Nothing Then
                InventoryIdTextBox = other.InventoryIdTextBox
                InventoryCombo = other.InventoryCombo
                ControlIndex = other.ControlIndex
                ResultBox = other.ResultBox
            End If
        End Sub

        ''' <summary>
        ''' Validation runs on every key release, so each keystroke triggers a new query.
        ''' </summary>
        Friend Sub OnInventoryIdKeyUp(sender As Object, e As KeyEventArgs)
            ValidateInventoryIdEntry()
        End Sub

        ''' <summary>
        ''' Enables the combo only when the typed text equals a stored InventoryID. Empty text or no
        ''' match removes the line's dynamic controls, disables the combo and shows ResultBox. For
        ''' example, text matching a row leaves the line intact, while clearing the box takes the
        ''' cleanup path.
        ''' </summary>
        Friend Sub ValidateInventoryIdEntry()
            If Not String.IsNullOrEmpty(InventoryIdTextBox.Text) Then
                ' Replaces the owner's shared BookData with a fresh one-column result, so any
                ' later reader of BookData sees this set.
                InventoryOwner.BookData = InventoryOwner.Biblio.BookFillDataset("SELECT InventoryID FROM Inventory")
                For Each row As DataRow In InventoryOwner.BookData.Tables(0).Rows
                    ' Return stops at the first matching row, so the cleanup below runs only when
                    ' no row matches.
                    If InventoryIdTextBox.Text = row("InventoryID") Then
                        InventoryCombo.Enabled = True
                        Return
                    End If
                Next
                ' The line's Dewey button goes first, since the layout places it after NewValue_.
                ' The four controls of a line are treated as a set: only AncienValue_ is tested
                ' before all four are removed.
                If InventoryOwner.CntrlExistsIn("CotationButton_" & ControlIndex, InventoryOwner.PaneauInventaire) Then InventoryOwner.PaneauInventaire.Controls("CotationButton_" & ControlIndex).Dispose()
                If InventoryOwner.CntrlExistsIn("AncienValue_" & ControlIndex, InventoryOwner.PaneauInventaire) Then
                    ' The null-conditional call skips any of the four names not in Controls.
                    ' Disposing a control also removes it from the panel.
                    InventoryOwner.PaneauInventaire.Controls("Ancien_" & ControlIndex)?.Dispose()
                    InventoryOwner.PaneauInventaire.Controls("New_" & ControlIndex)?.Dispose()
                    InventoryOwner.PaneauInventaire.Controls("AncienValue_" & ControlIndex)?.Dispose()
                    InventoryOwner.PaneauInventaire.Controls("NewValue_" & ControlIndex)?.Dispose()
                End If
                ' This is the same end state as the empty-text branch.
                InventoryCombo.Enabled = False
                ResultBox.Visible = True
            Else
                ' Empty text gets the same cleanup as an unmatched ID.
                If InventoryOwner.CntrlExistsIn("CotationButton_" & ControlIndex, InventoryOwner.PaneauInventaire) Then InventoryOwner.PaneauInventaire.Controls("CotationButton_" & ControlIndex).Dispose()
                If InventoryOwner.CntrlExistsIn("AncienValue_" & ControlIndex, InventoryOwner.PaneauInventaire) Then
                    InventoryOwner.PaneauInventaire.Controls("Ancien_" & ControlIndex)?.Dispose()
                    InventoryOwner.PaneauInventaire.Controls("New_" & ControlIndex)?.Dispose()
                    InventoryOwner.PaneauInventaire.Controls("AncienValue_" & ControlIndex)?.Dispose()
                    InventoryOwner.PaneauInventaire.Controls("NewValue_" & ControlIndex)?.Dispose()
                End If
                InventoryCombo.Enabled = False
                ResultBox.Visible = True
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Six link handlers, each binding its Action on the first click and then invoking it. Every
    ''' default target calls SearchResult with the stored ScoreValue and ResultIndex. The copy
    ''' constructor copies only the score and the index, so SearchOwner must be set on a copy.
    ''' </summary>
    Friend NotInheritable Class SearchLinkHandlers
        Public ScoreValue As Single
        Public ResultIndex As Integer
        Public SearchOwner As Form1
        Public FirstLinkAction As Action
        Public FirstLinkHandler As LinkLabelLinkClickedEventHandler
        Public SecondLinkAction As Action
        Public SecondLinkHandler As LinkLabelLinkClickedEventHandler
        Public ThirdLinkAction As Action
        Public ThirdLinkHandler As LinkLabelLinkClickedEventHandler
        Public FourthLinkAction As Action
        Public FourthLinkHandler As LinkLabelLinkClickedEventHandler
        Public FifthLinkAction As Action
        Public FifthLinkHandler As LinkLabelLinkClickedEventHandler
        Public SixthLinkAction As Action
        Public SixthLinkHandler As LinkLabelLinkClickedEventHandler

        Public Sub New(other As SearchLinkHandlers)
            If other IsNot Nothing Then
                ScoreValue = other.ScoreValue
                ResultIndex = other.ResultIndex
            End If
        End Sub

        Friend Sub OnFirstLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
            ' The default is created once and reused on later clicks; assigning FirstLinkAction
            ' beforehand replaces it.
            If FirstLinkAction Is Nothing Then FirstLinkAction = AddressOf SearchFirstLink
            FirstLinkAction.Invoke()
        End Sub

        Friend Sub SearchFirstLink()
            SearchOwner.SearchResult(ScoreValue, ResultIndex)
        End Sub

        Friend Sub OnSecondLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
            If SecondLinkAction Is Nothing Then SecondLinkAction = AddressOf SearchSecondLink
            SecondLinkAction.Invoke()
        End Sub

        Friend Sub SearchSecondLink()
            SearchOwner.SearchResult(ScoreValue, ResultIndex)
        End Sub

        Friend Sub OnThirdLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
            If ThirdLinkAction Is Nothing Then ThirdLinkAction = AddressOf SearchThirdLink
            ThirdLinkAction.Invoke()
        End Sub

        Friend Sub SearchThirdLink()
            SearchOwner.SearchResult(ScoreValue, ResultIndex)
        End Sub

        Friend Sub OnFourthLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
            If FourthLinkAction Is Nothing Then FourthLinkAction = AddressOf SearchFourthLink
            FourthLinkAction.Invoke()
        End Sub

        Friend Sub SearchFourthLink()
            SearchOwner.SearchResult(ScoreValue, ResultIndex)
        End Sub

        Friend Sub OnFifthLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
            If FifthLinkAction Is Nothing Then FifthLinkAction = AddressOf SearchFifthLink
            FifthLinkAction.Invoke()
        End Sub

        Friend Sub SearchFifthLink()
            SearchOwner.SearchResult(ScoreValue, ResultIndex)
        End Sub

        Friend Sub OnSixthLinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
            If SixthLinkAction Is Nothing Then SixthLinkAction = AddressOf SearchSixthLink
            SixthLinkAction.Invoke()
        End Sub

        Friend Sub SearchSixthLink()
            SearchOwner.SearchResult(ScoreValue, ResultIndex)
        End Sub
    End Class

    ''' <summary>
    ''' One shared instance plus two shared selectors. Both selectors start as Nothing, so invoking
    ''' one before it is assigned throws.
    ''' </summary>
    <Serializable>
    Friend NotInheritable Class CachedDelegates
        Public Shared ReadOnly Instance As New CachedDelegates
        Public Shared ColumnTitleSelector As Func(Of DataGridViewColumn, String)
        Public Shared CellValueSelector As Func(Of DataGridViewCell, Object)
    End Class
End Class

Public Class NoFocusCuesButton
    Inherits Button
    ' Magic: Stops button from displaying a focus rectangle after it is clicked.
    Protected Overrides ReadOnly Property ShowFocusCues As Boolean
        Get
            ' Returning False in every state also hides the rectangle when the button gets focus
            ' through keyboard navigation.
            Return False
        End Get
    End Property
End Class
