''' <summary>
''' A grid of parent rows (the borrowers) in which a click on a row opens, under that
''' row, the tabs of childView: one grid for each detail table, showing the rows whose key column
''' holds the parent row's key. One row is open at a time.
''' </summary>
Public Class MasterControl
    Inherits DataGridView

    Friend childView As New detailControl With {.Height = 160, .Visible = False}
    Private ReadOnly _cDataset As DataSet
    Private _foreignKey As String
    Private OpenRow As Integer = -1

    Sub New(cDataset As DataSet)
        _cDataset = cDataset
        childView._cDataset = cDataset
        Me.ReadOnly = True
        AllowUserToAddRows = False
        AllowUserToDeleteRows = False
        SelectionMode = DataGridViewSelectionMode.FullRowSelect
        applyGridTheme(Me)
        setGridRowHeader(Me, True)
        Controls.Add(childView)
    End Sub

    ''' <summary>
    ''' Shows tableName; foreignKey is the key column shared by the parent and detail tables.
    ''' </summary>
    Friend Sub setParentSource(tableName As String, foreignKey As String)
        _foreignKey = foreignKey
        DataSource = New DataView(_cDataset.Tables(tableName))
        For Each Grid As DataGridView In childView.childGrid
            Grid.ReadOnly = True
            Grid.AllowUserToAddRows = False
        Next
    End Sub

    Protected Overrides Sub OnCellMouseClick(e As DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseClick(e)
        Dim Clicked As Integer = e.RowIndex
        If Clicked < 0 Then Exit Sub
        If OpenRow >= 0 Then
            Rows(OpenRow).Height = RowTemplate.Height
            Rows(OpenRow).DefaultCellStyle.Alignment = DataGridViewContentAlignment.NotSet
            childView.Visible = False
        End If
        If Clicked = OpenRow Then
            OpenRow = -1
        Else
            OpenRow = Clicked
            For Each Grid As DataGridView In childView.childGrid
                DirectCast(Grid.DataSource, DataView).RowFilter = _foreignKey & " = " & Rows(OpenRow).Cells(_foreignKey).Value
            Next
            ' The row grows by the height of the tabs, its cells keep to the top.
            Rows(OpenRow).Height = RowTemplate.Height + childView.Height
            Rows(OpenRow).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            PlaceChildView()
            childView.Visible = True
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' Keeps the open tabs in the space left under their row.
    ''' </summary>
    Private Sub PlaceChildView()
        If OpenRow < 0 Then Exit Sub
        Dim Bounds As Rectangle = GetRowDisplayRectangle(OpenRow, False)
        childView.SetBounds(RowHeadersWidth, Bounds.Bottom - childView.Height, Width - RowHeadersWidth - 2, childView.Height)
    End Sub

    Protected Overrides Sub OnScroll(e As ScrollEventArgs)
        MyBase.OnScroll(e)
        PlaceChildView()
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        PlaceChildView()
    End Sub

    ''' <summary>
    ''' A row's header shows + when it can open and - when it is open.
    ''' </summary>
    Protected Overrides Sub OnRowPostPaint(e As DataGridViewRowPostPaintEventArgs)
        MyBase.OnRowPostPaint(e)
        Dim Header As New Rectangle(e.RowBounds.Left, e.RowBounds.Top, RowHeadersWidth, RowTemplate.Height)
        TextRenderer.DrawText(e.Graphics, If(e.RowIndex = OpenRow, "-", "+"), Font, Header, RowHeadersDefaultCellStyle.ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub
End Class
