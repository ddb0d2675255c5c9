''' <summary>
''' Dewey picker: lists the running program's Dewey table (value and definition) and, on OK, gives
''' the chosen value in DeweyValue. The line under the list shows the chosen value's definitions
''' from its class down.
''' </summary>
Public Class Dewey
    Inherits Form

    Public DeweyValue As String
    Private WithEvents DeweyList As New DataGridView
    Private DeweyText As New Label
    Private WithEvents OkButton As New Button
    Private Annuler As New Button

    Public Sub New()
        Text = "Cotation Dewey"
        ClientSize = New Size(560, 460)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        With DeweyList
            .SetBounds(10, 10, 540, 350)
            .ReadOnly = True
            .AllowUserToAddRows = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .RowHeadersVisible = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End With
        DeweyText.SetBounds(10, 365, 540, 50)
        OkButton.SetBounds(370, 420, 85, 28)
        OkButton.Text = "OK"
        Annuler.SetBounds(465, 420, 85, 28)
        Annuler.Text = "Annuler"
        Annuler.DialogResult = DialogResult.Cancel
        AcceptButton = OkButton
        CancelButton = Annuler
        Controls.AddRange(New Control() {DeweyList, DeweyText, OkButton, Annuler})
    End Sub

    Private Sub Dewey_Load(sender As Object, e As EventArgs) Handles Me.Load
        DeweyList.DataSource = Form1.Biblio.BookFillDataset("SELECT Value, Definition FROM Dewey ORDER BY Value ASC;").Tables(0)
        DeweyList.Columns(0).FillWeight = 20
    End Sub

    ''' <summary>
    ''' GetDeweyText takes eleven values: the chosen one's class, division, section and decimals,
    ''' the rest filled with the value itself.
    ''' </summary>
    Private Sub DeweyList_SelectionChanged(sender As Object, e As EventArgs) Handles DeweyList.SelectionChanged
        If DeweyList.CurrentRow Is Nothing Then Exit Sub
        Dim Value As String = DeweyList.CurrentRow.Cells(0).Value.ToString
        Dim Levels As New List(Of String)
        If Value Like "###*" Then
            Levels.AddRange({Value.Substring(0, 1) & "00", Value.Substring(0, 2) & "0"})
            For Length As Integer = 3 To Value.Length
                Levels.Add(Value.Substring(0, Length))
            Next
        End If
        Do While Levels.Count < 11
            Levels.Add(Value)
        Loop
        DeweyText.Text = String.Join(" > ", Form1.Biblio.GetDeweyText(String.Join(",", Levels), 0))
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        If DeweyList.CurrentRow IsNot Nothing Then DeweyValue = DeweyList.CurrentRow.Cells(0).Value.ToString
        DialogResult = DialogResult.OK
    End Sub
End Class
