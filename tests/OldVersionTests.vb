Imports Mono.Data.Sqlite
Imports TorriZa.EduExamManage.InputOuputData
Imports TorriZa.PlugIn.UserBase

' frmInputOldVerData as the host opens it: the record sets of InputOldVer.xml ticked, the older version's file
' (under the stand-in a SQLite file with its Student and Flow tables) named, 确定 pressed.
Public Class OldVersionTests
    ''' <summary>
    ''' Both old tables share these score columns; only chin_score gets a value, different for each
    ''' student, so the imported scores can be told apart.
    ''' </summary>
    Private Const Scores As String = "poli_score,poli_grade,chin_score,chin_grade,math_score,math_grade,phys_score,phys_grade,chem_score,chem_grade,eng_score,eng_grade,his_score,his_grade,geog_score,geog_grade,biol_score,biol_grade,it_score,it_grade,physexp_grade,chemexp,biolexp,gym,worktec"
    Private Const StudentColumns As String = "stu_code,stu_name,stu_sex,stu_nation,stu_entergrade,graduate,diploma,stu_state"
    Private Const FlowColumns As String = "stu_code,stu_name,stu_sex,stu_nation,stu_entergrade,stu_state,flow_time,flow_remark,flow_oldcode"
    Private ReadOnly User As UserInfo = NewUser()
    Private Form As frmInputOldVerData

    ' The older version's file: two students in Student (one graduated), two in Flow (one paused).
    Private Shared Function OldFile() As String
        ' The file keeps the .mdb name the form is given but is written through SQLite, with
        ' Student and Flow tables.
        Dim file As String = Path.Combine(NewFolder(), "old.mdb")
        Using conn As New SqliteConnection("Data Source=" & file)
            conn.Open()
            For Each sql As String In {"CREATE TABLE Student(" & StudentColumns & "," & Scores & ")", "CREATE TABLE Flow(" & FlowColumns & "," & Scores & ")"}
                Call New SqliteCommand(sql, conn).ExecuteNonQuery()
            Next
            ' Each row is {table, its column list, values…}, and the last value of each is
            ' chin_score.
            For Each row As Object() In {New Object() {"Student", StudentColumns, "1234560001", "张三", "1", "01", "2023", "", "", "", 81},
                                         New Object() {"Student", StudentColumns, "1234560002", "李四", "2", "03", "2023", "1", "D2", "", 82},
                                         New Object() {"Flow", FlowColumns, "1234560003", "王五", "1", "01", "2023", "2", "2024-09", "病休", "0003", 83},
                                         New Object() {"Flow", FlowColumns, "1234560004", "赵六", "2", "02", "2023", "", "", "", "", 84}}
                ' Placeholders run from @p2 to the last index: a Student row of 11 entries gives
                ' @p2…@p10, nine values for eight columns plus chin_score, and a Flow row of 12
                ' gives ten.
                Dim cmd As New SqliteCommand("INSERT INTO " & row(0) & "(" & row(1) & ",chin_score) VALUES (" & String.Join(",", Enumerable.Range(2, row.Length - 2).Select(Function(i) "@p" & i)) & ")", conn)
                For i As Integer = 2 To row.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, row(i))
                Next
                cmd.ExecuteNonQuery()
            Next
        End Using
        Return file
    End Function

    ' Ticks these record sets, names the file, ticks 覆盖已存在数据 and presses 确定; returns the 失败 message, if any.
    Private Function Import(ByVal file As String, ByVal ParamArray sets As String()) As String
        ' Each call makes a new form; Form keeps it so the test can check the status and buttons
        ' after 确定.
        Form = New frmInputOldVerData(User)
        Form.Show()
        ' Every item is set, ticked or unticked, by whether its text is among sets.
        For i As Integer = 0 To Form.chkListBox.Items.Count - 1
            Form.chkListBox.SetItemChecked(i, sets.Contains(Form.chkListBox.GetItemText(Form.chkListBox.Items(i))))
        Next
        Form.txtPath.Text = file
        Form.chkDelete.Checked = True
        Dim failed As String = Nothing
        ' Every dialog is answered OK, and only the text of the one titled 失败! is kept.
        Answering(Sub(d)
                      If d.Text = "失败!" Then failed = MessageText(d)
                      Click(d, "OK")
                  End Sub, Sub() Form.btnSure.PerformClick())
        Return failed
    End Function

    Private Sub AddStudent(ByVal pkID As String, ByVal code As String, ByVal name As String)
        User.DBAccess.ExeSQLWithParameters("INSERT INTO Student(pkID, stu_code, stu_name) VALUES (@p0, @p1, @p2)", pkID, code, name)
    End Sub

    Private Function Rows(ByVal sql As String) As String()
        ' Each row becomes its values joined with |, with Convert.ToString turning DBNull into an
        ' empty string.
        Return Query(User, sql).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v)))).ToArray()
    End Function

    <Fact>
    Public Sub StudentsAreReplacedWithKeysCodesDescriptionsAndStates()
        ' Two students are already present under other keys, and the import replaces them.
        AddStudent("x1", "1234560001", "旧名")
        AddStudent("x3", "1234560003", "旧名")
        Assert.Null(Import(OldFile(), "学籍信息"))
        ' The form offers exactly these two record sets.
        Assert.Equal({"学籍信息", "成绩信息"}, Form.chkListBox.Items.Cast(Of Object).Select(Function(i) Form.chkListBox.GetItemText(i)))
        Assert.Equal("提示：导入学生基本信息成功", Status(Form))
        ' A successful import disables btnSure.
        Assert.False(Form.btnSure.Enabled)
        ' Rows from the old Student table start from the state the code gives them ("1" then 0s).
        Dim paused As String = "1" & New String("0"c, 19), free As String = New String("0"c, 20)
        Assert.Equal({"234512345600010001|张三|男|汉族|234|某区|23456|第一中学|||" & paused,
                      "234512345600020002|李四|女|回族|234|某区|23456|第一中学||毕业|" & paused,
                      "234512345600030003|王五|男|汉族|234|某区|23456|第一中学|休学||" & paused,
                      "234512345600040004|赵六|女|蒙古族|234|某区|23456|第一中学|||" & free},
                     Rows("SELECT pkID, stu_name, des_stu_sex, des_stu_nation, reg_code, des_reg_code, sch_code, des_sch_code, des_flow_type, des_Graduate_Tag, ProcessState FROM Student ORDER BY stu_code"))
        ' Flow's flow_time, flow_remark and flow_oldcode land in flow_time, Remark and
        ' stu_oldcode.
        Assert.Equal({"2024-09|病休|0003"}, Rows("SELECT flow_time, Remark, stu_oldcode FROM Student WHERE stu_code = '1234560003'"))
    End Sub

    ' Students here under other keys: the scores replace theirs and take their keys; the students keep their
    ' states, and a paused student's is set again.
    <Fact>
    Public Sub ScoresGetTheStudentsKeysAndStatesAreKept()
        ' Old scores under keys x1 and x3 are there for the import to replace.
        User.DBAccess.ExeSQLWithParameters("INSERT INTO ExamAcm(pkID, stu_code, chin_score) VALUES ('x1', '1234560001', 10), ('x3', '1234560003', 10)")
        ' Students s1 and s3: s1 already has the first state character set, while s3 is 休学 with
        ' all zeros.
        For Each row As Object() In {New Object() {"s1", "1234560001", "", "1" & New String("0"c, 19)}, New Object() {"s3", "1234560003", "休学", New String("0"c, 20)}}
            User.DBAccess.ExeSQLWithParameters("INSERT INTO Student(pkID, stu_code, des_flow_type, ProcessState) VALUES (@p0, @p1, @p2, @p3)", row)
        Next
        Assert.Null(Import(OldFile(), "成绩信息"))
        Assert.Equal("提示：数据导入成功", Status(Form))
        ' The scores of students already present take their pkID, and the two others get keys
        ' built by the import.
        Assert.Equal({"s1|张三|81", "234512345600020002|李四|82", "s3|王五|83", "234512345600040004|赵六|84"},
                     Rows("SELECT pkID, stu_name, chin_score FROM ExamAcm ORDER BY stu_code, pkID"))
        ' Both first characters are 1: s1 keeps its own, and s3 has it set because of 休学.
        Assert.Equal({"s1|1", "s3|1"}, Rows("SELECT pkID, substr(ProcessState, 1, 1) FROM Student ORDER BY pkID"))
    End Sub

    ' A student not in the file holds the key of one of the file's Flow students: the insert fails, and the
    ' delete before it is undone.
    <Fact>
    Public Sub FailingStatementLeavesNothing()
        AddStudent("x1", "1234560001", "旧名")
        ' This student's pkID is the key the import builds for the Flow student 1234560003.
        AddStudent("234512345600030003", "1234569999", "王五")
        ' The database's error text is shown in the 失败! message.
        Assert.Contains("UNIQUE constraint failed: Student.pkID", Import(OldFile(), "学籍信息"))
        ' Both original students remain, so the delete that ran before the insert did not persist;
        ' btnSure stays enabled.
        Assert.Equal({"1234560001|旧名", "1234569999|王五"}, Rows("SELECT stu_code, stu_name FROM Student ORDER BY stu_code"))
        Assert.True(Form.btnSure.Enabled)
    End Sub

    <Theory>
    <InlineData("", "请先选择需要导入的文件！")>
    <InlineData("none.mdb", "未找到你指定的文件")>
    <InlineData("text.mdb", "not a database")>
    Public Sub MistakesAreShownAndImportNothing(ByVal name As String, ByVal expected As String)
        ' Three cases: no path, a path to no file, and a text file that SQLite cannot open.
        Dim file As String = If(name = "", "", Path.Combine(NewFolder(), name))
        If name = "text.mdb" Then IO.File.WriteAllText(file, "not a database file of any kind")
        Dim failed As String = Import(file, "学籍信息")
        Assert.Contains(expected, failed)
        ' Every failure message ends with the hint that the database may be encrypted.
        Assert.EndsWith(vbCrLf & vbCrLf & " 或您要导入的数据库已被加密!", failed)
        Assert.Empty(Query(User, "SELECT * FROM Student").Rows)
    End Sub
End Class
