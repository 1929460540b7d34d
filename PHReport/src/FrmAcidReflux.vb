''' <summary>
''' Shows a pH acid-reflux report in an embedded grproLib viewer and lets the user print or preview
''' it. A caller first passes the reflux episode table to IniParameter, which keeps it in
''' strPatientInfo. On Load the form reads display settings from Report\Report.xml into its fields,
''' loads the ph_acid_reflux.grf template, wires the report events and starts the viewer. The engine
''' then calls ReportInitialize to apply the logo, hospital name and title, and ReportFetchRecord to
''' copy each episode row into a DataTable for the report. The print and preview menu items reuse
''' the same Report object.
''' </summary>
Public Class FrmAcidReflux
    ''' <summary>
    ''' Single report instance shared by the load handler, the engine callbacks and both print menu
    ''' handlers.
    ''' </summary>
    Dim Report As New grproLib.GridppReport()
    Dim logoImg, hospNameImg, txtHospName, txtReportName As String
    ''' <summary>
    ''' Set by xmlLoad and read by ReportInitialize; each stays False when Report.xml or its element
    ''' is absent.
    ''' </summary>
    Dim RbLogoImgBool, RbImgBool, RbTextBool As Boolean
    Dim strPatientInfo As PatientInfo
    ''' <summary>
    ''' True when IniParameter receives a table with no rows; ReportInitialize then hides the detail
    ''' grid's column titles and content.
    ''' </summary>
    Dim refluxBool As Boolean = False

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

        AddHandler Load, AddressOf FrmAcidReflux_Load
    End Sub
    ''' <summary>
    ''' Must be called before the form loads, because ReportFetchRecord reads strPatientInfo once
    ''' the viewer starts. The row count is checked before the width, so an empty table sets
    ''' refluxBool even if the width check then rejects it.
    ''' </summary>
    Public Function IniParameter(ByVal refluxProperty As String(,), ByVal frmArName As String) As Boolean
        If refluxProperty.GetLength(0) < 1 Then
            refluxBool = True
        End If

        ' On False nothing is stored, and ReportFetchRecord then lists no episodes.
        If refluxProperty.GetLength(1) <> 8 Then
            MessageBox.Show("refluxProperty 第二维数组长度不够，必须初始化为 allPatientInfo(n,7) ！")
            Return False
        End If

        ' Columns 0 to 7 of each row become xh, startTime, endTime, refluxArea, maxValue,
        ' minValue, aveValue and relevance in ReportFetchRecord.
        strPatientInfo.RefluxProperty = refluxProperty
        strPatientInfo.frmAcidRefluxName = frmArName

        Return True
    End Function
    '初始化报表属性
    Private Sub ReportInitialize()
        Dim imgFilePath As String = ""

        ' The logo is looked up by file name under StartupPath\LogoImg; if the file is missing,
        ' only a message is shown and the template's picture is left as it is.
        If RbLogoImgBool Then
            imgFilePath = Application.StartupPath & "\LogoImg\" & logoImg
            If Not System.IO.File.Exists(imgFilePath) Then
                MessageBox.Show("报告中医院LORO未设置，请联系开发商！", "信息提示....")
            Else
                Report.ControlByName("FileLogoPicBox").AsPictureBox.LoadFromFile(imgFilePath)
            End If
        End If

        ' RbImg and RbText choose how the hospital name appears: the image branch hides the text
        ' box and the text branch hides the picture, so with both True neither is visible.
        If RbImgBool Then
            Report.ControlByName("HospText").AsStaticBox.Visible = False
            imgFilePath = Application.StartupPath & "\HospNameImg\" & hospNameImg
            If Not System.IO.File.Exists(imgFilePath) Then
                MessageBox.Show("报告中医院名称未设置，请联系开发商！", "信息提示....")
            Else
                Report.ControlByName("PicHospName").AsPictureBox.LoadFromFile(imgFilePath)
            End If
        End If

        If RbTextBool Then
            Report.ControlByName("HospText").AsStaticBox.Text = txtHospName
            Report.ControlByName("PicHospName").AsPictureBox.Visible = False
        End If

        ' txtReportName is only set when Report.xml has a txtReportName element; if it is Nothing,
        ' the title is left empty.
        Report.ControlByName("ReportName").AsStaticBox.Text = If(txtReportName, "").Replace("@", "")
        If refluxBool Then
            Report.DetailGrid.ColumnTitle.Visible = False
            Report.DetailGrid.ColumnContent.Visible = False
        End If

    End Sub
    '填充报表数据
    Private Sub ReportFetchRecord()
        Dim modePh As New DataTable
        modePh.Columns.Add("xh", Type.GetType("System.String"))
        modePh.Columns.Add("startTime", Type.GetType("System.String"))
        modePh.Columns.Add("endTime", Type.GetType("System.String"))
        modePh.Columns.Add("refluxArea", Type.GetType("System.String"))
        modePh.Columns.Add("maxValue", Type.GetType("System.String"))
        modePh.Columns.Add("minValue", Type.GetType("System.String"))
        modePh.Columns.Add("aveValue", Type.GetType("System.String"))
        modePh.Columns.Add("relevance", Type.GetType("System.String"))

        Dim row As DataRow = Nothing

        ' With no stored array the upper bound is -1 and no rows are added; a 3-by-8 array yields
        ' rows for i = 0, 1 and 2.
        For i As Integer = 0 To If(strPatientInfo.RefluxProperty Is Nothing, 0, strPatientInfo.RefluxProperty.GetLength(0)) - 1
            row = modePh.NewRow()
            row("xh") = strPatientInfo.RefluxProperty(i, 0)
            row("startTime") = strPatientInfo.RefluxProperty(i, 1)
            row("endTime") = strPatientInfo.RefluxProperty(i, 2)
            row("refluxArea") = strPatientInfo.RefluxProperty(i, 3)
            row("maxValue") = strPatientInfo.RefluxProperty(i, 4)
            row("minValue") = strPatientInfo.RefluxProperty(i, 5)
            row("aveValue") = strPatientInfo.RefluxProperty(i, 6)
            row("relevance") = strPatientInfo.RefluxProperty(i, 7)
            modePh.Rows.Add(row)
        Next
        FillRecordToReport(Report, modePh)
    End Sub
    '报表打印预览
    Private Sub ReportShowPreviewWnd(ByVal pPrintViewer As grproLib.GRPrintViewer)
        ' Removes the toolbar controls with enum values 3 and 4 from the preview window.
        pPrintViewer.RemoveToolbarControl(CType(3, grproLib.GRToolControlType))
        pPrintViewer.RemoveToolbarControl(CType(4, grproLib.GRToolControlType))
    End Sub
    Private Sub xmlLoad()
        Dim xmlDocPath As String = System.IO.Path.Combine(Application.StartupPath, "Report\Report.xml")
        Dim vReport As System.IO.StreamReader = Nothing

        If System.IO.File.Exists(xmlDocPath) Then
            Try
                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(xmlDocPath)
                Dim fileStream As New Xml.XmlNodeReader(xmlDoc)
                Dim selectName As String = ""

                ' Each Text node is assigned by the name of the last element start seen, so
                ' <logoImg>a.png</logoImg> sets logoImg to a.png.
                Do While fileStream.Read
                    Select Case fileStream.NodeType
                        Case Xml.XmlNodeType.Element
                            selectName = fileStream.Name
                            If (selectName = "item") Then
                                Dim fieldName As String = fileStream.GetAttribute("fieldName")
                                ' Only items whose fieldName is FileLogoPicBox are used.
                                ' Boolean.Parse throws if fieldBool is missing or not True or
                                ' False; the Catch then ends reading, so later settings stay
                                ' unset.
                                Dim fieldBool As Boolean = Boolean.Parse(fileStream.GetAttribute("fieldBool"))
                                If fieldName = "FileLogoPicBox" Then
                                    RbLogoImgBool = fieldBool
                                End If
                            End If
                        Case Xml.XmlNodeType.Text
                            Select Case selectName
                                Case "logoImg" : logoImg = fileStream.Value
                                Case "hospNameImg" : hospNameImg = fileStream.Value
                                Case "txtHospName" : txtHospName = fileStream.Value
                                Case "txtReportName" : txtReportName = fileStream.Value
                                Case "RbImg" : RbImgBool = Boolean.Parse(fileStream.Value)
                                Case "RbText" : RbTextBool = Boolean.Parse(fileStream.Value)
                            End Select
                    End Select
                Loop
                fileStream.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString, "xmlLoad_Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Sub

    '载入报表模板并显示
    Private Sub FrmAcidReflux_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' Settings must be read before Start, because ReportInitialize consumes them when the
        ' viewer runs the report.
        xmlLoad()
        Report.LoadFromFile(System.IO.Path.Combine(Application.StartupPath, "ph_acid_reflux.grf"))
        ' Handlers are attached after the template loads and before Start, so they are in place
        ' when the engine first raises these events.
        AddHandler Report.Initialize, AddressOf ReportInitialize
        AddHandler Report.FetchRecord, AddressOf ReportFetchRecord
        AddHandler Report.ShowPreviewWnd, AddressOf ReportShowPreviewWnd
        AxGRDisplayViewer1.Report = Report
        AxGRDisplayViewer1.Start()
    End Sub

    '报表打印
    Public Sub TSMPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMPrint.Click
        Report.Print(True)
    End Sub
    '报表打印预览
    Public Sub TSMPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMPrintPreview.Click
        Report.PrintPreview(True)
    End Sub
End Class
