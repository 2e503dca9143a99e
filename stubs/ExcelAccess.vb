' Stand-in for the host library's Excel helper (TorriZa.BasicClass2.Common.ExcelAccess).
Imports NPOI.SS.UserModel

Namespace TorriZa.BasicClass2.Common
    Public Class ExcelAccess
        ' Takes the spaces out of the text cells of the named sheet: they would break the column names and
        ' the values the import compares.
        Public Sub RemoveSpace(ByVal sheets As Microsoft.Office.Interop.Excel.Sheets, ByVal sheetName As String)
            Dim sheet As ISheet = sheets.Book.GetSheet(sheetName)
            If sheet Is Nothing Then Return
            For Each row As IRow In sheet
                For Each cell As ICell In row.Cells
                    If cell.CellType = CellType.String Then cell.SetCellValue(cell.StringCellValue.Replace(" ", "").Replace("　", ""))
                Next
            Next
        End Sub
    End Class
End Namespace
