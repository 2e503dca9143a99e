<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmOutPutData
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents LabInfo As System.Windows.Forms.Label
    Friend WithEvents btnSure As System.Windows.Forms.Button
    Friend WithEvents ErrInfo As System.Windows.Forms.StatusBarPanel
    Public WithEvents stbInfo As System.Windows.Forms.StatusBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents labPath As System.Windows.Forms.Label
    Friend WithEvents butBrow As System.Windows.Forms.Button
    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents fgQuery As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents radExcel As System.Windows.Forms.RadioButton
    Friend WithEvents radDBF As System.Windows.Forms.RadioButton
    'Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改此过程。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmOutPutData))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SaveFile = New System.Windows.Forms.SaveFileDialog
        Me.LabInfo = New System.Windows.Forms.Label
        Me.btnSure = New System.Windows.Forms.Button
        Me.ErrInfo = New System.Windows.Forms.StatusBarPanel
        Me.stbInfo = New System.Windows.Forms.StatusBar
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.fgQuery = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.labPath = New System.Windows.Forms.Label
        Me.butBrow = New System.Windows.Forms.Button
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog
        Me.Label1 = New System.Windows.Forms.Label
        Me.radExcel = New System.Windows.Forms.RadioButton
        Me.radDBF = New System.Windows.Forms.RadioButton
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.fgQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-4, -1)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(160, 313)
        Me.PictureBox1.TabIndex = 110
        Me.PictureBox1.TabStop = False
        '
        'LabInfo
        '
        Me.LabInfo.BackColor = System.Drawing.Color.White
        Me.LabInfo.Font = New System.Drawing.Font("楷体_GB2312", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabInfo.Location = New System.Drawing.Point(172, 32)
        Me.LabInfo.Name = "LabInfo"
        Me.LabInfo.Size = New System.Drawing.Size(344, 32)
        Me.LabInfo.TabIndex = 112
        Me.LabInfo.Text = "导出数据"
        '
        'btnSure
        '
        Me.btnSure.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSure.Location = New System.Drawing.Point(348, 320)
        Me.btnSure.Name = "btnSure"
        Me.btnSure.Size = New System.Drawing.Size(84, 22)
        Me.btnSure.TabIndex = 113
        Me.btnSure.Text = "确定（&Y）"
        Me.btnSure.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ErrInfo
        '
        Me.ErrInfo.Width = 1024
        '
        'stbInfo
        '
        Me.stbInfo.Location = New System.Drawing.Point(0, 344)
        Me.stbInfo.Name = "stbInfo"
        Me.stbInfo.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.ErrInfo})
        Me.stbInfo.ShowPanels = True
        Me.stbInfo.Size = New System.Drawing.Size(536, 22)
        Me.stbInfo.TabIndex = 115
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(436, 320)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 22)
        Me.btnCancel.TabIndex = 114
        Me.btnCancel.Text = "关闭（&N）"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.radExcel)
        Me.GroupBox1.Controls.Add(Me.radDBF)
        Me.GroupBox1.Controls.Add(Me.fgQuery)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtPath)
        Me.GroupBox1.Controls.Add(Me.labPath)
        Me.GroupBox1.Controls.Add(Me.butBrow)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(172, 67)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 213)
        Me.GroupBox1.TabIndex = 111
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = ""
        Me.GroupBox1.Text = "基本配置"
        '
        'fgQuery
        '
        Me.fgQuery.BackColor = System.Drawing.SystemColors.Window
        Me.fgQuery.ColumnInfo = "10,1,0,0,0,75,Columns:"
        Me.fgQuery.Location = New System.Drawing.Point(336, 208)
        Me.fgQuery.Name = "fgQuery"
        Me.fgQuery.Size = New System.Drawing.Size(72, 8)
        Me.fgQuery.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{ForeColor:0, 70, 200;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor" & _
                        ":Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Hi" & _
                        "ghlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightTex" & _
                        "t;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColo" & _
                        "r:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;Fore" & _
                        "Color:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{Ba" & _
                        "ckColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColo" & _
                        "r:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtot" & _
                        "al4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;For" & _
                        "eColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.fgQuery.TabIndex = 26
        Me.fgQuery.Visible = False
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(24, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(320, 60)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "    您将会以Excel电子表格的方式导出您所需要的数据，以便通过电子表格编辑或打印。您也可以通过与此对应的功能，数据导入来导入Ex" & _
            "cel电子表格文件。                       提示：请您在导出数据之前关闭所有Excel应用程序。"
        '
        'txtPath
        '
        Me.txtPath.BackColor = System.Drawing.Color.White
        Me.txtPath.ForeColor = System.Drawing.Color.Black
        Me.txtPath.Location = New System.Drawing.Point(16, 69)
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
        Me.labPath.Location = New System.Drawing.Point(12, 51)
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
        Me.butBrow.Location = New System.Drawing.Point(272, 93)
        Me.butBrow.Name = "butBrow"
        Me.butBrow.Size = New System.Drawing.Size(64, 22)
        Me.butBrow.TabIndex = 22
        Me.butBrow.Text = "浏览..."
        Me.butBrow.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(-4, -7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(544, 320)
        Me.Label1.TabIndex = 109
        '
        'radExcel
        '
        Me.radExcel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radExcel.ForeColor = System.Drawing.Color.Black
        Me.radExcel.Location = New System.Drawing.Point(184, 24)
        Me.radExcel.Name = "radExcel"
        Me.radExcel.TabIndex = 83
        Me.radExcel.Text = "Excel文件"
        '
        'radDBF
        '
        Me.radDBF.Checked = True
        Me.radDBF.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radDBF.ForeColor = System.Drawing.Color.Black
        Me.radDBF.Location = New System.Drawing.Point(64, 24)
        Me.radDBF.Name = "radDBF"
        Me.radDBF.TabIndex = 82
        Me.radDBF.TabStop = True
        Me.radDBF.Text = "DBF文件"
        '
        'frmOutPutData
        '
        Me.AcceptButton = Me.btnSure
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(536, 366)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnSure)
        Me.Controls.Add(Me.stbInfo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LabInfo)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmOutPutData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导出数据"
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.fgQuery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
