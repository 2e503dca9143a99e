Imports TorriZa.EduExamManage.InputOuputData
Imports TorriZa.PlugIn.UserBase

' frmInPutData and frmInPutDataImp as the host opens them: a file picked, the field map confirmed, the
' messages and the result screen answered as a user would.
Public Class ImportTests
    Private Shared ReadOnly StudentHeader As String() = {"学号", "姓名", "性别", "民族", "入学年份", "异动类型", "毕业标记"}

    ' What the user saw while the import ran.
    Private Class Seen
        Public Messages As New List(Of String)
        Public Captions As New List(Of String)
        Public ErrorRows As New List(Of DataTable)
    End Class

    ' Picks the file through 浏览 (Excel or dBASE), then presses 确定; every dialog is confirmed.
    Private Function Import(ByVal form As Form, ByVal file As String, Optional ByVal onMap As Action(Of frmFilesCompare) = Nothing) As Seen
        Dim seen As New Seen
        CType(Find(form, "radExcel"), RadioButton).Checked = file.EndsWith(".xls")
        CType(Find(form, "radDBF"), RadioButton).Checked = Not file.EndsWith(".xls")
        Answering(Sub(d) PickFile(d, file), Sub() CType(Find(form, "butBrow"), Button).PerformClick())
        Answering(Sub(d)
                      If TypeOf d Is frmFilesCompare Then
                          If onMap IsNot Nothing Then onMap(CType(d, frmFilesCompare))
                          CType(d, frmFilesCompare).butOK.PerformClick()
                      ElseIf TypeOf d Is frmShowInputData Then
                          Dim result As frmShowInputData = CType(d, frmShowInputData)
                          seen.Captions.Add(result.labCaption.Text)
                          seen.ErrorRows.Add(CType(result.fgErr.DataSource, DataTable))
                          result.Close()
                      ElseIf MessageText(d) IsNot Nothing Then
                          seen.Messages.Add(MessageText(d))
                          Click(d, "OK")
                      End If
                  End Sub, Sub() CType(Find(form, "btnSure"), Button).PerformClick())
        Return seen
    End Function

    Private Function OpenImport(ByVal user As UserInfo, ByVal table As String, ByVal funName As String) As frmInPutData
        Dim form As New frmInPutData(user.DBAccess, table, user, funName)
        form.Show()
        Return form
    End Function

    Private Shared Sub AddStudent(ByVal user As UserInfo, ByVal code As String, ByVal name As String)
        user.DBAccess.ExeSQLWithParameters("INSERT INTO Student(pkID, stu_code, stu_name) VALUES (@p0, @p1, @p2)", code & Mid(code, 2, 5) & Right(code, 2), code, name)
    End Sub

    <Fact>
    Public Sub StudentsFromExcel()
        Dim user As UserInfo = NewUser()
        AddStudent(user, "1234560001", "旧名")
        Dim xls As String = WriteXls(Path.Combine(NewFolder(), "stu.xls"), "学生", StudentHeader,
            {"1234560001", "张三", "男", "汉族", "2024", "", ""},
            {"1234560002", "李小明", "女", "回族", "2024", "休学", ""},
            {"1999960003", "王五", "男", "汉族", "2024", "", ""})
        Dim form As frmInPutData = OpenImport(user, "Student", "学生信息")

        Dim seen As Seen = Import(form, xls)

        Assert.Equal("学生", form.cboSheetName.Text)
        Assert.Contains("共有3条数据，其中有1条学生记录不属于当前机构", seen.Messages.Single())
        Assert.Equal("本次导入需要替换数据存在[1]条，插入新数据[1]条，不合法数据存在[0]条", seen.Captions.Single())
        Dim students As DataTable = Query(user, "SELECT stu_code, stu_name, stu_sex, stu_nation, reg_code, sch_code, des_sch_code, pkID, ProcessState FROM Student ORDER BY stu_code")
        Assert.Equal(2, students.Rows.Count)
        Assert.Equal({"1234560001", "张  三", "1", "01", "234", "23456", "第一中学", "12345600012345601", New String("0"c, 20)}, students.Rows(0).ItemArray.Select(Function(v) CStr(v)))
        Assert.Equal({"1234560002", "李小明", "2", "03", "234", "23456", "第一中学", "12345600022345602", "1" & New String("0"c, 19)}, students.Rows(1).ItemArray.Select(Function(v) CStr(v)))
        Assert.Equal(2, Query(user, "SELECT pkID FROM ExamAcm").Rows.Count)
    End Sub
End Class
