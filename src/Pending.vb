' Empty members that the open issues fill; each one leaves this file when its issue writes it.
Partial Public Class Form1
    ' Stock-taking (Inventaire): initialise, correct, finalise
    Private Sub CorrectionInventaireToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub
End Class

' Stock-taking (Inventaire): initialise, correct, finalise
Public Class InventoryStatusEmprunt
    Inherits Form
    Public Ligne As Integer
    Public Emprunteur As Integer
End Class

' Stock-taking (Inventaire): initialise, correct, finalise
Public Class InventoryStatusCancel
    Inherits Form
    Public Ligne As Integer
End Class
