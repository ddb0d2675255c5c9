''' <summary>
''' Looks shared by the form's grids: their colours follow the user's back and text colours, read
''' from the running form's UserSettings.
''' </summary>
Friend Module cModule

    Friend Sub applyGridTheme(grid As DataGridView)
        With grid
            .EnableHeadersVisualStyles = False
            .BackgroundColor = Form1.UserSettings.Color_User
            .GridColor = Form1.UserSettings.Color_User
            .ColumnHeadersDefaultCellStyle.BackColor = Form1.UserSettings.Color_User
            .ColumnHeadersDefaultCellStyle.ForeColor = Form1.UserSettings.ColorText_User
            .RowHeadersDefaultCellStyle.BackColor = Form1.UserSettings.Color_User
            .RowHeadersDefaultCellStyle.ForeColor = Form1.UserSettings.ColorText_User
            .DefaultCellStyle.SelectionBackColor = Form1.UserSettings.Color_User
            .DefaultCellStyle.SelectionForeColor = Form1.UserSettings.ColorText_User
        End With
    End Sub

    ''' <summary>
    ''' The book tables on the book form.
    ''' </summary>
    Friend Sub applyMyTheme(grid As DataGridView)
        applyGridTheme(grid)
    End Sub

    ''' <summary>
    ''' The return and restock lists: every other row is tinted so a long list reads line by line.
    ''' </summary>
    Friend Sub applyRetourTheme(grid As DataGridView)
        applyGridTheme(grid)
        grid.AlternatingRowsDefaultCellStyle.BackColor = ControlPaint.LightLight(Form1.UserSettings.Color_User)
    End Sub

    ''' <summary>
    ''' The borrower's table on a search result, drawn inside its rounded panel without a border.
    ''' </summary>
    Friend Sub applySearchTheme(grid As DataGridView)
        applyGridTheme(grid)
        grid.BorderStyle = BorderStyle.None
    End Sub

    Friend Sub setGridRowHeader(grid As DataGridView, visible As Boolean)
        grid.RowHeadersVisible = visible
    End Sub

    ''' <summary>
    ''' Paints the row's number, from 1, in its row header.
    ''' </summary>
    Friend Sub rowPostPaint_HeaderCount(sender As Object, e As DataGridViewRowPostPaintEventArgs)
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        If Not grid.RowHeadersVisible Then Exit Sub
        Dim header As New Rectangle(e.RowBounds.Left, e.RowBounds.Top, grid.RowHeadersWidth, e.RowBounds.Height)
        TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, grid.Font, header, grid.RowHeadersDefaultCellStyle.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Right)
    End Sub
End Module
