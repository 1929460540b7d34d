<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPrint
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPrint))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.TSMPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.AxGRPrintViewer1 = New AxgrproLib.AxGRPrintViewer()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.AxGRPrintViewer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMPrint, Me.TSMPrintPreview})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(878, 28)
        Me.MenuStrip1.TabIndex = 7
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'TSMPrint
        '
        Me.TSMPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TSMPrint.Name = "TSMPrint"
        Me.TSMPrint.Size = New System.Drawing.Size(53, 24)
        Me.TSMPrint.Text = "打印"
        Me.TSMPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        AddHandler Me.TSMPrint.Click, AddressOf Me.TSMPrint_Click
        '
        'TSMPrintPreview
        '
        Me.TSMPrintPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TSMPrintPreview.Name = "TSMPrintPreview"
        Me.TSMPrintPreview.Size = New System.Drawing.Size(85, 24)
        Me.TSMPrintPreview.Text = "导出报告"
        Me.TSMPrintPreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        AddHandler Me.TSMPrintPreview.Click, AddressOf Me.TSMPrintPreview_Click
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(0, 12)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(10, 4)
        Me.CheckedListBox1.TabIndex = 6
        Me.CheckedListBox1.Visible = False
        '
        'AxGRPrintViewer1
        '
        Me.AxGRPrintViewer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AxGRPrintViewer1.Enabled = True
        Me.AxGRPrintViewer1.Location = New System.Drawing.Point(0, 28)
        Me.AxGRPrintViewer1.Name = "AxGRPrintViewer1"
        Me.AxGRPrintViewer1.OcxState = CType(resources.GetObject("AxGRPrintViewer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxGRPrintViewer1.Size = New System.Drawing.Size(878, 650)
        Me.AxGRPrintViewer1.TabIndex = 8
        '
        'FrmPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(878, 678)
        Me.Controls.Add(Me.AxGRPrintViewer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "FrmPrint"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "打印"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        AddHandler Me.Load, AddressOf Me.Form1_Load
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.AxGRPrintViewer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend TSMPrint As System.Windows.Forms.ToolStripMenuItem
    Friend TSMPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend AxGRPrintViewer1 As AxgrproLib.AxGRPrintViewer
End Class
