<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowInputData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tabShow As System.Windows.Forms.TabControl
    Friend WithEvents barLeftDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barRightDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barTopDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barBottomDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents Images As System.Windows.Forms.ImageList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents e_Bar As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents labCaption As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents fgReplace As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgInsert As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents stbInfo As System.Windows.Forms.StatusBar
    Friend WithEvents ErrInfo As System.Windows.Forms.StatusBarPanel
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents fgErr As C1.Win.C1FlexGrid.C1FlexGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShowInputData))
        Me.tabShow = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.fgReplace = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.fgInsert = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.fgErr = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.e_Bar = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.barBottomDockSite = New DevComponents.DotNetBar.DockSite
        Me.Images = New System.Windows.Forms.ImageList(Me.components)
        Me.barLeftDockSite = New DevComponents.DotNetBar.DockSite
        Me.barRightDockSite = New DevComponents.DotNetBar.DockSite
        Me.barTopDockSite = New DevComponents.DotNetBar.DockSite
        Me.labCaption = New System.Windows.Forms.Label
        Me.stbInfo = New System.Windows.Forms.StatusBar
        Me.ErrInfo = New System.Windows.Forms.StatusBarPanel
        Me.tabShow.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.fgReplace, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.fgInsert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.fgErr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabShow
        '
        Me.tabShow.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabShow.Controls.Add(Me.TabPage1)
        Me.tabShow.Controls.Add(Me.TabPage2)
        Me.tabShow.Controls.Add(Me.TabPage3)
        Me.tabShow.Location = New System.Drawing.Point(8, 64)
        Me.tabShow.Name = "tabShow"
        Me.tabShow.SelectedIndex = 0
        Me.tabShow.Size = New System.Drawing.Size(656, 344)
        Me.tabShow.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.fgReplace)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(648, 319)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "已存在数据"
        '
        'fgReplace
        '
        Me.fgReplace.AllowEditing = False
        Me.fgReplace.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgReplace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgReplace.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.fgReplace.ColumnInfo = "4,1,0,0,0,75,Columns:0{Width:48;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgReplace.Location = New System.Drawing.Point(8, 7)
        Me.fgReplace.Name = "fgReplace"
        Me.fgReplace.Rows.Count = 4
        Me.fgReplace.Rows.MinSize = 20
        Me.fgReplace.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgReplace.Size = New System.Drawing.Size(632, 305)
        Me.fgReplace.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("fgReplace.Styles"))
        Me.fgReplace.TabIndex = 73
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.fgInsert)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(648, 319)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "插入新数据"
        '
        'fgInsert
        '
        Me.fgInsert.AllowEditing = False
        Me.fgInsert.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgInsert.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgInsert.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.fgInsert.ColumnInfo = "4,1,0,0,0,75,Columns:0{Width:48;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgInsert.Location = New System.Drawing.Point(8, 7)
        Me.fgInsert.Name = "fgInsert"
        Me.fgInsert.Rows.Count = 4
        Me.fgInsert.Rows.MinSize = 20
        Me.fgInsert.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgInsert.Size = New System.Drawing.Size(632, 304)
        Me.fgInsert.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("fgInsert.Styles"))
        Me.fgInsert.TabIndex = 74
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.fgErr)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(648, 319)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "不合法数据"
        '
        'fgErr
        '
        Me.fgErr.AllowEditing = False
        Me.fgErr.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgErr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgErr.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.fgErr.ColumnInfo = "4,1,0,0,0,75,Columns:0{Width:48;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgErr.Cursor = System.Windows.Forms.Cursors.Default
        Me.fgErr.Location = New System.Drawing.Point(8, 7)
        Me.fgErr.Name = "fgErr"
        Me.fgErr.Rows.Count = 4
        Me.fgErr.Rows.MinSize = 20
        Me.fgErr.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgErr.Size = New System.Drawing.Size(632, 305)
        Me.fgErr.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("fgErr.Styles"))
        Me.fgErr.TabIndex = 74
        '
        'e_Bar
        '
        Me.e_Bar.AutoDispatchShortcuts.AddRange(New DevComponents.DotNetBar.eShortcut() {DevComponents.DotNetBar.eShortcut.F1, DevComponents.DotNetBar.eShortcut.CtrlC, DevComponents.DotNetBar.eShortcut.CtrlA, DevComponents.DotNetBar.eShortcut.CtrlV, DevComponents.DotNetBar.eShortcut.CtrlX, DevComponents.DotNetBar.eShortcut.CtrlZ, DevComponents.DotNetBar.eShortcut.Del, DevComponents.DotNetBar.eShortcut.Ins})
        Me.e_Bar.BottomDockSite = Me.barBottomDockSite
        Me.e_Bar.DefinitionName = "frmShowInputData.e_Bar.xml"
        Me.e_Bar.Images = Me.Images
        Me.e_Bar.LeftDockSite = Me.barLeftDockSite
        Me.e_Bar.ParentForm = Me
        Me.e_Bar.RightDockSite = Me.barRightDockSite
        Me.e_Bar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.e_Bar.TopDockSite = Me.barTopDockSite
        '
        'barBottomDockSite
        '
        Me.barBottomDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barBottomDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barBottomDockSite.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barBottomDockSite.Location = New System.Drawing.Point(0, 430)
        Me.barBottomDockSite.Name = "barBottomDockSite"
        Me.barBottomDockSite.Size = New System.Drawing.Size(672, 0)
        Me.barBottomDockSite.TabIndex = 4
        Me.barBottomDockSite.TabStop = False
        '
        'Images
        '
        Me.Images.ImageStream = CType(resources.GetObject("Images.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Images.TransparentColor = System.Drawing.Color.Transparent
        Me.Images.Images.SetKeyName(0, "")
        Me.Images.Images.SetKeyName(1, "")
        Me.Images.Images.SetKeyName(2, "")
        Me.Images.Images.SetKeyName(3, "")
        Me.Images.Images.SetKeyName(4, "")
        Me.Images.Images.SetKeyName(5, "")
        Me.Images.Images.SetKeyName(6, "")
        Me.Images.Images.SetKeyName(7, "")
        Me.Images.Images.SetKeyName(8, "")
        Me.Images.Images.SetKeyName(9, "")
        Me.Images.Images.SetKeyName(10, "")
        '
        'barLeftDockSite
        '
        Me.barLeftDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barLeftDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barLeftDockSite.Dock = System.Windows.Forms.DockStyle.Left
        Me.barLeftDockSite.Location = New System.Drawing.Point(0, 41)
        Me.barLeftDockSite.Name = "barLeftDockSite"
        Me.barLeftDockSite.Size = New System.Drawing.Size(0, 389)
        Me.barLeftDockSite.TabIndex = 1
        Me.barLeftDockSite.TabStop = False
        '
        'barRightDockSite
        '
        Me.barRightDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barRightDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barRightDockSite.Dock = System.Windows.Forms.DockStyle.Right
        Me.barRightDockSite.Location = New System.Drawing.Point(672, 41)
        Me.barRightDockSite.Name = "barRightDockSite"
        Me.barRightDockSite.Size = New System.Drawing.Size(0, 389)
        Me.barRightDockSite.TabIndex = 2
        Me.barRightDockSite.TabStop = False
        '
        'barTopDockSite
        '
        Me.barTopDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barTopDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barTopDockSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.barTopDockSite.Location = New System.Drawing.Point(0, 0)
        Me.barTopDockSite.Name = "barTopDockSite"
        Me.barTopDockSite.Size = New System.Drawing.Size(672, 41)
        Me.barTopDockSite.TabIndex = 3
        Me.barTopDockSite.TabStop = False
        '
        'labCaption
        '
        Me.labCaption.BackColor = System.Drawing.Color.FromArgb(CType(CType(105, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.labCaption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.labCaption.ForeColor = System.Drawing.Color.Yellow
        Me.labCaption.Location = New System.Drawing.Point(0, 41)
        Me.labCaption.Name = "labCaption"
        Me.labCaption.Size = New System.Drawing.Size(672, 18)
        Me.labCaption.TabIndex = 41
        Me.labCaption.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'stbInfo
        '
        Me.stbInfo.Location = New System.Drawing.Point(0, 408)
        Me.stbInfo.Name = "stbInfo"
        Me.stbInfo.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.ErrInfo})
        Me.stbInfo.ShowPanels = True
        Me.stbInfo.Size = New System.Drawing.Size(672, 22)
        Me.stbInfo.TabIndex = 92
        '
        'ErrInfo
        '
        Me.ErrInfo.Name = "ErrInfo"
        Me.ErrInfo.Width = 1024
        '
        'frmShowInputData
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(672, 430)
        Me.Controls.Add(Me.stbInfo)
        Me.Controls.Add(Me.labCaption)
        Me.Controls.Add(Me.tabShow)
        Me.Controls.Add(Me.barLeftDockSite)
        Me.Controls.Add(Me.barRightDockSite)
        Me.Controls.Add(Me.barTopDockSite)
        Me.Controls.Add(Me.barBottomDockSite)
        Me.Name = "frmShowInputData"
        Me.Text = "导入导出—导入数据显示"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tabShow.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.fgReplace, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.fgInsert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.fgErr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
