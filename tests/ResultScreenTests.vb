Imports System.Reflection
Imports NPOI.HSSF.UserModel
Imports TorriZa.EduExamManage.InputOuputData
Imports TorriZa.EduExamManage.PrintManager
Imports TorriZa.PlugIn.UserBase

' frmShowInputData, the import result with the host's standard bar (打印, 导出, 关闭).
Public Class ResultScreenTests
    ''' <summary>
    ''' The test framework builds a new instance for each test, so every test gets its own user and
    ''' a fresh database.
    ''' </summary>
    Private ReadOnly User As UserInfo = NewUser()

    ' A result table as the imports query it: it belongs to a DataSet.
    Private Shared Function Rows(ByVal ParamArray codes As String()) As DataTable
        Dim table As DataTable = New DataSet("result").Tables.Add()
        table.Columns.Add("学号")
        table.Columns.Add("姓名")
        For Each code As String In codes
            ' Each name is "姓名" plus its code, so code "3" becomes "姓名3", the value the export
            ' test reads back.
            table.Rows.Add(code, "姓名" & code)
        Next
        Return table
    End Function

    Private Function OpenResult() As frmShowInputData
        ' The global user is set before the form is built, because this constructor takes no user,
        ' unlike the one in ViewShowsOnlyTheInvalidRows.
        gUserInfo = User
        ' The three tables hold the rows to replace (2), to insert (0) and the invalid ones (1),
        ' matching the counts in the caption.
        Dim result As New frmShowInputData(Rows("1", "2"), Rows(), Rows("3"), "学生信息")
        result.Show()
        Return result
    End Function

    Private Shared Sub ClickBar(ByVal result As frmShowInputData, ByVal text As String)
        ' Single requires exactly one toolbar on the top dock site and exactly one item with this
        ' text; otherwise the test throws.
        result.barTopDockSite.Controls.OfType(Of ToolStrip)().Single().Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = text).PerformClick()
    End Sub

    <Fact>
    Public Sub CaptionCountsTheRowsAndTheTabsNumberThem()
        Dim result As frmShowInputData = OpenResult()
        Assert.Equal("本次导入需要替换数据存在[2]条，插入新数据[0]条，不合法数据存在[1]条", result.labCaption.Text)
        Assert.Equal({"序号", "1", "2"}, {0, 1, 2}.Select(Function(r) CStr(result.fgReplace.GetData(r, 0))))
        Assert.Equal("2", result.fgReplace.GetData(2, 1))
        ' The empty insert table still leaves two grid rows, the header and one blank row, and
        ' that blank row's cell 1 is null.
        Assert.Equal(2, result.fgInsert.Rows.Count)
        Assert.Null(result.fgInsert.GetData(1, 1))
    End Sub

    <Fact>
    Public Sub PrintPreviewsTheTabsGridAndWarnsOnTheBlankRow()
        Dim result As frmShowInputData = OpenResult()
        Dim caption As String = Nothing
        ' The dialog handler reads the preview's document name and then closes it, so the click
        ' that opened the modal preview can return.
        Answering(Sub(d)
                      caption = CType(d, frmPreview).c1ppv.Document.DocumentName
                      d.Close()
                  End Sub, Sub() ClickBar(result, "打印"))
        Assert.Equal("学生信息导入-已存在数据", caption)

        ' TabPage2 shows the empty insert grid, so printing it opens no dialog and only sets the
        ' warning.
        result.tabShow.SelectedTab = result.TabPage2
        ClickBar(result, "打印")
        Assert.Equal("警告：请先查找到数据再做相应的操作", Status(result))
    End Sub

    <Fact>
    Public Sub ExportOpensTheExportOnTheTabsGrid()
        Dim result As frmShowInputData = OpenResult()
        result.tabShow.SelectedTab = result.TabPage3
        Dim file As String = Path.Combine(NewFolder(), "err.xls")
        Answering(Sub(d)
                      Dim export As frmOutPutData = CType(d, frmOutPutData)
                      export.radDBF.Checked = True
                      export.txtPath.Text = file
                      export.btnSure.PerformClick()
                      export.Close()
                  End Sub, Sub() ClickBar(result, "导出"))
        ' The invalid tab's single row "3" is exported under its header row.
        Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
            Dim sheet = New HSSFWorkbook(stream).GetSheetAt(0)
            Assert.Equal({"学号", "姓名"}, sheet.GetRow(0).Cells.Select(Function(c) c.StringCellValue))
            Assert.Equal({"3", "姓名3"}, sheet.GetRow(1).Cells.Select(Function(c) c.StringCellValue))
        End Using
    End Sub

    <Fact>
    Public Sub RightClickShowsTheBarsItemsAndCloseCloses()
        Dim result As frmShowInputData = OpenResult()
        ' OnMouseDown is protected, so reflection calls it to send a right click at (5,5) on the
        ' replace grid.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(result.fgReplace, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        Assert.Equal({"btnitm_Print", "btnitm_OutPut", "btnitm_Close"}, result.pPopupItem.SubItems.Select(Function(i) i.Name))
        result.pPopupItem.SubItems(2).PerformClick()
        Assert.True(result.IsDisposed)
    End Sub

    <Fact>
    Public Sub ViewShowsOnlyTheInvalidRows()
        ' The filter drops "8", so the view holds only rows 7 and 9.
        Dim result As New frmShowInputData(User, New DataView(Rows("7", "8", "9"), "学号 <> '8'", "", DataViewRowState.CurrentRows), "毕业打印项审核")
        result.Show()
        Assert.Equal({"不合法数据"}, result.tabShow.TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
        Assert.Equal("不合法数据存在[2]条", result.labCaption.Text)
        ' Column 0 holds the row numbers, so the student codes are read from column 1.
        Assert.Equal({"7", "9"}, {1, 2}.Select(Function(r) CStr(result.fgErr.GetData(r, 1))))
    End Sub
End Class
