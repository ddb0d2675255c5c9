''' <summary>
''' A tab control that shows tables of a shared DataSet, one grid per tab; _cDataset must be
''' assigned before Add, and each call keeps its new grid in childGrid.
''' </summary>
Public Class detailControl
    Inherits TabControl

    Friend childGrid As New List(Of DataGridView)
    Friend _cDataset As DataSet

    Friend Sub Add(tableName As String, pageCaption As String)
        Dim tPage As New TabPage With {.Text = pageCaption}
        Me.TabPages.Add(tPage)

        ' A new DataView per grid lets each tab sort or filter without changing the table's
        ' default view.
        Dim cGrid As New DataGridView With {.Dock = DockStyle.Fill, .DataSource = New DataView(_cDataset.Tables(tableName))}
        tPage.Controls.Add(cGrid)

        applyGridTheme(cGrid)
        setGridRowHeader(cGrid, False)

        AddHandler cGrid.RowPostPaint, AddressOf rowPostPaint_HeaderCount

        childGrid.Add(cGrid)

    End Sub


End Class
