' Lets the user map each column of a files table to a column of a source table, using an editable
' grid whose last column offers the source column names as a dropdown. Loading the form builds
' ResultTable from the files table's columns, guesses each mapping from the first row's
' description or the column name, and fills the grid from it. OK checks the grid, writes a one-row
' mapping table to the parent form's FilesTable and records the columns chosen for stu_Code and
' stu_Name. Restore rebuilds everything from the original tables, and closing shows the parent
' form again.
Imports TorriZa.BasicClass2
Imports TorriZa.BasicClass2.Common
Imports TorriZa.BasicClass2.Common.CommonControl
Imports TorriZa.BasicClass2.Common.CommonException
Public Class frmFilesCompare
    ''' <summary>
    ''' Popup menu with the delete and restore entries, shown when the grid is right-clicked.
    ''' </summary>
    Public pPopupItem As DevComponents.DotNetBar.ButtonItem

    ''' <summary>
    ''' Declared as Object, so FilesTable, New_Code and Show on the parent are resolved late-bound
    ''' at run time.
    ''' </summary>
    Private cParentFrm As Object
    Private Files_Table As DataTable '    文件表结构
    Private Source_Table As DataTable '    文件表结构
    ''' <summary>
    ''' Source column names gathered by CreateEditTable and used by DoFormLoad to build the dropdown
    ''' list.
    ''' </summary>
    Private ArrColName As New ArrayList '    数组，存放字段名称
    ''' <summary>
    ''' Replaced on every CreateEditTable call; Save reads the mapping from its rows.
    ''' </summary>
    Private ResultTable As New DataTable '创建一个空表
    ''' <summary>
    ''' Becomes True only after Save succeeds in the OK handler.
    ''' </summary>
    Public blSure As Boolean = False
    ''' <summary>
    ''' Creates a fresh pPopupItem on each call, and DoFormLoad calls it, so every restore replaces
    ''' the menu object.
    ''' </summary>
    Private Sub CreateMenu()
        With e_Bar
            Me.pPopupItem = New DevComponents.DotNetBar.ButtonItem

            'menu_del
            Dim m_menu As New DevComponents.DotNetBar.ButtonItem("menu_Del")
            m_menu.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            m_menu.ImageIndex = 6
            m_menu.Text = "删除行"
            m_menu.Category = "Standard"
            pPopupItem.SubItems.Add(m_menu)

            '还原
            m_menu = New DevComponents.DotNetBar.ButtonItem("menu_Return")
            m_menu.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            m_menu.ImageIndex = 6
            m_menu.Text = "还原"
            m_menu.Category = "Standard"
            m_menu.BeginGroup = True
            pPopupItem.SubItems.Add(m_menu)
        End With
    End Sub

    ''' <summary>
    ''' Only the table references are kept. FilesTable must have at least one row, because
    ''' CreateEditTable reads its first row as descriptions.
    ''' </summary>
    Public Sub New(ByVal ParentFrm As Form, ByVal SourceTable As DataTable, ByRef FilesTable As DataTable)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        cParentFrm = ParentFrm
        Files_Table = FilesTable
        Source_Table = SourceTable
    End Sub

    ''' <summary>
    ''' Builds one row per Files_Table column. For example, column stu_Code with first-row value 学号
    ''' maps to source column 学号 if it exists, else to stu_Code if that exists, else to an empty
    ''' string.
    ''' </summary>
    Private Function CreateEditTable() As DataTable
        Try
            '                '创建一个空表
            ResultTable = New DataTable

            ResultTable.Columns.Add("数据库字段", Type.GetType("System.String"))
            ResultTable.Columns.Add("数据库字段描述", Type.GetType("System.String"))
            ResultTable.Columns.Add("导入Excel的列名", Type.GetType("System.String"))

            '将源表中所有的字段添加到数组ArrColName中
            Dim objColumn As DataColumn
            ' Cleared first so that a restore does not add the names twice to the dropdown.
            ArrColName.Clear()
            For Each objColumn In Source_Table.Columns
                ArrColName.Add(objColumn.ColumnName)
            Next

            For Each objColumn In Files_Table.Columns
                Dim newrow As DataRow = ResultTable.NewRow
                newrow("数据库字段") = objColumn.ColumnName
                ' The first row of Files_Table holds each field's description, not data.
                newrow("数据库字段描述") = CommonFunction.CheckNull(Files_Table.Rows(0)(objColumn), "字符")
                newrow("导入Excel的列名") = GetSourceColName(CheckNull(Files_Table.Rows(0)(objColumn), "字符"), objColumn.ColumnName)
                ResultTable.Rows.Add(newrow)
            Next

            gUserInfo.AppInfo(Me, "请配置字段对照表", Nothing)
            Return ResultTable
        Catch ex As System.Exception
            ' DoFormLoad catches this and shows the message.
            Throw New System.Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' A description match wins over a name match. No match, or any exception, gives an empty
    ''' string, which Save later rejects.
    ''' </summary>
    Private Function GetSourceColName(ByVal FieldDescription As String, ByVal FieldName As String) As String
        Try
            If Source_Table.Columns.Contains(FieldDescription) = True Then
                Return FieldDescription
            End If

            If Source_Table.Columns.Contains(FieldName) = True Then
                Return FieldName
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub Save()
        '新建一个表，将对应关系存入该表中然后再存入parent中的表单个变量中

        Try

            Dim tmpTable As New DataTable
            Dim newTempRow As DataRow

            ' Starts at 1 to skip the grid's header row; column 3 is the Excel column name, and
            ' any empty one stops the save.
            For r As Integer = 1 To Me.fgDB.Rows.Count - 1
                If CheckNull(Me.fgDB.GetData(r, 3), True, True) = "" Then
                    Throw New UserException("警告：请配置完全的字段对照或删除[导入Excel的列名]为空的行")
                End If
            Next
            ' Creates one column per database field, named after that field.
            For Each row As DataRow In ResultTable.Rows
                tmpTable.Columns.Add(CheckNull(row(0), "字符"))
            Next

            ' A single row carries the whole mapping: under each field's column sits the Excel
            ' column name chosen for it.
            newTempRow = tmpTable.NewRow


            '为该行赋值
            For Each row As DataRow In ResultTable.Rows
                newTempRow.Item(CheckNull(row(0), "字符")) = CheckNull(row(2), "字符")
            Next

            '最后将该行加入到新表中
            tmpTable.Rows.Add(newTempRow)

            '将对应关系的表存入类的变量中，供导入使用
            cParentFrm.FilesTable = tmpTable.Copy

            ' Matches the stu_Code and stu_Name rows case-insensitively. An empty mapping for
            ' either one throws, but by then the parent's FilesTable has already been replaced.
            For Each row As C1.Win.C1FlexGrid.Row In fgDB.Rows

                If UCase(CheckNull(row.Item("数据库字段"), True, True)) = UCase("stu_Code") Then
                    Input_Stu_Code = CheckNull(row.Item("导入Excel的列名"), True, True)
                    If Input_Stu_Code = "" Then
                        Throw New Exception("错误：系统出现异常错误，请与系统管理员联系")
                    End If
                End If

                If UCase(CheckNull(row.Item("数据库字段"), True, True)) = UCase("stu_Name") Then
                    Input_Stu_Name = CheckNull(row.Item("导入Excel的列名"), True, True)
                    If Input_Stu_Name = "" Then
                        Throw New Exception("错误：系统出现异常错误，请与系统管理员联系")
                    End If
                End If
            Next

        Catch ex As UserException
            Throw New UserException(ex.Message)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub
    Private Sub DoFormLoad()
        Dim colname As String
        ' Each name is added with a leading separator, so names A and B give "||A|B".
        Dim consList As String = "|"
        Try
            '填充表格，从Parent窗体中获取
            CommonFunction.FillGridData(Me.fgDB, CreateEditTable(), True, True)

            ' Widens the two description columns, then lets the mapping column take the rest of
            ' the grid width minus 5.
            Me.fgDB.Cols(1).Width = Me.fgDB.Cols(1).Width + 30
            Me.fgDB.Cols(2).Width = Me.fgDB.Cols(2).Width + 30
            Me.fgDB.Cols(3).Width = Me.fgDB.Width - Me.fgDB.Cols(0).Width - Me.fgDB.Cols(1).Width - Me.fgDB.Cols(2).Width - 5

            Me.fgDB.AllowEditing = True

            '                '建立下拉列表，如果已经有默认值提示，则在此基础上添加“取消；”选项
            For Each colname In ArrColName
                consList = consList & "|" & colname
            Next

            Me.fgDB.Cols(3).ComboList = consList

            '                '第二列不能编辑
            Me.fgDB.Cols(1).AllowEditing = False
            Me.fgDB.Cols(2).AllowEditing = False

            CreateMenu()

        Catch ex As Exception
            gUserInfo.AppInfo(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The row count includes the header, so at least one data row always stays. The protected rows
    ''' depend on cFunName. The check reads the description in column 2, trimmed in the first branch
    ''' and untrimmed in the second.
    ''' </summary>
    Private Sub DeleteRow()
        Dim strName As String
        Dim tmp As String
        Try
            strName = CheckNull(Me.fgDB.GetData(Me.fgDB.Row, 2), True, True)
            If Me.fgDB.Rows.Count <= 2 Then
                '如果只剩下一行，则不允许删除
                Exit Sub
            End If
            If cFunName = "主观成绩信息" Then
                tmp = strName.Trim
                If tmp = "科目" OrElse tmp = "分数" OrElse tmp = "学号" OrElse tmp = "入学年份" Then
                    Throw New UserException("警告：不能删除[" & strName & "]所在的行")
                Else
                    Me.fgDB.Rows.Remove(Me.fgDB.Row)
                End If
            Else
                If strName <> "学号" And strName <> "科目" And _
                    strName <> "考生类型" And strName <> "入学年份" Then
                    Me.fgDB.Rows.Remove(Me.fgDB.Row)
                Else
                    Throw New UserException("警告：不能删除[" & strName & "]所在的行")
                End If
            End If
        Catch ex As UserException
            gUserInfo.AppInfo(Me, ex.Message, Nothing)
        Catch ex As Exception
            gUserInfo.AppInfo(Me, ex.Message, Nothing)
        End Try


    End Sub
#Region "窗体事件函数"


    'Form
    Private Sub frmFilesCompare_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DoFormLoad()
    End Sub
    ''' <summary>
    ''' While the parent's New_Code is False, the user must confirm, and answering No cancels the
    ''' close. Otherwise, or after Yes, the parent is shown again. Any exception is ignored.
    ''' </summary>
    Private Sub frmFilesCompare_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If cParentFrm.New_Code = False Then
                If MsgBox("您真的要放弃本次编辑吗 ？", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "注意") = MsgBoxResult.No Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            cParentFrm.Show()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' New_Code is set before Close, so the Closing handler skips the confirmation.
    ''' </summary>
    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Try
            Save()
            blSure = True
            cParentFrm.New_Code = True
            Me.Close()
        Catch ex As UserException
            gUserInfo.AppInfo(Me, ex.Message, Nothing)
        Catch ex As Exception
            gUserInfo.AppInfo(Me, ex.Message, Nothing)
        End Try
    End Sub

    'Form
    Private Sub frmFilesCompare_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            '                '选择列的宽度应该始终占整个剩余宽度
            Me.fgDB.Cols(3).Width = Me.fgDB.Width - Me.fgDB.Cols(0).Width - Me.fgDB.Cols(1).Width - Me.fgDB.Cols(2).Width - 25
        Catch ex As Exception
        End Try
    End Sub

    Private Sub butDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDel.Click
        DeleteRow()
    End Sub

    ''' <summary>
    ''' Discards all edits and deleted rows by rebuilding the grid from the original tables.
    ''' </summary>
    Private Sub butReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butReturn.Click
        DoFormLoad()
    End Sub

    Private Sub e_Bar_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles e_Bar.ItemClick
        Dim objButton As DevComponents.DotNetBar.BaseItem = sender
        ' Ignores unnamed items and system items.
        If (objButton Is Nothing) Or (objButton.Name = "") Or (objButton.SystemItem = True) Then Exit Sub
        Try
            Select Case objButton.Name
                Case "menu_Del"   '删除行
                    DeleteRow()
                Case "menu_Return"    '还原
                    DoFormLoad()
                Case Else
                    '其他按钮应该返回到主窗体中进行处理
                    Exit Sub
            End Select
        Catch ex As Exception
            gUserInfo.AppInfo(gUserInfo.ParentForm, ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Registers the popup with the bar before showing it at the cursor.
    ''' </summary>
    Private Sub fgDB_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles fgDB.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.e_Bar.RegisterPopup(Me.pPopupItem)
            Me.pPopupItem.PopupMenu(Control.MousePosition)
        End If
    End Sub

    ''' <summary>
    ''' Goes through the Closing handler, so the confirmation prompt still applies.
    ''' </summary>
    Private Sub butQuit_Click(sender As System.Object, e As System.EventArgs) Handles butQuit.Click
        Me.Close()
    End Sub
#End Region

End Class
