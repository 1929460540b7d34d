<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDataAnalysis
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
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPatient = New System.Windows.Forms.Label()
        Me.dgvResult = New System.Windows.Forms.DataGridView()
        Me.colNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStart = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEnd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDuration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMaxPh = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMinPh = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAvePh = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAcidType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRefluxType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colZ6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colZ5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colZ4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colZ3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colZ2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colZ1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPatient
        '
        Me.lblPatient.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPatient.Font = New System.Drawing.Font("Microsoft YaHei UI", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblPatient.Location = New System.Drawing.Point(0, 0)
        Me.lblPatient.Name = "lblPatient"
        Me.lblPatient.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        Me.lblPatient.Size = New System.Drawing.Size(984, 36)
        Me.lblPatient.TabIndex = 0
        Me.lblPatient.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvResult
        '
        Me.dgvResult.AllowUserToAddRows = False
        Me.dgvResult.AllowUserToDeleteRows = False
        Me.dgvResult.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colNumber, Me.colStart, Me.colEnd, Me.colDuration, Me.colMaxPh, Me.colMinPh, Me.colAvePh, Me.colAcidType, Me.colRefluxType, Me.colZ6, Me.colZ5, Me.colZ4, Me.colZ3, Me.colZ2, Me.colZ1})
        Me.dgvResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvResult.Location = New System.Drawing.Point(0, 36)
        Me.dgvResult.Name = "dgvResult"
        Me.dgvResult.ReadOnly = True
        Me.dgvResult.RowHeadersVisible = False
        Me.dgvResult.Size = New System.Drawing.Size(984, 525)
        Me.dgvResult.TabIndex = 1
        '
        'colNumber
        '
        Me.colNumber.HeaderText = "序号"
        Me.colNumber.Name = "colNumber"
        Me.colNumber.ReadOnly = True
        '
        'colStart
        '
        Me.colStart.HeaderText = "开始时间"
        Me.colStart.Name = "colStart"
        Me.colStart.ReadOnly = True
        '
        'colEnd
        '
        Me.colEnd.HeaderText = "结束时间"
        Me.colEnd.Name = "colEnd"
        Me.colEnd.ReadOnly = True
        '
        'colDuration
        '
        Me.colDuration.HeaderText = "持续时间(秒)"
        Me.colDuration.Name = "colDuration"
        Me.colDuration.ReadOnly = True
        '
        'colMaxPh
        '
        Me.colMaxPh.HeaderText = "最大pH"
        Me.colMaxPh.Name = "colMaxPh"
        Me.colMaxPh.ReadOnly = True
        '
        'colMinPh
        '
        Me.colMinPh.HeaderText = "最小pH"
        Me.colMinPh.Name = "colMinPh"
        Me.colMinPh.ReadOnly = True
        '
        'colAvePh
        '
        Me.colAvePh.HeaderText = "平均pH"
        Me.colAvePh.Name = "colAvePh"
        Me.colAvePh.ReadOnly = True
        '
        'colAcidType
        '
        Me.colAcidType.HeaderText = "酸类型"
        Me.colAcidType.Name = "colAcidType"
        Me.colAcidType.ReadOnly = True
        '
        'colRefluxType
        '
        Me.colRefluxType.HeaderText = "反流类型"
        Me.colRefluxType.Name = "colRefluxType"
        Me.colRefluxType.ReadOnly = True
        '
        'colZ6
        '
        Me.colZ6.HeaderText = "Z6"
        Me.colZ6.Name = "colZ6"
        Me.colZ6.ReadOnly = True
        '
        'colZ5
        '
        Me.colZ5.HeaderText = "Z5"
        Me.colZ5.Name = "colZ5"
        Me.colZ5.ReadOnly = True
        '
        'colZ4
        '
        Me.colZ4.HeaderText = "Z4"
        Me.colZ4.Name = "colZ4"
        Me.colZ4.ReadOnly = True
        '
        'colZ3
        '
        Me.colZ3.HeaderText = "Z3"
        Me.colZ3.Name = "colZ3"
        Me.colZ3.ReadOnly = True
        '
        'colZ2
        '
        Me.colZ2.HeaderText = "Z2"
        Me.colZ2.Name = "colZ2"
        Me.colZ2.ReadOnly = True
        '
        'colZ1
        '
        Me.colZ1.HeaderText = "Z1"
        Me.colZ1.Name = "colZ1"
        Me.colZ1.ReadOnly = True
        '
        'FormDataAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.dgvResult)
        Me.Controls.Add(Me.lblPatient)
        Me.MinimizeBox = False
        Me.Name = "FormDataAnalysis"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "分析结果"
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend lblPatient As System.Windows.Forms.Label
    Friend dgvResult As System.Windows.Forms.DataGridView
    Friend colNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colStart As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colEnd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colDuration As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colMaxPh As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colMinPh As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colAvePh As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colAcidType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colRefluxType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colZ6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colZ5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colZ4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colZ3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colZ2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend colZ1 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
