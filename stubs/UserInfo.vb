' Stand-in for the host program's user context (TorriZa.PlugIn.UserBase.UserInfo): the settings the host
' hands a plug-in, its status-bar messages and its standard toolbar.
Imports DevComponents.DotNetBar

Namespace TorriZa.PlugIn.UserBase
    Public Class UserInfo
        Public ParentForm As Form
        Public DBAccess As TorriZa.BasicClass2.Common.DBAccess
        Public AppPath As String
        Public UnitCode As String
        Public UserCode As String
        Public ExamID As String
        Public ShowInput As Boolean
        Public ShowExcel As Boolean
        Public IsMakeup As Boolean
        Public IsCreatedExamStudentList As Boolean
        Public IsExamChecked As Boolean

        ' The flow-state flags the plug-in sets, by function and name: their position in the state.
        Private Shared ReadOnly StateFlags As New Dictionary(Of String, Integer) From {{"学生信息|休学状态", 0}}

        ' Shows the message in the form's status bar (its first panel) and writes it to the host's log.
        Public Sub AppInfo(ByVal form As Object, ByVal message As String, Optional ByVal ex As Exception = Nothing)
            Console.WriteLine(message & If(ex Is Nothing, "", " (" & ex.Message & ")"))
            Dim owner As Control = TryCast(form, Control)
            If owner Is Nothing Then Return
            For Each bar As StatusBar In owner.Controls.Find("stbInfo", True)
                If bar.Panels.Count > 0 Then bar.Panels(0).Text = message
            Next
        End Sub

        Public Function InitProcessState(ByVal state As Char) As String
            Return New String(state, 20)
        End Function

        Public Function gCreateState(ByVal state As String, ByVal funName As String, ByVal stateName As String) As String
            Dim chars() As Char = state.ToCharArray()
            chars(StateFlags(funName & "|" & stateName)) = "1"c
            Return New String(chars)
        End Function

        ' Builds the host's standard bar (打印, 导出, 关闭) on the form's e_Bar, and hands the same items to the
        ' form as its pPopupItem for the right-click menu.
        Public Sub gCreateBar(ByVal form As Object, ByVal barName As String, ByVal withSearch As Boolean)
            Dim manager As DotNetBarManager = form.e_Bar
            Dim popup As New ButtonItem(barName)
            Dim strip As New ToolStrip()
            For Each item As String() In {New String() {"btnitm_Print", "打印"}, New String() {"btnitm_OutPut", "导出"}, New String() {"btnitm_Close", "关闭"}}
                Dim button As New ButtonItem(item(0), item(1))
                popup.SubItems.Add(button)
                strip.Items.Add(item(1), Nothing, Sub() manager.RaiseItemClick(button))
            Next
            manager.TopDockSite.Controls.Add(strip)
            manager.TopDockSite.Height = strip.Height
            form.pPopupItem = popup
        End Sub
    End Class
End Namespace
