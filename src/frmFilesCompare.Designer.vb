Partial Class frmFilesCompare
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents fgDB As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents butDel As System.Windows.Forms.Button
    Friend WithEvents butReturn As System.Windows.Forms.Button
    Public WithEvents stbInfo As System.Windows.Forms.StatusBar
    Friend WithEvents ErrInfo As System.Windows.Forms.StatusBarPanel
    Friend WithEvents e_Bar As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents barLeftDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barRightDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barTopDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barBottomDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents butQuit As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.stbInfo = New System.Windows.Forms.StatusBar
        Me.ErrInfo = New System.Windows.Forms.StatusBarPanel
        Me.butDel = New System.Windows.Forms.Button
        Me.butReturn = New System.Windows.Forms.Button
        Me.butOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.fgDB = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.e_Bar = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.barBottomDockSite = New DevComponents.DotNetBar.DockSite
        Me.barLeftDockSite = New DevComponents.DotNetBar.DockSite
        Me.barRightDockSite = New DevComponents.DotNetBar.DockSite
        Me.barTopDockSite = New DevComponents.DotNetBar.DockSite
        Me.butQuit = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.fgDB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.stbInfo)
        Me.Panel1.Controls.Add(Me.butDel)
        Me.Panel1.Controls.Add(Me.butReturn)
        Me.Panel1.Controls.Add(Me.butOK)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.butQuit)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(472, 478)
        Me.Panel1.TabIndex = 0
        '
        'stbInfo
        '
        Me.stbInfo.Location = New System.Drawing.Point(0, 456)
        Me.stbInfo.Name = "stbInfo"
        Me.stbInfo.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.ErrInfo})
        Me.stbInfo.ShowPanels = True
        Me.stbInfo.Size = New System.Drawing.Size(472, 22)
        Me.stbInfo.TabIndex = 98
        '
        'ErrInfo
        '
        Me.ErrInfo.Width = 1024
        '
        'butDel
        '
        Me.butDel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butDel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.butDel.Location = New System.Drawing.Point(24, 8)
        Me.butDel.Name = "butDel"
        Me.butDel.Size = New System.Drawing.Size(80, 24)
        Me.butDel.TabIndex = 97
        Me.butDel.Text = "删除行"
        '
        'butReturn
        '
        Me.butReturn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butReturn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.butReturn.Location = New System.Drawing.Point(112, 8)
        Me.butReturn.Name = "butReturn"
        Me.butReturn.Size = New System.Drawing.Size(80, 24)
        Me.butReturn.TabIndex = 96
        Me.butReturn.Text = "还原"
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butOK.Location = New System.Drawing.Point(296, 428)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(80, 23)
        Me.butOK.TabIndex = 14
        Me.butOK.Text = "确定(&O)"
        Me.butOK.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.fgDB)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 384)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "配置字段对照"
        '
        'fgDB
        '
        Me.fgDB.AllowEditing = False
        Me.fgDB.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.fgDB.BackColor = System.Drawing.SystemColors.Window
        Me.fgDB.ColumnInfo = "4,1,0,0,0,75,Columns:0{Width:48;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgDB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgDB.ExtendLastCol = True
        Me.fgDB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fgDB.Location = New System.Drawing.Point(3, 17)
        Me.fgDB.Name = "fgDB"
        Me.fgDB.Rows.Count = 4
        Me.fgDB.Rows.MinSize = 20
        Me.fgDB.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgDB.Size = New System.Drawing.Size(450, 364)
        Me.fgDB.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Alternate{BackColor:246, 241, 241;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:White;ForeColor:C" & _
                "ontrolText;Border:Raised,1,Black,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Teal;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Focu" & _
                "s{BackColor:Teal;ForeColor:PeachPuff;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Crimson;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{B" & _
                "ackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Grand" & _
                "Total{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subt" & _
                "otal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Su" & _
                "btotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "S" & _
                "ubtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.fgDB.TabIndex = 72
        '
        'e_Bar
        '
        Me.e_Bar.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.e_Bar.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        Me.e_Bar.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        Me.e_Bar.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        Me.e_Bar.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        Me.e_Bar.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlZ)
        Me.e_Bar.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.e_Bar.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.e_Bar.BottomDockSite = Me.barBottomDockSite
        Me.e_Bar.DefinitionName = ""
        Me.e_Bar.LeftDockSite = Me.barLeftDockSite
        Me.e_Bar.ParentForm = Me
        Me.e_Bar.RightDockSite = Me.barRightDockSite
        Me.e_Bar.TopDockSite = Me.barTopDockSite
        '
        'barBottomDockSite
        '
        Me.barBottomDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barBottomDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barBottomDockSite.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barBottomDockSite.Location = New System.Drawing.Point(0, 478)
        Me.barBottomDockSite.Name = "barBottomDockSite"
        Me.barBottomDockSite.Size = New System.Drawing.Size(472, 0)
        Me.barBottomDockSite.TabIndex = 4
        Me.barBottomDockSite.TabStop = False
        '
        'barLeftDockSite
        '
        Me.barLeftDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barLeftDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barLeftDockSite.Dock = System.Windows.Forms.DockStyle.Left
        Me.barLeftDockSite.Location = New System.Drawing.Point(0, 0)
        Me.barLeftDockSite.Name = "barLeftDockSite"
        Me.barLeftDockSite.Size = New System.Drawing.Size(0, 478)
        Me.barLeftDockSite.TabIndex = 1
        Me.barLeftDockSite.TabStop = False
        '
        'barRightDockSite
        '
        Me.barRightDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barRightDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barRightDockSite.Dock = System.Windows.Forms.DockStyle.Right
        Me.barRightDockSite.Location = New System.Drawing.Point(472, 0)
        Me.barRightDockSite.Name = "barRightDockSite"
        Me.barRightDockSite.Size = New System.Drawing.Size(0, 478)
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
        Me.barTopDockSite.Size = New System.Drawing.Size(472, 0)
        Me.barTopDockSite.TabIndex = 3
        Me.barTopDockSite.TabStop = False
        '
        'butQuit
        '
        Me.butQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butQuit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butQuit.Location = New System.Drawing.Point(384, 428)
        Me.butQuit.Name = "butQuit"
        Me.butQuit.Size = New System.Drawing.Size(80, 23)
        Me.butQuit.TabIndex = 14
        Me.butQuit.Text = "取消(&C)"
        Me.butQuit.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmFilesCompare
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(472, 478)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.barLeftDockSite)
        Me.Controls.Add(Me.barRightDockSite)
        Me.Controls.Add(Me.barTopDockSite)
        Me.Controls.Add(Me.barBottomDockSite)
        Me.Name = "frmFilesCompare"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "字段对照表-编辑"
        Me.Panel1.ResumeLayout(False)
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.fgDB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
