' Handles the submit actions of the inventory and author screens on Form1, plus the search field.
' Inventory correction validates the filled lines on the inventory panel and, only if none failed,
' writes them through Biblio.CorrectInventory, keeping one pass/fail flag per write for a closing
' summary. Inventory finalisation walks the ticked rows of the change grid and finalises them
' through Biblio.FinalizeInventory in mode 1, asking for extra input by dialog for some status
' changes. It then closes the whole inventory in mode 2 only when no row failed, which also
' restores the menus and buttons used for normal lending. The author button saves an author with
' the card locked while the call runs, and the search radios and the Enter key drive the search
' field.
Imports System.IO
Imports System.Media
Imports System.Data.SQLite
Imports System.IO.Compression
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Works in two passes over the numbered control sets Ligne_n, ElementTextBox_n, Element_n and
    ''' NewValue_n on PaneauInventaire, for n from 1 to 6. A validation pass may show several
    ''' messages; then, only if nothing failed, a write pass and a summary follow. Lines whose
    ''' Ligne_n text is empty are skipped in every pass.
    ''' </summary>
    Public Sub SubmitCorrection(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ValidForm As Boolean = True
        ' Ends up as the highest n for which a Ligne_n control exists, even if its text is empty;
        ' the write and summary loops stop there.
        Dim nbligneTotal As Integer = 0
        ' Holds one result per write, in the order lines are processed, and is read back by
        ' position in the summary.
        Dim IsWorking As New List(Of Boolean)
        Dim nbFIni As Integer = 0
        Dim Summary As String = ""

        For I = 1 To 6
            ' CntrlExistsIn guards against a panel built with fewer than six lines, so controls
            ' that are not there are not looked up.
            If CntrlExistsIn("Ligne_" & I, PaneauInventaire) Then
                nbligneTotal = I
                If Not String.IsNullOrEmpty(PaneauInventaire.Controls("Ligne_" & I).Text) Then
                    Dim tbox As TextBox
                    tbox = PaneauInventaire.Controls("ElementTextBox_" & I)
                    ' A visible ElementTextBox_n means no element was chosen for the line. This is
                    ' the only check that stops validation at once: Exit For skips the remaining
                    ' lines and their messages.
                    If tbox.Visible Then

                        MsgBox("Aucun Element sélectionné pour la Ligne " & I & "." & vbNewLine & "Ou Numéro de ligne inconnue dans l'inventaire")
                        ValidForm = False
                        Exit For
                    End If
                    Dim cbox1 As ComboBox
                    cbox1 = PaneauInventaire.Controls("Element_" & I)
                    ' The selected value is matched late-bound against Table.Column strings; field
                    ' types not named below, such as Book.BookEditor, get no check.
                    Dim typevalue = cbox1.SelectedValue
                    If typevalue = "Book.BookTitle" Then
                        If String.IsNullOrEmpty(PaneauInventaire.Controls("NewValue_" & I).Text) Then
                            MsgBox("Le Champ Nouvelle Valeur pour le titre du livre de la Ligne " & PaneauInventaire.Controls("Ligne_" & I).Text & " ne peut être vide")
                            ValidForm = False
                        End If
                    ElseIf typevalue = "Genre.GenreName" Then
                        ' The combo's prompt text counts as empty, so leaving the prompt in place
                        ' fails the same way as clearing the field.
                        If String.IsNullOrEmpty(PaneauInventaire.Controls("NewValue_" & I).Text) Or (PaneauInventaire.Controls("NewValue_" & I).Text = "Choisir ou Ecrire Genre") Then
                            MsgBox("Veuillez indiquer ou choisir une Nouvelle Valeur pour le Genre de la Ligne " & PaneauInventaire.Controls("Ligne_" & I).Text)
                            ValidForm = False
                        End If
                    ElseIf typevalue = "Book.BookReleaseYear" OrElse typevalue = "Book.BookAcquisitionYear" Then
                        ' An empty year passes; a non-empty year must be a number no later than the
                        ' current year.
                        If Not String.IsNullOrEmpty(PaneauInventaire.Controls("NewValue_" & I).Text) Then
                            ' OrElse keeps CDbl from running on non-numeric text. "abc" fails at
                            ' IsNumeric and still gets the future-year message, a number greater
                            ' than Today.Year fails the second test, and the current year itself
                            ' passes.
                            If Not IsNumeric(PaneauInventaire.Controls("NewValue_" & I).Text) OrElse CDbl(PaneauInventaire.Controls("NewValue_" & I).Text) > Today.Year Then
                                MsgBox("L'année indiquée dans le champ Nouvelle Valeur de la Ligne " & PaneauInventaire.Controls("Ligne_" & I).Text & " ne peut être dans le futur")
                                ValidForm = False
                            End If
                        End If
                    ElseIf typevalue = "Book.BookCotation" Then
                        If Not String.IsNullOrEmpty(PaneauInventaire.Controls("NewValue_" & I).Text) Then
                            ' A rejection by Biblio.CheckDewey marks the form invalid without any
                            ' message from this method.
                            If Not Biblio.CheckDewey(PaneauInventaire.Controls("NewValue_" & I).Text) Then ValidForm = False
                        End If
                    ElseIf typevalue = "State.StateName" Then
                        ' As with the genre, the state combo's prompt text is treated like an
                        ' empty value.
                        If (String.IsNullOrEmpty(PaneauInventaire.Controls("NewValue_" & I).Text)) Or (PaneauInventaire.Controls("NewValue_" & I).Text = "Choisir ou Ecrire Etat") Then
                            MsgBox("Veuillez indiquer ou choisir une Nouvelle Valeur pour l'Etat du Livre de la Ligne " & PaneauInventaire.Controls("Ligne_" & I).Text)
                            ValidForm = False
                        End If
                    End If
                End If
            End If
        Next
        ' Nothing is written unless every validated line passed, so a single bad line blocks all
        ' corrections.
        If ValidForm Then
            IsWorking.Clear()
            For J = 1 To nbligneTotal
                If Not String.IsNullOrEmpty(PaneauInventaire.Controls("Ligne_" & J).Text) Then
                    Dim cbox As ComboBox
                    cbox = PaneauInventaire.Controls("Element_" & J)
                    Dim eltToChange = cbox.SelectedValue
                    ' Plain Book columns pass the NewValue_n text as both the fourth and the fifth
                    ' argument, together with the Value and Key of the chosen Element_n item.
                    If (eltToChange = "Book.BookTitle") OrElse (eltToChange = "Book.BookEditor") OrElse (eltToChange = "Book.BookReleaseYear") OrElse (eltToChange = "Book.BookAcquisitionYear") OrElse (eltToChange = "Book.BookLocation") OrElse (eltToChange = "Book.BookReference") OrElse (eltToChange = "Book.BookTags") OrElse (eltToChange = "Book.BookChildTags") OrElse (eltToChange = "Book.BookPages") OrElse (eltToChange = "Book.BookCotation") Then
                        If Not Biblio.CorrectInventory(PaneauInventaire.Controls("Ligne_" & J).Text, cbox.Items(cbox.SelectedIndex).Value, cbox.Items(cbox.SelectedIndex).Key, PaneauInventaire.Controls("NewValue_" & J).Text, PaneauInventaire.Controls("NewValue_" & J).Text) Then
                            IsWorking.Add(False)
                            MsgBox("Problème d'insertion de données dans la base [Inventaire] pour la ligne " & PaneauInventaire.Controls("Ligne_" & J).Text & "." & vbNewLine & "Aucun Changement enregistré pour cette ligne.")
                        Else
                            IsWorking.Add(True)
                        End If
                    ElseIf (eltToChange = "Author.AuthorName") OrElse (eltToChange = "Genre.GenreName") OrElse (eltToChange = "State.StateName") OrElse (eltToChange = "Status.StatusName") OrElse (eltToChange = "Fond.FondName") Then
                        Dim cbox2 As ComboBox
                        cbox2 = PaneauInventaire.Controls("NewValue_" & J)
                        ' SelectedIndex -1 means free text: the typed text is the new value and 0
                        ' is the fifth argument.
                        If cbox2.SelectedIndex = -1 Then
                            If Not Biblio.CorrectInventory(PaneauInventaire.Controls("Ligne_" & J).Text, cbox.Items(cbox.SelectedIndex).Value, cbox.Items(cbox.SelectedIndex).Key, cbox2.Text, 0) Then
                                MsgBox("Problème d'insertion de données dans la base [Inventaire] pour la ligne " & PaneauInventaire.Controls("Ligne_" & J).Text & "." & vbNewLine & "Aucun Changement enregistré pour cette ligne.")
                                IsWorking.Add(False)
                            Else
                                IsWorking.Add(True)
                            End If
                        Else

                            ' A picked entry passes column 1 of the selected item as the new value
                            ' and column 0 as the fifth argument, both converted to strings.
                            If Not Biblio.CorrectInventory(PaneauInventaire.Controls("Ligne_" & J).Text, cbox.Items(cbox.SelectedIndex).Value, cbox.Items(cbox.SelectedIndex).Key, cbox2.Items(cbox2.SelectedIndex).Item(1).ToString, cbox2.Items(cbox2.SelectedIndex).Item(0).ToString) Then
                                IsWorking.Add(False)
                                MsgBox("Problème d'insertion de données dans la base [Inventaire] pour la ligne " & PaneauInventaire.Controls("Ligne_" & J).Text & "." & vbNewLine & "Aucun Changement enregistré pour cette ligne.")
                            Else
                                IsWorking.Add(True)
                            End If
                        End If
                    End If
                End If

            Next
            Summary = "Les Corrections ont été enregistrées." & vbNewLine
            For K = 1 To nbligneTotal
                If Not String.IsNullOrEmpty(PaneauInventaire.Controls("Ligne_" & K).Text) Then
                    If Not (IsWorking.Item(nbFIni)) Then
                        Summary = Summary & "La Ligne " & PaneauInventaire.Controls("Ligne_" & K).Text & " a été ignorée"
                    End If
                    nbFIni += 1
                End If
            Next
            MsgBox(Summary)
            ' Runs the correction menu's click handler with this handler's own sender and
            ' arguments, once the modal summary has been dismissed.
            CorrectionInventaireToolStripMenuItem_Click(sender, e)

        End If
    End Sub

    ''' <summary>
    ''' Finalises each ticked row of InventoryChangeGridView through Biblio.FinalizeInventory, with
    ''' mode 1 and the line number from cell 1. It then closes the inventory with mode 2 if no
    ''' result is False.
    ''' </summary>
    Public Sub SubmitInventory(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim IsWorking As New List(Of Boolean)
        Dim Nbligne As Integer = 0
        ' Never changed in this method, so an empty string is passed wherever no extra value is
        ' needed, including the closing call.
        Dim AdditionalValue As String = ""
        Dim FailedLines As String = ""
        ' Stays True when no row is ticked, so submitting an empty selection goes straight to
        ' closing the inventory.
        Dim AllFinalized As Boolean = True
        ' The line number of each ticked row, in the order of IsWorking.
        Dim Lignes As New List(Of Object)

        For Each row As DataGridViewRow In InventoryChangeGridView.Rows
            ' Cell 0 is the tick box; unticked rows add nothing to Lignes, IsWorking or Nbligne.
            If row.Cells(0).Value = True Then
                Lignes.Add(row.Cells(1).Value)
                ' Only status changes can ask for extra input; every other element is finalised
                ' with the empty AdditionalValue.
                If row.Cells("Element à modifier").Value = "Status" Then
                    Dim newvalue = row.Cells("Nouvelle Valeur").Value
                    If newvalue = "Emprunté" Then
                        ' The Emprunté status opens InventoryStatusEmprunt for the line. On OK,
                        ' its Emprunteur value becomes the third argument; Cancel records a
                        ' failure without calling Biblio.
                        Dim frm As New InventoryStatusEmprunt
                        frm.Ligne = row.Cells(1).Value
                        If frm.ShowDialog(Me) = DialogResult.OK Then
                            If Biblio.FinalizeInventory(1,
                                                    row.Cells(1).Value,
                                                    frm.Emprunteur) Then
                                IsWorking.Add(True)
                            Else
                                IsWorking.Add(False)
                            End If
                        ElseIf frm.DialogResult = DialogResult.Cancel Then
                            IsWorking.Add(False)
                        End If
                    ElseIf newvalue = "Annulé" Then
                        ' For Annulé the InventoryStatusCancel dialog picks the third argument:
                        ' Yes passes 2 and any other answer passes 1, and both make a real
                        ' finalisation call.
                        Dim frm As New InventoryStatusCancel
                        frm.Ligne = row.Cells(1).Value
                        If frm.ShowDialog(Me) = DialogResult.Yes Then
                            If Biblio.FinalizeInventory(1,
                                                    row.Cells(1).Value, 2) Then
                                IsWorking.Add(True)
                            Else
                                IsWorking.Add(False)
                            End If
                        Else
                            If Biblio.FinalizeInventory(1,
                                                    row.Cells(1).Value, 1) Then
                                IsWorking.Add(True)
                            Else
                                IsWorking.Add(False)
                            End If
                        End If
                    Else
                        If Biblio.FinalizeInventory(1,
                                                    row.Cells(1).Value,
                                                    AdditionalValue) Then
                            IsWorking.Add(True)
                        Else
                            IsWorking.Add(False)
                        End If
                    End If
                    ' Nbligne counts ticked rows, so it equals the length of Lignes and bounds the
                    ' failure loop.
                    Nbligne += 1
                Else
                    If Biblio.FinalizeInventory(1,
                                                    row.Cells(1).Value,
                                                    AdditionalValue) Then
                        IsWorking.Add(True)
                    Else
                        IsWorking.Add(False)
                    End If
                    Nbligne += 1
                End If
            End If
        Next
        FailedLines = "Les Lignes suivantes n'ont pu être finalisées : " & vbNewLine

        For I = 1 To Nbligne
            ' Entry I-1 of IsWorking and of Lignes refer to the same ticked row, because both were
            ' appended in grid order.
            If Not IsWorking.Item(I - 1) Then
                AllFinalized = False
                FailedLines = FailedLines & "Ligne " & Lignes(I - 1) & " , "
            End If
        Next
        FailedLines = FailedLines.Substring(0, FailedLines.Length - 2)
        FailedLines = FailedLines & vbNewLine & "L'inventaire ne peut se clotûrer"

        'Finalisation de l'inventaire
        If AllFinalized Then
            If Biblio.FinalizeInventory(2, 0, AdditionalValue) Then
                ' New-book, lending, return and initialisation actions come back, and correction
                ' and finalisation are turned off, matching the cleared UserSettings.Inventory
                ' flag.
                NouveauLivreToolStripMenuItem.Enabled = True
                PrincipalNewBook.Enabled = True
                RendreUnLivreToolStripMenuItem.Enabled = True
                EmprunterUnLivreToolStripMenuItem.Enabled = True
                RemiseEnStockDesLivresRetournésToolStripMenuItem.Enabled = True
                InitialiserInventaireToolStripMenuItem.Enabled = True
                CorrectionInventaireToolStripMenuItem.Enabled = False
                FinaliserInventaireToolStripMenuItem.Enabled = False
                BorrowBook.Enabled = True
                SubmitBook.Enabled = True
                SubmitBook2.Enabled = True
                UserSettings.Inventory = False

                MsgBox("Inventaire Terminé")
                ' All controls on the inventory panel are removed before it is hidden, then the
                ' tree and the main panel are refreshed.
                PaneauInventaire.Controls.Clear()
                RefreshTree()
                PaneauInventaire.Visible = False
                PaneauPrincipal.Visible = True
                RefreshPrincipal()
            Else
                MsgBox("Il y a eu un problème pour finaliser l'inventaire")
            End If

        Else
            MsgBox(FailedLines)
        End If
    End Sub


    ''' <summary>
    ''' Saves the author card through Biblio.AddAuthor, locking the author inputs while the call
    ''' runs and unlocking them at the end whatever the outcome. ButtonAuthor.Tag picks the mode:
    ''' Add saves at once, while Edit needs one click to arm EditReady and a second click to save.
    ''' </summary>
    Private Sub ButtonAuthor_Click(sender As Object, e As EventArgs)
        AuthorNameValue.ReadOnly = True
        AuthorBirthDayValue.ReadOnly = True
        AuthorBirthMonthValue.ReadOnly = True
        AuthorBirthYearValue.ReadOnly = True
        AuthorBirthEraValue.Enabled = False
        AuthorBirthPlaceValue.ReadOnly = True
        AuthorDeathDayValue.ReadOnly = True
        AuthorDeathMonthValue.ReadOnly = True
        AuthorDeathYearValue.ReadOnly = True
        AuthorDeathEraValue.Enabled = False
        AuthorDead.Enabled = False
        AuthorDeathPlaceValue.ReadOnly = True
        AuthorNationalityValue.ReadOnly = True
        AuthorWikiValue.ReadOnly = True
        AuthorPic.Enabled = False
        ' A Tag other than Add or Edit matches no case, so the inputs are only locked and unlocked
        ' again.
        Select Case ButtonAuthor.Tag
            Case "Add"
                ' AuthorNameValue.Tag and the date parts go through TextBoxToInt; only the
                ' picture's file name is passed, with AuthorDir given separately.
                If Biblio.AddAuthor(TextBoxToInt(AuthorNameValue.Tag), AuthorNameValue.Text, TextBoxToInt(AuthorBirthDayValue.Text), TextBoxToInt(AuthorBirthMonthValue.Text), TextBoxToInt(AuthorBirthYearValue.Text), AuthorBirthEraValue.Text, TextBoxToInt(AuthorDeathDayValue.Text), TextBoxToInt(AuthorDeathMonthValue.Text), TextBoxToInt(AuthorDeathYearValue.Text), AuthorDeathEraValue.Text, AuthorDead.Checked, AuthorBirthPlaceValue.Text, AuthorDeathPlaceValue.Text, AuthorNationalityValue.Text, AuthorWikiValue.Text, System.IO.Path.GetFileName(AuthorPic.ImageLocation), AuthorDir) Then
                    ' On success the other author fields are cleared here; the name is kept until
                    ' the book hand-off below has used it.
                    AuthorBirthDayValue.Text = ""
                    AuthorBirthMonthValue.Text = ""
                    AuthorBirthYearValue.Text = ""
                    AuthorBirthEraValue.SelectedIndex = 0
                    AuthorBirthPlaceValue.Text = ""
                    AuthorDeathDayValue.Text = ""
                    AuthorDeathMonthValue.Text = ""
                    AuthorDeathYearValue.Text = ""
                    AuthorDeathEraValue.SelectedIndex = 0
                    AuthorDead.Checked = False
                    AuthorDeathPlaceValue.Text = ""
                    AuthorNationalityValue.Text = ""
                    AuthorWikiValue.Text = ""
                    AuthorPic.ImageLocation = ""
                    AuthorPic.Image = My.Resources.emptyauthor
                    RefreshTree()
                    MsgBox("Auteur Ajouté avec succès")
                    ' When the card was opened from the book form, the view returns to TabLivre
                    ' with the other panels hidden. RefreshBook(1, 0) runs first, and the new name
                    ' is copied into BookAuthorValue after it, so the refresh does not replace it.
                    If FromBook Then
                        TabLivre.Visible = True
                        PaneauPrincipal.Visible = False
                        PaneauAuteur.Visible = False
                        PaneauEmprunt.Visible = False
                        PaneauRecherche.Visible = False
                        PaneauInventaire.Visible = False
                        PaneauRetour.Visible = False
                        PaneauTableau.Visible = False
                        RefreshBook(1, 0)
                        BookAuthorValue.Text = AuthorNameValue.Text
                        FromBook = False
                    End If
                    ' Cleared only now, after the possible copy into BookAuthorValue.
                    AuthorNameValue.Text = ""
                End If
            Case "Edit"
                ' The first click in Edit mode only unlocks editing; the save happens on the next
                ' click.
                If EditReady = False Then
                    MsgBox("Vous Pouvez maintenant éditer l'auteur")
                    EditReady = True
                Else
                    ' Same call and arguments as in Add mode. A failed save leaves the card in
                    ' Edit mode with EditReady still True, so the next click retries the save
                    ' directly.
                    If Biblio.AddAuthor(TextBoxToInt(AuthorNameValue.Tag), AuthorNameValue.Text, TextBoxToInt(AuthorBirthDayValue.Text), TextBoxToInt(AuthorBirthMonthValue.Text), TextBoxToInt(AuthorBirthYearValue.Text), AuthorBirthEraValue.Text, TextBoxToInt(AuthorDeathDayValue.Text), TextBoxToInt(AuthorDeathMonthValue.Text), TextBoxToInt(AuthorDeathYearValue.Text), AuthorDeathEraValue.Text, AuthorDead.Checked, AuthorBirthPlaceValue.Text, AuthorDeathPlaceValue.Text, AuthorNationalityValue.Text, AuthorWikiValue.Text, System.IO.Path.GetFileName(AuthorPic.ImageLocation), AuthorDir) Then
                        AuthorNameValue.Text = ""
                        AuthorBirthDayValue.Text = ""
                        AuthorBirthMonthValue.Text = ""
                        AuthorBirthYearValue.Text = ""
                        AuthorBirthEraValue.SelectedIndex = 0
                        AuthorBirthPlaceValue.Text = ""
                        AuthorDeathDayValue.Text = ""
                        AuthorDeathMonthValue.Text = ""
                        AuthorDeathYearValue.Text = ""
                        AuthorDeathEraValue.SelectedIndex = 0
                        AuthorDead.Checked = False
                        AuthorDeathPlaceValue.Text = ""
                        AuthorNationalityValue.Text = ""
                        AuthorWikiValue.Text = ""
                        AuthorPic.ImageLocation = ""
                        AuthorPic.Image = My.Resources.emptyauthor
                        RefreshTree()
                        MsgBox("Auteur Edité avec succès")
                        ' A successful edit switches the card back to Add mode, for a new author.
                        ButtonAuthor.Text = "ENREGISTRER"
                        ButtonAuthor.Tag = "Add"
                        ' Resetting the Tag to 0 means the next save passes 0 as AddAuthor's first
                        ' argument.
                        AuthorNameValue.Tag = 0
                        EditReady = False
                    End If
                End If
        End Select
        ' Reached after both modes, success or not, undoing the lock set at the top.
        AuthorNameValue.ReadOnly = False
        AuthorBirthDayValue.ReadOnly = False
        AuthorBirthMonthValue.ReadOnly = False
        AuthorBirthYearValue.ReadOnly = False
        AuthorBirthEraValue.Enabled = True
        AuthorBirthPlaceValue.ReadOnly = False
        AuthorDeathDayValue.ReadOnly = False
        AuthorDeathMonthValue.ReadOnly = False
        AuthorDeathYearValue.ReadOnly = False
        AuthorDeathEraValue.Enabled = True
        AuthorDead.Enabled = True
        AuthorDeathPlaceValue.ReadOnly = False
        AuthorNationalityValue.ReadOnly = False
        AuthorWikiValue.ReadOnly = False
        AuthorPic.Enabled = True
    End Sub


    ''' <summary>
    ''' Shared handler for the three search radio buttons, told apart by control name. The
    ''' collection that Biblio.FillSearchCollection returns for the chosen category becomes the
    ''' field's autocomplete source.
    ''' </summary>
    Private Sub RadioSearchClick(sender As System.Object, e As System.EventArgs)
        Dim radio As RadioButton = DirectCast(sender, RadioButton)

        Select Case radio.Name
            Case "AuthorSearch"
                SearchCollection = Biblio.FillSearchCollection("Auteur")
            Case "BookSearch"
                SearchCollection = Biblio.FillSearchCollection("Livre")
            Case "UserSearch"
                SearchCollection = Biblio.FillSearchCollection("Emprunteur")

        End Select
        ' A radio with any other name leaves SearchCollection unchanged, yet it is still
        ' reassigned here.
        SearchField.AutoCompleteCustomSource = SearchCollection
    End Sub

    Private Sub SearchFieldSubmit(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        ' KeyData includes modifier keys, so only a bare Enter runs the search; Shift+Enter or
        ' Ctrl+Enter do not.
        If e.KeyData = Keys.Enter Then
            SearchResult(0, 0)
        End If

    End Sub

End Class
