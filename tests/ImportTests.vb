Imports TorriZa.EduExamManage.InputOuputData
Imports TorriZa.PlugIn.UserBase

' frmInPutData and frmInPutDataImp as the host opens them: a file picked, the field map confirmed, the
' messages and the result screen answered as a user would.
Public Class ImportTests
    ''' <summary>
    ''' Every field description of the Student map is here, 毕业标记 included, so each map row finds its
    ''' source column and OK is accepted without edits.
    ''' </summary>
    Private Shared ReadOnly StudentHeader As String() = {"学号", "姓名", "性别", "民族", "入学年份", "异动类型", "毕业标记"}

    ' What the user saw while the import ran.
    Private Class Seen
        ''' <summary>
        ''' Messages holds the texts of the message boxes answered OK; Captions and ErrorRows come
        ''' from each result screen, ErrorRows being its fgErr data source.
        ''' </summary>
        Public Messages As New List(Of String)
        Public Captions As New List(Of String)
        Public ErrorRows As New List(Of DataTable)
    End Class

    ' Picks the file through 浏览 (Excel or dBASE), then presses 确定; every dialog is confirmed, the field
    ' map too unless cancelMap; onResult sees the result screen while it is open.
    Private Function Import(ByVal form As Form, ByVal file As String, Optional ByVal beforeSure As Action = Nothing, Optional ByVal cancelMap As Boolean = False, Optional ByVal onResult As Action(Of frmShowInputData) = Nothing) As Seen
        Dim seen As New Seen
        ' The radio buttons follow the extension: .xls means Excel, and anything else means dBASE.
        CType(Find(form, "radExcel"), RadioButton).Checked = file.EndsWith(".xls")
        CType(Find(form, "radDBF"), RadioButton).Checked = Not file.EndsWith(".xls")
        ' Picking the file through butBrow is also what sets cboSheetName for Excel, so a file
        ' changed after this point is still read with the sheet name chosen here.
        Answering(Sub(d) PickFile(d, file), Sub() CType(Find(form, "butBrow"), Button).PerformClick())
        ' beforeSure runs between the browse and 确定.
        If beforeSure IsNot Nothing Then beforeSure()
        ' Dialogs are answered as they come: the field map is confirmed, or quit with Yes to the
        ' discard question; the result screen is recorded and closed; any other message box gets
        ' OK.
        Answering(Sub(d)
                      If TypeOf d Is frmFilesCompare Then
                          If cancelMap Then CType(d, frmFilesCompare).butQuit.PerformClick() Else CType(d, frmFilesCompare).butOK.PerformClick()
                      ElseIf cancelMap AndAlso MessageText(d) = "您真的要放弃本次编辑吗 ？" Then
                          Click(d, "Yes")
                      ElseIf TypeOf d Is frmShowInputData Then
                          Dim result As frmShowInputData = CType(d, frmShowInputData)
                          seen.Captions.Add(result.labCaption.Text)
                          ' The error rows are taken while the screen is still open, before Close.
                          seen.ErrorRows.Add(CType(result.fgErr.DataSource, DataTable))
                          If onResult IsNot Nothing Then onResult(result)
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

    Private Shared Function Reasons(ByVal seen As Seen) As String()
        ' The reasons come from the last result screen and are sorted, so the assertion does not
        ' depend on the order in which rows were refused.
        Return seen.ErrorRows.Last().Rows.Cast(Of DataRow).Select(Function(r) CStr(r("错误原因"))).OrderBy(Function(r) r).ToArray()
    End Function

    Private Shared Function Texts(ByVal table As DataTable) As String()()
        ' Whole rows become string arrays, so a query result can be compared in one assertion.
        Return table.Rows.Cast(Of DataRow).Select(Function(r) r.ItemArray.Select(Function(v) CStr(v)).ToArray()).ToArray()
    End Function

    Private Shared Sub AddStudent(ByVal user As UserInfo, ByVal code As String, ByVal name As String)
        ' pkID is code & Mid(code, 2, 5) & Right(code, 2); for 1234560001 that is 1234560001 &
        ' 23456 & 01 = 12345600012345601, the pkIDstudent that the score imports are expected to
        ' link to.
        user.DBAccess.ExeSQLWithParameters("INSERT INTO Student(pkID, stu_code, stu_name) VALUES (@p0, @p1, @p2)", code & Mid(code, 2, 5) & Right(code, 2), code, name)
    End Sub

    <Fact>
    Public Sub StudentsFromExcel()
        Dim user As UserInfo = NewUser()
        ' An existing student with the first code under another name makes the import count one
        ' replacement.
        AddStudent(user, "1234560001", "旧名")
        Dim xls As String = WriteXls(Path.Combine(NewFolder(), "stu.xls"), "学生", StudentHeader,
            {"1234560001", "张三", "男", "汉族", "2024", "", ""},
            {"1234560002", "李小明", "女", "回族", "2024", "休学", ""},
            {"1999960003", "王五", "男", "汉族", "2024", "", ""})
        Dim form As frmInPutData = OpenImport(user, "Student", "学生信息")

        Dim seen As Seen = Import(form, xls)

        Assert.Equal("学生", form.cboSheetName.Text)
        ' The third code is reported in a single message as outside the current institution and is
        ' not counted in the caption.
        Assert.Contains("共有3条数据，其中有1条学生记录不属于当前机构", seen.Messages.Single())
        Assert.Equal("本次导入需要替换数据存在[1]条，插入新数据[1]条，不合法数据存在[0]条", seen.Captions.Single())
        ' The replaced and inserted rows get coded sex and nation and the school fields; their
        ' ProcessState differs only in the first character, which is set for the row marked 休学.
        Assert.Equal({New String() {"1234560001", "张  三", "1", "01", "234", "23456", "第一中学", "12345600012345601", New String("0"c, 20)},
                      New String() {"1234560002", "李小明", "2", "03", "234", "23456", "第一中学", "12345600022345602", "1" & New String("0"c, 19)}},
                     Texts(Query(user, "SELECT stu_code, stu_name, stu_sex, stu_nation, reg_code, sch_code, des_sch_code, pkID, ProcessState FROM Student ORDER BY stu_code")))
        ' One ExamAcm row is written per imported student.
        Assert.Equal(2, Query(user, "SELECT pkID FROM ExamAcm").Rows.Count)
    End Sub

    <Fact>
    Public Sub StudentsFromDbase()
        Dim user As UserInfo = NewUser()
        ' A dBASE file named stu, within the eight-character limit, holding one student marked 毕业.
        Dim dbf As String = WriteDbf(NewFolder(), "stu", StudentHeader, {"1234560002", "李小明", "女", "回族", "2024", "", "毕业"})

        Import(OpenImport(user, "Student", "学生信息"), dbf)

        ' The 毕业 mark sets the first character of ProcessState.
        Assert.Equal({New String() {"1234560002", "李小明", "2", "1" & New String("0"c, 19)}},
                     Texts(Query(user, "SELECT stu_code, stu_name, stu_sex, ProcessState FROM Student")))
    End Sub

    <Fact>
    Public Sub SubjectiveScoresRefuseRowsWithTheirReason()
        Dim user As UserInfo = NewUser()
        For Each code As String In {"1234560001", "1234560002", "1234560003", "1234560004"}
            AddStudent(user, code, "张三")
        Next
        ' Seven rows, one of them valid; the others have a blank code, the same code twice, an
        ' empty subject, a subject not accepted and a code with no student.
        Dim xls As String = WriteXls(Path.Combine(NewFolder(), "sup.xls"), "成绩", {"学号", "科目", "分数"},
            {"1234560001", "语文", "88"}, {"", "语文", "70"}, {"1234560002", "数学", "60"}, {"1234560002", "语文", "61"},
            {"1234560003", "", "50"}, {"1234560004", "化学", "40"}, {"1234560099", "数学", "30"})

        ' The refused rows' export query (kept for the host's dBASE export), run while the result screen is open.
        Dim export As DataTable = Nothing, failure As Exception = Nothing
        Dim seen As Seen = Import(OpenImport(user, "SupExamAcm", "主观成绩信息"), xls, onResult:=
            Sub(r)
                ' fgErr.Tag holds the SQL behind the refused rows; everything from "FROM (" on is
                ' run under SELECT * to check that the query runs and to see what it returns.
                Dim sql As String = CStr(r.fgErr.Tag)
                failure = Record.Exception(Sub() export = Query(user, "SELECT * " & sql.Substring(sql.IndexOf("FROM ("))))
            End Sub)

        ' Only the first row is inserted; the six others appear on the result screen.
        Assert.Equal("本次导入需要替换数据存在[0]条，插入新数据[1]条，不合法数据存在[6]条", seen.Captions.Single())
        Assert.Equal({"不存在学号", "不存在学籍", "学号重复", "学号重复", "科目不存在", "科目为空"}, Reasons(seen))
        Assert.Null(failure)
        Assert.Equal({"学号", "科目", "分数", "错误原因", "备注"}, export.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        ' The export holds refused rows only, so the inserted code is absent.
        Assert.DoesNotContain("1234560001", export.Rows.Cast(Of DataRow).Select(Function(row) CStr(row("学号"))))
        ' pkID is pkIDstudent followed by the subject code: 12345600012345601 & 01.
        Assert.Equal({New String() {"1234560001234560101", "12345600012345601", "01", "88"}},
                     Texts(Query(user, "SELECT pkID, pkIDstudent, subject, score FROM SupExamAcm")))
    End Sub

    <Fact>
    Public Sub ExamListIsCopiedIntoTheSubjectiveScores()
        Dim user As UserInfo = NewUser()
        AddStudent(user, "1234560001", "张三")
        AddStudent(user, "1234560002", "李四")
        Dim xls As String = WriteXls(Path.Combine(NewFolder(), "list.xls"), "名单", {"学号", "姓名", "科目", "考生类型", "考场号", "标准化考场号", "座位号"},
            {"1234560001", "张三", "语文", "正考", "01", "001", "05"}, {"1234560002", "李四", "数学", "补考", "02", "002", "06"})

        Import(OpenImport(user, "StuOrderSub", "考生名单"), xls)

        ' record_type is 0 for the 正考 row and 1 for the 补考 row.
        Assert.Equal({"0", "1"}, Query(user, "SELECT record_type FROM StuOrderSub ORDER BY stu_code").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal({New String() {"1234560001", "001", "05", "01", "语文", "12345600012345601"}, New String() {"1234560002", "002", "06", "02", "数学", "12345600022345602"}},
                     Texts(Query(user, "SELECT stu_code, s_exam_room, sit_num, subject, des_subject, pkIDstudent FROM SupExamAcm ORDER BY stu_code")))
        ' Both SysConfig flags are written, and the user object's properties follow them.
        Assert.Equal({New String() {"IsCreatedExamStudentList", "1"}, New String() {"IsExamChecked", "0"}}, Texts(Query(user, "SELECT ConfigName, ConfigValue FROM SysConfig ORDER BY ConfigName")))
        Assert.True(user.IsCreatedExamStudentList)
        Assert.False(user.IsExamChecked)
    End Sub

    <Fact>
    Public Sub ExamListInputWarnsWhenNoRowHasASubject()
        Dim user As UserInfo = NewUser()
        AddStudent(user, "1234560001", "张三")
        Dim header As String() = {"学号", "姓名", "科目", "考生类型", "考场号", "座位号"}
        Dim folder As String = NewFolder()

        ' A subject that is not accepted, in the only row, gives a single warning message.
        Dim seen As Seen = Import(OpenImport(user, "StuOrderSub_Input", "考生名单"), WriteXls(Path.Combine(folder, "bad.xls"), "名单", header, {"1234560001", "张三", "化学", "正考", "01", "05"}))
        Assert.Equal({"导入的考生名单中科目为空或科目不合法,请重新导入"}, seen.Messages)

        ' A valid subject with 加考 is stored with record_type 0, and pkID is the student code plus
        ' the subject code: 1234560001 & 01.
        seen = Import(OpenImport(user, "StuOrderSub_Input", "考生名单"), WriteXls(Path.Combine(folder, "good.xls"), "名单", header, {"1234560001", "张三", "语文", "加考", "01", "05"}))
        Assert.Empty(seen.Messages)
        Assert.Equal({New String() {"123456000101", "0", "12345600012345601"}}, Texts(Query(user, "SELECT pkID, record_type, pkIDstudent FROM StuOrderSub_Input")))
    End Sub

    <Theory>
    <InlineData("obj.xls")>
    <InlineData("obj.dbf")>
    Public Sub ObjectiveScoresForTheChosenSubject(ByVal name As String)
        Dim user As UserInfo = NewUser()
        AddStudent(user, "1234560001", "张三")
        Dim rows As String()() = {New String() {"学号", "分数"}, New String() {"1234560001", "35"}, New String() {"1234560099", "20"}}
        Dim folder As String = NewFolder()
        ' Both formats get the same rows: the header, a known student and a code with no student.
        Dim file As String = If(name.EndsWith(".xls"), WriteXls(Path.Combine(folder, name), "客观", rows), WriteDbf(folder, "obj", rows))
        Dim form As New frmInPutDataImp(user.DBAccess, "ImpExamAcm", user, "客观题分管理")
        form.Show()
        ' The subject is chosen on the form, not read from the file; the stored subject code and
        ' the pkID suffix come from this choice.
        form.cboSubject.Text = "数学"

        Import(form, file)

        ' Only the known student is stored, and pkID is pkIDstudent & 02.
        Assert.Equal({New String() {"1234560001", "张三", "02", "数学", "35", "12345600012345601", "1234560001234560102"}},
                     Texts(Query(user, "SELECT stu_code, stu_name, subject, des_subject, score, pkIDstudent, pkID FROM ImpExamAcm")))
    End Sub

    <Fact>
    Public Sub MistakesStopTheImport()
        Dim user As UserInfo = NewUser()
        Dim folder As String = NewFolder()
        Dim form As frmInPutData = OpenImport(user, "Student", "学生信息")
        ' One form goes through four mistakes, and none of them may write a student.
        form.btnSure.PerformClick()
        Assert.Equal("请先输入您需要导入的文件路径!", Status(form))

        ' The name students1 is nine characters, over the dBASE limit; the check stops the import
        ' before any message box appears.
        Assert.Empty(Import(form, WriteDbf(folder, "students1", StudentHeader)).Messages)
        Assert.Equal("警告：DBF格式的文件名称最长不能超过8位", Status(form))

        ' Quitting the map is reported as a user cancel.
        Import(form, WriteDbf(folder, "stu", StudentHeader, {"1234560001", "张三", "男", "汉族", "2024", "", ""}), cancelMap:=True)
        Assert.Equal("提示：用户取消操作", Status(form))

        Dim xls As String = WriteXls(Path.Combine(folder, "stu.xls"), "学生", StudentHeader)
        ' The file is rewritten between the browse and 确定 with its sheet renamed, so the sheet
        ' chosen at the browse no longer exists.
        Assert.Empty(Import(form, xls, Sub() WriteXls(xls, "其他", StudentHeader)).Messages)
        Assert.Equal("表名称[学生]不存在,请重新输入Excel工作区名称", Status(form))
        Assert.Empty(Query(user, "SELECT * FROM Student").Rows)
    End Sub

    <Fact>
    Public Sub ObjectiveScoresNeedASubject()
        Dim user As UserInfo = NewUser()
        ' ExamID is set, so with no subject chosen, 确定 stops at the subject check.
        user.ExamID = "1999"
        Dim form As New frmInPutDataImp(user.DBAccess, "ImpExamAcm", user, "客观题分管理")
        form.Show()
        ' The path is typed in directly instead of browsed.
        form.txtPath.Text = WriteXls(Path.Combine(NewFolder(), "obj.xls"), "客观", {"学号", "分数"})
        form.btnSure.PerformClick()
        Assert.Equal("警告：请选择对应的科目", Status(form))
    End Sub
End Class
