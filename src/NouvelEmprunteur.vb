''' <summary>
''' Nouvel Emprunteur: takes a borrower's pseudo, name, first name, age, sex, role and class and
''' saves them through the running program's Biblio. A refused borrower keeps the dialog open.
''' </summary>
Public Class NouvelEmprunteur
    Inherits Form

    Private PseudoValue, NameValue, FirstNameValue, AgeValue, ClassValue As New TextBox
    Private SexeValue, RoleValue As New ComboBox
    Private WithEvents SaveButton As New Button
    Private Annuler As New Button

    Public Sub New()
        Text = "Nouvel Emprunteur"
        ClientSize = New Size(380, 300)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Dim Fields As Control() = {PseudoValue, NameValue, FirstNameValue, AgeValue, SexeValue, RoleValue, ClassValue}
        Dim Captions As String() = {"Pseudo", "Nom", "Prénom", "Age", "Sexe", "Role", "Classe"}
        For Line As Integer = 0 To Fields.Length - 1
            Controls.Add(New Label With {.Text = Captions(Line), .TextAlign = ContentAlignment.MiddleRight, .Bounds = New Rectangle(10, 12 + Line * 34, 100, 24)})
            Fields(Line).SetBounds(120, 12 + Line * 34, 240, 24)
            Controls.Add(Fields(Line))
        Next
        AgeValue.MaxLength = 3
        SexeValue.DropDownStyle = ComboBoxStyle.DropDownList
        SexeValue.Items.AddRange({"", "Masculin", "Féminin"})
        RoleValue.DropDownStyle = ComboBoxStyle.DropDownList
        SaveButton.SetBounds(160, 260, 105, 28)
        SaveButton.Text = "ENREGISTRER"
        Annuler.SetBounds(275, 260, 85, 28)
        Annuler.Text = "Annuler"
        Annuler.DialogResult = DialogResult.Cancel
        AcceptButton = SaveButton
        CancelButton = Annuler
        Controls.AddRange(New Control() {SaveButton, Annuler})
    End Sub

    Private Sub NouvelEmprunteur_Load(sender As Object, e As EventArgs) Handles Me.Load
        For Each Row As DataRow In Form1.Biblio.BookFillDataset("SELECT RoleID, RoleName FROM Role ORDER BY RoleName;").Tables(0).Rows
            RoleValue.Items.Add(New Role(Row("RoleID"), Row("RoleName").ToString))
        Next
        ' The first role is chosen, as in a list bound to the Role table.
        If RoleValue.Items.Count > 0 Then RoleValue.SelectedIndex = 0
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        Dim Chosen As Role = TryCast(RoleValue.SelectedItem, Role)
        If Form1.Biblio.AddEmprunteur(PseudoValue.Text, NameValue.Text, FirstNameValue.Text, CInt(Val(AgeValue.Text)), SexeValue.Text, If(Chosen Is Nothing, Nothing, Chosen.RoleID.ToString), ClassValue.Text) Then
            DialogResult = DialogResult.OK
        End If
    End Sub
End Class
