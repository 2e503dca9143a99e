Imports System.Reflection
Imports Mono.Data.Sqlite
Imports NPOI.HSSF.UserModel
Imports TorriZa.BasicClass2.Common
Imports TorriZa.PlugIn.UserBase

' The forms share one GUI thread under Mono's X11 driver: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The host's part for the tests: a fresh database and user, files to import, and a user who answers the
' dialogs that the forms open.
Friend Module Support
    ' A new host database (from src/schema.sql) in a folder of its own, and the user the host hands in;
    ' AppPath is the folder of IOFiles.xml and InputOldVer.xml.
    Friend Function NewUser(Optional ByVal showInput As Boolean = True) As UserInfo
        Dim folder As String = NewFolder()
        Dim home As String = AppDomain.CurrentDomain.BaseDirectory
        Return New UserInfo With {.AppPath = home.TrimEnd(Path.DirectorySeparatorChar), .UnitCode = "2345", .UserCode = "t",
            .ExamID = "2026", .ShowInput = showInput,
            .DBAccess = New DBAccess(Path.Combine(folder, "exam.db"), Path.Combine(home, "schema.sql"))}
    End Function

    Friend Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "exam-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Friend Function Query(ByVal user As UserInfo, ByVal sql As String) As DataTable
        Return user.DBAccess.QueryData(sql, "").Tables(0)
    End Function

    ' An .xls file with one sheet: the first row names the columns.
    Friend Function WriteXls(ByVal file As String, ByVal sheetName As String, ByVal ParamArray rows As String()()) As String
        Dim book As New HSSFWorkbook()
        Dim sheet = book.CreateSheet(sheetName)
        For r As Integer = 0 To rows.Length - 1
            Dim row = sheet.CreateRow(r)
            For c As Integer = 0 To rows(r).Length - 1
                Dim number As Double
                If r > 0 AndAlso Double.TryParse(rows(r)(c), number) AndAlso Not rows(r)(c).StartsWith("0") Then
                    row.CreateCell(c).SetCellValue(number)
                ElseIf rows(r)(c) IsNot Nothing Then
                    row.CreateCell(c).SetCellValue(rows(r)(c))
                End If
            Next
        Next
        Using stream As New FileStream(file, FileMode.Create)
            book.Write(stream)
        End Using
        Return file
    End Function

    ' A .dbf file with these columns and rows (written by the export stand-in, as the host's export does).
    Friend Function WriteDbf(ByVal folder As String, ByVal name As String, ByVal ParamArray rows As String()()) As String
        Dim table As New DataTable
        For Each column As String In rows(0)
            table.Columns.Add(column)
        Next
        For r As Integer = 1 To rows.Length - 1
            table.Rows.Add(rows(r))
        Next
        Dim grid As New C1.Win.C1FlexGrid.C1FlexGrid
        CommonFunction.FillGridData(grid, table, False, True)
        Call New OutPutExcel().OutputDbf(grid, folder, name, Nothing)
        Return Path.Combine(folder, name & ".dbf")
    End Function

    ' Runs action while a user answers each modal dialog it opens: answer is called once for each.
    Friend Sub Answering(ByVal answer As Action(Of Form), ByVal action As Action)
        Dim seen As New HashSet(Of Form)
        Dim handler As EventHandler =
            Sub()
                For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If dialog.Modal AndAlso dialog.Visible AndAlso seen.Add(dialog) Then answer(dialog)
                Next
            End Sub
        AddHandler Application.Idle, handler
        Try
            action()
        Finally
            RemoveHandler Application.Idle, handler
        End Try
    End Sub

    ' The text of a message box, or Nothing for another dialog.
    Friend Function MessageText(ByVal dialog As Form) As String
        Dim field As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(field Is Nothing, Nothing, CStr(field.GetValue(dialog)))
    End Function

    ' Clicks the dialog's button with this text (a message box's OK, Yes or No, a file dialog's Open or Save).
    Friend Sub Click(ByVal dialog As Form, ByVal text As String)
        dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Sub

    ' Picks the file in an open or save dialog, as a user types its path and confirms.
    Friend Sub PickFile(ByVal dialog As Form, ByVal file As String)
        dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
        Click(dialog, If(dialog.Text = "Open", "Open", "Save"))
    End Sub

    Friend Function Find(ByVal form As Form, ByVal name As String) As Control
        Return form.Controls.Find(name, True)(0)
    End Function

    ' The text in a form's status bar.
    Friend Function Status(ByVal form As Form) As String
        Return CType(Find(form, "stbInfo"), StatusBar).Panels(0).Text
    End Function
End Module
