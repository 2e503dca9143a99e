Partial Class frmInputScore
    Inherits System.Windows.Forms.Form

    'Form 重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows Form 设计器所必需的
    '可以使用 Windows Form 设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents FolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents butClose As System.Windows.Forms.Button
    Friend WithEvents labPath As System.Windows.Forms.Label
    Friend WithEvents butBrow As System.Windows.Forms.Button
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents stbInfo As System.Windows.Forms.StatusBar
    Friend WithEvents ErrInfo As System.Windows.Forms.StatusBarPanel
    Friend WithEvents butSure As System.Windows.Forms.Button
    Friend WithEvents butShow As System.Windows.Forms.Button
    Friend WithEvents ImagesView As System.Windows.Forms.ImageList
    Friend WithEvents fgQuery As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkCheck As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmInputScore))
        Me.FolderBrowser = New System.Windows.Forms.FolderBrowserDialog
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.butBrow = New System.Windows.Forms.Button
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.labPath = New System.Windows.Forms.Label
        Me.butShow = New System.Windows.Forms.Button
        Me.fgQuery = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.butSure = New System.Windows.Forms.Button
        Me.butClose = New System.Windows.Forms.Button
        Me.stbInfo = New System.Windows.Forms.StatusBar
        Me.ErrInfo = New System.Windows.Forms.StatusBarPanel
        Me.ImagesView = New System.Windows.Forms.ImageList(Me.components)
        Me.chkCheck = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        CType(Me.fgQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FolderBrowser
        '
        Me.FolderBrowser.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkCheck)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.butBrow)
        Me.Panel1.Controls.Add(Me.txtPath)
        Me.Panel1.Controls.Add(Me.labPath)
        Me.Panel1.Controls.Add(Me.butShow)
        Me.Panel1.Controls.Add(Me.fgQuery)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.butSure)
        Me.Panel1.Controls.Add(Me.butClose)
        Me.Panel1.Controls.Add(Me.stbInfo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(528, 382)
        Me.Panel1.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.Label3.Location = New System.Drawing.Point(8, 320)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(328, 32)
        Me.Label3.TabIndex = 113
        Me.Label3.Text = "注意,请保持导入文件的列名称与以下标准一致：KEMU(科目),KAOCHANG(考场保密号),FENSHU(分数)" & _
        ",ZUOWEI(座位号)"
        '
        'butBrow
        '
        Me.butBrow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butBrow.BackColor = System.Drawing.Color.White
        Me.butBrow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butBrow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.butBrow.Location = New System.Drawing.Point(421, 45)
        Me.butBrow.Name = "butBrow"
        Me.butBrow.Size = New System.Drawing.Size(16, 16)
        Me.butBrow.TabIndex = 25
        Me.butBrow.Text = "↓"
        '
        'txtPath
        '
        Me.txtPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.BackColor = System.Drawing.Color.White
        Me.txtPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPath.Location = New System.Drawing.Point(152, 43)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(288, 21)
        Me.txtPath.TabIndex = 24
        Me.txtPath.Text = ""
        '
        'labPath
        '
        Me.labPath.AutoSize = True
        Me.labPath.BackColor = System.Drawing.Color.White
        Me.labPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.labPath.Location = New System.Drawing.Point(148, 23)
        Me.labPath.Name = "labPath"
        Me.labPath.Size = New System.Drawing.Size(190, 17)
        Me.labPath.TabIndex = 23
        Me.labPath.Text = "指定成绩文件所在的文件夹路径："
        Me.labPath.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'butShow
        '
        Me.butShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butShow.BackColor = System.Drawing.Color.White
        Me.butShow.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.butShow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.butShow.Location = New System.Drawing.Point(448, 40)
        Me.butShow.Name = "butShow"
        Me.butShow.Size = New System.Drawing.Size(64, 23)
        Me.butShow.TabIndex = 26
        Me.butShow.Text = "显示文件"
        '
        'fgQuery
        '
        Me.fgQuery.AllowEditing = False
        Me.fgQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgQuery.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromTop
        Me.fgQuery.BackColor = System.Drawing.SystemColors.Window
        Me.fgQuery.ColumnInfo = "3,1,0,0,0,75,Columns:0{Width:48;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgQuery.ExtendLastCol = True
        Me.fgQuery.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fgQuery.Location = New System.Drawing.Point(152, 120)
        Me.fgQuery.Name = "fgQuery"
        Me.fgQuery.Rows.Count = 10
        Me.fgQuery.Rows.MinSize = 20
        Me.fgQuery.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgQuery.Size = New System.Drawing.Size(364, 184)
        Me.fgQuery.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Alternate{BackColor:246, 241, 241;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:White;ForeColor:Con" & _
        "trolText;Border:Raised,1,Black,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Te" & _
        "al;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Focus{BackColor:Teal;ForeColor:Pea" & _
        "chPuff;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Crimson;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fro" & _
        "zen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:White;Border:Flat,1,Con" & _
        "trolDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;" & _
        "}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Su" & _
        "btotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{Ba" & _
        "ckColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:C" & _
        "ontrolDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDa" & _
        "rkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;Fo" & _
        "reColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.fgQuery.TabIndex = 72
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(152, 75)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(215, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "请从文件列表中选择需要导入的部分："
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-8, -1)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(160, 313)
        Me.PictureBox1.TabIndex = 112
        Me.PictureBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(-8, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(544, 312)
        Me.Label2.TabIndex = 111
        '
        'butSure
        '
        Me.butSure.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butSure.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butSure.Location = New System.Drawing.Point(360, 330)
        Me.butSure.Name = "butSure"
        Me.butSure.TabIndex = 94
        Me.butSure.Text = "确定"
        Me.butSure.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'butClose
        '
        Me.butClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butClose.Location = New System.Drawing.Point(440, 330)
        Me.butClose.Name = "butClose"
        Me.butClose.TabIndex = 92
        Me.butClose.Text = "关闭(&C)"
        Me.butClose.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'stbInfo
        '
        Me.stbInfo.Location = New System.Drawing.Point(0, 358)
        Me.stbInfo.Name = "stbInfo"
        Me.stbInfo.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.ErrInfo})
        Me.stbInfo.ShowPanels = True
        Me.stbInfo.Size = New System.Drawing.Size(528, 24)
        Me.stbInfo.TabIndex = 90
        '
        'ErrInfo
        '
        Me.ErrInfo.Width = 1024
        '
        'ImagesView
        '
        Me.ImagesView.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImagesView.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImagesView.TransparentColor = System.Drawing.Color.Transparent
        '
        'chkCheck
        '
        Me.chkCheck.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.chkCheck.Checked = True
        Me.chkCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCheck.Location = New System.Drawing.Point(153, 90)
        Me.chkCheck.Name = "chkCheck"
        Me.chkCheck.Size = New System.Drawing.Size(168, 24)
        Me.chkCheck.TabIndex = 116
        Me.chkCheck.Text = "按地区或县区编排的考场"
        '
        'frmInputScore
        '
        Me.AcceptButton = Me.butSure
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(528, 382)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmInputScore"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导入主观题成绩"
        Me.Panel1.ResumeLayout(False)
        CType(Me.fgQuery, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
