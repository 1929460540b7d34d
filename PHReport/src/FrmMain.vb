''' <summary>
''' Main menu: each button opens one of the program's forms as a separate non-modal window, and the
''' print and patient-log buttons first set Module1.frmSetupType to False.
''' </summary>
Public Class FrmMain

    Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Module1.frmSetupType = False
        Dim frmPrint As FrmPrint = New FrmPrint()
        frmPrint.Show()
    End Sub

    Sub btnSetup_Click(sender As Object, e As EventArgs) Handles btnSetup.Click
        Dim frmSet As FrmSetup = New FrmSetup()
        frmSet.Show()
    End Sub

    Sub btnPatientLog_Click(sender As Object, e As EventArgs) Handles btnPatientLog.Click
        Module1.frmSetupType = False
        Dim frmPatLog As FrmPatientLog = New FrmPatientLog()
        frmPatLog.Show()
    End Sub

    ''' <summary>
    ''' No IniParameter call is made here, so the report lists no episodes.
    ''' </summary>
    Sub btnAcidReflux_Click(sender As Object, e As EventArgs) Handles btnAcidReflux.Click
        Dim frmPatLog As FrmAcidReflux = New FrmAcidReflux()
        frmPatLog.Show()
    End Sub
End Class
