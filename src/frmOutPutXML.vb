' Exports the rows of a supplied grid as student records, one encrypted .ETOP file per school, and
' keeps the three dates used for the export in Config.xml. The constructor that takes a grid must
' be used, because it supplies OutGrid and gUserInfo, which Load and btnSure_Click depend on. On
' load, ReadConfig fills the three date pickers from the ExportInfo table. On export, the dates
' are saved, the grid is copied to a table, incomplete rows stop the run, and each school is
' written to XML, encrypted and the plain XML deleted.
Imports TorriZa.BasicClass2.Common.CommonFunction
Imports TorriZa.PlugIn

Public Class frmOutPutXML
    Inherits System.Windows.Forms.Form
    '--------------------------生成ETOP包-------------------
    Private OutTable As DataTable
    Private OutGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Dim cFunName As String
    Dim cIsDataBase As Boolean
    ''' <summary>
    ''' Set by ReadConfig and reused by WriteConfig, so WriteConfig must run after ReadConfig has
    ''' loaded the same file.
    ''' </summary>
    Dim aPath As String '配置文件XML文件所在的路径
    Dim aDataSet As New DataSet '配置文件的数据集
    Dim aDataTable As New DataTable '配置文件数据集的表
    Dim objAddEncrypt As AddEncrypt
    '设置密钥
    Public Const STR_KEY As String = "PASSWORD"

#Region "私有函数"
    Private Sub ReadConfig()
        Dim sAppFolder As String
        Try
            sAppFolder = System.Windows.Forms.Application.StartupPath
            ' UCase makes the match case-insensitive. For example, "D:\App\bin\Debug" gives i = 6,
            ' so the folder becomes "D:\App" and aPath becomes "D:\App\Config.xml". If "\BIN" is
            ' not found, i is -1 and the startup folder is used unchanged.
            Dim i As Int16 = UCase(sAppFolder).IndexOf("\BIN")
            If i > 0 Then
                sAppFolder = Microsoft.VisualBasic.Left(sAppFolder, i)
            End If
            aPath = sAppFolder & "\Config.xml"
            aDataSet.Clear()
            aDataSet.ReadXml(aPath)
            aDataTable = aDataSet.Tables("ExportInfo")
        Catch exp As Exception
            Throw New Exception("警告：读配置文件时发生错误！")
        End Try
    End Sub
    '写配置文件
    Private Sub WriteConfig()
        Try
            ' Assumes ExportInfo has at least one row with three columns. The pickers' display
            ' text is stored, not a fixed date format.
            aDataTable.Rows(0).Item(0) = dtpEntrance.Text
            aDataTable.Rows(0).Item(1) = dtpGraduate.Text
            aDataTable.Rows(0).Item(2) = dtpExtend.Text

            If System.IO.File.Exists(aPath) Then
                ' Resets the attributes to Normal so that WriteXml can overwrite a read-only file.
                System.IO.File.SetAttributes(aPath, IO.FileAttributes.Normal)
            End If
            aDataSet.WriteXml(aPath)
        Catch exp As Exception
            Throw New Exception("警告：写配置文件时发生错误！")
        End Try
    End Sub
#End Region
    Public Sub New()
        MyBase.New()
        '该调用是Windows窗体设计器所必需的。
        InitializeComponent()
        '在InitializeComponent()调用之后添加任何初始化

    End Sub
    Public Sub New(ByVal lvOutGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal lvUserInfo As UserBase.UserInfo, ByVal sFunName As String, Optional ByVal IsDataBase As Boolean = True)
        MyBase.New()
        '该调用是Windows窗体设计器所必需的。
        InitializeComponent()
        '在InitializeComponent()调用之后添加任何初始化
        Try
            '初始initialize 
            OutGrid = lvOutGrid
            If OutGrid Is Nothing Then Throw New Exception("系统在初始化时出现异常,请于管理员联系!!")
            gUserInfo = lvUserInfo
            cFunName = sFunName
            cIsDataBase = IsDataBase
        Catch ex As Exception
            gUserInfo.AppInfo(gUserInfo.ParentForm, ex.Message, ex)
        End Try
    End Sub

    Private Sub btnSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSure.Click
        Dim aSchoolDataSet As New DataSet, tmpTable As DataTable
        Dim OutXMLFileName, EncryptFileName As String
        Dim aColumn As DataColumn
        OutXMLFileName = Nothing
        objAddEncrypt = New AddEncrypt
        Try
            If txtPath.Text = "" Then
                gUserInfo.AppInfo(Me, "警告：请选择文件保存的路径！")
                Exit Sub
            End If

            gUserInfo.AppInfo(Me, "系统正在导出数据，请稍候……")
            Call ReadConfig()
            ' The dates are saved here, before validation, so they persist even when the export
            ' later stops on incomplete rows.
            Call WriteConfig()

            ' Rows are copied from OutGrid into a new table, and the three date columns added
            ' below are filled with the same values for every student.
            tmpTable = fgQueryToTable(gUserInfo.DBAccess, OutGrid, , , "序号")
            tmpTable.TableName = "学生信息"

            '添加3列字段
            aColumn = New DataColumn("入学日期", GetType(System.String))
            tmpTable.Columns.Add(aColumn)
            aColumn = New DataColumn("毕业日期", GetType(System.String))
            tmpTable.Columns.Add(aColumn)
            aColumn = New DataColumn("发证日期", GetType(System.String))
            tmpTable.Columns.Add(aColumn)

            Dim iloop As Integer = 0
            With tmpTable
                For iloop = 0 To .Rows.Count - 1
                    ' Uses the picker's Value with a fixed yyyy-MM-dd format, unlike the display
                    ' text stored in Config.xml.
                    .Rows(iloop).Item("入学日期") = Format(dtpEntrance.Value, "yyyy-MM-dd")
                    .Rows(iloop).Item("毕业日期") = Format(dtpGraduate.Value, "yyyy-MM-dd")
                    .Rows(iloop).Item("发证日期") = Format(dtpExtend.Value, "yyyy-MM-dd")
                Next
            End With

            '验证数据是否填写完成
            Dim strFilter As String = "姓名='' or 性别='' or 毕业证号='' or 学号=''  or 出生日期='' "
            strFilter &= "or 政治等级='' or 语文等级='' or 数学等级='' or 物理等级='' or 化学等级='' "
            strFilter &= "or 外语等级='' or 历史等级='' or 地理等级='' or 生物等级='' or 信息技术等级=''"
            strFilter &= " or 化学实验='' or 生物实验='' or 物理实验='' or 体育='' or 劳动技术=''"
            strFilter &= " or 出生日期 IS NULL or 姓名 IS NULL or 性别 IS NULL or 毕业证号 IS NULL or 学号 IS NULL  "
            strFilter &= "or 政治等级 IS NULL or 语文等级 IS NULL or 数学等级 IS NULL or 物理等级 IS NULL or 化学等级 IS NULL "
            strFilter &= "or 外语等级 IS NULL or 历史等级 IS NULL or 地理等级 IS NULL or 生物等级 IS NULL or 信息技术等级 IS NULL"
            strFilter &= " or 化学实验 IS NULL or 生物实验 IS NULL or 物理实验 IS NULL or 体育 IS NULL or 劳动技术 IS NULL"

            ' A row matches if any required field is either empty or NULL, so one blank grade is
            ' enough to stop the whole export.
            Dim newView As DataView = New DataView(tmpTable, strFilter, "", DataViewRowState.CurrentRows)
            ' Stops before any file is written and shows only the offending rows in a review
            ' dialog.
            If newView.Count > 0 Then
                Dim frmLookData As New frmShowInputData(gUserInfo, newView, "毕业打印项审核")
                frmLookData.ShowDialog()
                frmLookData.Dispose()
                gUserInfo.AppInfo(Me, "警告：" & "数据项不完整，请验证后再导出！")
                Exit Sub
            End If

            Dim SchoolNames As New ArrayList
            For iloop = 0 To tmpTable.Rows.Count - 1
                ' Builds the distinct list of schools in first-seen order. ArrayList.Contains
                ' compares values by Equals.
                If Not SchoolNames.Contains(tmpTable.Rows(iloop).Item("学校")) Then
                    SchoolNames.Add(tmpTable.Rows(iloop).Item("学校"))
                End If
            Next
            Dim jloop As Integer
            For jloop = 0 To SchoolNames.Count - 1
                ' Single quotes are doubled for the filter syntax; for example, O'Hara becomes
                ' 学校='O''Hara'. Rows are sorted by 学号.
                Dim aView As New DataView(tmpTable, "学校='" & SchoolNames.Item(jloop).ToString.Replace("'", "''") & "'", "学号", DataViewRowState.CurrentRows)
                ' The one dataset is reused for every school, so its previous table is removed
                ' first. ToTable gives a copy containing only the filtered rows.
                aSchoolDataSet.Tables.Clear()
                aSchoolDataSet.Tables.Add(aView.ToTable)
                ' The schema is embedded in the file, and the raw school name is used as the file
                ' name.
                aSchoolDataSet.WriteXml(txtPath.Text & "\" & SchoolNames.Item(jloop).ToString & ".XML", XmlWriteMode.WriteSchema)
                OutXMLFileName = txtPath.Text & "\" & SchoolNames.Item(jloop).ToString & ".XML"
                EncryptFileName = txtPath.Text & "\" & SchoolNames.Item(jloop).ToString & ".ETOP"
                Try
                    objAddEncrypt.EncryptFile(OutXMLFileName, EncryptFileName, STR_KEY)
                    ' The plain XML is deleted only after EncryptFile returns, leaving just the
                    ' .ETOP file for that school.
                    objAddEncrypt.DeleteFile(OutXMLFileName)
                Catch ex As Exception
                    Throw New Exception("读写配置文件时出错")
                End Try
            Next

            gUserInfo.AppInfo(Me, "ETOP文件导出成功！")

        Catch ex As Exception
            gUserInfo.AppInfo(Me, ex.Message)
        End Try

    End Sub

    Private Sub butBrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrow.Click

        FolderDialog.RootFolder = Environment.SpecialFolder.Desktop
        If FolderDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtPath.Text = FolderDialog.SelectedPath
            ' For a drive root, the trailing backslash is dropped; for example, "C:\" becomes
            ' "C:". The later concatenation then adds exactly one "\".
            If txtPath.Text.Length <= 3 Then
                Dim i As Int16 = txtPath.Text.IndexOf("\")
                If i > 0 Then
                    txtPath.Text = Microsoft.VisualBasic.Left(txtPath.Text, i)
                End If
            End If
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    Private Sub frmOutPutXML_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            gUserInfo.AppInfo(Me, "就绪！")
            ReadConfig()
            ' The pickers are overwritten only when all three stored values are non-empty. Any
            ' error here, such as a missing Config.xml, is swallowed, and the pickers keep their
            ' defaults.
            If Me.aDataTable.Rows(0).Item(0) <> "" And Me.aDataTable.Rows(0).Item(1) <> "" And Me.aDataTable.Rows(0).Item(2) <> "" Then
                dtpEntrance.Text = aDataTable.Rows(0).Item(0)
                dtpGraduate.Text = aDataTable.Rows(0).Item(1)
                dtpExtend.Text = aDataTable.Rows(0).Item(2)
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
