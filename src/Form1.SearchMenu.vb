Partial Public Class Form1
    Inherits Form

#Region "Recherche"
    ''' <summary>
    ''' Opens the search screen and brings the full-text index up to date in the background;
    ''' searching waits until it is built.
    ''' </summary>
    Private Sub ChercherLivreToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChercherLivreToolStripMenuItem.Click
        ShowScreen(PaneauRecherche)
        RadioSearchClick(If(AuthorSearch.Checked, AuthorSearch, If(BookSearch.Checked, BookSearch, UserSearch)), e)
        If Not wrkDeploy.IsBusy Then
            LoadingPic.Visible = True
            SearchField.Enabled = False
            SearchButton.Enabled = False
            wrkDeploy.RunWorkerAsync()
        End If
    End Sub

    Private Sub WrkDeployDoWork(sender As Object, e As ComponentModel.DoWorkEventArgs)
        Biblio.FillVirtualTable("Auteur")
        Biblio.FillVirtualTable("Livre")
        Biblio.FillVirtualTable("Emprunteur")
    End Sub

    Private Sub WrkDeployCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs)
        LoadingPic.Visible = False
        SearchField.Enabled = True
        SearchButton.Enabled = True
    End Sub
#End Region

End Class
