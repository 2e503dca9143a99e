' Stand-in for the host library's export helper (TorriZa.BasicClass2.Common.OutPutExcel): writes a grid's
' data rows, its header row naming the fields, to a dBASE file or, through NPOI, to an .xls workbook.
Imports C1.Win.C1FlexGrid
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace TorriZa.BasicClass2.Common
    Public Class OutPutExcel
        ' Asks for Excel to show the file afterwards; Excel cannot be had here, so it is kept and does nothing.
        Public blShowExcel As Boolean

        ' The grid's data columns (all but the fixed column 0) and rows, as text.
        Private Function GridTable(ByVal grid As C1FlexGrid) As DataTable
            Return CommonFunction.fgQueryToTable(Nothing, grid, "", 1, CommonFunction.CheckNull(grid.GetData(0, 0), "字符"))
        End Function

        ' Writes name.dbf (dBASE III, character fields, code page 936) into the folder.
        Public Sub OutputDbf(ByVal grid As C1FlexGrid, ByVal folder As String, ByVal name As String, ByVal userInfo As TorriZa.PlugIn.UserBase.UserInfo)
            Dim table As DataTable = GridTable(grid)
            Dim gbk As Text.Encoding = Text.Encoding.GetEncoding(936)
            Dim widths(table.Columns.Count - 1) As Integer
            For c As Integer = 0 To table.Columns.Count - 1
                widths(c) = 1
                For Each row As DataRow In table.Rows
                    widths(c) = Math.Min(254, Math.Max(widths(c), gbk.GetByteCount(CStr(row(c)))))
                Next
            Next
            Using writer As New BinaryWriter(New FileStream(Path.Combine(folder, name & ".dbf"), FileMode.Create))
                writer.Write(New Byte() {3, CByte(Now.Year - 1900), CByte(Now.Month), CByte(Now.Day)})
                writer.Write(table.Rows.Count)
                writer.Write(CShort(32 + 32 * table.Columns.Count + 1))
                writer.Write(CShort(1 + widths.Sum()))
                Dim reserved(19) As Byte
                reserved(17) = &H4D ' language driver: code page 936
                writer.Write(reserved)
                For c As Integer = 0 To table.Columns.Count - 1
                    Dim field(31) As Byte
                    Dim fieldName As String = table.Columns(c).ColumnName
                    Do While gbk.GetByteCount(fieldName) > 10
                        fieldName = fieldName.Substring(0, fieldName.Length - 1)
                    Loop
                    gbk.GetBytes(fieldName).CopyTo(field, 0)
                    field(11) = Asc("C")
                    field(16) = CByte(widths(c))
                    writer.Write(field)
                Next
                writer.Write(CByte(&HD))
                For Each row As DataRow In table.Rows
                    writer.Write(CByte(Asc(" ")))
                    For c As Integer = 0 To table.Columns.Count - 1
                        Dim value(widths(c) - 1) As Byte
                        For i As Integer = 0 To value.Length - 1
                            value(i) = 32
                        Next
                        Dim bytes() As Byte = gbk.GetBytes(CStr(row(c)))
                        Array.Copy(bytes, value, Math.Min(bytes.Length, value.Length))
                        writer.Write(value)
                    Next
                Next
                writer.Write(CByte(&H1A))
            End Using
        End Sub

        Public Sub DbfToExcel(ByVal grid As C1FlexGrid, ByVal path As String, ByVal userInfo As TorriZa.PlugIn.UserBase.UserInfo)
            WriteExcel(GridTable(grid), path)
        End Sub

        Public Sub TxtToExcel(ByVal grid As C1FlexGrid, ByVal path As String, ByVal folder As String)
            WriteExcel(GridTable(grid), path)
        End Sub

        ' Writes the table to the .xls file at path: a header row, then the rows.
        Private Sub WriteExcel(ByVal table As DataTable, ByVal path As String)
            Dim book As New HSSFWorkbook()
            Dim sheet As ISheet = book.CreateSheet("Sheet1")
            Dim header As IRow = sheet.CreateRow(0)
            For c As Integer = 0 To table.Columns.Count - 1
                header.CreateCell(c).SetCellValue(table.Columns(c).ColumnName)
            Next
            For r As Integer = 0 To table.Rows.Count - 1
                Dim row As IRow = sheet.CreateRow(r + 1)
                For c As Integer = 0 To table.Columns.Count - 1
                    row.CreateCell(c).SetCellValue(CStr(table.Rows(r)(c)))
                Next
            Next
            Using stream As New FileStream(path, FileMode.Create, FileAccess.Write)
                book.Write(stream)
            End Using
        End Sub
    End Class
End Namespace
