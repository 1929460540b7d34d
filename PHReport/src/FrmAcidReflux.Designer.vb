<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAcidReflux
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAcidReflux))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.TSMPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.AxGRDisplayViewer1 = New AxgrproLib.AxGRDisplayViewer()
        Me.MenuStrip1.SuspendLayout()
        Me.panel1.SuspendLayout()
        CType(Me.AxGRDisplayViewer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMPrint, Me.TSMPrintPreview})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(735, 29)
        Me.MenuStrip1.TabIndex = 8
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'TSMPrint
        '
        Me.TSMPrint.Font = New System.Drawing.Font("Microsoft YaHei UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TSMPrint.Name = "TSMPrint"
        Me.TSMPrint.Size = New System.Drawing.Size(54, 25)
        Me.TSMPrint.Text = "打印"
        Me.TSMPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSMPrintPreview
        '
        Me.TSMPrintPreview.Font = New System.Drawing.Font("Microsoft YaHei UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TSMPrintPreview.Name = "TSMPrintPreview"
        Me.TSMPrintPreview.Size = New System.Drawing.Size(86, 25)
        Me.TSMPrintPreview.Text = "打印预览"
        Me.TSMPrintPreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'panel1
        '
        Me.panel1.Controls.Add(Me.AxGRDisplayViewer1)
        Me.panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panel1.Location = New System.Drawing.Point(0, 29)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(735, 596)
        Me.panel1.TabIndex = 9
        '
        'AxGRDisplayViewer1
        '
        Me.AxGRDisplayViewer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AxGRDisplayViewer1.Enabled = True
        Me.AxGRDisplayViewer1.Location = New System.Drawing.Point(0, 0)
        Me.AxGRDisplayViewer1.Name = "AxGRDisplayViewer1"
        Me.AxGRDisplayViewer1.OcxState = CType(resources.GetObject("AxGRDisplayViewer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxGRDisplayViewer1.Size = New System.Drawing.Size(735, 596)
        Me.AxGRDisplayViewer1.TabIndex = 8
        '
        'FrmAcidReflux
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(735, 625)
        Me.Controls.Add(Me.panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "FrmAcidReflux"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "查看酸反流特性"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.panel1.ResumeLayout(False)
        CType(Me.AxGRDisplayViewer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents TSMPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Private panel1 As System.Windows.Forms.Panel
    Friend WithEvents AxGRDisplayViewer1 As AxgrproLib.AxGRDisplayViewer
End Class
