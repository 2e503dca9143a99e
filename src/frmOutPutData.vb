' Exports data to a DBF or Excel file through an OutPutExcel helper. The data comes either from a
' DataTable, which the form loads into its own grid fgQuery, or from a C1FlexGrid supplied by the
' caller; the constructor used decides which. The user picks a path with the browse button, whose
' suggested name depends on the DBF/Excel radio choice, then confirms. The helper is created only
' in Load, so an export needs Load to have run first. OutputSure splits the path into directory
' and base name, then chooses a helper call.
Imports TorriZa.BasicClass2.Common
Imports C1.Win.C1FlexGrid
'窗体功能描述     ：数据输出功能
Public Class frmOutPutData

    ''' <summary>
    ''' Set only by the DataTable constructor. OutputSure uses it only to choose its first branch;
    ''' that branch still exports OutGrid, which then holds fgQuery.
    ''' </summary>
    Private OutTable As DataTable       '用于导出的数据表
    Private OutGrid As C1FlexGrid       '用于导出的表格
    Private cFunName As String          '窗体所完成的功能名头
    Private cOutputExcel As OutPutExcel '用于导出Excel的类
    ''' <summary>
    ''' Set only by the grid constructor and defaults to True there. When False, the grid goes to
    ''' TxtToExcel whatever the radio choice. The table constructor leaves it False, but the table
    ''' branch is checked first, so it is not read.
    ''' </summary>
    Private cIsDataBase As Boolean      '导出数据是否数据库表

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    ''' <summary>
    ''' gUserInfo is assigned only after the Nothing check, so a Nothing table is reported through
    ''' whatever gUserInfo already holds.
    ''' </summary>
    Public Sub New(ByVal OutputTable As DataTable, ByVal lvUserInfo As PlugIn.UserBase.UserInfo, ByVal sFunName As String)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化。
        Try
            If OutputTable Is Nothing Then
                Throw New Exception("系统在初始化时出现异常,请于管理员联系!!")
            Else
                gUserInfo = lvUserInfo
                Me.cFunName = sFunName
                OutTable = OutputTable
                CommonFunction.FillGridData(fgQuery, OutputTable, True, True)
                OutGrid = fgQuery
            End If
        Catch ex As Exception
            gUserInfo.AppInfo(gUserInfo.ParentForm, ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the table constructor, this one does not copy the grid into fgQuery; it exports the
    ''' caller's grid directly.
    ''' </summary>
    Public Sub New(ByVal lvOutGrid As C1FlexGrid, ByVal lvUserInfo As PlugIn.UserBase.UserInfo, ByVal sFunName As String, Optional ByVal IsDataBase As Boolean = True)
        MyBase.New()
        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        Try
            OutGrid = lvOutGrid
            If OutGrid Is Nothing Then
                Throw New Exception("系统在初始化时出现异常,请于管理员联系!!")
            Else
                gUserInfo = lvUserInfo
                Me.cFunName = sFunName
                Me.cIsDataBase = IsDataBase
            End If
        Catch ex As Exception
            gUserInfo.AppInfo(gUserInfo.ParentForm, ex.Message, ex)
        End Try
    End Sub

    Private Sub OutputSure()
        Dim irow As Integer             '导出记录数
        Dim sOutputDir As String        '目录名称
        Dim sOutputName As String       '文件名称
        Dim sOutputPath As String       '路径名称
        Dim isubString As Integer

        ' This is read before the Try, and it feeds both the DBF name split and the full Excel
        ' path.
        sOutputPath = Trim(txtPath.Text)
        Try
            gUserInfo.AppInfo(Me, "正在导出数据到Excel……")

            isubString = sOutputPath.LastIndexOf(IO.Path.DirectorySeparatorChar)
            ' Mid is 1-based, so the name starts just after the last separator and drops a
            ' four-character extension. For "C:\out\abc.dbf", isubString is 6, giving Mid(path, 8,
            ' 14 - 6 - 5) = "abc".
            sOutputName = Mid(sOutputPath, isubString + 2, Len(sOutputPath) - isubString - 5)
            ' The directory keeps its trailing separator, e.g. "C:\out\"; with no separator,
            ' isubString is -1 and it is empty.
            sOutputDir = Microsoft.VisualBasic.Left(sOutputPath, isubString + 1)
            ' This fails if Load has not created cOutputExcel yet.
            cOutputExcel.blShowExcel = gUserInfo.ShowExcel
            If Not OutTable Is Nothing Then
                If Me.radDBF.Checked Then
                    cOutputExcel.OutputDbf(Me.OutGrid, sOutputDir, sOutputName, gUserInfo)
                Else
                    cOutputExcel.DbfToExcel(OutGrid, sOutputPath, gUserInfo)
                End If
            ElseIf Not OutGrid Is Nothing Then
                If Not cIsDataBase Then
                    cOutputExcel.TxtToExcel(OutGrid, sOutputPath, sOutputDir)
                Else
                    If Me.radDBF.Checked Then   'dbf文件
                        cOutputExcel.OutputDbf(OutGrid, sOutputDir, sOutputName, gUserInfo)
                    Else
                        cOutputExcel.DbfToExcel(OutGrid, sOutputPath, gUserInfo)
                    End If
                End If
            Else
                Throw New CommonException.UserException("请输入正确的导出数据源！")
            End If
            ' The count is the grid row count minus one, so one row is taken as the header.
            irow = OutGrid.Rows.Count - 1
            gUserInfo.AppInfo(Me, "数据导出成功! 共计操作数据 [" & irow & "] 条")
        Catch ex As Exception
            ' Every failure becomes a UserException, so btnSure_Click shows it through AppInfo
            ' rather than a message box.
            Throw New CommonException.UserException(ex.Message)
        End Try
    End Sub

    Private Sub butBrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrow.Click
        Dim sDbfName As String
        Try
            If Me.radDBF.Checked Then
                SaveFile.Title = "请选择需要导出的 DBF 文件："
                SaveFile.CreatePrompt = False
                SaveFile.Filter = "DBF 文件|*.dbf"
                ' The suggested DBF name is cut to eight characters, e.g. a function name of 12
                ' characters keeps its first 8.
                If Len(Me.cFunName) <= 8 Then
                    sDbfName = Me.cFunName
                Else
                    sDbfName = Microsoft.VisualBasic.Left(Me.cFunName, 8)
                End If
                SaveFile.FileName = sDbfName
                ' The dialog result is ignored. On cancel, FileName keeps the suggested name and
                ' that name goes into txtPath.
                SaveFile.ShowDialog()
                Me.txtPath.Text = SaveFile.FileName
            Else
                SaveFile.Title = "请选择需要导出的 Excel 文件："
                SaveFile.CreatePrompt = False
                SaveFile.Filter = "Excel 文件|*.xls"
                ' A timestamp is appended so that repeated Excel exports suggest distinct names.
                SaveFile.FileName = Me.cFunName & Format(Now, "yyyy年MM月dd日HH时mm分ss秒")
                SaveFile.ShowDialog()
                Me.txtPath.Text = SaveFile.FileName
            End If
        Catch ex As Exception
            gUserInfo.AppInfo(Me, ex.Message)
        End Try
    End Sub

    Private Sub btnSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSure.Click
        Try
            OutputSure()
            gUserInfo.AppInfo(Me, "已成功导出到:[" & Me.txtPath.Text & "]")
            ' Disabling the button after success stops the same export from being written twice
            ' from this form.
            btnSure.Enabled = False
        Catch ex As CommonException.UserException
            gUserInfo.AppInfo(Me, ex.Message)
        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + vbCrLf + "可能的错误原因有：Excel程序正在运行！", MsgBoxStyle.Exclamation, "提示")
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    Private Sub frmOutPutData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This is the only place the helper is created, so the form needs no source-specific setup
        ' for it.
        cOutputExcel = New OutPutExcel
    End Sub

End Class
