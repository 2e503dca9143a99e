' Copies student records and scores from an older-version Access .mdb file into the current
' Student and ExamAcm tables. On load, the form reads InputOldVer.xml and binds its
' ImportTableList table to a checked list. The browse button fills in the file path, and the
' confirm button checks that path before calling ImportData, which picks an import routine for
' each checked row. Each routine builds a list of SQL statements that read the file's Student and
' Flow tables through Access's IN clause, then runs the list in one call to TransactionProcess.
' Every step reads gUserInfo, which only the second constructor here assigns.
Imports TorriZa.BasicClass2.Common
Imports System.IO
Public Class frmInputOldVerData

    ''' <summary>
    ''' Taken from gUserInfo at load; both import routines send their statements through it.
    ''' </summary>
    Private cDBAccess As DBAccess
    ''' <summary>
    ''' Holds the parsed XML. Its ImportTableList table is the list's data source, so it has to
    ''' outlive the binding.
    ''' </summary>
    Private ImportConfigDS As DataSet

#Region "导入数据"
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    ''' <summary>
    ''' The passed user info supplies the database access, app path, unit code and messaging that
    ''' every later step uses.
    ''' </summary>
    Public Sub New(ByVal lvUserInfo As PlugIn.UserBase.UserInfo)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        gUserInfo = lvUserInfo
    End Sub

    ''' <summary>
    ''' If the XML is missing or unreadable, the error is reported and the list stays unbound, so
    ''' nothing can be checked and ImportData has nothing to do.
    ''' </summary>
    Private Sub DoFormLoad()
        cDBAccess = gUserInfo.DBAccess
        ImportConfigDS = New DataSet
        Try
            ImportConfigDS.ReadXml(gUserInfo.AppPath & "\InputOldVer.xml")
            With chkListBox
                .DataSource = ImportConfigDS.Tables("ImportTableList")
                .DisplayMember = "TableName"
                .ValueMember = "TableAlias"
            End With
        Catch ex As Exception
            gUserInfo.AppInfo(Me, ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once for each checked item, in list order. Unrecognised labels are skipped. An
    ''' exception from either routine ends the loop, so later checked items are not imported.
    ''' </summary>
    Private Sub ImportData()
        Dim lvView As DataRowView
        Dim lvStr As String
        For Each lvView In chkListBox.CheckedItems
            ' Column index 2 is read by position rather than by the bound member names, so the
            ' column order in the XML decides what is compared here.
            lvStr = Trim(lvView.Row.ItemArray(2))
            If lvStr = "学籍信息" Then
                gUserInfo.AppInfo(Me, "提示：正在导入数据……", Nothing)
                InsertStudent()
            ElseIf lvStr = "成绩信息" Then
                InsertExamAcm()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Collects the delete, insert and lookup statements first, then hands the whole list to
    ''' TransactionProcess together.
    ''' </summary>
    Private Sub InsertStudent()
        Dim lvArray As ArrayList
        Dim lvSelectOldData As String
        Dim lvSelectCurData As String
        Dim lvSQL As String
        Dim lvpkID As String
        Dim lvProcessState As String
        Try
            lvArray = New ArrayList
            If chkDelete.Checked Then
                gUserInfo.AppInfo(Me, "提示：删除已存在数据……", Nothing)
                ' Only current rows whose stu_code appears in the file's Student or Flow table are
                ' removed.
                lvSQL = "DELETE FROM Student WHERE stu_code IN (SELECT stu_code FROM Student IN '" & Replace(txtPath.Text, "'", "''") & "') OR stu_code IN (SELECT stu_code FROM Flow IN '" & Replace(txtPath.Text, "'", "''") & "')"
                lvArray.Add(lvSQL)
            End If
            gUserInfo.AppInfo(Me, "提示：插入学生基本信息……", Nothing)
            ' The key is the unit code, then stu_code, then the last four characters of stu_code.
            ' For example, unit "U1" and code "1230045678" give "U112300456785678".
            lvpkID = "'" & gUserInfo.UnitCode & "'+stu_code+right(stu_code,4) AS pkID"
            ' reg_code is characters 2–4 of stu_code and sch_code is characters 2–6, so
            ' "1230045678" gives "230" and "23004". The unnamed trailing columns line up by
            ' position with the aliases in the Flow query.
            lvSelectOldData = "SELECT " & lvpkID & ",stu_code,stu_name,stu_sex,stu_nation,stu_entergrade,graduate,diploma,stu_state,'' AS flow_time, MID(stu_code,2,3) AS reg_code, MID(stu_code,2,5)  AS sch_code,'10000000000000000000','','' FROM Student IN '" & Replace(txtPath.Text, "'", "''") & "'"
            ' This query comes first in the UNION, so its aliases name the union's columns, and
            ' the outer SELECT relies on those names.
            lvSelectCurData = "SELECT " & lvpkID & ",stu_code,stu_name,stu_sex,stu_nation,stu_entergrade,'' AS Graduate_Tag,'' AS diploma,stu_state AS flow_type,flow_time, MID(stu_code,2,3) AS reg_code, MID(stu_code,2,5)  AS sch_code,'00000000000000000000' AS ProcessState,flow_remark AS Remark,flow_oldcode AS stu_oldcode FROM Flow IN '" & Replace(txtPath.Text, "'", "''") & "'"
            ' UNION drops only rows that match in every column. A student found in both tables
            ' with differing values produces two rows with the same pkID.
            lvSQL = "INSERT INTO Student(pkID,stu_code,stu_name,stu_sex,stu_nation,stu_entergrade,Graduate_Tag,diploma,flow_type,flow_time,reg_code,sch_code,ProcessState,Remark,stu_oldcode) " & _
                "SELECT pkID,stu_code,stu_name,stu_sex,stu_nation,stu_entergrade,Graduate_Tag,diploma,flow_type,flow_time,reg_code,sch_code,ProcessState,Remark,stu_oldcode FROM (" & _
                lvSelectCurData & " UNION " & lvSelectOldData & _
                ")"
            lvArray.Add(lvSQL)
            'convert table
            lvSQL = "UPDATE Student S,C_Nation C SET des_stu_nation=C.ms WHERE S.stu_nation=C.dm"
            lvArray.Add(lvSQL)
            lvSQL = "UPDATE Student S,C_Sex C SET des_stu_sex=C.ms WHERE S.stu_sex=C.dm"
            lvArray.Add(lvSQL)
            lvSQL = "UPDATE Student S,C_Region C SET des_reg_code=C.ms WHERE S.reg_code=C.dm"
            lvArray.Add(lvSQL)
            lvSQL = "UPDATE Student S,School C SET des_sch_code=C.sch_name WHERE S.sch_code=C.sch_code"
            lvArray.Add(lvSQL)
            lvSQL = "UPDATE Student S,C_Change C SET des_flow_type=C.ms WHERE S.flow_type=C.dm"
            lvArray.Add(lvSQL)
            lvSQL = "UPDATE Student S,C_Graduate_Tag C SET des_Graduate_Tag=C.ms WHERE S.Graduate_Tag=C.dm"
            lvArray.Add(lvSQL)
            ' The state string is built by InitProcessState and then passed through gCreateState.
            ' The WHERE clause below reads des_ columns, so it must run after the lookups above.
            lvProcessState = gUserInfo.InitProcessState("0"c)
            lvProcessState = gUserInfo.gCreateState(lvProcessState, "学生信息", "休学状态")
            lvSQL = "UPDATE Student SET ProcessState='" & lvProcessState & "' WHERE des_flow_type IN ('转出','流失','休学','免考') OR des_Graduate_Tag IN ('毕业','结业','合格','不合格')"
            lvArray.Add(lvSQL)
            cDBAccess.TransactionProcess(lvArray)
            gUserInfo.AppInfo(Me, "提示：导入学生基本信息成功", Nothing)
        Catch ex As Exception
            ' Rethrows with only the message text; btnSure_Click shows it to the user.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as InsertStudent, but here the Student-table query comes first in
    ''' the UNION. Both queries use the same column names.
    ''' </summary>
    Private Sub InsertExamAcm()
        Dim lvArray As ArrayList
        Dim lvSelectOldData As String
        Dim lvSelectCurData As String
        Dim lvSQL As String
        Dim lvpkID As String
        Dim lvProcessState As String
        Try
            lvArray = New ArrayList
            If chkDelete.Checked Then
                gUserInfo.AppInfo(Me, "提示：删除已存在数据……", Nothing)
                lvSQL = "DELETE FROM ExamAcm WHERE stu_code IN (SELECT stu_code FROM Student IN '" & Replace(txtPath.Text, "'", "''") & "') OR stu_code IN (SELECT stu_code FROM Flow IN '" & Replace(txtPath.Text, "'", "''") & "')"
                lvArray.Add(lvSQL)
            End If
            gUserInfo.AppInfo(Me, "提示：插入成绩信息……", Nothing)
            lvpkID = "'" & gUserInfo.UnitCode & "'+stu_code+right(stu_code,4) AS pkID"
            lvSelectOldData = "SELECT " & lvpkID & ",stu_code,stu_name,poli_score,poli_grade,chin_score,chin_grade,math_score,math_grade,phys_score,phys_grade,chem_score,chem_grade,eng_score,eng_grade,his_score,his_grade,geog_score,geog_grade,biol_score,biol_grade,it_score,it_grade,physexp_grade AS physexp,chemexp,biolexp,gym,worktec FROM Student IN '" & Replace(txtPath.Text, "'", "''") & "'"
            lvSelectCurData = "SELECT " & lvpkID & ",stu_code,stu_name,poli_score,poli_grade,chin_score,chin_grade,math_score,math_grade,phys_score,phys_grade,chem_score,chem_grade,eng_score,eng_grade,his_score,his_grade,geog_score,geog_grade,biol_score,biol_grade,it_score,it_grade,physexp_grade AS physexp,chemexp,biolexp,gym,worktec FROM Flow IN '" & Replace(txtPath.Text, "'", "''") & "'"
            lvSQL = "INSERT INTO ExamAcm(pkID,stu_code,stu_name,poli_score,poli_grade,chin_score,chin_grade,math_score,math_grade,phys_score,phys_grade,chem_score,chem_grade,eng_score,eng_grade,his_score,his_grade,geog_score,geog_grade,biol_score,biol_grade,it_score,it_grade,physexp,chemexp,biolexp,gym,worktec) " & _
                "SELECT pkID,stu_code,stu_name,poli_score,poli_grade,chin_score,chin_grade,math_score,math_grade,phys_score,phys_grade,chem_score,chem_grade,eng_score,eng_grade,his_score,his_grade,geog_score,geog_grade,biol_score,biol_grade,it_score,it_grade,physexp,chemexp,biolexp,gym,worktec FROM (" & _
                lvSelectOldData & " UNION " & lvSelectCurData & _
                ")"
            lvArray.Add(lvSQL)
            ' Gives each score row the pkID of the Student row with the same stu_code. Score rows
            ' with no match keep the key computed above.
            lvSQL = "UPDATE ExamAcm E,Student S SET E.pkID=S.pkID WHERE E.stu_code=S.stu_code"
            lvArray.Add(lvSQL)
            cDBAccess.TransactionProcess(lvArray)

            ' These run after the batch and outside it. The first gives a state only to students
            ' that have none.
            lvProcessState = gUserInfo.InitProcessState("0"c)
            lvProcessState = gUserInfo.gCreateState(lvProcessState, "学生信息", "休学状态")
            ' Uses a fresh InitProcessState value rather than lvProcessState, so blank states get
            ' the initial string and the next statement then overwrites matching students.
            lvSQL = "UPDATE Student SET ProcessState='" & gUserInfo.InitProcessState("0"c) & "' WHERE ProcessState IS NULL OR TRIM(ProcessState)=''"
            cDBAccess.ExeSQL(lvSQL)
            lvSQL = "UPDATE Student SET ProcessState='" & lvProcessState & "' WHERE des_flow_type IN ('转出','流失','休学','免考') OR des_Graduate_Tag IN ('毕业','结业','合格','不合格')"
            cDBAccess.ExeSQL(lvSQL)
            gUserInfo.AppInfo(Me, "提示：数据导入成功", Nothing)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region

    Private Sub frmInputOldVerData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DoFormLoad()
    End Sub

#Region "浏览"
    Private Sub butBrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrow.Click
        Try
            ' The path is read from FileName whatever ShowDialog returns.
            OpenFile.Filter = "Access 文件|*.mdb"
            OpenFile.ShowDialog()
            txtPath.Text = OpenFile.FileName
        Catch ex As Exception
            gUserInfo.AppInfo(Me, ex.Message, ex)
        End Try

    End Sub
#End Region

    Private Sub btnSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSure.Click
        Try
            ' A blank path and a missing file both fail here, before any SQL runs.
            If Trim(txtPath.Text) = "" Then
                Throw New Exception("请先选择需要导入的文件！")
            End If
            If Not File.Exists(txtPath.Text) Then
                Throw New Exception("未找到你指定的文件")
            End If
            ImportData()

            ' Reached only after ImportData succeeds. After a failure the button stays enabled, so
            ' the import can be run again.
            btnSure.Enabled = False
        Catch ex As Exception
            ' Every failure, including validation failures, gets the same note about encryption
            ' appended.
            MsgBox(ex.Message & vbCrLf & vbCrLf & " 或您要导入的数据库已被加密!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "失败!")
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Dispose follows Close so the form's resources are released even if it was shown
        ' non-modally.
        Close()
        Dispose()
    End Sub


End Class
