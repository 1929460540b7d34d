<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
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
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnSetup = New System.Windows.Forms.Button()
        Me.btnPatientLog = New System.Windows.Forms.Button()
        Me.btnAcidReflux = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Font = New System.Drawing.Font("宋体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnPrint.Location = New System.Drawing.Point(60, 41)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(190, 42)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.Text = "打印 * 打印预览"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnSetup
        '
        Me.btnSetup.Font = New System.Drawing.Font("宋体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSetup.Location = New System.Drawing.Point(60, 104)
        Me.btnSetup.Name = "btnSetup"
        Me.btnSetup.Size = New System.Drawing.Size(190, 44)
        Me.btnSetup.TabIndex = 1
        Me.btnSetup.Text = "阻抗报表设置"
        Me.btnSetup.UseVisualStyleBackColor = True
        '
        'btnPatientLog
        '
        Me.btnPatientLog.Font = New System.Drawing.Font("宋体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnPatientLog.Location = New System.Drawing.Point(60, 169)
        Me.btnPatientLog.Name = "btnPatientLog"
        Me.btnPatientLog.Size = New System.Drawing.Size(190, 49)
        Me.btnPatientLog.TabIndex = 2
        Me.btnPatientLog.Text = "报表描述和结论"
        Me.btnPatientLog.UseVisualStyleBackColor = True
        '
        'btnAcidReflux
        '
        Me.btnAcidReflux.Font = New System.Drawing.Font("宋体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnAcidReflux.Location = New System.Drawing.Point(60, 245)
        Me.btnAcidReflux.Name = "btnAcidReflux"
        Me.btnAcidReflux.Size = New System.Drawing.Size(190, 47)
        Me.btnAcidReflux.TabIndex = 3
        Me.btnAcidReflux.Text = "酸反流特性"
        Me.btnAcidReflux.UseVisualStyleBackColor = True
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(303, 339)
        Me.Controls.Add(Me.btnSetup)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnAcidReflux)
        Me.Controls.Add(Me.btnPatientLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "阻抗报表"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnSetup As System.Windows.Forms.Button
    Friend WithEvents btnPatientLog As System.Windows.Forms.Button
    Friend WithEvents btnAcidReflux As System.Windows.Forms.Button

End Class
