''' <summary>
''' Finalising a line whose book is now Emprunté: asks which borrower has it and gives the
''' borrower's ID in Emprunteur, with OK; Annuler leaves the line as it is.
''' </summary>
Public Class InventoryStatusEmprunt
    Inherits Form

    Public Ligne As Integer
    Public Emprunteur As Integer
    Private Question As New Label With {.Bounds = New Rectangle(10, 10, 380, 40)}
    Private Borrowers As New ComboBox With {.Bounds = New Rectangle(10, 55, 380, 24), .DropDownStyle = ComboBoxStyle.DropDownList, .ValueMember = "EmprunteurID", .DisplayMember = "Emprunteur"}
    Private WithEvents OkButton As New Button With {.Text = "OK", .Bounds = New Rectangle(210, 95, 85, 28)}
    Private Annuler As New Button With {.Text = "Annuler", .Bounds = New Rectangle(305, 95, 85, 28), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Livre emprunté"
        ClientSize = New Size(400, 135)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        AcceptButton = OkButton
        CancelButton = Annuler
        Controls.AddRange(New Control() {Question, Borrowers, OkButton, Annuler})
    End Sub

    Private Sub InventoryStatusEmprunt_Load(sender As Object, e As EventArgs) Handles Me.Load
        Question.Text = "Ligne " & Ligne & " : quel emprunteur a ce livre ?"
        Borrowers.DataSource = Form1.Biblio.BookFillDataset("SELECT EmprunteurID, COALESCE(NULLIF(Name || ' ' || FirstName, ' '), Pseudo) AS Emprunteur FROM Emprunteur WHERE EmprunteurID > 2 AND Active = 1 ORDER BY Emprunteur;").Tables(0)
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        If Borrowers.SelectedValue Is Nothing Then Exit Sub
        Emprunteur = Borrowers.SelectedValue
        DialogResult = DialogResult.OK
    End Sub
End Class

''' <summary>
''' Finalising a line whose book is now Annulé: Oui when the book was destroyed, Non when it is
''' lost.
''' </summary>
Public Class InventoryStatusCancel
    Inherits Form

    Public Ligne As Integer
    Private Question As New Label With {.Bounds = New Rectangle(10, 10, 380, 40)}

    Public Sub New()
        Text = "Livre annulé"
        ClientSize = New Size(400, 95)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Controls.AddRange(New Control() {Question,
            New Button With {.Text = "Oui", .Bounds = New Rectangle(210, 55, 85, 28), .DialogResult = DialogResult.Yes},
            New Button With {.Text = "Non", .Bounds = New Rectangle(305, 55, 85, 28), .DialogResult = DialogResult.No}})
    End Sub

    Private Sub InventoryStatusCancel_Load(sender As Object, e As EventArgs) Handles Me.Load
        Question.Text = "Ligne " & Ligne & " : le livre a-t-il été détruit ? (Non : il est perdu)"
    End Sub
End Class
