' Shows the result of a data import in tabbed C1FlexGrid grids and lets the user print or export
' the grid on the selected tab. One constructor takes separate tables of rows to replace, rows to
' insert and invalid rows. The other takes only a view of invalid rows and removes the first two
' tabs, so the form runs either with three grids or with the error grid alone. On load the form
' builds its toolbar and then calls LoadData, which picks the mode by whether cErrView is Nothing.
' Toolbar clicks and the grids' right-click menu both go through e_Bar, and messages are reported
' through the shared gUserInfo.
Imports TorriZa.PlugIn.UserBase
Imports TorriZa.EduExamManage.PrintManager
Public Class frmShowInputData
#Region "定义变量以及属性"
    Private cFunName As String
    ''' <summary>
    ''' Popup shown on a right click in any of the three grids; the mouse handler uses it directly,
    ''' so it has to be set before a right click.
    ''' </summary>
    Public pPopupItem As DevComponents.DotNetBar.ButtonItem
    Private cReplaceTable As DataTable
    Private cInsertTable As DataTable
    Private cErrTable As DataTable
    ''' <summary>
    ''' When this is set, LoadData takes the error-only path and never reads the three tables.
    ''' </summary>
    Private cErrView As DataView
#End Region

#Region "初始化"

    Public Sub New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Leaves cErrView as Nothing, so LoadData fills all three grids; each table must belong to a
    ''' DataSet, because its DataSetName is read for the grid tag.
    ''' </summary>
    Public Sub New(ByVal lvReplaceTable As DataTable, ByVal lvInsertTable As DataTable, ByVal lvErrTable As DataTable, ByVal lvFunName As String)

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        cReplaceTable = lvReplaceTable
        cInsertTable = lvInsertTable
        cErrTable = lvErrTable
        cFunName = lvFunName
    End Sub
    ''' <summary>
    ''' Only the error tab stays; the caller's UserInfo replaces the shared gUserInfo used for all
    ''' messages on this form.
    ''' </summary>
    Public Sub New(ByVal aUserInfo As TorriZa.PlugIn.UserBase.UserInfo, ByVal lvErrView As DataView, ByVal lvFunName As String)

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        gUserInfo = aUserInfo
        Me.tabShow.TabPages.Remove(Me.TabPage1)
        Me.tabShow.TabPages.Remove(Me.TabPage2)
        cErrView = lvErrView
        cFunName = lvFunName
    End Sub
#End Region

#Region "内部过程定义"

    ''' <summary>
    ''' Sends messages to the parent form held by gUserInfo instead of to this form.
    ''' </summary>
    Private Sub SendFace(ByVal strMessage As String, Optional ByVal innerException As Exception = Nothing)
        gUserInfo.AppInfo(gUserInfo.ParentForm, strMessage, innerException)
    End Sub
#End Region

#Region "重新加载表头信息以及数据"
    ''' <summary>
    ''' Fills the caption and the grids for the mode chosen by the constructor, then reports that
    ''' the display is ready.
    ''' </summary>
    Private Sub LoadData()
        Try
            If cErrView Is Nothing Then
                labCaption.Text = "本次导入需要替换数据存在[" & cReplaceTable.Rows.Count & "]条，"
                labCaption.Text &= "插入新数据[" & cInsertTable.Rows.Count & "]条，"
                labCaption.Text &= "不合法数据存在[" & cErrTable.Rows.Count & "]条"

                With Me.fgReplace
                    .DataSource = cReplaceTable
                    .Tag = cReplaceTable.DataSet.DataSetName
                    .SetData(0, 0, "序号")
                    ' Row 0 is the header. With no data rows, a blank row is added; otherwise
                    ' column 0 gets running numbers. For example, three data rows give Rows.Count
                    ' 4 and the numbers 1, 2 and 3.
                    If .Rows.Count = 1 Then
                        .AddItem("")
                    Else
                        For lvI As Integer = 1 To .Rows.Count - 1
                            .SetData(lvI, 0, lvI)
                        Next
                    End If
                End With
                With Me.fgInsert
                    .DataSource = cInsertTable
                    .Tag = cInsertTable.DataSet.DataSetName
                    .SetData(0, 0, "序号")
                    If .Rows.Count = 1 Then
                        .AddItem("")
                    Else
                        For lvI As Integer = 1 To .Rows.Count - 1
                            .SetData(lvI, 0, lvI)
                        Next
                    End If
                End With
                With Me.fgErr
                    .DataSource = cErrTable
                    .Tag = cErrTable.DataSet.DataSetName
                    .SetData(0, 0, "序号")
                    If .Rows.Count = 1 Then
                        .AddItem("")
                    Else
                        For lvI As Integer = 1 To .Rows.Count - 1
                            .SetData(lvI, 0, lvI)
                        Next
                    End If
                End With
            Else
                ' The count is appended to the label's current text. The grid tag is cFunName
                ' instead of a DataSet name.
                labCaption.Text &= "不合法数据存在[" & cErrView.Count & "]条"
                With Me.fgErr
                    .DataSource = cErrView
                    .Tag = cFunName
                    .SetData(0, 0, "序号")
                    If .Rows.Count = 1 Then
                        .AddItem("")
                    Else
                        For lvI As Integer = 1 To .Rows.Count - 1
                            .SetData(lvI, 0, lvI)
                        Next
                    End If
                End With
            End If
            gUserInfo.AppInfo(Me, "数据显示就绪", Nothing)
        Catch ex As Exception
            ' Any failure, such as a table without a DataSet, is shown as a message and does not
            ' stop the form from opening.
            gUserInfo.AppInfo(Me, ex.Message, Nothing)
        End Try
    End Sub
#End Region

#Region "工具条加载"
    Private Sub e_Bar_ItemClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles e_Bar.ItemClick
        Dim item As DevComponents.DotNetBar.BaseItem = CType(sender, DevComponents.DotNetBar.BaseItem)
        ' Unnamed items and system items are ignored.
        If item Is Nothing Or item.Name = "" Or item.SystemItem Then
            Exit Sub
        End If
        Try
            Select Case item.Name
                Case "btnitm_Print"
                    Dim lvfg As C1.Win.C1FlexGrid.C1FlexGrid
                    ' The print target is chosen by the tab's caption text, while export below
                    ' chooses by the tab's Name.
                    If tabShow.SelectedTab.Text = "已存在数据" Then
                        lvfg = Me.fgReplace
                    ElseIf tabShow.SelectedTab.Text = "插入新数据" Then
                        lvfg = Me.fgInsert
                    Else
                        lvfg = Me.fgErr
                    End If
                    ' Column 2 of the current row must hold a value; otherwise the thrown warning
                    ' is shown through the catch block at the end of this handler.
                    If lvfg.GetData(lvfg.Row, 2) = "" Then
                        Throw New Exception("警告：请先查找到数据再做相应的操作")
                    End If
                    Dim frm As New frmPreview(gUserInfo)
                    With frm
                        .pReportCaption = cFunName & "导入-" & Me.tabShow.SelectedTab.Text
                        .Print(lvfg)
                        .ShowDialog(Me)
                        .c1ppv.Document = Nothing
                        .Dispose()
                    End With
                Case "btnitm_Close"
                    Me.Close()
                    Me.Dispose()
                Case "btnitm_OutPut"
                    Dim lvFrm As frmOutPutData
                    ' Each export dialog is modal and is disposed once it closes.
                    Select Case Me.tabShow.SelectedTab.Name
                        Case "TabPage1"
                            lvFrm = New frmOutPutData(Me.fgReplace, gUserInfo, "覆盖数据", False)
                            lvFrm.ShowDialog()
                        Case "TabPage2"
                            lvFrm = New frmOutPutData(Me.fgInsert, gUserInfo, "插入数据", False)
                            lvFrm.ShowDialog()
                        Case "TabPage3"
                            lvFrm = New frmOutPutData(Me.fgErr, gUserInfo, "错误数据", False)
                            lvFrm.ShowDialog()
                    End Select
                    If Not lvFrm Is Nothing Then lvFrm.Dispose()
            End Select
        Catch ex As Exception
            gUserInfo.AppInfo(Me, ex.Message, Nothing)
        End Try
    End Sub
#End Region

#Region "窗体初始化事件"
    ''' <summary>
    ''' Builds the standard toolbar and then fills the grids; an error from either step is shown as
    ''' a message and is not thrown.
    ''' </summary>
    Private Sub frmShowInputData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            gUserInfo.gCreateBar(Me, "标准", False)
            LoadData()
        Catch ex As Exception
            gUserInfo.AppInfo(Me, ex.Message, Nothing)
        End Try
    End Sub
#End Region

#Region "右健菜单弹出"
    ''' <summary>
    ''' One handler serves all three grids. A right click registers pPopupItem with e_Bar and opens
    ''' it at the cursor's screen position.
    ''' </summary>
    Private Sub fgErr_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fgErr.MouseDown, fgInsert.MouseDown, fgReplace.MouseDown
        If e.Button = MouseButtons.Right Then
            e_Bar.RegisterPopup(pPopupItem)
            pPopupItem.PopupMenu(MousePosition)
        End If
    End Sub
#End Region
End Class
