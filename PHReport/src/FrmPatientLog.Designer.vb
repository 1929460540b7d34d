<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPatientLog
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.Container = Nothing

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtHzNum = New System.Windows.Forms.TextBox()
        Me.txtNames = New System.Windows.Forms.TextBox()
        Me.txtSex = New System.Windows.Forms.TextBox()
        Me.txtAge = New System.Windows.Forms.TextBox()
        Me.txtHospNum = New System.Windows.Forms.TextBox()
        Me.txtDetectionDate = New System.Windows.Forms.TextBox()
        Me.txtHeights = New System.Windows.Forms.TextBox()
        Me.txtClSymptoms = New System.Windows.Forms.TextBox()
        Me.txtMainSymptoms = New System.Windows.Forms.TextBox()
        Me.txtMedSituation = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtszReportResult = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtszReportDescription = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.TSMSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtDoctorAdvice = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 64)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "患者编号："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(14, 104)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "姓    名："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(440, 64)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "门诊/住院号："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(231, 104)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "性   别："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.Location = New System.Drawing.Point(698, 66)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "检测时间："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(447, 103)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "年    龄："
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 177)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "用药情况："
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(446, 140)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "主要症状："
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(699, 101)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "身    高："
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 144)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 16)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "临床诊断："
        '
        'txtHzNum
        '
        Me.txtHzNum.Enabled = False
        Me.txtHzNum.Location = New System.Drawing.Point(95, 58)
        Me.txtHzNum.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHzNum.Name = "txtHzNum"
        Me.txtHzNum.Size = New System.Drawing.Size(341, 26)
        Me.txtHzNum.TabIndex = 1
        '
        'txtNames
        '
        Me.txtNames.Enabled = False
        Me.txtNames.Location = New System.Drawing.Point(95, 98)
        Me.txtNames.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNames.Name = "txtNames"
        Me.txtNames.Size = New System.Drawing.Size(129, 26)
        Me.txtNames.TabIndex = 1
        '
        'txtSex
        '
        Me.txtSex.Enabled = False
        Me.txtSex.Location = New System.Drawing.Point(307, 98)
        Me.txtSex.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSex.Name = "txtSex"
        Me.txtSex.Size = New System.Drawing.Size(129, 26)
        Me.txtSex.TabIndex = 1
        '
        'txtAge
        '
        Me.txtAge.Enabled = False
        Me.txtAge.Location = New System.Drawing.Point(547, 94)
        Me.txtAge.Margin = New System.Windows.Forms.Padding(4)
        Me.txtAge.Name = "txtAge"
        Me.txtAge.Size = New System.Drawing.Size(143, 26)
        Me.txtAge.TabIndex = 1
        '
        'txtHospNum
        '
        Me.txtHospNum.Enabled = False
        Me.txtHospNum.Location = New System.Drawing.Point(547, 58)
        Me.txtHospNum.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHospNum.Name = "txtHospNum"
        Me.txtHospNum.Size = New System.Drawing.Size(143, 26)
        Me.txtHospNum.TabIndex = 1
        '
        'txtDetectionDate
        '
        Me.txtDetectionDate.Enabled = False
        Me.txtDetectionDate.Location = New System.Drawing.Point(783, 58)
        Me.txtDetectionDate.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDetectionDate.Name = "txtDetectionDate"
        Me.txtDetectionDate.Size = New System.Drawing.Size(160, 26)
        Me.txtDetectionDate.TabIndex = 1
        '
        'txtHeights
        '
        Me.txtHeights.Enabled = False
        Me.txtHeights.Location = New System.Drawing.Point(783, 94)
        Me.txtHeights.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHeights.Name = "txtHeights"
        Me.txtHeights.Size = New System.Drawing.Size(160, 26)
        Me.txtHeights.TabIndex = 1
        '
        'txtClSymptoms
        '
        Me.txtClSymptoms.Enabled = False
        Me.txtClSymptoms.Location = New System.Drawing.Point(95, 137)
        Me.txtClSymptoms.Margin = New System.Windows.Forms.Padding(4)
        Me.txtClSymptoms.Name = "txtClSymptoms"
        Me.txtClSymptoms.Size = New System.Drawing.Size(341, 26)
        Me.txtClSymptoms.TabIndex = 1
        '
        'txtMainSymptoms
        '
        Me.txtMainSymptoms.Enabled = False
        Me.txtMainSymptoms.Location = New System.Drawing.Point(547, 134)
        Me.txtMainSymptoms.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMainSymptoms.Name = "txtMainSymptoms"
        Me.txtMainSymptoms.Size = New System.Drawing.Size(396, 26)
        Me.txtMainSymptoms.TabIndex = 1
        '
        'txtMedSituation
        '
        Me.txtMedSituation.Enabled = False
        Me.txtMedSituation.Location = New System.Drawing.Point(95, 174)
        Me.txtMedSituation.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMedSituation.Name = "txtMedSituation"
        Me.txtMedSituation.Size = New System.Drawing.Size(848, 26)
        Me.txtMedSituation.TabIndex = 1
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 221)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 16)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "诊断结果："
        '
        'txtszReportResult
        '
        Me.txtszReportResult.Location = New System.Drawing.Point(95, 431)
        Me.txtszReportResult.Margin = New System.Windows.Forms.Padding(4)
        Me.txtszReportResult.Multiline = True
        Me.txtszReportResult.Name = "txtszReportResult"
        Me.txtszReportResult.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtszReportResult.Size = New System.Drawing.Size(847, 129)
        Me.txtszReportResult.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(9, 434)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(88, 16)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "结    论："
        '
        'txtszReportDescription
        '
        Me.txtszReportDescription.Location = New System.Drawing.Point(95, 218)
        Me.txtszReportDescription.Margin = New System.Windows.Forms.Padding(4)
        Me.txtszReportDescription.Multiline = True
        Me.txtszReportDescription.Name = "txtszReportDescription"
        Me.txtszReportDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtszReportDescription.Size = New System.Drawing.Size(847, 203)
        Me.txtszReportDescription.TabIndex = 1
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMSave, Me.TSMPrintPreview})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(961, 45)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'TSMSave
        '
        Me.TSMSave.Font = New System.Drawing.Font("Microsoft YaHei UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TSMSave.Image = My.Resources.Resources.agenda
        Me.TSMSave.Name = "TSMSave"
        Me.TSMSave.Size = New System.Drawing.Size(54, 41)
        Me.TSMSave.Text = "保存"
        Me.TSMSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        AddHandler Me.TSMSave.Click, AddressOf Me.TSMSave_Click
        '
        'TSMPrintPreview
        '
        Me.TSMPrintPreview.Font = New System.Drawing.Font("Microsoft YaHei UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TSMPrintPreview.Image = My.Resources.Resources.print
        Me.TSMPrintPreview.Name = "TSMPrintPreview"
        Me.TSMPrintPreview.Size = New System.Drawing.Size(86, 41)
        Me.TSMPrintPreview.Text = "打印预览"
        Me.TSMPrintPreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        AddHandler Me.TSMPrintPreview.Click, AddressOf Me.TSMPrintPreview_Click
        '
        'txtDoctorAdvice
        '
        Me.txtDoctorAdvice.Location = New System.Drawing.Point(95, 569)
        Me.txtDoctorAdvice.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDoctorAdvice.Multiline = True
        Me.txtDoctorAdvice.Name = "txtDoctorAdvice"
        Me.txtDoctorAdvice.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDoctorAdvice.Size = New System.Drawing.Size(847, 46)
        Me.txtDoctorAdvice.TabIndex = 5
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(9, 573)
        Me.label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(88, 16)
        Me.label3.TabIndex = 4
        Me.label3.Text = "医生建议："
        '
        'FrmPatientLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(961, 646)
        Me.Controls.Add(Me.txtDoctorAdvice)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.txtHeights)
        Me.Controls.Add(Me.txtDetectionDate)
        Me.Controls.Add(Me.txtHospNum)
        Me.Controls.Add(Me.txtAge)
        Me.Controls.Add(Me.txtSex)
        Me.Controls.Add(Me.txtMainSymptoms)
        Me.Controls.Add(Me.txtszReportDescription)
        Me.Controls.Add(Me.txtszReportResult)
        Me.Controls.Add(Me.txtMedSituation)
        Me.Controls.Add(Me.txtClSymptoms)
        Me.Controls.Add(Me.txtNames)
        Me.Controls.Add(Me.txtHzNum)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPatientLog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "诊断结果及结论"
        AddHandler Load, AddressOf Me.FrmPatientLog_Load
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend Label1 As System.Windows.Forms.Label
    Friend Label2 As System.Windows.Forms.Label
    Friend Label4 As System.Windows.Forms.Label
    Friend Label5 As System.Windows.Forms.Label
    Friend Label6 As System.Windows.Forms.Label
    Friend Label7 As System.Windows.Forms.Label
    Friend Label8 As System.Windows.Forms.Label
    Friend Label9 As System.Windows.Forms.Label
    Friend Label10 As System.Windows.Forms.Label
    Friend Label11 As System.Windows.Forms.Label
    Friend txtHzNum As System.Windows.Forms.TextBox
    Friend txtNames As System.Windows.Forms.TextBox
    Friend txtSex As System.Windows.Forms.TextBox
    Friend txtAge As System.Windows.Forms.TextBox
    Friend txtHospNum As System.Windows.Forms.TextBox
    Friend txtDetectionDate As System.Windows.Forms.TextBox
    Friend txtHeights As System.Windows.Forms.TextBox
    Friend txtClSymptoms As System.Windows.Forms.TextBox
    Friend txtMainSymptoms As System.Windows.Forms.TextBox
    Friend txtMedSituation As System.Windows.Forms.TextBox
    Friend Label14 As System.Windows.Forms.Label
    Friend txtszReportResult As System.Windows.Forms.TextBox
    Friend Label15 As System.Windows.Forms.Label
    Friend txtszReportDescription As System.Windows.Forms.TextBox
    Friend MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend TSMSave As System.Windows.Forms.ToolStripMenuItem
    Friend TSMPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend txtDoctorAdvice As TextBox
    Friend label3 As Label
End Class
