' Stand-in for DevComponents' DotNetBar: a bar manager whose ItemClick reports the clicked item, button items
' whose sub-items pop up as a context menu, and dock sites as docked panels.
Imports System.ComponentModel

Namespace DevComponents.DotNetBar
    Public Enum eButtonStyle
        ImageAndText
    End Enum

    Public Enum eShortcut
        F1
        CtrlC
        CtrlA
        CtrlV
        CtrlX
        CtrlZ
        Del
        Ins
    End Enum

    Public Enum eDotNetBarStyle
        Office2003
    End Enum

    Public Class DotNetBarManager
        Inherits Component

        Public Event ItemClick(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property AutoDispatchShortcuts As New List(Of eShortcut)
        Public Property BottomDockSite As DockSite
        Public Property LeftDockSite As DockSite
        Public Property RightDockSite As DockSite
        Public Property TopDockSite As DockSite
        Public Property DefinitionName As String
        Public Property Images As ImageList
        Public Property ParentForm As Form
        Public Property Style As eDotNetBarStyle

        ' A later click on one of the popup's sub-items raises this manager's ItemClick.
        Public Sub RegisterPopup(ByVal item As ButtonItem)
            For Each subItem As ButtonItem In item.SubItems
                subItem.Manager = Me
            Next
        End Sub

        Friend Sub RaiseItemClick(ByVal item As BaseItem)
            RaiseEvent ItemClick(item, EventArgs.Empty)
        End Sub
    End Class

    Public Class BaseItem
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property SystemItem As Boolean
    End Class

    Public Class ButtonItem
        Inherits BaseItem

        Friend Manager As DotNetBarManager
        Public ReadOnly Property SubItems As New List(Of ButtonItem)
        Public Property ButtonStyle As eButtonStyle
        Public Property ImageIndex As Integer = -1
        Public Property Category As String
        Public Property BeginGroup As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Sub New(ByVal name As String, ByVal text As String)
            Me.Name = name
            Me.Text = text
        End Sub

        ' Shows the sub-items as a context menu at a screen point.
        Public Sub PopupMenu(ByVal p As Point)
            Dim menu As New ContextMenuStrip
            For Each subItem As ButtonItem In SubItems
                If subItem.BeginGroup AndAlso menu.Items.Count > 0 Then menu.Items.Add(New ToolStripSeparator)
                menu.Items.Add(subItem.Text, Nothing, AddressOf subItem.PerformClick)
            Next
            menu.Show(p)
        End Sub

        ' A click on this item: raises ItemClick of the manager that registered its popup.
        Public Sub PerformClick()
            If Manager IsNot Nothing Then Manager.RaiseItemClick(Me)
        End Sub
    End Class

    Public Class DockSite
        Inherits Panel

        Public Property BackgroundImageAlpha As Byte
    End Class
End Namespace
