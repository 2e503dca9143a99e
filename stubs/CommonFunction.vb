' Stand-in for the host library's shared helpers (TorriZa.BasicClass2.Common.CommonFunction): null checks,
' filling and sizing grids, the system settings, and a grid read back as a table.
Imports C1.Win.C1FlexGrid

Namespace TorriZa.BasicClass2.Common
    Public Module CommonFunction
        ' Text of a value: "" for Nothing or DBNull.
        Public Function CheckNull(ByVal value As Object, ByVal valueType As String) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return CStr(value)
        End Function

        ' As text (trimmed when blTrim), or else as a number (0 for null).
        Public Function CheckNull(ByVal value As Object, ByVal blText As Boolean, ByVal blTrim As Boolean) As Object
            Dim text As String = CheckNull(value, "字符")
            If Not blText Then Return If(text.Trim = "", 0, Val(text))
            Return If(blTrim, text.Trim, text)
        End Function

        ' Binds the table to the grid, then numbers and sizes it.
        Public Sub FillGridData(ByVal grid As C1FlexGrid, ByVal table As Object, ByVal blAutoSize As Boolean, ByVal blRowNumber As Boolean)
            grid.DataSource = table
            FillGridData(grid, blAutoSize, blRowNumber)
        End Sub

        ' Writes 序号 and the row numbers into the fixed column and fits each column to its longest text.
        Public Sub FillGridData(ByVal grid As C1FlexGrid, ByVal blAutoSize As Boolean, ByVal blRowNumber As Boolean)
            If blRowNumber Then
                grid.SetData(0, 0, "序号")
                For r As Integer = 1 To grid.Rows.Count - 1
                    grid.SetData(r, 0, r)
                Next
            End If
            If Not blAutoSize Then Return
            For c As Integer = 0 To grid.Cols.Count - 1
                Dim width As Integer = 20
                For r As Integer = 0 To grid.Rows.Count - 1
                    width = Math.Max(width, TextRenderer.MeasureText(CheckNull(grid.GetData(r, c), "字符"), grid.Font).Width + 10)
                Next
                grid.Cols(c).Width = width
            Next
        End Sub

        ' Stores a system setting in the host database.
        Public Sub WriteToSysConfig(ByVal userInfo As TorriZa.PlugIn.UserBase.UserInfo, ByVal name As String, ByVal value As String)
            userInfo.DBAccess.ExeSQLWithParameters("INSERT OR REPLACE INTO SysConfig(ConfigName, ConfigValue) VALUES (@p0, @p1)", name, value)
        End Sub

        ' The grid's data rows from fromRow on, as a table of text columns named by the header row, without
        ' the column named skipColumn.
        Public Function fgQueryToTable(ByVal dbAccess As DBAccess, ByVal grid As C1FlexGrid, Optional ByVal tableName As String = "", Optional ByVal fromRow As Integer = 1, Optional ByVal skipColumn As String = "") As DataTable
            Dim table As New DataTable(tableName)
            Dim cols As New List(Of Integer)
            For c As Integer = 0 To grid.Cols.Count - 1
                Dim header As String = CheckNull(grid.GetData(0, c), "字符")
                If header <> skipColumn Then
                    table.Columns.Add(header, GetType(String))
                    cols.Add(c)
                End If
            Next
            For r As Integer = fromRow To grid.Rows.Count - 1
                Dim row As DataRow = table.NewRow()
                For i As Integer = 0 To cols.Count - 1
                    row(i) = CheckNull(grid.GetData(r, cols(i)), "字符")
                Next
                table.Rows.Add(row)
            Next
            Return table
        End Function
    End Module
End Namespace
