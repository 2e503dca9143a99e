Imports System.Reflection
Imports TorriZa.EduExamManage.InputOuputData
Imports TorriZa.PlugIn.UserBase

' frmFilesCompare, the field map every import opens on its parent form.
Public Class FieldMapTests
    ''' <summary>
    ''' Each test gets its own user from NewUser; Parent keeps the import form that OpenMap built,
    ''' so a test can read what the map handed back to it.
    ''' </summary>
    Private ReadOnly User As UserInfo = NewUser()
    Private Parent As frmInPutData

    ' The map of one table as IOFiles.xml gives it, for a source with these columns.
    Private Function OpenMap(ByVal table As String, ByVal funName As String, ByVal ParamArray sourceColumns As String()) As frmFilesCompare
        ' The map's rows come from the named table of IOFiles.xml in the user's AppPath; the
        ' source table has only the given column names and no rows.
        Dim files As New DataSet
        files.ReadXml(Path.Combine(User.AppPath, "IOFiles.xml"))
        Dim source As New DataTable
        For Each name As String In sourceColumns
            source.Columns.Add(name)
        Next
        ' The map is built on this parent, and an accepted OK leaves its result in
        ' Parent.FilesTable.
        Parent = New frmInPutData(User.DBAccess, table, User, funName)
        Dim map As New frmFilesCompare(Parent, source, files.Tables(table))
        map.Show()
        Return map
    End Function

    Private Shared Function Column(ByVal map As frmFilesCompare, ByVal c As Integer) As String()
        ' Rows start at 1 because grid row 0 is the header, so the result has one entry per mapped
        ' field.
        Return Enumerable.Range(1, map.fgDB.Rows.Count - 1).Select(Function(r) CStr(map.fgDB.GetData(r, c))).ToArray()
    End Function

    <Fact>
    Public Sub OkHandsTheChosenColumnsToTheParent()
        Dim map As frmFilesCompare = OpenMap("Student", "学生信息", "学号", "姓名", "性别", "民族", "入学年份", "异动类型")
        ' Column 2 holds the table's field descriptions and column 3 the source column matched to
        ' each; 毕业标记 has no source column, so its entry stays empty.
        Assert.Equal({"学号", "姓名", "性别", "民族", "入学年份", "异动类型", "毕业标记"}, Column(map, 2))
        Assert.Equal({"学号", "姓名", "性别", "民族", "入学年份", "异动类型", ""}, Column(map, 3))

        map.butOK.PerformClick()
        ' OK is refused while any row has an empty source column, and the map stays open.
        Assert.Equal("警告：请配置完全的字段对照或删除[导入Excel的列名]为空的行", Status(map))
        Assert.True(map.Visible)

        ' Row 7 is the 毕业标记 row (rows 1–7 follow the header); once it is deleted, OK closes the
        ' map and sets blSure.
        map.fgDB.Row = 7
        map.butDel.PerformClick()
        map.butOK.PerformClick()
        Assert.False(map.Visible)
        Assert.True(map.blSure)
        ' FilesTable gets the database field names as columns and one row holding each field's
        ' source column; the 学号 and 姓名 mappings also go into Input_Stu_Code and Input_Stu_Name.
        Assert.Equal({"stu_code", "stu_name", "des_stu_sex", "des_stu_nation", "stu_entergrade", "des_flow_type"}, Parent.FilesTable.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal({"学号", "姓名", "性别", "民族", "入学年份", "异动类型"}, Parent.FilesTable.Rows(0).ItemArray.Select(Function(v) CStr(v)))
        Assert.Equal("学号", Input_Stu_Code)
        Assert.Equal("姓名", Input_Stu_Name)
    End Sub

    ''' <summary>
    ''' For each funName, a different row of the StuOrderSub map is protected: deleting it is
    ''' refused with a warning that names its description, and the row count is unchanged.
    ''' </summary>
    <Theory>
    <InlineData("学生信息", 4, "考生类型", 2)>
    <InlineData("主观成绩信息", 3, "科目", 4)>
    Public Sub DeleteRowRefusesProtectedRowsAndRestoreBringsRowsBack(ByVal funName As String, ByVal protectedRow As Integer, ByVal description As String, ByVal freeRow As Integer)
        Dim map As frmFilesCompare = OpenMap("StuOrderSub", funName, "学号")
        Dim rows As Integer = map.fgDB.Rows.Count
        map.fgDB.Row = protectedRow
        map.butDel.PerformClick()
        Assert.Equal("警告：不能删除[" & description & "]所在的行", Status(map))
        Assert.Equal(rows, map.fgDB.Rows.Count)

        ' 删除行 from the grid's right-click menu.
        map.fgDB.Row = freeRow
        ' Control.OnMouseDown is protected, so reflection invokes it to raise a right-button
        ' MouseDown on the grid; the first sub-item of pPopupItem then deletes the current row.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(map.fgDB, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
        map.pPopupItem.SubItems(0).PerformClick()
        Assert.Equal(rows - 1, map.fgDB.Rows.Count)

        ' butReturn restores the deleted rows, bringing the count back to what the map opened
        ' with.
        map.butReturn.PerformClick()
        Assert.Equal(rows, map.fgDB.Rows.Count)
    End Sub

    <Fact>
    Public Sub ClosingWithoutOkAsksBeforeDiscarding()
        Dim map As frmFilesCompare = OpenMap("Student", "学生信息", "学号")
        Dim asked As String = Nothing
        ' Pressing butQuit before OK asks for confirmation, and answering No keeps the map open.
        Answering(Sub(d)
                      asked = MessageText(d)
                      Click(d, "No")
                  End Sub, Sub() map.butQuit.PerformClick())
        Assert.Equal("您真的要放弃本次编辑吗 ？", asked)
        Assert.True(map.Visible)
        ' Answering Yes closes the map with blSure still False.
        Answering(Sub(d) Click(d, "Yes"), Sub() map.butQuit.PerformClick())
        Assert.False(map.Visible)
        Assert.False(map.blSure)
    End Sub

    ' The import form's own map: a refused 确定 and then a cancel must not count as the user's confirmation.
    <Fact>
    Public Sub CancelAfterRefusedOkCancelsTheImport()
        ' Its columns are not the field descriptions 学号 and 姓名, and the test relies on the map's
        ' OK being refused for this file.
        Dim xls As String = WriteXls(Path.Combine(NewFolder(), "stu.xls"), "学生", {"学生编号", "名字"}, {"1234560001", "张三"})
        Dim form As New frmInPutData(User.DBAccess, "Student", User, "学生信息")
        form.Show()
        CType(Find(form, "radExcel"), RadioButton).Checked = True
        Answering(Sub(d) PickFile(d, xls), Sub() CType(Find(form, "butBrow"), Button).PerformClick())
        Dim map As frmFilesCompare = Nothing
        Dim messages As New List(Of String)
        ' Inside the map, OK is pressed and then butQuit; the discard question gets Yes, and any
        ' other message is recorded, though none may appear.
        Answering(Sub(d)
                      If TypeOf d Is frmFilesCompare Then
                          map = CType(d, frmFilesCompare)
                          map.butOK.PerformClick()
                          map.butQuit.PerformClick()
                      ElseIf MessageText(d) = "您真的要放弃本次编辑吗 ？" Then
                          Click(d, "Yes")
                      ElseIf MessageText(d) IsNot Nothing Then
                          messages.Add(MessageText(d))
                          Click(d, "OK")
                      End If
                  End Sub, Sub() CType(Find(form, "btnSure"), Button).PerformClick())
        ' The map ends with blSure False, the form reports the cancel, and no student is written.
        Assert.False(map.blSure)
        Assert.Empty(messages)
        Assert.Equal("提示：用户取消操作", Status(form))
        Assert.Empty(Query(User, "SELECT * FROM Student").Rows)
    End Sub
End Class
