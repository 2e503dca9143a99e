Imports System.Configuration
Imports C1.Win.C1FlexGrid
Imports TorriZa.BasicClass2.Common
Imports TorriZa.EduExamManage.InputOuputData
Imports TorriZa.PlugIn.UserBase

' Does the host's part: opens its database, builds the UserInfo from the settings and shows the plug-in
' form named on the command line with what the host hands that form:
'   frmInPutData <table> <function name>      frmInPutDataImp <table> <function name>
'   frmInputOldVerData                        frmInputScore
'   frmOutPutData <SELECT …> <function name> [table]   (table: the rows as a DataTable, else in a grid)
'   frmOutPutXML <SELECT …>
Module Program
    Sub Main(ByVal args As String())
        Dim settings = ConfigurationManager.AppSettings
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim user As New UserInfo With {
            .AppPath = Path.GetFullPath(Path.Combine(folder, settings("AppPath"))).TrimEnd(Path.DirectorySeparatorChar),
            .UnitCode = settings("UnitCode"),
            .UserCode = settings("UserCode"),
            .ExamID = settings("ExamID"),
            .ShowInput = CBool(settings("ShowInput")),
            .ShowExcel = CBool(settings("ShowExcel")),
            .IsMakeup = CBool(settings("IsMakeup"))}
        user.DBAccess = New DBAccess(Path.Combine(folder, settings("DatabaseFile")), Path.Combine(folder, "schema.sql"))
        user.ParentForm = CreateForm(user, args)
        Application.Run(user.ParentForm)
    End Sub

    Private Function CreateForm(ByVal user As UserInfo, ByVal args As String()) As Form
        Select Case args(0)
            Case "frmInPutData"
                Return New frmInPutData(user.DBAccess, args(1), user, args(2))
            Case "frmInPutDataImp"
                Return New frmInPutDataImp(user.DBAccess, args(1), user, args(2))
            Case "frmInputOldVerData"
                Return New frmInputOldVerData(user)
            Case "frmInputScore"
                Return New frmInputScore(user)
            Case "frmOutPutData"
                Dim table As DataTable = user.DBAccess.QueryData(args(1), "").Tables(0)
                If args.Length > 3 AndAlso args(3) = "table" Then Return New frmOutPutData(table, user, args(2))
                Return New frmOutPutData(Grid(table), user, args(2))
            Case "frmOutPutXML"
                Return New frmOutPutXML(Grid(user.DBAccess.QueryData(args(1), "").Tables(0)), user, "毕业信息")
        End Select
        Throw New ArgumentException("unknown form: " & args(0))
    End Function

    ' The rows in a grid, as the host's query screens hold them.
    Private Function Grid(ByVal table As DataTable) As C1FlexGrid
        Dim rows As New C1FlexGrid
        CommonFunction.FillGridData(rows, table, True, True)
        Return rows
    End Function
End Module
