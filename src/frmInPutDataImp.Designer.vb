Partial Class frmInPutDataImp
    Inherits System.Windows.Forms.Form
#Region "==="
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ErrInfo As System.Windows.Forms.StatusBarPanel
    Friend WithEvents LabInfo As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnSure As System.Windows.Forms.Button
    Public WithEvents stbInfo As System.Windows.Forms.StatusBar
    Friend WithEvents SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radExcel As System.Windows.Forms.RadioButton
    Friend WithEvents radDBF As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents chkReplace As System.Windows.Forms.CheckBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents labPath As System.Windows.Forms.Label
    Friend WithEvents butBrow As System.Windows.Forms.Button
    Friend WithEvents labTableName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmInPutDataImp))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.ErrInfo = New System.Windows.Forms.StatusBarPanel
        Me.LabInfo = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.btnSure = New System.Windows.Forms.Button
        Me.stbInfo = New System.Windows.Forms.StatusBar
        Me.SaveFile = New System.Windows.Forms.SaveFileDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cboSubject = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.radExcel = New System.Windows.Forms.RadioButton
        Me.radDBF = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboSheetName = New System.Windows.Forms.ComboBox
        Me.chkReplace = New System.Windows.Forms.CheckBox
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.labPath = New System.Windows.Forms.Label
        Me.butBrow = New System.Windows.Forms.Button
        Me.labTableName = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(435, 319)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 22)
        Me.btnCancel.TabIndex = 121
        Me.btnCancel.Text = "关闭（&N）"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ErrInfo
        '
        Me.ErrInfo.Width = 1024
        '
        'LabInfo
        '
        Me.LabInfo.BackColor = System.Drawing.Color.White
        Me.LabInfo.Font = New System.Drawing.Font("楷体_GB2312", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabInfo.Location = New System.Drawing.Point(171, 23)
        Me.LabInfo.Name = "LabInfo"
        Me.LabInfo.Size = New System.Drawing.Size(344, 40)
        Me.LabInfo.TabIndex = 119
        Me.LabInfo.Text = "导入数据"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-5, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(160, 313)
        Me.PictureBox1.TabIndex = 117
        Me.PictureBox1.TabStop = False
        '
        'btnSure
        '
        Me.btnSure.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSure.Location = New System.Drawing.Point(347, 319)
        Me.btnSure.Name = "btnSure"
        Me.btnSure.Size = New System.Drawing.Size(84, 22)
        Me.btnSure.TabIndex = 120
        Me.btnSure.Text = "确定（&Y）"
        Me.btnSure.TextAlign = System.Drawing.ContentAlignment.TopCenter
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
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.cboSubject)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.radExcel)
        Me.GroupBox1.Controls.Add(Me.radDBF)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cboSheetName)
        Me.GroupBox1.Controls.Add(Me.chkReplace)
        Me.GroupBox1.Controls.Add(Me.txtPath)
        Me.GroupBox1.Controls.Add(Me.labPath)
        Me.GroupBox1.Controls.Add(Me.butBrow)
        Me.GroupBox1.Controls.Add(Me.labTableName)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(167, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 296)
        Me.GroupBox1.TabIndex = 118
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = ""
        Me.GroupBox1.Text = "基本配置"
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Location = New System.Drawing.Point(16, 135)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(320, 20)
        Me.cboSubject.TabIndex = 83
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(16, 121)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 17)
        Me.Label3.TabIndex = 82
        Me.Label3.Text = "科目∶"
        '
        'radExcel
        '
        Me.radExcel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radExcel.ForeColor = System.Drawing.Color.Black
        Me.radExcel.Location = New System.Drawing.Point(192, 32)
        Me.radExcel.Name = "radExcel"
        Me.radExcel.TabIndex = 81
        Me.radExcel.Text = "Excel文件"
        '
        'radDBF
        '
        Me.radDBF.Checked = True
        Me.radDBF.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radDBF.ForeColor = System.Drawing.Color.Black
        Me.radDBF.Location = New System.Drawing.Point(72, 32)
        Me.radDBF.Name = "radDBF"
        Me.radDBF.TabIndex = 80
        Me.radDBF.TabStop = True
        Me.radDBF.Text = "DBF文件"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(16, 227)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(320, 40)
        Me.Label2.TabIndex = 78
        Me.Label2.Text = "    如果选定[覆盖已存在记录]选项，系统将首先覆盖原有系统中存在的记录，然后添加新记录。否则系统将只会添加原有系统中不存在的记录。"
        '
        'cboSheetName
        '
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.Enabled = False
        Me.cboSheetName.Location = New System.Drawing.Point(16, 176)
        Me.cboSheetName.Name = "cboSheetName"
        Me.cboSheetName.Size = New System.Drawing.Size(320, 20)
        Me.cboSheetName.TabIndex = 77
        '
        'chkReplace
        '
        Me.chkReplace.Checked = True
        Me.chkReplace.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkReplace.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkReplace.ForeColor = System.Drawing.Color.Black
        Me.chkReplace.Location = New System.Drawing.Point(16, 197)
        Me.chkReplace.Name = "chkReplace"
        Me.chkReplace.Size = New System.Drawing.Size(168, 24)
        Me.chkReplace.TabIndex = 76
        Me.chkReplace.Text = "覆盖已存在记录"
        '
        'txtPath
        '
        Me.txtPath.BackColor = System.Drawing.Color.White
        Me.txtPath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.txtPath.Location = New System.Drawing.Point(16, 76)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.ReadOnly = True
        Me.txtPath.Size = New System.Drawing.Size(320, 21)
        Me.txtPath.TabIndex = 21
        Me.txtPath.Text = ""
        '
        'labPath
        '
        Me.labPath.AutoSize = True
        Me.labPath.BackColor = System.Drawing.Color.White
        Me.labPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.labPath.Location = New System.Drawing.Point(16, 56)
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
        Me.butBrow.Location = New System.Drawing.Point(272, 100)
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
        Me.labTableName.Location = New System.Drawing.Point(16, 156)
        Me.labTableName.Name = "labTableName"
        Me.labTableName.Size = New System.Drawing.Size(110, 17)
        Me.labTableName.TabIndex = 19
        Me.labTableName.Text = "Excel工作区名称："
        Me.labTableName.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(-5, -7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(544, 320)
        Me.Label1.TabIndex = 116
        '
        'frmInPutDataImp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(534, 364)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnSure)
        Me.Controls.Add(Me.stbInfo)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.LabInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmInPutDataImp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导入数据"
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
