''' <summary>
''' Options: the user's colours, management mode and its kind, the tree's view, and the lists of
''' fonds and roles, which are added and removed at once through the running program's Biblio.
''' OK writes the rest into the program's UserSettings.
''' </summary>
Public Class Options
    Inherits Form

    Private WithEvents BackColorButton, TextColorButton As New Button
    Private Gestion As New CheckBox With {.Text = "Mode Gestion"}
    Private GestionLoc, Tree As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private FondList, RoleList As New ListBox
    Private FondValue, RoleValue As New TextBox
    Private WithEvents AddFond, RemoveFond, AddRole, RemoveRole, OkButton As New Button
    Private Annuler As New Button

    Public Sub New()
        Text = "Options"
        ClientSize = New Size(520, 430)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Dim Labels As String() = {"Couleur de fond", "Couleur du texte", "Gestion par", "Arbre", "Fonds", "Roles"}
        For Line As Integer = 0 To 3
            Controls.Add(New Label With {.Text = Labels(Line), .TextAlign = ContentAlignment.MiddleRight, .Bounds = New Rectangle(10, 12 + Line * 34, 120, 24)})
        Next
        BackColorButton.SetBounds(140, 12, 120, 24)
        TextColorButton.SetBounds(140, 46, 120, 24)
        GestionLoc.SetBounds(140, 80, 170, 24)
        Gestion.SetBounds(330, 80, 160, 24)
        Tree.SetBounds(140, 114, 170, 24)
        GestionLoc.Items.AddRange(My.Settings.GestionLoc_app.Cast(Of Object).ToArray)
        Tree.Items.AddRange(My.Settings.Tree_app.Cast(Of Object).ToArray)
        For Each Column As Integer In {0, 1}
            Dim Left As Integer = 10 + Column * 255
            Controls.Add(New Label With {.Text = Labels(4 + Column), .Bounds = New Rectangle(Left, 152, 245, 20)})
            Dim List As ListBox = If(Column = 0, FondList, RoleList)
            Dim Value As TextBox = If(Column = 0, FondValue, RoleValue)
            Dim Adding As Button = If(Column = 0, AddFond, AddRole)
            Dim Removing As Button = If(Column = 0, RemoveFond, RemoveRole)
            List.SetBounds(Left, 174, 245, 150)
            Value.SetBounds(Left, 330, 245, 24)
            Adding.SetBounds(Left, 358, 120, 26)
            Adding.Text = "Ajouter"
            Removing.SetBounds(Left + 125, 358, 120, 26)
            Removing.Text = "Supprimer"
        Next
        OkButton.SetBounds(330, 395, 85, 28)
        OkButton.Text = "OK"
        Annuler.SetBounds(425, 395, 85, 28)
        Annuler.Text = "Annuler"
        Annuler.DialogResult = DialogResult.Cancel
        CancelButton = Annuler
        Controls.AddRange(New Control() {BackColorButton, TextColorButton, GestionLoc, Gestion, Tree, FondList, RoleList, FondValue, RoleValue, AddFond, AddRole, RemoveFond, RemoveRole, OkButton, Annuler})
    End Sub

    Private Sub Options_Load(sender As Object, e As EventArgs) Handles Me.Load
        BackColorButton.BackColor = Form1.UserSettings.Color_User
        TextColorButton.BackColor = Form1.UserSettings.ColorText_User
        Gestion.Checked = Form1.UserSettings.Gestion_User
        GestionLoc.SelectedItem = Form1.UserSettings.GestionLoc_User
        Tree.SelectedItem = Form1.UserSettings.Tree_User
        FillLists()
    End Sub

    ''' <summary>
    ''' Aucun Fond (FondID 1), every book's default, is not offered for removal.
    ''' </summary>
    Private Sub FillLists()
        FondList.Items.Clear()
        For Each Row As DataRow In Form1.Biblio.BookFillDataset("SELECT FondID, FondName FROM Fond WHERE FondID > 1 ORDER BY FondName;").Tables(0).Rows
            FondList.Items.Add(New Fond(Row("FondID"), Row("FondName").ToString))
        Next
        RoleList.Items.Clear()
        For Each Row As DataRow In Form1.Biblio.BookFillDataset("SELECT RoleID, RoleName FROM Role ORDER BY RoleName;").Tables(0).Rows
            RoleList.Items.Add(New Role(Row("RoleID"), Row("RoleName").ToString))
        Next
    End Sub

    Private Sub ColorButton_Click(sender As Object, e As EventArgs) Handles BackColorButton.Click, TextColorButton.Click
        Dim Chosen As Button = sender
        Using Picker As New ColorDialog With {.Color = Chosen.BackColor}
            If Picker.ShowDialog(Me) = DialogResult.OK Then Chosen.BackColor = Picker.Color
        End Using
    End Sub

    Private Sub AddValue_Click(sender As Object, e As EventArgs) Handles AddFond.Click, AddRole.Click
        Dim Value As TextBox = If(sender Is AddFond, FondValue, RoleValue)
        If Value.Text = "" Then Exit Sub
        Form1.Biblio.AddValue(If(sender Is AddFond, "Fond", "Role"), Value.Text)
        Value.Text = ""
        FillLists()
    End Sub

    Private Sub RemoveValue_Click(sender As Object, e As EventArgs) Handles RemoveFond.Click, RemoveRole.Click
        If sender Is RemoveFond And FondList.SelectedItem IsNot Nothing Then
            Form1.Biblio.RemoveValue("Fond", DirectCast(FondList.SelectedItem, Fond).FondID)
        ElseIf sender Is RemoveRole And RoleList.SelectedItem IsNot Nothing Then
            Form1.Biblio.RemoveValue("Role", DirectCast(RoleList.SelectedItem, Role).RoleID)
        End If
        FillLists()
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Form1.UserSettings.Color_User = BackColorButton.BackColor
        Form1.UserSettings.ColorText_User = TextColorButton.BackColor
        Form1.UserSettings.Gestion_User = Gestion.Checked
        If GestionLoc.SelectedItem IsNot Nothing Then Form1.UserSettings.GestionLoc_User = GestionLoc.SelectedItem
        If Tree.SelectedItem IsNot Nothing Then Form1.UserSettings.Tree_User = Tree.SelectedItem
        DialogResult = DialogResult.OK
    End Sub
End Class
