<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputOldVerData
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents labPath As System.Windows.Forms.Label
    Friend WithEvents butBrow As System.Windows.Forms.Button
    Friend WithEvents labTableName As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabInfo As System.Windows.Forms.Label
    Public WithEvents stbInfo As System.Windows.Forms.StatusBar
    Friend WithEvents ErrInfo As System.Windows.Forms.StatusBarPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSure As System.Windows.Forms.Button
    Friend WithEvents chkListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents chkDelete As System.Windows.Forms.CheckBox

    '注意: 以下过程是 Windows 窗体设计器所必需的
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmInputOldVerData))
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkDelete = New System.Windows.Forms.CheckBox
        Me.chkListBox = New System.Windows.Forms.CheckedListBox
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.labPath = New System.Windows.Forms.Label
        Me.butBrow = New System.Windows.Forms.Button
        Me.labTableName = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.LabInfo = New System.Windows.Forms.Label
        Me.stbInfo = New System.Windows.Forms.StatusBar
        Me.ErrInfo = New System.Windows.Forms.StatusBarPanel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSure = New System.Windows.Forms.Button
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog
        Me.SaveFile = New System.Windows.Forms.SaveFileDialog
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(0, -6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(544, 312)
        Me.Label1.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.chkDelete)
        Me.GroupBox1.Controls.Add(Me.chkListBox)
        Me.GroupBox1.Controls.Add(Me.txtPath)
        Me.GroupBox1.Controls.Add(Me.labPath)
        Me.GroupBox1.Controls.Add(Me.butBrow)
        Me.GroupBox1.Controls.Add(Me.labTableName)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(0, 70, 200)
        Me.GroupBox1.Location = New System.Drawing.Point(176, 61)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 235)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = ""
        Me.GroupBox1.Text = "基本配置"
        '
        'chkDelete
        '
        Me.chkDelete.Checked = True
        Me.chkDelete.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDelete.ForeColor = System.Drawing.Color.Black
        Me.chkDelete.Location = New System.Drawing.Point(19, 206)
        Me.chkDelete.Name = "chkDelete"
        Me.chkDelete.Size = New System.Drawing.Size(168, 24)
        Me.chkDelete.TabIndex = 76
        Me.chkDelete.Text = "覆盖已存在数据"
        '
        'chkListBox
        '
        Me.chkListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkListBox.ColumnWidth = 200
        Me.chkListBox.Location = New System.Drawing.Point(16, 104)
        Me.chkListBox.MultiColumn = True
        Me.chkListBox.Name = "chkListBox"
        Me.chkListBox.Size = New System.Drawing.Size(320, 100)
        Me.chkListBox.TabIndex = 75
        '
        'txtPath
        '
        Me.txtPath.BackColor = System.Drawing.Color.White
        Me.txtPath.ForeColor = System.Drawing.Color.FromArgb(0, 70, 200)
        Me.txtPath.Location = New System.Drawing.Point(16, 37)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(320, 21)
        Me.txtPath.TabIndex = 21
        Me.txtPath.Text = ""
        '
        'labPath
        '
        Me.labPath.AutoSize = True
        Me.labPath.BackColor = System.Drawing.Color.White
        Me.labPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.labPath.Location = New System.Drawing.Point(12, 19)
        Me.labPath.Name = "labPath"
        Me.labPath.Size = New System.Drawing.Size(66, 17)
        Me.labPath.TabIndex = 19
        Me.labPath.Text = "文件路径："
        Me.labPath.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'butBrow
        '
        Me.butBrow.BackColor = System.Drawing.Color.White
        Me.butBrow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butBrow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.butBrow.Location = New System.Drawing.Point(272, 59)
        Me.butBrow.Name = "butBrow"
        Me.butBrow.Size = New System.Drawing.Size(64, 22)
        Me.butBrow.TabIndex = 22
        Me.butBrow.Text = "浏览..."
        Me.butBrow.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labTableName
        '
        Me.labTableName.AutoSize = True
        Me.labTableName.BackColor = System.Drawing.Color.White
        Me.labTableName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.labTableName.Location = New System.Drawing.Point(12, 83)
        Me.labTableName.Name = "labTableName"
        Me.labTableName.Size = New System.Drawing.Size(54, 17)
        Me.labTableName.TabIndex = 19
        Me.labTableName.Text = "表名称："
        Me.labTableName.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, -7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(160, 312)
        Me.PictureBox1.TabIndex = 20
        Me.PictureBox1.TabStop = False
        '
        'LabInfo
        '
        Me.LabInfo.BackColor = System.Drawing.Color.White
        Me.LabInfo.Font = New System.Drawing.Font("楷体_GB2312", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabInfo.Location = New System.Drawing.Point(176, 26)
        Me.LabInfo.Name = "LabInfo"
        Me.LabInfo.Size = New System.Drawing.Size(344, 32)
        Me.LabInfo.TabIndex = 22
        Me.LabInfo.Text = "导入旧版本数据"
        '
        'stbInfo
        '
        Me.stbInfo.Location = New System.Drawing.Point(0, 344)
        Me.stbInfo.Name = "stbInfo"
        Me.stbInfo.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.ErrInfo})
        Me.stbInfo.ShowPanels = True
        Me.stbInfo.Size = New System.Drawing.Size(536, 22)
        Me.stbInfo.TabIndex = 101
        '
        'ErrInfo
        '
        Me.ErrInfo.Width = 1024
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(440, 316)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 22)
        Me.btnCancel.TabIndex = 100
        Me.btnCancel.Text = "关闭（&N）"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnSure
        '
        Me.btnSure.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSure.Location = New System.Drawing.Point(352, 316)
        Me.btnSure.Name = "btnSure"
        Me.btnSure.Size = New System.Drawing.Size(84, 22)
        Me.btnSure.TabIndex = 99
        Me.btnSure.Text = "确定（&Y）"
        Me.btnSure.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmInputOldVerData
        '
        Me.AcceptButton = Me.btnSure
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(536, 366)
        Me.ControlBox = False
        Me.Controls.Add(Me.stbInfo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSure)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LabInfo)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmInputOldVerData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数据导入导出—导入旧版本数据"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
