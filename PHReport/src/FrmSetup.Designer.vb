<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSetup
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.Container = Nothing

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.CheckedListBox2 = New System.Windows.Forms.CheckedListBox()
        Me.txtReportName = New System.Windows.Forms.TextBox()
        Me.txtHospName = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.RbText = New System.Windows.Forms.RadioButton()
        Me.RbImg = New System.Windows.Forms.RadioButton()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.TSMSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.打印预览ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.TSMSave1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMPrintPreview1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.btnPatient = New System.Windows.Forms.Button()
        Me.btnHospName = New System.Windows.Forms.Button()
        Me.btnHospLogo = New System.Windows.Forms.Button()
        Me.grpSign = New System.Windows.Forms.GroupBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.rbSignTxt = New System.Windows.Forms.RadioButton()
        Me.rbSignPic = New System.Windows.Forms.RadioButton()
        Me.txtSign = New System.Windows.Forms.TextBox()
        Me.picSign = New System.Windows.Forms.PictureBox()
        Me.btnSign = New System.Windows.Forms.Button()
        Me.OpenFileDialog3 = New System.Windows.Forms.OpenFileDialog()
        Me.ckbSign = New System.Windows.Forms.CheckBox()
        Me.cmbCatheterType = New System.Windows.Forms.ComboBox()
        Me.label7 = New System.Windows.Forms.Label()
        Me.ckbLogo = New System.Windows.Forms.CheckBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label9 = New System.Windows.Forms.Label()
        Me.btnSignOperator = New System.Windows.Forms.Button()
        Me.grpSignOperator = New System.Windows.Forms.GroupBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.rbSignTxtOperator = New System.Windows.Forms.RadioButton()
        Me.rbSignPicOperator = New System.Windows.Forms.RadioButton()
        Me.txtSignOperator = New System.Windows.Forms.TextBox()
        Me.picSignOperator = New System.Windows.Forms.PictureBox()
        Me.ckbSignOperator = New System.Windows.Forms.CheckBox()
        Me.OpenFileDialog4 = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.grpSign.SuspendLayout()
        CType(Me.picSign, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSignOperator.SuspendLayout()
        CType(Me.picSignOperator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(12, 286)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(303, 298)
        Me.CheckedListBox1.TabIndex = 1
        '
        'CheckedListBox2
        '
        Me.CheckedListBox2.Enabled = False
        Me.CheckedListBox2.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckedListBox2.FormattingEnabled = True
        Me.CheckedListBox2.Location = New System.Drawing.Point(12, 71)
        Me.CheckedListBox2.Name = "CheckedListBox2"
        Me.CheckedListBox2.Size = New System.Drawing.Size(303, 193)
        Me.CheckedListBox2.TabIndex = 3
        '
        'txtReportName
        '
        Me.txtReportName.Location = New System.Drawing.Point(87, 61)
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.Size = New System.Drawing.Size(300, 26)
        Me.txtReportName.TabIndex = 6
        '
        'txtHospName
        '
        Me.txtHospName.Location = New System.Drawing.Point(87, 29)
        Me.txtHospName.Name = "txtHospName"
        Me.txtHospName.Size = New System.Drawing.Size(300, 26)
        Me.txtHospName.TabIndex = 7
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'RbText
        '
        Me.RbText.AutoSize = True
        Me.RbText.Checked = True
        Me.RbText.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RbText.Location = New System.Drawing.Point(8, 25)
        Me.RbText.Name = "RbText"
        Me.RbText.Size = New System.Drawing.Size(65, 23)
        Me.RbText.TabIndex = 10
        Me.RbText.TabStop = True
        Me.RbText.Text = "文字"
        Me.RbText.UseVisualStyleBackColor = True
        '
        'RbImg
        '
        Me.RbImg.AutoSize = True
        Me.RbImg.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RbImg.Location = New System.Drawing.Point(8, 55)
        Me.RbImg.Name = "RbImg"
        Me.RbImg.Size = New System.Drawing.Size(65, 23)
        Me.RbImg.TabIndex = 11
        Me.RbImg.Text = "图片"
        Me.RbImg.UseVisualStyleBackColor = True
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = "OpenFileDialog2"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Gray
        Me.Label4.Location = New System.Drawing.Point(8, 158)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(143, 12)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "图片比例宽128px*高128px"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Gray
        Me.Label5.Location = New System.Drawing.Point(88, 102)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(137, 12)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "图片比例宽300px*高60px"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(384, 81)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(182, 190)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "医院LOGO"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Location = New System.Drawing.Point(11, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(128, 128)
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBox2)
        Me.GroupBox2.Controls.Add(Me.RbText)
        Me.GroupBox2.Controls.Add(Me.RbImg)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(858, 286)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(402, 122)
        Me.GroupBox2.TabIndex = 18
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "医院名称"
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(84, 36)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(300, 60)
        Me.PictureBox2.TabIndex = 12
        Me.PictureBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.label9)
        Me.GroupBox3.Controls.Add(Me.label8)
        Me.GroupBox3.Controls.Add(Me.txtHospName)
        Me.GroupBox3.Controls.Add(Me.label3)
        Me.GroupBox3.Controls.Add(Me.txtReportName)
        Me.GroupBox3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(384, 453)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(402, 121)
        Me.GroupBox3.TabIndex = 19
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "报告标题"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.label3.ForeColor = System.Drawing.Color.Gray
        Me.label3.Location = New System.Drawing.Point(90, 90)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(221, 12)
        Me.label3.TabIndex = 16
        Me.label3.Text = "注：符号@根据类型(食管/咽喉)动态变更"
        Me.label3.Visible = False
        '
        'TSMSave
        '
        Me.TSMSave.Name = "TSMSave"
        Me.TSMSave.Size = New System.Drawing.Size(44, 21)
        Me.TSMSave.Text = "保存"
        '
        'TSMPrintPreview
        '
        Me.TSMPrintPreview.Name = "TSMPrintPreview"
        Me.TSMPrintPreview.Size = New System.Drawing.Size(68, 21)
        Me.TSMPrintPreview.Text = "打印预览"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(44, 21)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        '打印预览ToolStripMenuItem
        '
        Me.打印预览ToolStripMenuItem.Name = "打印预览ToolStripMenuItem"
        Me.打印预览ToolStripMenuItem.Size = New System.Drawing.Size(68, 21)
        Me.打印预览ToolStripMenuItem.Text = "打印预览"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMSave1, Me.TSMPrintPreview1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(810, 44)
        Me.MenuStrip1.TabIndex = 20
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'TSMSave1
        '
        Me.TSMSave1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TSMSave1.Image = My.Resources.Resources.agenda
        Me.TSMSave1.Name = "TSMSave1"
        Me.TSMSave1.Size = New System.Drawing.Size(53, 40)
        Me.TSMSave1.Text = "保存"
        Me.TSMSave1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSMPrintPreview1
        '
        Me.TSMPrintPreview1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TSMPrintPreview1.Image = My.Resources.Resources.print
        Me.TSMPrintPreview1.Name = "TSMPrintPreview1"
        Me.TSMPrintPreview1.Size = New System.Drawing.Size(85, 40)
        Me.TSMPrintPreview1.Text = "模板预览"
        Me.TSMPrintPreview1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(11, 592)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(54, 18)
        Me.CheckBox1.TabIndex = 21
        Me.CheckBox1.Text = "全选"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 14)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "报告参数必需项"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 267)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 14)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "报告参数可选项"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(69, 592)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(68, 18)
        Me.CheckBox2.TabIndex = 24
        Me.CheckBox2.Text = "全不选"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'btnPatient
        '
        Me.btnPatient.Location = New System.Drawing.Point(667, 230)
        Me.btnPatient.Name = "btnPatient"
        Me.btnPatient.Size = New System.Drawing.Size(119, 30)
        Me.btnPatient.TabIndex = 25
        Me.btnPatient.Text = "患者信息设置"
        Me.btnPatient.UseVisualStyleBackColor = True
        '
        'btnHospName
        '
        Me.btnHospName.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnHospName.Image = My.Resources.Resources.uploads
        Me.btnHospName.Location = New System.Drawing.Point(858, 241)
        Me.btnHospName.Name = "btnHospName"
        Me.btnHospName.Size = New System.Drawing.Size(41, 39)
        Me.btnHospName.TabIndex = 13
        Me.btnHospName.UseVisualStyleBackColor = True
        '
        'btnHospLogo
        '
        Me.btnHospLogo.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnHospLogo.Image = My.Resources.Resources.uploads
        Me.btnHospLogo.Location = New System.Drawing.Point(345, 81)
        Me.btnHospLogo.Name = "btnHospLogo"
        Me.btnHospLogo.Size = New System.Drawing.Size(41, 39)
        Me.btnHospLogo.TabIndex = 9
        Me.btnHospLogo.UseVisualStyleBackColor = True
        '
        'grpSign
        '
        Me.grpSign.Controls.Add(Me.label6)
        Me.grpSign.Controls.Add(Me.rbSignTxt)
        Me.grpSign.Controls.Add(Me.rbSignPic)
        Me.grpSign.Controls.Add(Me.txtSign)
        Me.grpSign.Controls.Add(Me.picSign)
        Me.grpSign.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.grpSign.Location = New System.Drawing.Point(384, 286)
        Me.grpSign.Name = "grpSign"
        Me.grpSign.Size = New System.Drawing.Size(182, 154)
        Me.grpSign.TabIndex = 26
        Me.grpSign.TabStop = False
        Me.grpSign.Text = "医生签名"
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.label6.ForeColor = System.Drawing.Color.Gray
        Me.label6.Location = New System.Drawing.Point(20, 129)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(131, 12)
        Me.label6.TabIndex = 15
        Me.label6.Text = "图片比例宽36px*高24px"
        '
        'rbSignTxt
        '
        Me.rbSignTxt.AutoSize = True
        Me.rbSignTxt.Location = New System.Drawing.Point(8, 37)
        Me.rbSignTxt.Name = "rbSignTxt"
        Me.rbSignTxt.Size = New System.Drawing.Size(58, 20)
        Me.rbSignTxt.TabIndex = 11
        Me.rbSignTxt.TabStop = True
        Me.rbSignTxt.Text = "文字"
        Me.rbSignTxt.UseVisualStyleBackColor = True
        '
        'rbSignPic
        '
        Me.rbSignPic.AutoSize = True
        Me.rbSignPic.Location = New System.Drawing.Point(8, 90)
        Me.rbSignPic.Name = "rbSignPic"
        Me.rbSignPic.Size = New System.Drawing.Size(58, 20)
        Me.rbSignPic.TabIndex = 10
        Me.rbSignPic.TabStop = True
        Me.rbSignPic.Text = "图片"
        Me.rbSignPic.UseVisualStyleBackColor = True
        '
        'txtSign
        '
        Me.txtSign.Location = New System.Drawing.Point(72, 32)
        Me.txtSign.Name = "txtSign"
        Me.txtSign.Size = New System.Drawing.Size(104, 26)
        Me.txtSign.TabIndex = 9
        '
        'picSign
        '
        Me.picSign.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picSign.Location = New System.Drawing.Point(72, 78)
        Me.picSign.Name = "picSign"
        Me.picSign.Size = New System.Drawing.Size(104, 45)
        Me.picSign.TabIndex = 8
        Me.picSign.TabStop = False
        '
        'btnSign
        '
        Me.btnSign.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSign.Image = My.Resources.Resources.uploads
        Me.btnSign.Location = New System.Drawing.Point(345, 286)
        Me.btnSign.Name = "btnSign"
        Me.btnSign.Size = New System.Drawing.Size(41, 39)
        Me.btnSign.TabIndex = 27
        Me.btnSign.UseVisualStyleBackColor = True
        '
        'OpenFileDialog3
        '
        Me.OpenFileDialog3.FileName = "OpenFileDialog3"
        '
        'ckbSign
        '
        Me.ckbSign.AutoSize = True
        Me.ckbSign.Location = New System.Drawing.Point(460, 288)
        Me.ckbSign.Name = "ckbSign"
        Me.ckbSign.Size = New System.Drawing.Size(15, 14)
        Me.ckbSign.TabIndex = 16
        Me.ckbSign.UseVisualStyleBackColor = True
        '
        'cmbCatheterType
        '
        Me.cmbCatheterType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCatheterType.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmbCatheterType.FormattingEnabled = True
        Me.cmbCatheterType.Items.AddRange(New Object() {"MS-p1-I8-01", "MS-p1-I7-02", "MS-p1-I7-03", "MS-p1-01", "MS-p1-03", "MS-p2-I8-01", "MS-p2-I7-02", "MS-p2-I8-11", "MS-p2-I8-12", "MS-p2-I8-13", "MS-p2-I8-14", "MS-p2-I7-15", "MS-p2-I7-16", "MS-p2-02"})
        Me.cmbCatheterType.Location = New System.Drawing.Point(196, 46)
        Me.cmbCatheterType.Name = "cmbCatheterType"
        Me.cmbCatheterType.Size = New System.Drawing.Size(119, 22)
        Me.cmbCatheterType.TabIndex = 28
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.label7.Location = New System.Drawing.Point(135, 50)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(63, 14)
        Me.label7.TabIndex = 29
        Me.label7.Text = "导管型号"
        '
        'ckbLogo
        '
        Me.ckbLogo.AutoSize = True
        Me.ckbLogo.Location = New System.Drawing.Point(460, 81)
        Me.ckbLogo.Name = "ckbLogo"
        Me.ckbLogo.Size = New System.Drawing.Size(15, 14)
        Me.ckbLogo.TabIndex = 30
        Me.ckbLogo.UseVisualStyleBackColor = True
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.label8.Location = New System.Drawing.Point(18, 36)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(63, 14)
        Me.label8.TabIndex = 17
        Me.label8.Text = "医院名称"
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.label9.Location = New System.Drawing.Point(18, 68)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(63, 14)
        Me.label9.TabIndex = 18
        Me.label9.Text = "报告名称"
        '
        'btnSignOperator
        '
        Me.btnSignOperator.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSignOperator.Image = My.Resources.Resources.uploads
        Me.btnSignOperator.Location = New System.Drawing.Point(571, 286)
        Me.btnSignOperator.Name = "btnSignOperator"
        Me.btnSignOperator.Size = New System.Drawing.Size(41, 39)
        Me.btnSignOperator.TabIndex = 32
        Me.btnSignOperator.UseVisualStyleBackColor = True
        '
        'grpSignOperator
        '
        Me.grpSignOperator.Controls.Add(Me.label10)
        Me.grpSignOperator.Controls.Add(Me.rbSignTxtOperator)
        Me.grpSignOperator.Controls.Add(Me.rbSignPicOperator)
        Me.grpSignOperator.Controls.Add(Me.txtSignOperator)
        Me.grpSignOperator.Controls.Add(Me.picSignOperator)
        Me.grpSignOperator.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.grpSignOperator.Location = New System.Drawing.Point(610, 286)
        Me.grpSignOperator.Name = "grpSignOperator"
        Me.grpSignOperator.Size = New System.Drawing.Size(182, 154)
        Me.grpSignOperator.TabIndex = 31
        Me.grpSignOperator.TabStop = False
        Me.grpSignOperator.Text = "操作者签名"
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.label10.ForeColor = System.Drawing.Color.Gray
        Me.label10.Location = New System.Drawing.Point(20, 129)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(131, 12)
        Me.label10.TabIndex = 15
        Me.label10.Text = "图片比例宽36px*高24px"
        '
        'rbSignTxtOperator
        '
        Me.rbSignTxtOperator.AutoSize = True
        Me.rbSignTxtOperator.Location = New System.Drawing.Point(8, 37)
        Me.rbSignTxtOperator.Name = "rbSignTxtOperator"
        Me.rbSignTxtOperator.Size = New System.Drawing.Size(58, 20)
        Me.rbSignTxtOperator.TabIndex = 11
        Me.rbSignTxtOperator.TabStop = True
        Me.rbSignTxtOperator.Text = "文字"
        Me.rbSignTxtOperator.UseVisualStyleBackColor = True
        '
        'rbSignPicOperator
        '
        Me.rbSignPicOperator.AutoSize = True
        Me.rbSignPicOperator.Location = New System.Drawing.Point(8, 90)
        Me.rbSignPicOperator.Name = "rbSignPicOperator"
        Me.rbSignPicOperator.Size = New System.Drawing.Size(58, 20)
        Me.rbSignPicOperator.TabIndex = 10
        Me.rbSignPicOperator.TabStop = True
        Me.rbSignPicOperator.Text = "图片"
        Me.rbSignPicOperator.UseVisualStyleBackColor = True
        '
        'txtSignOperator
        '
        Me.txtSignOperator.Location = New System.Drawing.Point(72, 32)
        Me.txtSignOperator.Name = "txtSignOperator"
        Me.txtSignOperator.Size = New System.Drawing.Size(104, 26)
        Me.txtSignOperator.TabIndex = 9
        '
        'picSignOperator
        '
        Me.picSignOperator.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picSignOperator.Location = New System.Drawing.Point(72, 78)
        Me.picSignOperator.Name = "picSignOperator"
        Me.picSignOperator.Size = New System.Drawing.Size(104, 45)
        Me.picSignOperator.TabIndex = 8
        Me.picSignOperator.TabStop = False
        '
        'ckbSignOperator
        '
        Me.ckbSignOperator.AutoSize = True
        Me.ckbSignOperator.Location = New System.Drawing.Point(700, 287)
        Me.ckbSignOperator.Name = "ckbSignOperator"
        Me.ckbSignOperator.Size = New System.Drawing.Size(15, 14)
        Me.ckbSignOperator.TabIndex = 17
        Me.ckbSignOperator.UseVisualStyleBackColor = True
        '
        'OpenFileDialog4
        '
        Me.OpenFileDialog4.FileName = "OpenFileDialog3"
        '
        'FrmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(810, 618)
        Me.Controls.Add(Me.ckbSignOperator)
        Me.Controls.Add(Me.ckbSign)
        Me.Controls.Add(Me.btnSignOperator)
        Me.Controls.Add(Me.grpSignOperator)
        Me.Controls.Add(Me.ckbLogo)
        Me.Controls.Add(Me.cmbCatheterType)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.btnSign)
        Me.Controls.Add(Me.grpSign)
        Me.Controls.Add(Me.btnPatient)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnHospName)
        Me.Controls.Add(Me.btnHospLogo)
        Me.Controls.Add(Me.CheckedListBox2)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "阻抗报表设置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.grpSign.ResumeLayout(False)
        Me.grpSign.PerformLayout()
        CType(Me.picSign, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSignOperator.ResumeLayout(False)
        Me.grpSignOperator.PerformLayout()
        CType(Me.picSignOperator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents CheckedListBox2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents txtHospName As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnHospLogo As System.Windows.Forms.Button
    Friend WithEvents RbText As System.Windows.Forms.RadioButton
    Friend WithEvents RbImg As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnHospName As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TSMSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打印预览ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents TSMSave1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMPrintPreview1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents btnPatient As System.Windows.Forms.Button
    Friend WithEvents grpSign As System.Windows.Forms.GroupBox
    Friend WithEvents picSign As System.Windows.Forms.PictureBox
    Private WithEvents txtSign As System.Windows.Forms.TextBox
    Private WithEvents rbSignTxt As System.Windows.Forms.RadioButton
    Private WithEvents rbSignPic As System.Windows.Forms.RadioButton
    Friend WithEvents btnSign As System.Windows.Forms.Button
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog3 As System.Windows.Forms.OpenFileDialog
    Private WithEvents ckbSign As System.Windows.Forms.CheckBox
    Private WithEvents cmbCatheterType As System.Windows.Forms.ComboBox
    Friend WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents ckbLogo As System.Windows.Forms.CheckBox
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents btnSignOperator As System.Windows.Forms.Button
    Friend WithEvents grpSignOperator As System.Windows.Forms.GroupBox
    Friend WithEvents label10 As System.Windows.Forms.Label
    Private WithEvents rbSignTxtOperator As System.Windows.Forms.RadioButton
    Private WithEvents rbSignPicOperator As System.Windows.Forms.RadioButton
    Private WithEvents txtSignOperator As System.Windows.Forms.TextBox
    Friend WithEvents picSignOperator As System.Windows.Forms.PictureBox
    Private WithEvents ckbSignOperator As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog4 As System.Windows.Forms.OpenFileDialog

End Class
