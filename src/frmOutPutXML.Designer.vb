Partial Class frmOutPutXML
#Region " Windows Form Designer generated code "

    'Form 重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    'Windows 窗体设计器需要下列过程
    '可以使用 Windows 窗体设计器修改。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOutPutXML))
        Me.stbInfo = New System.Windows.Forms.StatusBar
        Me.ErrInfo = New System.Windows.Forms.StatusBarPanel
        Me.btnSure = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SaveFile = New System.Windows.Forms.SaveFileDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.labPath = New System.Windows.Forms.Label
        Me.butBrow = New System.Windows.Forms.Button
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog
        Me.LabInfo = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.dtpExtend = New System.Windows.Forms.DateTimePicker
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.dtpGraduate = New System.Windows.Forms.DateTimePicker
        Me.dtpEntrance = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'stbInfo
        '
        Me.stbInfo.Location = New System.Drawing.Point(0, 342)
        Me.stbInfo.Name = "stbInfo"
        Me.stbInfo.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.ErrInfo})
        Me.stbInfo.ShowPanels = True
        Me.stbInfo.Size = New System.Drawing.Size(534, 22)
        Me.stbInfo.TabIndex = 122
        '
        'ErrInfo
        '
        Me.ErrInfo.Name = "ErrInfo"
        Me.ErrInfo.Width = 1024
        '
        'btnSure
        '
        Me.btnSure.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSure.Location = New System.Drawing.Point(345, 316)
        Me.btnSure.Name = "btnSure"
        Me.btnSure.Size = New System.Drawing.Size(84, 22)
        Me.btnSure.TabIndex = 120
        Me.btnSure.Text = "确定（&Y）"
        Me.btnSure.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(433, 316)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 22)
        Me.btnCancel.TabIndex = 121
        Me.btnCancel.Text = "关闭（&N）"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-5, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(160, 309)
        Me.PictureBox1.TabIndex = 117
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.txtPath)
        Me.GroupBox1.Controls.Add(Me.labPath)
        Me.GroupBox1.Controls.Add(Me.butBrow)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(168, 167)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 104)
        Me.GroupBox1.TabIndex = 118
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = ""
        Me.GroupBox1.Text = "基本配置"
        '
        'txtPath
        '
        Me.txtPath.BackColor = System.Drawing.Color.White
        Me.txtPath.ForeColor = System.Drawing.Color.Black
        Me.txtPath.Location = New System.Drawing.Point(16, 44)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(328, 21)
        Me.txtPath.TabIndex = 21
        '
        'labPath
        '
        Me.labPath.AutoSize = True
        Me.labPath.BackColor = System.Drawing.Color.White
        Me.labPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.labPath.Location = New System.Drawing.Point(6, 19)
        Me.labPath.Name = "labPath"
        Me.labPath.Size = New System.Drawing.Size(65, 12)
        Me.labPath.TabIndex = 19
        Me.labPath.Text = "文件路径："
        Me.labPath.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'butBrow
        '
        Me.butBrow.BackColor = System.Drawing.Color.White
        Me.butBrow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butBrow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.butBrow.Location = New System.Drawing.Point(280, 73)
        Me.butBrow.Name = "butBrow"
        Me.butBrow.Size = New System.Drawing.Size(64, 22)
        Me.butBrow.TabIndex = 22
        Me.butBrow.Text = "浏览..."
        Me.butBrow.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.butBrow.UseVisualStyleBackColor = False
        '
        'LabInfo
        '
        Me.LabInfo.BackColor = System.Drawing.Color.White
        Me.LabInfo.Font = New System.Drawing.Font("楷体_GB2312", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabInfo.Location = New System.Drawing.Point(171, 16)
        Me.LabInfo.Name = "LabInfo"
        Me.LabInfo.Size = New System.Drawing.Size(344, 32)
        Me.LabInfo.TabIndex = 119
        Me.LabInfo.Text = "导出数据"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(-5, -3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(544, 313)
        Me.Label1.TabIndex = 116
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.dtpExtend)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.dtpGraduate)
        Me.GroupBox2.Controls.Add(Me.dtpEntrance)
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(168, 48)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(352, 112)
        Me.GroupBox2.TabIndex = 123
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = ""
        Me.GroupBox2.Text = "基本数据"
        '
        'dtpExtend
        '
        Me.dtpExtend.Location = New System.Drawing.Point(80, 76)
        Me.dtpExtend.Name = "dtpExtend"
        Me.dtpExtend.Size = New System.Drawing.Size(264, 21)
        Me.dtpExtend.TabIndex = 127
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(7, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 125
        Me.Label4.Text = "入学年月："
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(8, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 125
        Me.Label3.Text = "毕业年月："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label5.Location = New System.Drawing.Point(8, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 125
        Me.Label5.Text = "发证日期："
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'dtpGraduate
        '
        Me.dtpGraduate.Location = New System.Drawing.Point(80, 47)
        Me.dtpGraduate.Name = "dtpGraduate"
        Me.dtpGraduate.Size = New System.Drawing.Size(264, 21)
        Me.dtpGraduate.TabIndex = 127
        '
        'dtpEntrance
        '
        Me.dtpEntrance.Location = New System.Drawing.Point(80, 18)
        Me.dtpEntrance.Name = "dtpEntrance"
        Me.dtpEntrance.Size = New System.Drawing.Size(264, 21)
        Me.dtpEntrance.TabIndex = 127
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(166, 280)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(320, 16)
        Me.Label2.TabIndex = 124
        Me.Label2.Text = "提示：请您在导出数据之前先填写基本数据项中的内容。"
        '
        'frmOutPutXML
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(534, 364)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LabInfo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.stbInfo)
        Me.Controls.Add(Me.btnSure)
        Me.Name = "frmOutPutXML"
        Me.Text = "导出毕业证打印信息"
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents stbInfo As System.Windows.Forms.StatusBar
    Friend WithEvents ErrInfo As System.Windows.Forms.StatusBarPanel
    Friend WithEvents btnSure As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents labPath As System.Windows.Forms.Label
    Friend WithEvents butBrow As System.Windows.Forms.Button
    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents LabInfo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtpExtend As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpGraduate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEntrance As System.Windows.Forms.DateTimePicker
#End Region

End Class
