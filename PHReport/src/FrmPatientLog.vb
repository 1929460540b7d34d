' Prepares and edits the diagnosis text of a pH/impedance report. IniParameter checks the caller's
' arrays and copies patient data, analysis tables and the study id into the shared strPatientInfo
' and studyId before the form is shown, so it must run first and return True. FrmPatientLog_Load
' then fills the text boxes from that shared state, or from the stored diagnose report when a
' study id exists. TSMSave_Click writes the edited text back to the database, or only to
' strPatientInfo when there is no study id. TSMPrintPreview_Click hands the current text to
' FrmPrint.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO
Imports System.Runtime.InteropServices

Public Class FrmPatientLog
    Public doctorName As String          'PH Report界面获取操作医生姓名
    Public szReportAETDescription As String         'PH Report界面获取自动描述

    ''' <summary>
    ''' Keeps the catheter type passed to IniParameter; it is assigned before the medHopkins and
    ''' normal-value checks, so it is set even when a later check fails.
    ''' </summary>
    Dim sCatheterType As String
    Dim szReportResult As String
    Dim szReportDescription As String

    ''' <summary>
    ''' Set in IniParameter when impedanceRefluxResult has at most one row; nothing resets it to
    ''' False, so it stays True for later calls on the same form.
    ''' </summary>
    Dim impedanceRefluxBool As Boolean = False
    ''' <summary>
    ''' Set in IniParameter when patientLogs has at most one row; like impedanceRefluxBool, nothing
    ''' resets it.
    ''' </summary>
    Dim logBool As Boolean = False

    Public Function IniParameter(ByVal allPatientInfo() As String, ByVal continueRecordingTime() As String,
                                 ByVal refluxAnalysis(,) As String, ByVal deMessterAnalysis() As String, ByVal impedanceReflux(,) As String,
                                 ByVal impedanceRefluxResult(,) As String, ByVal refluxSymptomCommonName() As String,
                                 ByVal refluxSymptomCommon(,) As String, ByVal refluxSymptomSI(,) As String,
                                 ByVal refluxSymptomSSI(,) As String, ByVal refluxSymptomSAP(,) As String,
                                 ByVal refluxResultNormalValue1(,) As String, ByVal refluxResultNormalValue2(,) As String,
                                 ByVal medHopkins(,) As String, ByVal patientLogs(,) As String, ByVal catheterType As String,
                                 ByVal impedanceRefluxResult_GAS(,) As String, ByVal sDiagnosticDescription As String, ByVal sDiagnosticResults As String, ByVal iAdultOrChild As Integer) As Boolean

        ' Each failed check shows a message and returns False. The one-dimensional arrays must
        ' match their length exactly, while the two-dimensional tables only need at least the
        ' required rows and columns, so larger tables pass.
        If allPatientInfo.Length <> 16 Then
            MessageBox.Show("allPatientInfo 数组长度不够，必须初始化为 allPatientInfo(16) ！")
            Return False
        ElseIf continueRecordingTime.Length <> 4 Then
            MessageBox.Show("continueRecordingTime 数组长度不够，必须初始化为 allPatientInfo(3) ！")
            Return False
        ElseIf refluxAnalysis.GetLength(0) < 7 OrElse refluxAnalysis.GetLength(1) < 5 Then
            MessageBox.Show("refluxAnalysis 数组长度不够，必须初始化为 refluxAnalysis(6,4) ！")
            Return False
        ElseIf deMessterAnalysis.Length <> 6 Then
            MessageBox.Show("deMessterAnalysis 数组长度不够，必须初始化为 deMessterAnalysis(5) ！")
            Return False
        ElseIf impedanceReflux.GetLength(0) < 4 OrElse impedanceReflux.GetLength(1) < 4 Then
            MessageBox.Show("impedanceReflux 数组长度不够，必须初始化为 impedanceReflux(3,3) ！")
            Return False
        End If
        ' An empty or one-row reflux result only sets a flag; the column count, which must be
        ' exactly 10, is what can reject it.
        If impedanceRefluxResult.GetLength(0) <= 1 Then
            Me.impedanceRefluxBool = True
        End If
        If impedanceRefluxResult.GetLength(1) <> 10 Then
            MessageBox.Show("反流数据不完整，无法创建报告 ！")
            Return False
        End If
        sCatheterType = catheterType

        If medHopkins.GetLength(0) < 4 OrElse medHopkins.GetLength(1) < 13 Then
            MessageBox.Show("medHopkins 数组长度不够，必须初始化为 medHopkins(3,12) ！")
            Return False
        ElseIf refluxResultNormalValue1.GetLength(0) < 3 OrElse refluxResultNormalValue1.GetLength(1) < 5 Then
            MessageBox.Show("refluxResultNormalValue1 数组长度不够，必须初始化为 refluxResultNormalValue1(2,4) ！")
            Return False
        ElseIf refluxResultNormalValue2.GetLength(0) < 3 OrElse refluxResultNormalValue2.GetLength(1) < 3 Then
            MessageBox.Show("refluxResultNormalValue2 数组长度不够，必须初始化为 refluxResultNormalValue2(2,2) ！")
            Return False
        End If
        ' A log table with at most one row is allowed and only raises logBool.
        If patientLogs.GetLength(0) <= 1 Then
            Me.logBool = True
        End If

        ' Indexes 0 to 12 are copied before the picture path is checked, so a False return at the
        ' next check still leaves these fields changed in strPatientInfo.
        strPatientInfo.HzNum = allPatientInfo(0)
        strPatientInfo.HospNum = allPatientInfo(1)
        strPatientInfo.DetectionDate = allPatientInfo(2)
        strPatientInfo.Names = allPatientInfo(3)
        strPatientInfo.Sex = allPatientInfo(4)
        strPatientInfo.Age = allPatientInfo(5)
        strPatientInfo.Heights = allPatientInfo(6)
        strPatientInfo.OpenDoctor = allPatientInfo(7)
        strPatientInfo.ApplyDoctor = allPatientInfo(8)
        strPatientInfo.ReportDoctor = allPatientInfo(9)
        strPatientInfo.ClSymptoms = allPatientInfo(10)
        strPatientInfo.MainSymptoms = allPatientInfo(11)
        strPatientInfo.MedSituation = allPatientInfo(12)

        ' A report cannot be built without the captured feature image, whose path is index 13.
        If allPatientInfo(13) = "" Then
            MessageBox.Show("未发现报告中特征图，请先截图!")
            Return False
        End If
        strPatientInfo.szphPicturePath = allPatientInfo(13)
        '获取studyId，通过studyId获取编辑的诊断结果和结论
        studyId = allPatientInfo(14)
        ' With a studyId, the stored report replaces the description and result. Without one, an
        ' empty description takes sDiagnosticResults, and the user is asked only if an existing
        ' description differs from it; Cancel keeps the old text.
        If Not String.IsNullOrEmpty(studyId) Then
            Dim studyBusiness = New ImpedanceBusiness.StudyBusiness()
            Dim diagnoseReportDt = studyBusiness.GetDiagnoseReportByID(studyId)
            If (Not diagnoseReportDt Is Nothing) AndAlso diagnoseReportDt.Rows.Count > 0 Then
                ' With ?. a null cell gives Nothing, while ToString on a database null gives an
                ' empty string.
                strPatientInfo.ReportDescription = diagnoseReportDt.Rows(0)("诊断结果")?.ToString()
                strPatientInfo.ReportResult = diagnoseReportDt.Rows(0)("诊断结论")?.ToString()
            End If
        ElseIf String.IsNullOrEmpty(strPatientInfo.ReportDescription) Then
            strPatientInfo.ReportDescription = sDiagnosticResults
        ElseIf Not String.IsNullOrEmpty(strPatientInfo.ReportDescription) _
            AndAlso strPatientInfo.ReportDescription <> sDiagnosticResults Then
            Dim res = MessageBox.Show("该检测已存在诊断结果，是否覆盖?", "操作提示",
                                      MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
            If res = DialogResult.OK Then
                strPatientInfo.ReportDescription = sDiagnosticResults
            End If
        End If
        ' The form-level copies are taken after the branch above, so they hold the stored or
        ' user-chosen text rather than the values passed in.
        szReportResult = strPatientInfo.ReportResult
        szReportDescription = strPatientInfo.ReportDescription
        ' The arrays are stored by reference, so the caller and strPatientInfo share the same
        ' array objects.
        strPatientInfo.szContinueRecordingTime = continueRecordingTime
        strPatientInfo.szRefluxAnalysis = refluxAnalysis
        strPatientInfo.szDeMessterAnalysis = deMessterAnalysis
        strPatientInfo.szImpedanceReflux = impedanceReflux
        strPatientInfo.szImpedanceRefluxResult = impedanceRefluxResult
        strPatientInfo.szImpedanceRefluxResult_GAS = impedanceRefluxResult_GAS
        strPatientInfo.szRefluxSymptomCommon = refluxSymptomCommon
        strPatientInfo.szRefluxSymptomSI = refluxSymptomSI
        strPatientInfo.szRefluxSymptomSSI = refluxSymptomSSI
        strPatientInfo.szRefluxSymptomSAP = refluxSymptomSAP
        strPatientInfo.szMedHopkins = medHopkins
        strPatientInfo.PatientLogs = patientLogs
        strPatientInfo.szRefluxResultNormalValue1 = refluxResultNormalValue1
        strPatientInfo.szRefluxResultNormalValue2 = refluxResultNormalValue2
        Return True
    End Function

    Public Sub FrmPatientLog_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' Clears the shared setup flag each time the form loads.
        frmSetupType = False


        txtHzNum.Text = strPatientInfo.HzNum
        txtHospNum.Text = strPatientInfo.HospNum
        ' A null date becomes empty. After Trim, everything from the last space on is dropped, so
        ' "d1 d2 t" shows as "d1 d2", while a value without a space is shown whole.
        Dim detectTime As String = If(strPatientInfo.DetectionDate, "").Trim
        txtDetectionDate.Text = If(detectTime.LastIndexOf(" "c) > 0, detectTime.Substring(0, detectTime.LastIndexOf(" "c)), detectTime)
        txtNames.Text = strPatientInfo.Names
        txtSex.Text = strPatientInfo.Sex
        txtAge.Text = strPatientInfo.Age
        txtHeights.Text = strPatientInfo.Heights
        txtClSymptoms.Text = strPatientInfo.ClSymptoms
        txtMainSymptoms.Text = strPatientInfo.MainSymptoms
        txtMedSituation.Text = strPatientInfo.MedSituation

        ' The automatic description survives only when a study id exists but no stored row is
        ' found; every other path below overwrites this box.
        If txtszReportDescription.Text = "" Then
            txtszReportDescription.Text = szReportAETDescription
        End If

        '通过studyid查询化检结论数据
        If Not String.IsNullOrEmpty(studyId) Then
            Dim studyBusiness = New ImpedanceBusiness.StudyBusiness()
            Dim diagnoseReportDt = studyBusiness.GetDiagnoseReportByID(studyId)
            If Not diagnoseReportDt Is Nothing AndAlso diagnoseReportDt.Rows.Count > 0 Then
                txtszReportDescription.Text = diagnoseReportDt.Rows(0)("诊断结果")?.ToString()
                txtszReportResult.Text = diagnoseReportDt.Rows(0)("诊断结论")?.ToString()
                txtDoctorAdvice.Text = diagnoseReportDt.Rows(0)("医生建议")?.ToString()
            End If
        Else
            ' Without a study id the boxes show what IniParameter or an earlier temporary save
            ' left in strPatientInfo, even if that is empty.
            txtszReportResult.Text = strPatientInfo.ReportResult
            txtszReportDescription.Text = strPatientInfo.ReportDescription
            txtDoctorAdvice.Text = strPatientInfo.DoctorAdvice
        End If
    End Sub

    Public Sub TSMSave_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Both the conclusion and the description must be non-empty before anything is saved; the
        ' advice box may stay empty.
        If txtszReportResult.Text = "" Then
            MessageBox.Show("请输入报告结论！")
            Exit Sub
        End If
        If txtszReportDescription.Text = "" Then
            MessageBox.Show("请输入报告描述！")
            Exit Sub
        End If
        ' Data opened without a study id cannot go to the database. After OK the text is kept only
        ' in strPatientInfo, so a later load in the same session shows it again. Cancel changes
        ' nothing.
        If String.IsNullOrEmpty(studyId) Then
            Dim result = MessageBox.Show("该数据是直接打开的外部数据只能临时保存，是否继续？", "询问", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
            If result = DialogResult.OK Then
                strPatientInfo.ReportResult = txtszReportResult.Text
                strPatientInfo.ReportDescription = txtszReportDescription.Text
                strPatientInfo.DoctorAdvice = txtDoctorAdvice.Text
                MessageBox.Show("保存成功！")
            End If
            Exit Sub
        End If
        Try
            Dim studyBusiness = New ImpedanceBusiness.StudyBusiness()
            ' The operating doctor's name comes from the public doctorName field, which the caller
            ' must set before saving.
            Dim result = studyBusiness.SetDiagnoseReportByID(strPatientInfo.HzNum, strPatientInfo.Names,
                                                              doctorName, txtszReportDescription.Text, txtszReportResult.Text, txtDoctorAdvice.Text, studyId)
            ' Only a positive return value counts as success; zero or a negative value shows the
            ' failure message.
            If result > 0 Then
                MessageBox.Show("保存成功！")
            Else
                MsgBox("保存失败!", MsgBoxStyle.Information, "提示")
            End If
        Catch ex As Exception
            ' Any exception from the business layer is shown with its message instead of being
            ' raised to the caller.
            MsgBox("保存失败!" & vbCrLf & "原因: " & ex.Message, MsgBoxStyle.Information, "提示")
            Exit Sub
        End Try
    End Sub

    Public Sub TSMPrintPreview_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Only the conclusion and description are passed on. The doctor's advice is not passed to
        ' the print form.
        Dim frmPrintObj As New FrmPrint
        frmPrintObj.szReportResult = txtszReportResult.Text
        frmPrintObj.szReportDescription = txtszReportDescription.Text

        ' ShowDialog blocks until the print form closes, and the Close call that follows then
        ' releases it.
        frmPrintObj.ShowDialog()
        frmPrintObj.Close()
    End Sub

    ''' <summary>
    ''' Loads a default conclusion and description from Report\ReportDes.xml under the program
    ''' folder; a missing file is ignored silently.
    ''' </summary>
    Private Sub xmlLoadDes()
        Dim xmlPath As String = Path.Combine(Application.StartupPath, "Report", "ReportDes.xml")
        If File.Exists(xmlPath) Then
            Try
                Dim xmlDoc As New XmlDocument()
                ' With no resolver, the XmlDocument does not fetch external DTDs or entities while
                ' loading.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(xmlPath)

                Dim xmlReader As New XmlNodeReader(xmlDoc)
                Dim id As String = ""
                ' The reader walks every node in document order. id holds the name of the last
                ' element opened and is not cleared at end tags, so each text node goes to the box
                ' named by the nearest preceding element.
                While xmlReader.Read()
                    Select Case (xmlReader.NodeType)
                        Case XmlNodeType.Element
                            id = xmlReader.Name
                            Exit Select
                        Case XmlNodeType.Text
                            Select Case id
                                Case "szReportResult"
                                    ' If the element appears more than once, the last text read is
                                    ' the one kept.
                                    txtszReportResult.Text = xmlReader.Value
                                    Exit Select
                                Case "szReportDescription"
                                    txtszReportDescription.Text = xmlReader.Value
                                    Exit Select
                            End Select
                            Exit Select
                    End Select
                End While
                ' Close is skipped when an exception is thrown. Load and read errors are shown in
                ' a message box and are not rethrown.
                xmlReader.Close()
            Catch ee As Exception
                MessageBox.Show(ee.Message.ToString(), "xmlLoad_Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

End Class
