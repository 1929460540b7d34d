''' <summary>
''' Feeds one patient's pH and impedance reflux results into a grproLib report, shows it in an
''' embedded viewer and exports it. IniParameter must run before the form loads: it checks the shape
''' of each array, settles the diagnosis text and stores everything in the shared strPatientInfo,
''' and sCatheterType picks the settings file that Form1_Load reads. Form1_Load loads header
''' settings and a checked list of report bands from XML, opens the esophageal or LPR template,
''' wires the Initialize and FetchRecord events and starts the viewer. The viewer then calls the
''' handlers, which fill controls and turn the stored arrays into DataTables for each subreport. The
''' result counter gives the two symptom grids their columns once and in order, and subPrintPreview
''' writes a PDF into a MedHis report folder and records it, or falls back to an RTF save dialog.
''' </summary>
Public Class FrmPrint

    ''' <summary>
    ''' Main report: Form1_Load loads a template file into it, and the Initialize handlers and
    ''' export methods all work on it.
    ''' </summary>
    Dim Report As New grproLib.GridppReport

    ''' <summary>
    ''' Subreport handles. Form1_Load replaces these New instances with the subreports found by name
    ''' in the loaded template, and the Initialize and FetchRecord handlers are attached to those.
    ''' </summary>
    Dim RReportListRefluxResult As New grproLib.GridppReport
    Dim RReportListRefluxResult_GAS As New grproLib.GridppReport
    Dim RReportList As New grproLib.GridppReport
    Dim RReportListReflux As New grproLib.GridppReport
    Dim RReportListRefluxRelate As New grproLib.GridppReport
    ''' <summary>
    ''' When True, Form1_Load loads ph_report_LPR.grf and wires ReportInitialize_LRP instead of
    ''' ReportInitialize.
    ''' </summary>
    Dim isLRP As Boolean = False
    ''' <summary>
    ''' Set by the caller before the form loads; Form1_Load hides MenuStrip1 when it is True.
    ''' </summary>
    Public bToolbarHide As Boolean = False

    ''' <summary>
    ''' xmlLoad fills these from the text of same-named elements in Report\Report.xml, except
    ''' sCatheterType, which comes from IniParameter. Image names are joined onto folders under
    ''' Application.StartupPath.
    ''' </summary>
    Dim logoImg, signImg, signTxt, hospNameImg, txtHospName, sCatheterType, txtReportName As String
    ''' <summary>
    ''' Header switches read by the Initialize handlers; xmlLoad parses the ones it finds with
    ''' Boolean.Parse, and any it does not find stay False.
    ''' </summary>
    Dim RbLogoImgBool, RbImgBool, RbTextBool, RbSignPic, RbSignTxt, CkbLogo As Boolean
    ''' <summary>
    ''' Diagnosis conclusion and description. They are shown in the Result and ReportDes memo boxes
    ''' and passed to MedHis on PDF export.
    ''' </summary>
    Public szReportResult, szReportDescription As String
    '操作者
    Dim signImgOperator, signTxtOperator As String
    ''' <summary>
    ''' Operator signature switches: when CkbSignOperator is set, RbSignPicOperator takes precedence
    ''' over RbSignTxtOperator.
    ''' </summary>
    Dim CkbSignOperator, RbSignPicOperator, RbSignTxtOperator As Boolean
    ''' <summary>
    ''' Four flags that each Initialize run resets. Index 0 comes from the RF1 footer item and gates
    ''' the reflux symptom list. Indexes 1 to 3 come from SubDetailGrid items, gate the SI, SSI and
    ''' SAP groups, and together decide whether RF2 shows.
    ''' </summary>
    Dim refluxBool(3) As Boolean
    ''' <summary>
    ''' Nullable so xmlLoad can tell a missing CkbSign element from False; after a successful read,
    ''' a missing one becomes True.
    ''' </summary>
    Dim CkbSign As Nullable(Of Boolean) = Nothing
    ''' <summary>
    ''' True when impedanceRefluxResult has at most one row; the Initialize handlers then hide
    ''' header band RH6.
    ''' </summary>
    Dim impedanceRefluxBool As Boolean = False
    ''' <summary>
    ''' True when patientLogs has at most one row; the Initialize handlers then hide footer band
    ''' RF10.
    ''' </summary>
    Dim logBool As Boolean = False
    ''' <summary>
    ''' Returns False after a message box as soon as a checked array fails its shape test or the
    ''' picture path is empty. The minimum sizes match the fixed index loops in ReportInitialize. On
    ''' success it stores the arrays in strPatientInfo and settles the diagnosis text. It must be
    ''' called before the form loads, because Form1_Load uses sCatheterType and the handlers read
    ''' strPatientInfo.
    ''' </summary>
    Public Function IniParameter(ByVal allPatientInfo() As String, ByVal continueRecordingTime() As String,
                                      ByVal refluxAnalysis(,) As String, ByVal deMessterAnalysis() As String,
                                      ByVal impedanceReflux(,) As String, ByVal impedanceRefluxResult(,) As String,
                                      ByVal refluxSymptomCommonName() As String, ByVal refluxSymptomCommon(,) As String,
                                      ByVal refluxSymptomSI(,) As String, ByVal refluxSymptomSSI(,) As String,
                                      ByVal refluxSymptomSAP(,) As String, ByVal refluxResultNormalValue1(,) As String,
                                      ByVal refluxResultNormalValue2(,) As String,
                                      ByVal medHopkins(,) As String, ByVal patientLogs(,) As String, catheterType As String,
                                      ByVal impedanceRefluxResult_GAS(,) As String, ByVal sDiagnosticDescription As String, ByVal sDiagnosticResults As String,
                                      ByVal iAdultOrChild As Integer, ByVal refluxAnalysis2(,) As String
                                     ) As Boolean
        ' A report handed its data is not the settings preview, whatever FrmSetup left set.
        frmSetupType = False
        '判断开入的参数是否齐全
        If allPatientInfo.Length <> 16 Then
            ' Exit Function leaves the Boolean result at its default, False, so every failed check
            ' reports failure to the caller.
            MessageBox.Show("allPatientInfo 数组长度不够，必须初始化为 allPatientInfo(16) ！")
            Exit Function
        End If
        ' Exact lengths are required here and for allPatientInfo and deMessterAnalysis; the
        ' two-dimensional arrays only need at least the given size in each dimension.
        If continueRecordingTime.Length <> 4 Then
            MessageBox.Show("continueRecordingTime 数组长度不够，必须初始化为 allPatientInfo(3) ！")
            Exit Function
        End If
        ' At least 7 by 5, the range ReportInitialize walks to fill Acid00 to Acid64.
        If refluxAnalysis.GetLength(0) < 7 OrElse refluxAnalysis.GetLength(1) < 5 Then
            MessageBox.Show("refluxAnalysis 数组长度不够，必须初始化为 refluxAnalysis(6,4) ！")
            Exit Function
        End If
        If deMessterAnalysis.Length <> 6 Then
            MessageBox.Show("deMessterAnalysis 数组长度不够，必须初始化为 deMessterAnalysis(5) ！")
            Exit Function
        End If
        If impedanceReflux.GetLength(0) < 4 OrElse impedanceReflux.GetLength(1) < 4 Then
            MessageBox.Show("impedanceReflux 数组长度不够，必须初始化为 impedanceReflux(3,3) ！")
            Exit Function
        End If
        ' Computed before the width check; zero or one row counts as no impedance data for band
        ' RH6.
        impedanceRefluxBool = (impedanceRefluxResult.GetLength(0) <= 1)
        ' Exactly ten columns, one for each field of the DataTable that ReportFetchRecord builds.
        If impedanceRefluxResult.GetLength(1) <> 10 Then
            MessageBox.Show("反流数据不完整，无法创建报告 ！")
            Exit Function
        End If

        ' The field takes catheterType only while it is empty, so later calls on the same form
        ' keep the first catheter type.
        If String.IsNullOrEmpty(sCatheterType) Then
            Me.sCatheterType = catheterType
        End If
        ' ReportInitialize reads rows 0 to 3 and columns 0 to 12 of this array into the Hop
        ' controls.
        If medHopkins.GetLength(0) < 4 OrElse medHopkins.GetLength(1) < 13 Then
            MessageBox.Show("medHopkins 数组长度不够，必须初始化为 medHopkins(3,12) ！")
            Exit Function
        End If
        If refluxResultNormalValue1.GetLength(0) < 3 OrElse refluxResultNormalValue1.GetLength(1) < 5 Then
            MessageBox.Show("refluxResultNormalValue1 数组长度不够，必须初始化为 refluxResultNormalValue1(2,4) ！")
            Exit Function
        End If
        If refluxResultNormalValue2.GetLength(0) < 3 OrElse refluxResultNormalValue2.GetLength(1) < 3 Then
            MessageBox.Show("refluxResultNormalValue2 数组长度不够，必须初始化为 refluxResultNormalValue2(2,2) ！")
            Exit Function
        End If
        ' Only the row count is tested here; LogListFetchRecord separately requires at least six
        ' columns before it reads the logs.
        logBool = (patientLogs.GetLength(0) <= 1)

        '成人0 儿童1
        Module1.iAdultOrChild = iAdultOrChild

        ' Indexes 0 to 12 map in order onto patient fields; index 13 is the screenshot path, 14
        ' the study ID and 15 the apply ID.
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

        ' An empty path stops here, before studyId and the diagnosis are touched; the Initialize
        ' handlers later load this file into PicBox1.
        If allPatientInfo(13) = "" Then
            MessageBox.Show("未发现报告中特征图，请先截图!")
            Return (False)
        Else
            strPatientInfo.szphPicturePath = allPatientInfo(13)
        End If

        ' studyId is also used by xmlLoadDes and by the MedHis record written on PDF export.
        studyId = allPatientInfo(14)
        strPatientInfo.ApplyID = allPatientInfo(15)
        ' With a study ID, the diagnosis stored in the database wins and the caller's
        ' sDiagnosticDescription and sDiagnosticResults are ignored. If no row comes back, the
        ' text in strPatientInfo stays as it was.
        If Not String.IsNullOrEmpty(studyId) Then

            Dim studyBusiness As New ImpedanceBusiness.StudyBusiness()
            Dim dtStudy As DataTable = studyBusiness.GetDiagnoseReportByID(studyId)

            ' A DBNull column value becomes an empty string through ToString.
            If dtStudy IsNot Nothing AndAlso dtStudy.Rows.Count > 0 Then '有数据

                strPatientInfo.ReportDescription = dtStudy.Rows(0)("诊断结果")?.ToString
                strPatientInfo.ReportResult = dtStudy.Rows(0)("诊断结论")?.ToString

            End If
        Else
            ' Without a study ID, an empty current description takes the caller's pair. A
            ' non-empty one that differs in either part asks the user first. An identical pair
            ' passes through unchanged.
            If String.IsNullOrEmpty(strPatientInfo.ReportDescription) Then
                strPatientInfo.ReportDescription = sDiagnosticDescription
                strPatientInfo.ReportResult = sDiagnosticResults
            ElseIf Not String.IsNullOrEmpty(strPatientInfo.ReportDescription) AndAlso (strPatientInfo.ReportDescription <> sDiagnosticDescription OrElse strPatientInfo.ReportResult <> sDiagnosticResults) Then
                ' Only OK overwrites; Cancel keeps the existing description and result, and the
                ' dialog also appears when only the result differs.
                If MessageBox.Show("该检测已存在诊断结果，是否覆盖?", "操作提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                    strPatientInfo.ReportDescription = sDiagnosticDescription
                    strPatientInfo.ReportResult = sDiagnosticResults
                End If
            End If

        End If
        ' Copied into the public fields that the Initialize handler and the exports read, so a
        ' later reassignment in strPatientInfo does not reach the report.
        szReportResult = strPatientInfo.ReportResult
        szReportDescription = strPatientInfo.ReportDescription

        ' The arrays below are stored as given. Callers must size refluxAnalysis2 at least 7 by 5,
        ' refluxSymptomCommon at least 7 columns, and SI, SSI, SAP and impedanceRefluxResult_GAS
        ' at least 5, 5, 5 and 10 columns, because the handlers index them with fixed bounds.
        strPatientInfo.szContinueRecordingTime = continueRecordingTime
        strPatientInfo.szRefluxAnalysis = refluxAnalysis
        strPatientInfo.szRefluxAnalysis2 = refluxAnalysis2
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
        ' Reaching here means every checked array had the required shape and a screenshot path was
        ' given.
        Return True
    End Function

    ''' <summary>
    ''' 读取报告设置，载入模板（食管或咽喉），挂接报表事件，并在查看器中显示报告。
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' Settings must be read before the template loads and before Start, because the Initialize
        ' handlers read these fields and CheckedListBox1. xmlLoadDetail needs the sCatheterType
        ' set by IniParameter to build its file name.
        xmlLoad()
        xmlLoadDetail(sCatheterType)
        SetDefaultReportPatient()
        MenuStrip1.Visible = Not bToolbarHide

        ' The template file sits beside the executable, and isLRP picks between the two.
        Report.LoadFromFile(System.IO.Path.Combine(Application.StartupPath, If(isLRP, "ph_report_LPR.grf", "ph_report.grf")))
        ' Subreports are looked up by control name in the template, so renaming one there means
        ' changing the name here too.
        RReportListRefluxResult = Report.ControlByName("SubRefluxResult").AsSubReport.Report
        RReportListRefluxResult_GAS = Report.ControlByName("SubRefluxResultGAS").AsSubReport.Report
        RReportList = Report.ControlByName("SubLogList").AsSubReport.Report
        RReportListReflux = Report.ControlByName("SubRefluxList").AsSubReport.Report
        RReportListRefluxRelate = Report.ControlByName("SubRefluxRelateList").AsSubReport.Report

        ' Only one Initialize handler is attached, matching the template just loaded, since the
        ' two handlers fill different control sets.
        If isLRP Then
            AddHandler Report.Initialize, AddressOf ReportInitialize_LRP
        Else
            AddHandler Report.Initialize, AddressOf ReportInitialize
        End If
        AddHandler Report.ShowPreviewWnd, AddressOf ReportShowPreviewWnd
        AddHandler Report.ExportBegin, AddressOf Report_ExportBegin
        AddHandler Report.ExportEnd, AddressOf Report_ExportEnd
        ' FetchRecord handlers supply each subreport's rows; the two symptom lists also get
        ' Initialize handlers that build their grid columns at run time.
        AddHandler RReportListRefluxResult.FetchRecord, AddressOf ReportFetchRecord
        AddHandler RReportListRefluxResult_GAS.FetchRecord, AddressOf ReportFetchRecord_GAS
        AddHandler RReportList.FetchRecord, AddressOf LogListFetchRecord
        AddHandler RReportListReflux.Initialize, AddressOf RefluxListInitialize
        AddHandler RReportListReflux.FetchRecord, AddressOf RefluxListFetchRecord
        AddHandler RReportListRefluxRelate.Initialize, AddressOf RefluxRelateListInitialize
        AddHandler RReportListRefluxRelate.FetchRecord, AddressOf RefluxRelateListFetchRecord

        ' Start generates the report, so every handler must already be attached at this point.
        AxGRPrintViewer1.Report = Report
        AxGRPrintViewer1.Start()
    End Sub

    ''' <summary>
    ''' Both export hooks are attached in Form1_Load but take no action.
    ''' </summary>
    Private Sub Report_ExportEnd(ByVal pOptionObject As grproLib.IGRExportOption)

    End Sub

    Private Sub Report_ExportBegin(ByVal pOptionObject As grproLib.IGRExportOption)

    End Sub


    ''' <summary>
    ''' Fills the esophageal template. With real data (frmSetupType False) it sets the logo,
    ''' hospital name, title, signatures, patient block, result tables, scores and screenshot. In
    ''' every case it then applies band visibility from the checked list, so the settings preview
    ''' still reflects the configured layout.
    ''' </summary>
    Private Sub ReportInitialize()

        '报告页眉
        If Not frmSetupType Then

            ' The logo file name comes from xmlLoad and is resolved under the LogoImg folder in
            ' the startup directory.
            If CkbLogo OrElse RbLogoImgBool Then
                Report.ControlByName("FileLogoPicBox").AsPictureBox.LoadFromFile(Application.StartupPath & "\LogoImg\" & logoImg)
            End If

            ' RbImgBool and RbTextBool each hide the other element; if both are False, the text
            ' and the picture both keep their template state.
            If RbImgBool Then
                Report.ControlByName("HospText").AsStaticBox.Visible = False
                Report.ControlByName("PicHospName").AsPictureBox.ImageFile = Application.StartupPath & "\HospNameImg\" & hospNameImg
            End If

            If RbTextBool Then
                Report.ControlByName("HospText").AsStaticBox.Text = txtHospName
                Report.ControlByName("PicHospName").AsPictureBox.Visible = False
            End If

            '修改报告名称
            Report.ControlByName("ReportName").AsStaticBox.Text = If(txtReportName, "").Replace("@", "食管")

            '报告的医生签名
            If CkbSign = True Then
                ' A picture signature takes precedence; when neither radio is set, the signature
                ' controls keep their template state.
                If RbSignPic Then
                    Report.ControlByName("FileSignPicBox").AsPictureBox.LoadFromFile(Application.StartupPath & "\doctorSignImg\" & signImg)
                    Report.ControlByName("FileSignPicBox").AsPictureBox.Visible = True
                ElseIf RbSignTxt Then
                    Report.ControlByName("FileSignPicBox").AsPictureBox.Visible = False
                    Report.ControlByName("StaticBox290").AsStaticBox.Text = "医生签名：" & signTxt
                End If
            Else
                ' Also reached when CkbSign is Nothing, because Nothing = True is not True inside
                ' If.
                Report.ControlByName("FileSignPicBox").AsPictureBox.Visible = False
                Report.ControlByName("StaticBox290").AsStaticBox.Visible = False
            End If


            '操作者
            If CkbSignOperator Then

                ' The operator label is made visible before the picture or text choice; with
                ' neither radio set, it keeps its template text. When CkbSignOperator is False,
                ' nothing here changes.
                Report.ControlByName("StaticBoxOperator").AsStaticBox.Visible = True
                If RbSignPicOperator Then
                    Report.ControlByName("PictureBoxOperator").AsPictureBox.ImageFile = Application.StartupPath & "\doctorSignImgOperator\" & signImgOperator
                    Report.ControlByName("PictureBoxOperator").AsPictureBox.Visible = True
                ElseIf RbSignTxtOperator Then
                    Report.ControlByName("PictureBoxOperator").AsPictureBox.Visible = False
                    Report.ControlByName("StaticBoxOperator").AsStaticBox.Text = "操作者签名：" & signTxtOperator
                End If
            End If
            ' i counts the shown patient fields and names the next slot, FH01 to FH18 via the "00"
            ' format (e.g. 3 gives FH03).
            Dim i As Integer = 0
            Dim patientBusiness As New ImpedanceBusiness.PatientBusiness
            ' This table also supplies the values of the fields below, always from its first row.
            Dim dtPatient As DataTable = patientBusiness.GetPatientByID(strPatientInfo.HzNum)
            Try
                ' A patient not yet in the database gets a row built from strPatientInfo and added
                ' to this in-memory table, so the fields below still show data. Any exception is
                ' swallowed and leaves the table as it was.
                If strPatientInfo.HzNum IsNot Nothing AndAlso dtPatient IsNot Nothing AndAlso dtPatient.Rows.Count = 0 Then
                    Dim mainSymptoms As String = strPatientInfo.MainSymptoms?.ToString
                    ' When the main symptom is "其它", the clinical diagnosis text is shown in its
                    ' place.
                    If mainSymptoms = "其它" Then
                        mainSymptoms = strPatientInfo.ClSymptoms?.ToString
                    End If
                    Dim row As DataRow = dtPatient.NewRow
                    row.Item("病人编号") = strPatientInfo.HzNum?.ToString
                    row.Item("病人名称") = strPatientInfo.Names?.ToString
                    row.Item("性别") = strPatientInfo.Sex?.ToString
                    ' An empty age is stored as "0".
                    row.Item("年龄") = If(String.IsNullOrEmpty(strPatientInfo.Age), "0", strPatientInfo.Age)
                    row.Item("临床诊断") = strPatientInfo.ClSymptoms?.ToString
                    row.Item("主要症状") = mainSymptoms
                    row.Item("用药情况") = strPatientInfo.MedSituation?.ToString
                    row.Item("住院号") = strPatientInfo.HospNum?.ToString
                    dtPatient.Rows.Add(row)
                End If
            Catch ex As Exception

            End Try

            ' Each row of GetPatientFields gives a field name, a display name and a reportShowing
            ' flag; the shown fields fill FH slots in row order.
            Dim dtPatientFields As DataTable = GetPatientFields()
            For ind As Integer = 0 To dtPatientFields.Rows.Count - 1
                If CBool(dtPatientFields.Rows(ind).Item("reportShowing")) Then
                    i = i + 1 '每显示一个，i计数加1

                    Dim patiFieldName As String = dtPatientFields.Rows(ind).Item("fieldName").ToString
                    ' The date is cut at its last space: a value shaped like "yyyy-MM-dd HH:mm:ss"
                    ' keeps only the date part, and a value with no space is kept whole.
                    If patiFieldName = "登记日期" Then
                        Dim detectionDateStr As String = ""
                        If strPatientInfo.DetectionDate IsNot Nothing Then
                            detectionDateStr = strPatientInfo.DetectionDate.ToString.Trim
                            detectionDateStr = If(detectionDateStr.LastIndexOf(" ") > 0, detectionDateStr.Substring(0, detectionDateStr.LastIndexOf(" ")), detectionDateStr)
                        End If
                        '登记日期时要从系统中截取时间段，数据库中保存的是日期和时间,"yyyy-MM-dd"
                        Report.ControlByName("FH" & i.ToString("00")).AsStaticBox.Text = dtPatientFields.Rows(ind).Item("showName").ToString & "：" & detectionDateStr
                        Continue For
                    End If

                    '将月龄、住院号分列出来
                    Dim showNameStr As String = If(patiFieldName = "年龄" AndAlso dtPatient.Rows.Count > 0 AndAlso dtPatient.Rows(0)("婴幼儿").ToString = "True",
                                "月龄", dtPatientFields.Rows(ind).Item("showName").ToString)
                    ' Values from the patient row are turned into text, and True/False become 是/否.
                    ' With no patient row, every field is blank. The label just above switches to
                    ' 月龄 for age when the row's 婴幼儿 column is True.
                    Dim patiFieldValue As String = If(dtPatient.Rows.Count = 0, "", dtPatient.Rows(0)(patiFieldName)).ToString.Replace("True", "是").Replace("False", "否")
                    ' The same "其它" substitution as above, applied to the stored row's clinical
                    ' diagnosis.
                    If patiFieldValue = "其它" AndAlso patiFieldName = "主要症状" Then
                        patiFieldValue = If(dtPatient.Rows.Count = 0, "", dtPatient.Rows(0)("临床诊断")).ToString
                    End If
                    Report.ControlByName("FH" & i.ToString("00")).AsStaticBox.Text = showNameStr & "：" & patiFieldValue
                End If
            Next


            ' Clears the unused slots so template text does not remain in them.
            For jj As Integer = i + 1 To 18 '都不显示的话，有18个信息
                Report.ControlByName("FH" & jj.ToString("00")).AsStaticBox.Text = ""
            Next

            ' Every three unused slots shrink the header by about one unit. The Double quotient is
            ' rounded to the nearest integer: with 10 fields shown, 8/3 = 2.67 becomes 3 and the
            ' height is 3.01; with 17 shown, 1/3 becomes 0 and it stays 6.01; with none shown it
            ' is 0.01.
            Dim length As Integer = (18 - i) / 3
            ' The patient band is addressed as ReportHeader index 2, and the box behind the
            ' patient block is resized to match it.
            Report.ReportHeader(2).Height = 6.01 - length
            Report.ControlByName("staticPatientALL").AsStaticBox.Height = 6.01 - length

            '诊断描述和结论
            Report.ControlByName("Result").AsMemoBox.Text = szReportResult
            ' These texts come from the public fields, not straight from strPatientInfo.
            Report.ControlByName("ReportDes").AsMemoBox.Text = szReportDescription

            '连续时段内的结果
            If Not strPatientInfo.szContinueRecordingTime Is Nothing Then
                ' One Mon control per element, Mon0 to Mon3 for the four required entries, each
                ' padded with a leading space.
                For q As Integer = 0 To strPatientInfo.szContinueRecordingTime.Length - 1
                    Report.ControlByName("Mon" & q.ToString()).AsStaticBox.Text = " " & strPatientInfo.szContinueRecordingTime(q)
                Next
            End If

            '反流分析
            If Not strPatientInfo.szRefluxAnalysis Is Nothing Then
                For ii As Integer = 0 To 6
                    For jj As Integer = 0 To 4
                        ' Cells holding "非数字" or "NaN" are skipped and keep the template's text.
                        ' Control names join row and column, e.g. row 3, column 2 is Acid32.
                        If strPatientInfo.szRefluxAnalysis(ii, jj) <> "非数字" AndAlso strPatientInfo.szRefluxAnalysis(ii, jj) <> "NaN" Then
                            Report.ControlByName("Acid" & ii.ToString() & jj.ToString()).AsStaticBox.Text = strPatientInfo.szRefluxAnalysis(ii, jj)
                        End If
                    Next
                Next
            End If


            ' Same filter for the second table into the Acid1 controls, e.g. row 0, column 4 is
            ' Acid104.
            If Not strPatientInfo.szRefluxAnalysis2 Is Nothing Then
                For ii As Integer = 0 To 6
                    For j As Integer = 0 To 4
                        If strPatientInfo.szRefluxAnalysis2(ii, j) <> "非数字" AndAlso strPatientInfo.szRefluxAnalysis2(ii, j) <> "NaN" Then
                            Report.ControlByName("Acid1" & ii.ToString() & j.ToString()).AsStaticBox.Text = strPatientInfo.szRefluxAnalysis2(ii, j)
                        End If
                    Next
                Next
            End If

            'De' Messer 分析
            If Not strPatientInfo.szDeMessterAnalysis Is Nothing Then
                ' The score is the plain sum of all deMessterAnalysis entries.
                Dim DeMessterSum As Double = 0
                For ii As Integer = 0 To strPatientInfo.szDeMessterAnalysis.Length - 1
                    ' A null entry, or any value containing "-", is replaced with "0.0" in the
                    ' stored array before display and summing. Example: "1.2", "-", "3.0", "0.5",
                    ' "2.0", "1.0" shows 0.0 for the second entry and totals 7.7.
                    If strPatientInfo.szDeMessterAnalysis(ii) Is Nothing OrElse strPatientInfo.szDeMessterAnalysis(ii).ToString.Contains("-") Then
                        strPatientInfo.szDeMessterAnalysis(ii) = "0.0"
                    End If
                    Report.ControlByName("Dem" & ii.ToString()).AsStaticBox.Text = strPatientInfo.szDeMessterAnalysis(ii)
                    If Not String.IsNullOrEmpty(strPatientInfo.szDeMessterAnalysis(ii)) Then
                        DeMessterSum += Convert.ToDouble(strPatientInfo.szDeMessterAnalysis(ii))
                    End If
                Next
                ' The unformatted total goes into StaticBox39.
                Report.ControlByName("StaticBox39").AsStaticBox.Text = DeMessterSum.ToString()
                ' When iAdultOrChild is 1 (child), the score title, caption and normal-value note
                ' are replaced.
                If iAdultOrChild = 1 Then
                    Report.ControlByName("StaticBox34").AsStaticBox.Text = "BOix-0cha评分"
                    Report.ControlByName("StaticBox292").AsStaticBox.Text = "BOix-0cha评分："
                    Report.ControlByName("StaticBox293").AsStaticBox.Text = "(正常值≤11.99)"
                End If
            End If

            'Impedance反流
            If Not strPatientInfo.szImpedanceReflux Is Nothing Then
                ' Fills Imp00 to Imp33 from the 4 by 4 array, with no NaN filter.
                For ii As Integer = 0 To 3
                    For j As Integer = 0 To 3
                        Report.ControlByName("Imp" & ii.ToString() & j.ToString()).AsStaticBox.Text = strPatientInfo.szImpedanceReflux(ii, j)
                    Next
                Next

            End If

            '反流正常值
            If Not strPatientInfo.szRefluxResultNormalValue1 Is Nothing Then
                ' The Ress controls take the 3 by 5 normal-value table; the Res controls below
                ' take the 3 by 3 one.
                For ii As Integer = 0 To 2
                    For j As Integer = 0 To 4
                        Report.ControlByName("Ress" & ii.ToString() & j.ToString()).AsStaticBox.Text = strPatientInfo.szRefluxResultNormalValue1(ii, j)
                    Next
                Next
            End If

            '反流正常值
            If Not strPatientInfo.szRefluxResultNormalValue2 Is Nothing Then
                For ii As Integer = 0 To 2
                    For j As Integer = 0 To 2
                        Report.ControlByName("Res" & ii.ToString() & j.ToString()).AsStaticBox.Text = strPatientInfo.szRefluxResultNormalValue2(ii, j)
                    Next
                Next
            End If

            'Hopkin
            If Not strPatientInfo.szMedHopkins Is Nothing Then
                For ii As Integer = 0 To 3
                    ' Each Hopkins row spreads its 13 columns over five controls: columns 0 to 1,
                    ' 2 to 4, 5 to 6, 7 to 9 and 10 to 12, joined with two spaces.
                    Report.ControlByName("Hop" & ii.ToString() & "0").AsStaticBox.Text = " " & strPatientInfo.szMedHopkins(ii, 0) & "  " & strPatientInfo.szMedHopkins(ii, 1)
                    Report.ControlByName("Hop" & ii.ToString() & "1").AsStaticBox.Text = " " & strPatientInfo.szMedHopkins(ii, 2) & "  " & strPatientInfo.szMedHopkins(ii, 3) & "  " & strPatientInfo.szMedHopkins(ii, 4)
                    Report.ControlByName("Hop" & ii.ToString() & "2").AsStaticBox.Text = " " & strPatientInfo.szMedHopkins(ii, 5) & "  " & strPatientInfo.szMedHopkins(ii, 6)
                    Report.ControlByName("Hop" & ii.ToString() & "3").AsStaticBox.Text = " " & strPatientInfo.szMedHopkins(ii, 7) & "  " & strPatientInfo.szMedHopkins(ii, 8) & "  " & strPatientInfo.szMedHopkins(ii, 9)
                    Report.ControlByName("Hop" & ii.ToString() & "4").AsStaticBox.Text = " " & strPatientInfo.szMedHopkins(ii, 10) & "  " & strPatientInfo.szMedHopkins(ii, 11) & "  " & strPatientInfo.szMedHopkins(ii, 12)
                Next
            End If

            ' The screenshot from allPatientInfo(13) is loaded and stretched to fill PicBox1.
            Report.ControlByName("PicBox1").AsPictureBox.LoadFromFile(strPatientInfo.szphPicturePath)
            Report.ControlByName("PicBox1").AsPictureBox.SizeMode = grproLib.GRPictureSizeMode.grpszmStretch
        End If

        '变量初始化
        For i As Integer = 0 To 3
            ' Flags are cleared before the loop, so an unchecked or absent item leaves its gate
            ' closed.
            refluxBool(i) = False
        Next
        Dim cloumn As ColumnInfo = Nothing
        Dim bEnable As Boolean = False
        Dim bImp As Boolean = False
        Report.ControlByName("StaticBox25").AsStaticBox.Text = "酸反流分析"
        ' The items come from xmlLoadDetail. m_Type picks what each check controls, and
        ' m_FieldName names the band or the flag index.
        For Each cloumn In CheckedListBox1.Items
            bEnable = CheckedListBox1.GetItemChecked(CheckedListBox1.Items.IndexOf(cloumn))
            Select Case cloumn.m_Type
                Case "RFooter"
                    ' The RF1 footer item also opens the main symptom list through refluxBool(0).
                    If cloumn.m_FieldName = "RF1" Then
                        bImp = bEnable
                        refluxBool(0) = bEnable
                    End If
                    Report.ReportFooter(cloumn.m_FieldName).Visible = bEnable
                Case "RHeader"
                    If cloumn.m_FieldName = "RH8" Then
                        ' RH8 shows only when it is checked and refluxAnalysis2 has a first cell;
                        ' only then is StaticBox25 retitled as the distal analysis, otherwise the
                        ' title set above stays.
                        bEnable = bEnable AndAlso strPatientInfo.szRefluxAnalysis2 IsNot Nothing AndAlso strPatientInfo.szRefluxAnalysis2(0, 0) IsNot Nothing
                        If bEnable Then
                            Report.ControlByName("StaticBox25").AsStaticBox.Text = "酸反流分析（远端）"
                        End If
                    End If
                    Report.ReportHeader(cloumn.m_FieldName).Visible = bEnable
                ' The PicBox item controls only the logo box's visibility; its image was loaded
                ' earlier.
                Case "PicBox"
                    Report.ControlByName("FileLogoPicBox").Visible = bEnable
                Case "SubDetailGrid"
                    ' m_FieldName must be an integer from 0 to 3; Integer.Parse throws on other
                    ' text, and a larger value falls outside refluxBool.
                    refluxBool(Integer.Parse(cloumn.m_FieldName)) = bEnable
            End Select
        Next
        ' RF2 shows when any of flags 1 to 3 is set, the same flags that gate the groups in
        ' RefluxRelateListFetchRecord.
        Report.ReportFooter("RF2").Visible = refluxBool(1) OrElse refluxBool(2) OrElse refluxBool(3)
        ' These data-driven hides run last, so they override a checked item.
        If impedanceRefluxBool Then
            Report.ReportHeader("RH6").Visible = False
        End If
        If logBool Then
            Report.ReportFooter("RF10").Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Counterpart for the LPR template. It puts 咽喉 in the title. It adds no patient row and does
    ''' no 月龄 or 是/否 handling. It skips the diagnosis memos and Hopkins. It leaves the signature
    ''' untouched when CkbSign is not True and writes the score with its normal range into
    ''' StaticBox39. It never toggles RF7 and takes logo visibility from CkbLogo.
    ''' </summary>
    Private Sub ReportInitialize_LRP()

        '报告页眉
        If Not frmSetupType Then
            If CkbLogo OrElse RbLogoImgBool Then
                ' Here the logo is assigned through ImageFile instead of LoadFromFile.
                Report.ControlByName("FileLogoPicBox").AsPictureBox.ImageFile = Application.StartupPath & "\LogoImg\" & logoImg
            End If

            If RbImgBool Then
                Report.ControlByName("HospText").AsStaticBox.Visible = False
                Report.ControlByName("PicHospName").AsPictureBox.ImageFile = Application.StartupPath & "\HospNameImg\" & hospNameImg
            End If

            If RbTextBool Then
                Report.ControlByName("HospText").AsStaticBox.Text = txtHospName
                Report.ControlByName("PicHospName").AsPictureBox.Visible = False
            End If

            '修改报告名称
            Report.ControlByName("ReportName").AsStaticBox.Text = If(txtReportName, "").Replace("@", "咽喉")

            '报告的医生签名
            If CkbSign = True Then
                If RbSignPic Then
                    Report.ControlByName("FileSignPicBox").AsPictureBox.ImageFile = Application.StartupPath & "\doctorSignImg\" & signImg
                    Report.ControlByName("FileSignPicBox").AsPictureBox.Visible = True
                ElseIf RbSignTxt Then
                    Report.ControlByName("FileSignPicBox").AsPictureBox.Visible = False
                    Report.ControlByName("StaticBox290").AsStaticBox.Text = "医生签名：" & signTxt
                End If
            End If

            '操作者
            If CkbSignOperator Then

                Report.ControlByName("StaticBoxOperator").AsStaticBox.Visible = True
                If RbSignPicOperator Then
                    Report.ControlByName("PictureBoxOperator").AsPictureBox.ImageFile = Application.StartupPath & "\doctorSignImgOperator\" & signImgOperator
                    Report.ControlByName("PictureBoxOperator").AsPictureBox.Visible = True
                ElseIf RbSignTxtOperator Then
                    Report.ControlByName("PictureBoxOperator").AsPictureBox.Visible = False
                    Report.ControlByName("StaticBoxOperator").AsStaticBox.Text = "操作者签名：" & signTxtOperator
                End If
            End If
            ' Unlike ReportInitialize, a patient missing from the database is not added here, so
            ' its fields stay blank.
            Dim i As Integer = 0
            Dim patientBusiness As New ImpedanceBusiness.PatientBusiness
            Dim dtPatient As DataTable = patientBusiness.GetPatientByID(strPatientInfo.HzNum)

            Dim dtPatientFields As DataTable = GetPatientFields()
            For ind As Integer = 0 To dtPatientFields.Rows.Count - 1
                If CBool(dtPatientFields.Rows(ind).Item("reportShowing")) Then
                    i = i + 1 '每显示一个，i计数加1

                    Dim patiFieldName As String = dtPatientFields.Rows(ind).Item("fieldName").ToString
                    If patiFieldName = "登记日期" Then
                        Dim detectionDateStr As String = ""
                        If strPatientInfo.DetectionDate IsNot Nothing Then
                            detectionDateStr = strPatientInfo.DetectionDate.ToString.Trim
                            detectionDateStr = If(detectionDateStr.LastIndexOf(" ") > 0, detectionDateStr.Substring(0, detectionDateStr.LastIndexOf(" ")), detectionDateStr)
                        End If
                        '登记日期时要从系统中截取时间段，数据库中保存的是日期和时间,"yyyy-MM-dd"
                        Report.ControlByName("FH" & i.ToString("00")).AsStaticBox.Text = dtPatientFields.Rows(ind).Item("showName").ToString & "：" & detectionDateStr
                        Continue For
                    End If

                    ' Raw database values are shown without the 是/否 translation or the "其它"
                    ' substitution.
                    Report.ControlByName("FH" & i.ToString("00")).AsStaticBox.Text = dtPatientFields.Rows(ind).Item("showName").ToString & "：" & If(dtPatient.Rows.Count = 0, "", dtPatient.Rows(0)(patiFieldName)).ToString
                End If
            Next

            For jj As Integer = i + 1 To 18 '都不显示的话，有18个信息
                Report.ControlByName("FH" & jj.ToString("00")).AsStaticBox.Text = ""
            Next

            ' Same shrinking rule as ReportInitialize: e.g. 12 fields shown give 6/3 = 2 and a
            ' height of 4.01.
            Dim length As Integer = (18 - i) / 3
            Report.ReportHeader(2).Height = 6.01 - length
            Report.ControlByName("staticPatientALL").AsStaticBox.Height = 6.01 - length

            '连续时段内的结果
            If Not strPatientInfo.szContinueRecordingTime Is Nothing Then
                For q As Integer = 0 To strPatientInfo.szContinueRecordingTime.Length - 1
                    Report.ControlByName("Mon" & q.ToString()).AsStaticBox.Text = " " & strPatientInfo.szContinueRecordingTime(q)
                Next
            End If

            '反流分析
            If Not strPatientInfo.szRefluxAnalysis Is Nothing Then
                For ii As Integer = 0 To 6
                    For jj As Integer = 0 To 4
                        If strPatientInfo.szRefluxAnalysis(ii, jj) <> "非数字" AndAlso strPatientInfo.szRefluxAnalysis(ii, jj) <> "NaN" Then
                            Report.ControlByName("Acid" & ii.ToString() & jj.ToString()).AsStaticBox.Text = strPatientInfo.szRefluxAnalysis(ii, jj)
                        End If
                    Next
                Next
            End If


            If Not strPatientInfo.szRefluxAnalysis2 Is Nothing Then
                For ii As Integer = 0 To 6
                    For j As Integer = 0 To 4
                        If strPatientInfo.szRefluxAnalysis2(ii, j) <> "非数字" AndAlso strPatientInfo.szRefluxAnalysis2(ii, j) <> "NaN" Then
                            Report.ControlByName("Acid1" & ii.ToString() & j.ToString()).AsStaticBox.Text = strPatientInfo.szRefluxAnalysis2(ii, j)
                        End If
                    Next
                Next
            End If

            'De' Messer 分析
            If Not strPatientInfo.szDeMessterAnalysis Is Nothing Then
                Dim DeMessterSum As Double = 0
                For ii As Integer = 0 To strPatientInfo.szDeMessterAnalysis.Length - 1
                    ' Same replacement with "0.0" as in ReportInitialize, applied to the stored
                    ' array.
                    If strPatientInfo.szDeMessterAnalysis(ii) Is Nothing OrElse strPatientInfo.szDeMessterAnalysis(ii).ToString.Contains("-") Then
                        strPatientInfo.szDeMessterAnalysis(ii) = "0.0"
                    End If

                    Report.ControlByName("Dem" & ii.ToString()).AsStaticBox.Text = strPatientInfo.szDeMessterAnalysis(ii)
                    If Not String.IsNullOrEmpty(strPatientInfo.szDeMessterAnalysis(ii)) Then
                        DeMessterSum += Convert.ToDouble(strPatientInfo.szDeMessterAnalysis(ii))
                    End If
                Next
                ' A child's total is written with the 11.99 limit, otherwise with the 14.72 limit;
                ' e.g. a sum of 7.7 reads "DeMeester评分：7.7(正常值＜14.72) ".
                If iAdultOrChild = 1 Then
                    Report.ControlByName("StaticBox34").AsStaticBox.Text = "BOix-0cha评分"
                    Report.ControlByName("StaticBox293").AsStaticBox.Text = "(正常值≤11.99)"
                    Report.ControlByName("StaticBox39").AsStaticBox.Text = "BOix-0cha评分：" & DeMessterSum.ToString() & "(正常值≤11.99) "
                Else
                    Report.ControlByName("StaticBox39").AsStaticBox.Text = "DeMeester评分：" & DeMessterSum.ToString() & "(正常值＜14.72) "
                End If
            End If

            'Impedance反流
            If Not strPatientInfo.szImpedanceReflux Is Nothing Then
                For ii As Integer = 0 To 3
                    For j As Integer = 0 To 3
                        Report.ControlByName("Imp" & ii.ToString() & j.ToString()).AsStaticBox.Text = strPatientInfo.szImpedanceReflux(ii, j)
                    Next
                Next

            End If

            '反流正常值
            If Not strPatientInfo.szRefluxResultNormalValue1 Is Nothing Then
                For ii As Integer = 0 To 2
                    For j As Integer = 0 To 4
                        Report.ControlByName("Ress" & ii.ToString() & j.ToString()).AsStaticBox.Text = strPatientInfo.szRefluxResultNormalValue1(ii, j)
                    Next
                Next
            End If

            '反流正常值
            If Not strPatientInfo.szRefluxResultNormalValue2 Is Nothing Then
                For ii As Integer = 0 To 2
                    For j As Integer = 0 To 2
                        Report.ControlByName("Res" & ii.ToString() & j.ToString()).AsStaticBox.Text = strPatientInfo.szRefluxResultNormalValue2(ii, j)
                    Next
                Next
            End If

            Report.ControlByName("PicBox1").AsPictureBox.LoadFromFile(strPatientInfo.szphPicturePath)
            Report.ControlByName("PicBox1").AsPictureBox.SizeMode = grproLib.GRPictureSizeMode.grpszmStretch
        End If

        '变量初始化
        For i As Integer = 0 To 3
            refluxBool(i) = False
        Next
        Dim cloumn As ColumnInfo = Nothing
        Dim bEnable As Boolean = False
        Dim bImp As Boolean = False

        For Each cloumn In CheckedListBox1.Items
            bEnable = CheckedListBox1.GetItemChecked(CheckedListBox1.Items.IndexOf(cloumn))
            Select Case cloumn.m_Type
                Case "RFooter"
                    If cloumn.m_FieldName = "RF1" Then
                        bImp = bEnable
                        refluxBool(0) = bEnable
                    End If
                    ' RF7 is skipped, so in this template it always keeps its template visibility.
                    If cloumn.m_FieldName <> "RF7" Then
                        Report.ReportFooter(cloumn.m_FieldName).Visible = bEnable
                    End If
                Case "RHeader"
                    Report.ReportHeader(cloumn.m_FieldName).Visible = bEnable
                Case "SubDetailGrid"
                    refluxBool(Integer.Parse(cloumn.m_FieldName)) = bEnable
            End Select
        Next
        ' Logo visibility follows CkbLogo directly here; this handler has no PicBox case.
        Report.ControlByName("FileLogoPicBox").Visible = CkbLogo
        Report.ReportFooter("RF2").Visible = refluxBool(1) OrElse refluxBool(2) OrElse refluxBool(3)
        If impedanceRefluxBool Then
            Report.ReportHeader("RH6").Visible = False
        End If
        If logBool Then
            Report.ReportFooter("RF10").Visible = False
        End If

    End Sub

#Region " 填写数据 "
    ''' <summary>
    '''  'Impedance反流结果
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReportFetchRecord()

        ' The columns mirror the ten columns of szImpedanceRefluxResult in order. In the settings
        ' preview the table stays empty but is still passed to FillRecordToReport.
        Dim dt As New DataTable()
        dt.Columns.Add("AisleText", Type.GetType("System.String"))
        dt.Columns.Add("cmText", Type.GetType("System.String"))
        dt.Columns.Add("JText", Type.GetType("System.String"))
        dt.Columns.Add("BText", Type.GetType("System.String"))
        dt.Columns.Add("JText1", Type.GetType("System.String"))
        dt.Columns.Add("BText1", Type.GetType("System.String"))
        dt.Columns.Add("JText2", Type.GetType("System.String"))
        dt.Columns.Add("BText2", Type.GetType("System.String"))
        dt.Columns.Add("JText3", Type.GetType("System.String"))
        dt.Columns.Add("BText3", Type.GetType("System.String"))

        If Not frmSetupType Then

            If Not strPatientInfo.szImpedanceRefluxResult Is Nothing Then
                Dim row As DataRow = Nothing
                ' One report row per array row, starting with row 0.
                For i As Integer = 0 To strPatientInfo.szImpedanceRefluxResult.GetLength(0) - 1
                    row = dt.NewRow
                    row.Item("AisleText") = strPatientInfo.szImpedanceRefluxResult(i, 0)
                    row.Item("cmText") = strPatientInfo.szImpedanceRefluxResult(i, 1)
                    row.Item("JText") = strPatientInfo.szImpedanceRefluxResult(i, 2)
                    row.Item("BText") = strPatientInfo.szImpedanceRefluxResult(i, 3)
                    row.Item("JText1") = strPatientInfo.szImpedanceRefluxResult(i, 4)
                    row.Item("BText1") = strPatientInfo.szImpedanceRefluxResult(i, 5)
                    row.Item("JText2") = strPatientInfo.szImpedanceRefluxResult(i, 6)
                    row.Item("BText2") = strPatientInfo.szImpedanceRefluxResult(i, 7)
                    row.Item("JText3") = strPatientInfo.szImpedanceRefluxResult(i, 8)
                    row.Item("BText3") = strPatientInfo.szImpedanceRefluxResult(i, 9)
                    dt.Rows.Add(row)
                Next
            End If
        End If
        ' FillRecordToReport pushes the table into the impedance result subreport.
        FillRecordToReport(RReportListRefluxResult, dt)
    End Sub
    ''' <summary>
    ''' Same layout for impedanceRefluxResult_GAS into the GAS subreport; IniParameter does not
    ''' check this array's width, so it needs at least ten columns.
    ''' </summary>
    Private Sub ReportFetchRecord_GAS()

        Dim dt As New DataTable()
        dt.Columns.Add("AisleText", Type.GetType("System.String"))
        dt.Columns.Add("cmText", Type.GetType("System.String"))
        dt.Columns.Add("JText", Type.GetType("System.String"))
        dt.Columns.Add("BText", Type.GetType("System.String"))
        dt.Columns.Add("JText1", Type.GetType("System.String"))
        dt.Columns.Add("BText1", Type.GetType("System.String"))
        dt.Columns.Add("JText2", Type.GetType("System.String"))
        dt.Columns.Add("BText2", Type.GetType("System.String"))
        dt.Columns.Add("JText3", Type.GetType("System.String"))
        dt.Columns.Add("BText3", Type.GetType("System.String"))

        If Not frmSetupType Then

            If Not strPatientInfo.szImpedanceRefluxResult_GAS Is Nothing Then
                Dim row As DataRow = Nothing
                For i As Integer = 0 To strPatientInfo.szImpedanceRefluxResult_GAS.GetLength(0) - 1
                    row = dt.NewRow
                    row.Item("AisleText") = strPatientInfo.szImpedanceRefluxResult_GAS(i, 0)
                    row.Item("cmText") = strPatientInfo.szImpedanceRefluxResult_GAS(i, 1)
                    row.Item("JText") = strPatientInfo.szImpedanceRefluxResult_GAS(i, 2)
                    row.Item("BText") = strPatientInfo.szImpedanceRefluxResult_GAS(i, 3)
                    row.Item("JText1") = strPatientInfo.szImpedanceRefluxResult_GAS(i, 4)
                    row.Item("BText1") = strPatientInfo.szImpedanceRefluxResult_GAS(i, 5)
                    row.Item("JText2") = strPatientInfo.szImpedanceRefluxResult_GAS(i, 6)
                    row.Item("BText2") = strPatientInfo.szImpedanceRefluxResult_GAS(i, 7)
                    row.Item("JText3") = strPatientInfo.szImpedanceRefluxResult_GAS(i, 8)
                    row.Item("BText3") = strPatientInfo.szImpedanceRefluxResult_GAS(i, 9)
                    dt.Rows.Add(row)
                Next
            End If
        End If
        FillRecordToReport(RReportListRefluxResult_GAS, dt)
    End Sub

    ''' <summary>
    '''  '总表中三个列表内容
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LogListFetchRecord()

        ' Six text columns taken from patientLogs; they are filled only with real data and at
        ' least six source columns, otherwise an empty table is passed on.
        Dim dt As New DataTable()
        dt.Columns.Add("Events", Type.GetType("System.String"))
        dt.Columns.Add("Dates", Type.GetType("System.String"))
        dt.Columns.Add("StartTime", Type.GetType("System.String"))
        dt.Columns.Add("EndTime", Type.GetType("System.String"))
        dt.Columns.Add("continuedTime", Type.GetType("System.String"))
        dt.Columns.Add("Remark", Type.GetType("System.String"))

        If strPatientInfo.PatientLogs IsNot Nothing AndAlso Not frmSetupType AndAlso strPatientInfo.PatientLogs.GetLength(1) >= 6 Then
            Dim row As DataRow = Nothing
            For i As Integer = 0 To strPatientInfo.PatientLogs.GetLength(0) - 1
                row = dt.NewRow
                row.Item("Events") = strPatientInfo.PatientLogs(i, 0)
                row.Item("Dates") = strPatientInfo.PatientLogs(i, 1)
                row.Item("StartTime") = strPatientInfo.PatientLogs(i, 2)
                row.Item("EndTime") = strPatientInfo.PatientLogs(i, 3)
                row.Item("continuedTime") = strPatientInfo.PatientLogs(i, 4)
                row.Item("Remark") = strPatientInfo.PatientLogs(i, 5)
                dt.Rows.Add(row)
            Next
        End If
        FillRecordToReport(RReportList, dt)
    End Sub
#End Region
    ''' <summary>
    ''' Step counter for the two grid builders: RefluxListInitialize runs only at 0 and
    ''' RefluxRelateListInitialize only at 1, each adding one. Columns are therefore added once per
    ''' form, the reflux list must initialize first, and later Initialize events add nothing.
    ''' </summary>
    Dim result As Integer = 0

#Region "列表初始化"
    Private Sub RefluxListInitialize()
        ' Builds recordset fields and grid columns at run time; the field names match the
        ' DataTable columns that RefluxListFetchRecord fills.
        If result = 0 Then
            Dim recordset As grproLib.IGRRecordset = RReportListReflux.DetailGrid.Recordset
            recordset.AddField("GNames", grproLib.GRFieldType.grftString)
            recordset.AddField("rfProject", grproLib.GRFieldType.grftString)

            Dim characterCount As Integer = 0
            If Not strPatientInfo.szRefluxSymptomCommon Is Nothing Then
                ' UBound of dimension 2 is the last column index; 0, or no array, falls back to 6.
                ' Width is 12.62 divided by this value: a 7-column array (UBound 6) makes each of
                ' the six symptom columns about 2.10 wide, and with the 3.38 project column the
                ' grid spans 16.0.
                characterCount = UBound(strPatientInfo.szRefluxSymptomCommon, 2)
            End If
            If characterCount = 0 Then
                characterCount = 6
            End If
            ' Six symptom fields and six columns are added regardless of characterCount.
            For i As Integer = 1 To 6
                recordset.AddField("symptom" & i.ToString(), grproLib.GRFieldType.grftString)
            Next

            Dim titleList(5) As String
            titleList(0) = "症状次数"
            titleList(1) = "酸关联"
            titleList(2) = "弱酸关联"
            titleList(3) = "非酸关联"
            titleList(4) = "全部反流"
            titleList(5) = "无关联"
            Dim intLength As Double = 12.62 / characterCount
            Dim column As grproLib.IGRColumn

            ' The project column comes first, then the six columns titled from titleList.
            column = RReportListReflux.DetailGrid.AddColumn("rfProject", "分析项目", "rfProject", 3.38)
            column.TitleCell.TextAlign = grproLib.GRTextAlign.grtaMiddleCenter
            column.ContentCell.TextAlign = grproLib.GRTextAlign.grtaMiddleCenter
            column.TitleCell.Font.Bold = True

            For i As Integer = 1 To 6
                column = RReportListReflux.DetailGrid.AddColumn("symptom" & i.ToString, titleList(i - 1).ToString(), "symptom" & i.ToString(), intLength)
                column.TitleCell.TextAlign = grproLib.GRTextAlign.grtaMiddleCenter
                column.ContentCell.TextAlign = grproLib.GRTextAlign.grtaMiddleCenter
                column.TitleCell.Font.Bold = True
            Next
            ' The group header prints GNames once for each run of equal values, which captions the
            ' fetched rows.
            Dim group As grproLib.IGRGroup = RReportListReflux.DetailGrid.Groups.Add()
            group.ByFields = "GNames" '按分组中的哪个字段进行分组，这里必需与数据集的字段名称及字段类型匹配
            group.Header.Height = 0.79
            group.Header.Font.Bold = True
            group.Header.PrintGridBorder = True

            '添加Box显示分组字段内容
            Dim box As grproLib.IGRFieldBox = group.Header.Controls.Add(grproLib.GRControlType.grctFieldBox).AsFieldBox
            ' The header box is bound to the same GNames field the group splits on.
            box.DataField = "GNames"
            box.Left = 0
            box.Top = 0.19
            box.Width = 8.59
            box.Height = 0.4
            box.BorderStyles = grproLib.GRBorderStyles.grbsDrawLeft '设置边框可见

            ' A zero-height footer closes each group with no summary band.
            group.Footer.Height = 0 '页脚高度为0
            result += 1
        End If

    End Sub
    Private Sub RefluxRelateListInitialize()
        ' Runs only after RefluxListInitialize has advanced result to 1.
        If result = 1 Then
            Dim recordset As grproLib.IGRRecordset = RReportListRefluxRelate.DetailGrid.Recordset
            recordset.AddField("GNames", grproLib.GRFieldType.grftString)
            recordset.AddField("rfProject", grproLib.GRFieldType.grftString)

            Dim characterCount As Integer = 3
            If Not strPatientInfo.szRefluxSymptomCommon Is Nothing Then
                ' From the common array's last column index, fields symptom1 to characterCount+1
                ' are added (UBound 6 gives seven), though only four columns are shown below.
                characterCount = UBound(strPatientInfo.szRefluxSymptomCommon, 2)

            End If
            For i As Integer = 1 To characterCount + 1
                recordset.AddField("symptom" & i.ToString(), grproLib.GRFieldType.grftString)
            Next

            Dim titleList(3) As String
            titleList(0) = "酸关联"
            titleList(1) = "弱酸关联"
            titleList(2) = "非酸关联"
            titleList(3) = "全部反流"

            ' Four columns of 3.155 make 12.62; with the 3.38 project column the grid is 16.0
            ' wide, like the reflux list.
            Dim intLength As Double = 3.155
            Dim column As grproLib.IGRColumn
            column = RReportListRefluxRelate.DetailGrid.AddColumn("rfProject", "分析项目", "rfProject", 3.38)
            column.TitleCell.TextAlign = grproLib.GRTextAlign.grtaMiddleCenter
            column.ContentCell.TextAlign = grproLib.GRTextAlign.grtaMiddleCenter
            column.TitleCell.Font.Bold = True

            For i As Integer = 1 To 4
                column = RReportListRefluxRelate.DetailGrid.AddColumn("symptom" & i.ToString, titleList(i - 1).ToString(), "symptom" & i.ToString(), intLength)


                column.TitleCell.TextAlign = grproLib.GRTextAlign.grtaMiddleCenter
                column.ContentCell.TextAlign = grproLib.GRTextAlign.grtaMiddleCenter
                column.TitleCell.Font.Bold = True
            Next
            ' Grouping by GNames gives one header each for the SI, SSI and SAP rows, in the order
            ' they are added.
            Dim group As grproLib.IGRGroup = RReportListRefluxRelate.DetailGrid.Groups.Add()
            group.ByFields = "GNames" '按分组中的哪个字段进行分组，这里必需与数据集的字段名称及字段类型匹配
            group.Header.Height = 0.79
            group.Header.Font.Bold = True

            '添加Box显示分组字段内容
            Dim box As grproLib.IGRFieldBox = group.Header.Controls.Add(grproLib.GRControlType.grctFieldBox).AsFieldBox
            box.DataField = "GNames"
            box.Left = 0

            box.Top = 0.19
            box.Width = 8.59
            box.Height = 0.4
            box.BorderStyles = grproLib.GRBorderStyles.grbsDrawLeft '设置边框可见

            group.Footer.Height = 0 '页脚高度为0
            ' Moves result to 2, after which neither builder runs again.
            result += 1
        End If

    End Sub
#End Region

#Region " 反流分析 "
    Private Sub RefluxListFetchRecord()

        Dim characterCount As Integer = 0
        If Not strPatientInfo.szRefluxSymptomCommon Is Nothing Then
            characterCount = UBound(strPatientInfo.szRefluxSymptomCommon, 2)
        End If
        If characterCount = 0 Then
            characterCount = 6
        End If
        ' A DataTable with GNames, rfProject and six symptom columns, matching the fields added by
        ' RefluxListInitialize.
        Dim dt As New DataTable()
        dt.Columns.Add("GNames", Type.GetType("System.String"))
        dt.Columns.Add("rfProject", Type.GetType("System.String"))
        For i As Integer = 1 To 6
            dt.Columns.Add("symptom" & i.ToString(), Type.GetType("System.String"))
        Next

        'RefluxList反流分析
        If Not frmSetupType Then
            Dim row As DataRow = Nothing
            ' Rows are produced only when the RF1 footer item was checked; otherwise an empty
            ' table is passed on.
            If refluxBool(0) Then
                ' Each symptom row copies column 0 as the project and columns 1 to 6 as values, so
                ' the array needs at least seven columns. A missing array or empty first cell
                ' gives one "--" row of zeros instead.
                If Not strPatientInfo.szRefluxSymptomCommon Is Nothing AndAlso Not strPatientInfo.szRefluxSymptomCommon(0, 0) Is Nothing Then
                    For i As Integer = 0 To strPatientInfo.szRefluxSymptomCommon.GetLength(0) - 1
                        row = dt.NewRow
                        row.Item("GNames") = "反流症状关联"
                        row.Item("rfProject") = strPatientInfo.szRefluxSymptomCommon(i, 0)
                        For j As Integer = 1 To 6
                            row.Item("symptom" & j.ToString()) = strPatientInfo.szRefluxSymptomCommon(i, j)
                        Next

                        dt.Rows.Add(row)
                    Next
                Else
                    row = dt.NewRow
                    row.Item("GNames") = "反流症状关联"
                    row.Item("rfProject") = "--"
                    For n As Integer = 1 To 6
                        row.Item("symptom" & n.ToString()) = "0"
                    Next

                    dt.Rows.Add(row)
                End If

            End If
        End If
        FillRecordToReport(RReportListReflux, dt)
    End Sub

    Private Sub RefluxRelateListFetchRecord()

        Dim characterCount As Integer = 3
        If Not strPatientInfo.szRefluxSymptomCommon Is Nothing Then
            characterCount = UBound(strPatientInfo.szRefluxSymptomCommon, 2)

        End If

        ' Four symptom columns, matching the four shown by RefluxRelateListInitialize.
        Dim dt As New DataTable()
        dt.Columns.Add("GNames", Type.GetType("System.String"))
        dt.Columns.Add("rfProject", Type.GetType("System.String"))
        For i As Integer = 1 To 4
            dt.Columns.Add("symptom" & i.ToString(), Type.GetType("System.String"))
        Next

        'RefluxList反流分析
        If Not frmSetupType Then
            Dim row As DataRow = Nothing
            ' SI, SSI and SAP each add rows under their own GNames caption only when their flag
            ' from the Initialize handler is set. Each reads columns 0 to 4, so those arrays need
            ' at least five columns.
            If refluxBool(1) Then
                If Not strPatientInfo.szRefluxSymptomSI Is Nothing AndAlso Not strPatientInfo.szRefluxSymptomSI(0, 0) Is Nothing Then
                    For index As Integer = 0 To strPatientInfo.szRefluxSymptomSI.GetLength(0) - 1
                        row = dt.NewRow
                        row.Item("GNames") = "反流症状指数（SI）（≥50%有敏感性）"

                        row.Item("rfProject") = strPatientInfo.szRefluxSymptomSI(index, 0)
                        For ind As Integer = 1 To 4
                            row.Item("symptom" & ind.ToString()) = strPatientInfo.szRefluxSymptomSI(index, ind)
                        Next

                        dt.Rows.Add(row)
                    Next
                Else
                    ' A single placeholder row with "--" and zeros keeps the group caption visible
                    ' when there is no data.
                    For i As Integer = 0 To 0
                        row = dt.NewRow
                        row.Item("GNames") = "反流症状指数（SI）（≥50%有敏感性）"

                        row.Item("rfProject") = "--"
                        For k As Integer = 1 To 4
                            row.Item("symptom" & k.ToString()) = "0"
                        Next

                        dt.Rows.Add(row)
                    Next
                End If

            End If
            ' SSI rows follow the SI rows, so their caption starts a new group.
            If refluxBool(2) Then
                If Not strPatientInfo.szRefluxSymptomSSI Is Nothing AndAlso Not strPatientInfo.szRefluxSymptomSSI(0, 0) Is Nothing Then

                    For index As Integer = 0 To strPatientInfo.szRefluxSymptomSSI.GetLength(0) - 1
                        row = dt.NewRow
                        row.Item("GNames") = "反流症状敏感指数（SSI）（>10%为阳性）"
                        row.Item("rfProject") = strPatientInfo.szRefluxSymptomSSI(index, 0)
                        For k As Integer = 1 To 4
                            row.Item("symptom" & k.ToString()) = strPatientInfo.szRefluxSymptomSSI(index, k)
                        Next

                        dt.Rows.Add(row)
                    Next
                Else
                    For i As Integer = 0 To 0
                        row = dt.NewRow
                        row.Item("GNames") = "反流症状敏感指数（SSI）（>10%为阳性）"
                        row.Item("rfProject") = "--"
                        For k As Integer = 1 To 4
                            row.Item("symptom" & k.ToString()) = "0"
                        Next

                        dt.Rows.Add(row)
                    Next
                End If

            End If
            ' SAP rows come last and form the third group.
            If refluxBool(3) Then
                If Not strPatientInfo.szRefluxSymptomSAP Is Nothing AndAlso Not strPatientInfo.szRefluxSymptomSAP(0, 0) Is Nothing Then

                    For index As Integer = 0 To strPatientInfo.szRefluxSymptomSAP.GetLength(0) - 1
                        row = dt.NewRow
                        row.Item("GNames") = "反流症状相关概率（SAP）（>95%为相关）"
                        row.Item("rfProject") = strPatientInfo.szRefluxSymptomSAP(index, 0)
                        For k As Integer = 1 To 4
                            row.Item("symptom" & k.ToString()) = strPatientInfo.szRefluxSymptomSAP(index, k)
                        Next

                        dt.Rows.Add(row)
                    Next
                Else
                    For i As Integer = 0 To 0
                        row = dt.NewRow
                        row.Item("GNames") = "反流症状相关概率（SAP）（>95%为相关）"
                        row.Item("rfProject") = "--"
                        For k As Integer = 1 To 4
                            row.Item("symptom" & k.ToString()) = "0"
                        Next
                        dt.Rows.Add(row)
                    Next
                End If

            End If
        End If
        ' The table holds only the groups whose flags were set, in SI, SSI, SAP order.
        FillRecordToReport(RReportListRefluxRelate, dt)
    End Sub

#End Region

    ''' <summary>
    ''' Removes the print setup and print buttons from the preview window toolbar.
    ''' </summary>
    Private Sub ReportShowPreviewWnd(ByVal pPrintViewer As grproLib.GRPrintViewer)
        '在预览时隐藏一些工具栏
        pPrintViewer.RemoveToolbarControl(grproLib.GRToolControlType.grctPrintSetup)
        pPrintViewer.RemoveToolbarControl(grproLib.GRToolControlType.grctPrint)

    End Sub
    ''' <summary>
    ''' Rebuilds CheckedListBox1 from Report\Report_&lt;sCatheterType&gt;.xml. It returns False with
    ''' no change when the file is absent, and shows the error and returns False when reading fails.
    ''' </summary>
    Private Function xmlLoadDetail(ByVal sCatheterType As String) As Boolean

        Dim strFileName As String = System.IO.Path.Combine(Application.StartupPath, "Report\Report_" & sCatheterType & ".xml")  '获取xml文件保存路径
        If IO.File.Exists(strFileName) Then
            Try
                Dim x As New Xml.XmlDocument
                ' Without a resolver, external DTDs and entities referenced by the file are not
                ' fetched.
                x.XmlResolver = Nothing
                x.Load(strFileName) '导入xml文件中的数据
                Dim xnr As New Xml.XmlNodeReader(x)
                Dim xname As String = ""
                ' Cleared before reading so a reload does not duplicate items; a failure partway
                ' leaves the items read so far.
                If CheckedListBox1.Items.Count > 0 Then '重新导入，需清空原来的数据
                    CheckedListBox1.Items.Clear()
                End If
                While Not xnr.EOF '遍历xml文件中的所有节点
                    xnr.Read()
                    Select Case xnr.NodeType

                        Case Xml.XmlNodeType.Element
                            xname = xnr.Name
                            If xname = "item" Then
                                ' Each item element supplies the text, field name and type for a
                                ' ColumnInfo, and fieldBool for its initial check; a missing or
                                ' non-boolean fieldBool makes Boolean.Parse throw into the Catch.
                                CheckedListBox1.Items.Add(New ColumnInfo(xnr.GetAttribute("fieldText"), xnr.GetAttribute("fieldName"), xnr.GetAttribute("fieldType"), grproLib.GRFieldType.grftString), Boolean.Parse(xnr.GetAttribute("fieldBool")))

                            End If
                    End Select
                End While
                xnr.Close()

                Return True
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString, "xmlLoadDetail_Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        Else 'xml文件不存在
            ' A missing file leaves the current list, possibly empty, so the Initialize handlers
            ' change no band visibility from it.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads header and signature settings from Report\Report.xml; returns False when the file is
    ''' absent or cannot be read.
    ''' </summary>
    Private Function xmlLoad() As Boolean


        Dim strFileName As String = System.IO.Path.Combine(Application.StartupPath, "Report\Report.xml")  '获取xml文件保存路径
        If IO.File.Exists(strFileName) Then '文件存在
            Try
                Dim x As New Xml.XmlDocument
                x.XmlResolver = Nothing
                x.Load(strFileName) '导入xml文件中的数据
                Dim xnr As New Xml.XmlNodeReader(x)
                Dim xname As String = ""

                ' The last element name seen decides which field a text node fills, so values must
                ' be the direct text of elements with these names; an empty element produces no
                ' text node and leaves its field unchanged.
                While Not xnr.EOF '遍历xml文件中的所有节点
                    xnr.Read()
                    Select Case xnr.NodeType

                        Case Xml.XmlNodeType.Element
                            xname = xnr.Name
                        Case Xml.XmlNodeType.Text
                            Select Case xname
                                Case "logoImg"
                                    logoImg = xnr.Value

                                Case "hospNameImg"
                                    hospNameImg = xnr.Value

                                Case "txtHospName"
                                    txtHospName = xnr.Value

                                Case "txtReportName"
                                    txtReportName = xnr.Value

                                Case "RbImg"
                                    ' Boolean.Parse accepts only True or False text (any case,
                                    ' surrounding whitespace allowed); anything else jumps to the
                                    ' Catch.
                                    RbImgBool = Boolean.Parse(xnr.Value)
                                Case "RbText"
                                    RbTextBool = Boolean.Parse(xnr.Value)

                                Case "CkbLogo"
                                    CkbLogo = Boolean.Parse(xnr.Value)

                                Case "CkbSign"
                                    CkbSign = Boolean.Parse(xnr.Value)


                                Case "RbSignPic"
                                    RbSignPic = Boolean.Parse(xnr.Value)
                                Case "RbSignTxt"
                                    RbSignTxt = Boolean.Parse(xnr.Value)

                                Case "doctorSignImg"
                                    signImg = xnr.Value
                                Case "doctorSignTxt"
                                    signTxt = xnr.Value

                                Case "CkbSignOperator"
                                    CkbSignOperator = Boolean.Parse(xnr.Value)
                                Case "RbSignPicOperator"
                                    RbSignPicOperator = Boolean.Parse(xnr.Value)
                                Case "RbSignTxtOperator"
                                    RbSignTxtOperator = Boolean.Parse(xnr.Value)

                                Case "doctorSignImgOperator"
                                    signImgOperator = xnr.Value
                                Case "doctorSignTxtOperator"
                                    signTxtOperator = xnr.Value

                            End Select
                    End Select
                End While

                ' The default is applied only after a full read, so an earlier error leaves
                ' CkbSign as Nothing, which the Initialize handlers treat as not checked.
                If CkbSign Is Nothing Then
                    CkbSign = True
                End If

                xnr.Close()
                Return True
            Catch ex As Exception
                ' Shows the parse error and returns False; fields read before the error keep their
                ' new values.
                MessageBox.Show(ex.Message.ToString, "报告浏览xmlLoad_Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        Else 'xml文件不存在
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads the conclusion and description for studyId from StudyDesBusiness into the public
    ''' diagnosis fields; nothing changes when studyId is empty or no row is found.
    ''' </summary>
    Private Sub xmlLoadDes()


        If Not String.IsNullOrEmpty(studyId) Then

            Dim studyBusiness As New ImpedanceBusiness.StudyDesBusiness()
            Dim dtStudy As DataTable = studyBusiness.GetStudyByID(studyId)

            If dtStudy IsNot Nothing AndAlso dtStudy.Rows.Count > 0 Then '有数据

                szReportResult = dtStudy.Rows(0).Item("结论").ToString
                szReportDescription = dtStudy.Rows(0).Item("报告描述").ToString

            End If
        End If


    End Sub

    Public Sub TSMPrint_Click(sender As Object, e As EventArgs)
        ' Prints the current report through the report engine.
        Report.Print(True)

    End Sub
    '导出报告
    Public Sub TSMPrintPreview_Click(sender As Object, e As EventArgs)
        ' Exports, then restarts the viewer so the report is generated again; the result counter
        ' keeps the symptom grids from getting duplicate columns if their Initialize events fire
        ' again.
        subPrintPreview()

        AxGRPrintViewer1.Stop()
        AxGRPrintViewer1.Start()
    End Sub

    ''' <summary>
    ''' Returns Nothing on any exception, including a missing registry value, which sends
    ''' subPrintPreview to its RTF branch.
    ''' </summary>
    Private Function GetMedHIS() As String

        Dim medhisPath As String

        Try
            medhisPath = RegistryHelper.ReadRegistryValue("SOFTWARE\MEDHIS", "StartupPath")
            Dim pacs As New ImpedanceBusiness.MedHisBusiness
            ' The project code and name select the report folder through MedHisBusiness.
            Return pacs.ProjectSelectedReportPath(medhisPath, "MED00300", "酸碱度检测仪")
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    '将报告输出成PDF文件
    Public Sub subPrintPreview()
        ' The PDF goes to the MedHis folder only when both that path and an ApplyID exist;
        ' otherwise the user picks an RTF file. Any exception shows one generic message.
        Try

            Dim medhisPath As String = GetMedHIS()
            If Not String.IsNullOrEmpty(medhisPath) AndAlso Not String.IsNullOrEmpty(strPatientInfo.ApplyID) Then

                ' The file name joins HzNum, "-", Names and ApplyID; e.g. HzNum "P01", Names "N"
                ' and ApplyID "A7" give P01-NA7.pdf.
                Dim date1 As String = strPatientInfo.HzNum + "-" + strPatientInfo.Names + strPatientInfo.ApplyID
                Dim fileName = IO.Path.Combine(medhisPath, date1 + ".pdf")
                Dim relativePath As String = fileName.Replace(Application.StartupPath, "")
                ' ExportDirect returns False on failure, for example when the file is open
                ' elsewhere, and only a successful export is recorded.
                Dim success As Boolean = Report.ExportDirect(grproLib.GRExportType.gretPDF, (fileName), False, False)
                If success = False Then
                    MessageBox.Show("报告导出失败，请检查文件是否已经打开", "提示")
                Else
                    Dim medHisBusiness As New ImpedanceBusiness.MedHisBusiness
                    ' Records the study, file name, full path, today's date as yyyy-MM-dd, the
                    ' apply ID and the diagnosis text.
                    medHisBusiness.InsertReport(studyId, date1, fileName, Date.Now.Date.ToString("yyyy-MM-dd"), strPatientInfo.ApplyID, szReportDescription, szReportResult)
                    MessageBox.Show("报告导出成功", "提示")
                End If
            Else
                Dim saveFileDialog1 = New SaveFileDialog
                saveFileDialog1.Filter = ("Rtf files|*.rtf")
                ' The default name is today's date as yyyyMMdd followed by the patient name;
                ' choosing Cancel exports nothing.
                saveFileDialog1.FileName = DateTime.Now.ToString("yyyyMMdd") & strPatientInfo.Names & ".rtf"
                saveFileDialog1.RestoreDirectory = True
                Dim dlgResult As DialogResult = saveFileDialog1.ShowDialog
                If dlgResult = DialogResult.OK Then
                    ' A failed RTF export shows a message and returns; a successful one shows no
                    ' message.
                    Dim success As Boolean = Report.ExportDirect(grproLib.GRExportType.gretRTF, saveFileDialog1.FileName, False, True)
                    If success = False Then
                        MessageBox.Show("报告导出失败，请检查文件是否已经打开", "提示")
                        Exit Sub
                    End If
                End If
            End If
        Catch
            MessageBox.Show("报告导出异常")
        End Try

    End Sub

End Class
