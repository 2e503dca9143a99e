Imports TorriZa.EduExamManage.InputOuputData
Imports TorriZa.PlugIn.UserBase

' frmInputScore as the host opens it: the .DBF score files of the score-entry program in a folder, shown (显示),
' ticked and imported (确定) into the matching SupExamAcm rows.
Public Class ScoreImportTests
    Private ReadOnly User As UserInfo = NewUser()
    Private ReadOnly Folder As String = NewFolder()

    Public Sub New()
        For Each row As Object() In {New Object() {"a", "12", "05", "语文"}, New Object() {"b", "012", "05", "语文"},
                                     New Object() {"c", "013", "06", "数学"}, New Object() {"d", "012", "07", "数学"}}
            User.DBAccess.ExeSQLWithParameters("INSERT INTO SupExamAcm(pkID, s_exam_room, sit_num, des_subject) VALUES (@p0, @p1, @p2, @p3)", row)
        Next
    End Sub

    ' A score file with one row; the form lists "*.DBF", which Mono matches by case, so the name is upper case.
    Private Sub ScoreFile(ByVal name As String, ByVal subject As String, ByVal room As String, ByVal seat As String, ByVal score As String)
        File.Move(WriteDbf(Folder, name, {"KEMU", "KAOCHANG", "ZUOWEI", "FENSHU"}, {subject, room, seat, score}), Path.Combine(Folder, name & ".DBF"))
    End Sub

    ' Shows the folder, ticks these files and presses 确定.
    Private Function Import(ByVal checkRoom As Boolean, ByVal ParamArray ticked As String()) As frmInputScore
        Dim form As New frmInputScore(User)
        form.Show()
        form.chkCheck.Checked = checkRoom
        form.txtPath.Text = Folder
        form.butShow.PerformClick()
        For r As Integer = 1 To form.fgQuery.Rows.Count - 1
            If ticked.Contains(CStr(form.fgQuery.GetData(r, 2))) Then form.fgQuery.SetData(r, 1, True)
        Next
        form.butSure.PerformClick()
        Return form
    End Function

    Private Function Scores() As String
        Return String.Join("|", Query(User, "SELECT score FROM SupExamAcm ORDER BY pkID").Rows.Cast(Of DataRow).Select(Function(r) Convert.ToString(r(0))))
    End Function

    ' Without 按地区或县区编排的考场 the room gets a leading 0 unless it has one; the unticked file stays out.
    <Theory>
    <InlineData(True, "88||92|")>
    <InlineData(False, "|88|92|")>
    Public Sub TickedFilesScoresLandInTheMatchingRows(ByVal checkRoom As Boolean, ByVal expected As String)
        ScoreFile("SCORE1", "语文", "12", " 5", "88")
        ScoreFile("SCORE2", "数学", "013", "6", "92")
        ScoreFile("SCORE3", "数学", "12", "07", "70")
        Dim form As frmInputScore = Import(checkRoom, "SCORE1.DBF", "SCORE2.DBF")
        Assert.Equal("导入成功！", Status(form))
        Assert.Equal(expected, Scores())
    End Sub

    <Fact>
    Public Sub FileMatchingNothingIsListedAsNotImported()
        ScoreFile("SCORE1", "语文", "12", "5", "88")
        ScoreFile("OTHER", "物理", "12", "5", "60")
        Dim form As frmInputScore = Import(True, "SCORE1.DBF", "OTHER.DBF")
        Assert.Equal("以下是没有被成功导入的文件，请检查！", Status(form))
        Assert.Equal({"没有导入的文件", "OTHER.DBF"}, {0, 1}.Select(Function(r) CStr(form.fgQuery.GetData(r, 2))))
        Assert.Equal(2, form.fgQuery.Rows.Count)
        Assert.False(form.butSure.Enabled)
        Assert.Equal("88|||", Scores())
    End Sub

    <Fact>
    Public Sub MissingFolderIsReported()
        Dim form As New frmInputScore(User)
        form.Show()
        form.txtPath.Text = Path.Combine(Folder, "none")
        form.butShow.PerformClick()
        Assert.Equal("系统找不到你指定的文件夹！", Status(form))
    End Sub
End Class
