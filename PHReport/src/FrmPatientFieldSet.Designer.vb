<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPatientFieldSet
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPatientFieldSet))
        Me.BtnDown = New System.Windows.Forms.Button
        Me.BtnUp = New System.Windows.Forms.Button
        Me.BtnSave = New System.Windows.Forms.Button
        Me.dgPatient = New System.Windows.Forms.DataGridView
        Me.fieldName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.require = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.reportShowing = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.showName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.sort = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlReport = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        CType(Me.dgPatient, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnDown
        '
        Me.BtnDown.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnDown.Location = New System.Drawing.Point(77, 16)
        Me.BtnDown.Name = "BtnDown"
        Me.BtnDown.Size = New System.Drawing.Size(63, 35)
        Me.BtnDown.TabIndex = 2
        Me.BtnDown.Text = "↓下移"
        Me.BtnDown.UseVisualStyleBackColor = True
        '
        'BtnUp
        '
        Me.BtnUp.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnUp.Location = New System.Drawing.Point(8, 16)
        Me.BtnUp.Name = "BtnUp"
        Me.BtnUp.Size = New System.Drawing.Size(63, 35)
        Me.BtnUp.TabIndex = 1
        Me.BtnUp.Text = "↑上移"
        Me.BtnUp.UseVisualStyleBackColor = True
        '
        'BtnSave
        '
        Me.BtnSave.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnSave.Image = Global.PH_Report.My.Resources.Resources.agenda
        Me.BtnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSave.Location = New System.Drawing.Point(333, 16)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(102, 35)
        Me.BtnSave.TabIndex = 0
        Me.BtnSave.Text = "  保存"
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'dgPatient
        '
        Me.dgPatient.AllowUserToAddRows = False
        Me.dgPatient.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Blue
        Me.dgPatient.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgPatient.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgPatient.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fieldName, Me.require, Me.reportShowing, Me.showName, Me.sort})
        Me.dgPatient.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgPatient.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgPatient.Location = New System.Drawing.Point(5, 37)
        Me.dgPatient.MultiSelect = False
        Me.dgPatient.Name = "dgPatient"
        Me.dgPatient.RowTemplate.Height = 23
        Me.dgPatient.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgPatient.Size = New System.Drawing.Size(461, 546)
        Me.dgPatient.TabIndex = 31
        '
        'fieldName
        '
        Me.fieldName.DataPropertyName = "fieldName"
        Me.fieldName.HeaderText = "字段名称"
        Me.fieldName.Name = "fieldName"
        Me.fieldName.ReadOnly = True
        Me.fieldName.Width = 150
        '
        'require
        '
        Me.require.DataPropertyName = "require"
        Me.require.HeaderText = "是否必须"
        Me.require.Name = "require"
        Me.require.ReadOnly = True
        Me.require.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.require.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.require.Visible = False
        '
        'reportShowing
        '
        Me.reportShowing.DataPropertyName = "reportShowing"
        Me.reportShowing.HeaderText = "报告显示"
        Me.reportShowing.Name = "reportShowing"
        Me.reportShowing.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.reportShowing.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.reportShowing.Width = 90
        '
        'showName
        '
        Me.showName.DataPropertyName = "showName"
        Me.showName.HeaderText = "显示名称"
        Me.showName.Name = "showName"
        Me.showName.Width = 150
        '
        'sort
        '
        Me.sort.DataPropertyName = "sort"
        Me.sort.HeaderText = "排序"
        Me.sort.Name = "sort"
        Me.sort.ReadOnly = True
        Me.sort.Visible = False
        '
        'pnlReport
        '
        Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReport.Location = New System.Drawing.Point(471, 0)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(232, 656)
        Me.pnlReport.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(7, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(197, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "说明：红色字体项报告显示不能更改"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(5, 5)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(461, 32)
        Me.Panel3.TabIndex = 30
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.dgPatient)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel1.Size = New System.Drawing.Size(471, 656)
        Me.Panel1.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.BtnDown)
        Me.Panel2.Controls.Add(Me.BtnUp)
        Me.Panel2.Controls.Add(Me.BtnSave)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(5, 583)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(461, 68)
        Me.Panel2.TabIndex = 29
        '
        'FrmPatientFieldSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(703, 656)
        Me.Controls.Add(Me.pnlReport)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmPatientFieldSet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "患者信息字段设置"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgPatient, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnDown As System.Windows.Forms.Button
    Friend WithEvents BtnUp As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents dgPatient As System.Windows.Forms.DataGridView
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents fieldName As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents require As System.Windows.Forms.DataGridViewCheckBoxColumn
    Private WithEvents reportShowing As System.Windows.Forms.DataGridViewCheckBoxColumn
    Private WithEvents showName As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents sort As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
