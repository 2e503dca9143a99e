Imports System.Windows.Forms

Module modPublic
    Public gUserInfo As PlugIn.UserBase.UserInfo
    Public cFunName As String

    Public Input_Stu_Code As String  '导入的学生学号
    Public Input_Stu_Name As String  '导入的学生名

    ''' <summary>
    ''' Maps a form's Name to a table name. For a Nothing form or an unlisted name no Case matches,
    ''' so the function returns Nothing.
    ''' </summary>
    Public Function returnTable(ByVal form As Form) As String
        Dim formName As String = Nothing
        If form IsNot Nothing Then formName = form.Name
        Select Case formName
            Case "frmStudentInfoQuery"
                returnTable = "student"
            Case "frmAchievementQuery"
                returnTable = "HisExamAcm"
            Case "frmMakeupInfoQuery"
                returnTable = "MakeupStu"
        End Select
        Return returnTable
    End Function
End Module
