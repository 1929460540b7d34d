' Lets the user configure the pH-impedance reflux report: the hospital logo or name, the report
' title, the doctor and operator signatures, and which report sections appear for each catheter
' type. On load it reads Report\Report.xml for the title settings and Report\Report_<type>.xml for
' the optional section list. It falls back to built-in defaults when either file is missing, fails
' to parse, or lacks the expected first optional section. Uploaded images are copied into per-kind
' folders under the startup folder after those folders are cleared, and only the bare file name is
' kept in a field so Report.xml can refer to it. Saving validates the form and then rewrites both
' XML files from scratch, while changing the catheter type rebuilds the fixed list and reloads the
' optional one. The public sCatheterType must be assigned before the form is shown, because Load
' uses it to pick the detail file and preselect the combo box.
Imports grproLib
Imports System.IO
Imports System.IO.Path
Imports System.Xml
Imports ImpedanceBusiness

''' <summary>
''' Settings form whose state lives in its controls and four image-name fields, all persisted as XML
''' files under Application.StartupPath.
''' </summary>
Public Class FrmSetup
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' 咽喉/食管
    ''' </summary>
    ''' <remarks></remarks>
    Public sCatheterType As String '导管类型

    ''' <summary>
    ''' Bare file names, with no folder, of the logo, doctor signature, operator signature and
    ''' hospital-name images. Each is resolved against its own folder under the startup folder
    ''' (LogoImg, doctorSignImg, doctorSignImgOperator, HospNameImg) and stays Nothing until an
    ''' upload or a non-empty value in Report.xml sets it.
    ''' </summary>
    Private logoImg As String
    Private doctorSignImg As String
    Private doctorSignImgOperator As String
    Private hospNameImg As String

    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' 报表设置窗体
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub FrmSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The same flag is set again in TSMPrintPreview1_Click before FrmPrint is opened.
        frmSetupType = True

        ' Text mode is the default for the hospital name; xmlLoad below may switch to image mode
        ' if Report.xml says so.
        RbText.Checked = True
        PictureBox1.BorderStyle = BorderStyle.FixedSingle
        PictureBox2.BorderStyle = BorderStyle.FixedSingle
        picSign.BorderStyle = BorderStyle.FixedSingle
        picSignOperator.BorderStyle = BorderStyle.FixedSingle

        ' All four upload dialogs accept only JPG and PNG files.
        OpenFileDialog1.Filter = "图片|*.jpg;*.png"
        OpenFileDialog2.Filter = "图片|*.jpg;*.png"
        OpenFileDialog3.Filter = "图片|*.jpg;*.png"
        OpenFileDialog4.Filter = "图片|*.jpg;*.png"

        Me.Text = "pH-阻抗胃食管反流监测报告格式设置"

        Dim reportTitle As Boolean = False

        ' The detail file is read only when Report.xml loaded, because AndAlso short-circuits;
        ' reportTitle ends True only if both files were read without error.
        reportTitle = xmlLoad()
        reportTitle = reportTitle AndAlso xmlLoadDetail(sCatheterType)

        ' Defaults are restored when either load failed or when the loaded list lacks the proximal
        ' acid reflux entry, the first item ClearCheckedListBox1 adds; FindStringExact returns -1
        ' when no item text matches. xmlLoadDetail clears the list before reading, so without this
        ' a failed read could leave it empty or partial.
        If Not reportTitle OrElse CheckedListBox1.FindStringExact("酸反流分析（近端）") < 0 Then
            ClearCheckedListBox1()
        End If

        ' The right-hand list is never loaded from a file; it is rebuilt in code each time, with
        ' one label depending on the catheter type.
        ClearCheckedListBox2(sCatheterType)

        ' Runs after xmlLoad so the enabled state matches the CkbLogo and signature values just
        ' read from Report.xml.
        HospitalLOGEnable(ckbLogo.Checked)

        signBtnEnabled()

        ' FindString returns -1 when no entry starts with sCatheterType, which leaves the combo
        ' without a selection; any change of index raises cmbCatheterType_SelectedIndexChanged,
        ' which rebuilds both lists for that type again.
        cmbCatheterType.SelectedIndex = cmbCatheterType.FindString(sCatheterType)
    End Sub

    ''' <summary>
    ''' 清空右侧CheckedListbox，设置默认值
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearCheckedListBox2(ByVal [ctype] As String)
        Dim DeMeesterScore As String = ""

        ' Picks the label of the scoring section: type "MS-p1-01" gets the combined label,
        ' otherwise Get_ChildrenState chooses between the two single labels. For example, a type
        ' other than "MS-p1-01" for which Get_ChildrenState returns True gets "Boix-Ochoa评分".
        Dim childrenState As Boolean = Get_ChildrenState([ctype])
        If [ctype] = "MS-p1-01" Then
            DeMeesterScore = "DeMeester（或Boix-Ochoa）评分"
        ElseIf childrenState Then
            DeMeesterScore = "Boix-Ochoa评分"
        Else
            DeMeesterScore = "DeMeester评分"
        End If

        ' All eight fixed sections are added checked. SaveReportDetailInfo does not write their
        ' states, so they come back the same every time the form opens.
        CheckedListBox2.Items.Clear()
        CheckedListBox2.Items.Add((New ColumnInfo("医院名称", "StaticBox", "TxtBox", GRFieldType.gftCharacter)), True)
        CheckedListBox2.Items.Add((New ColumnInfo("报告名称", "StaticBox", "TxtBox", GRFieldType.gftCharacter)), True)
        CheckedListBox2.Items.Add((New ColumnInfo("患者信息", "RH2", "RHeader", GRFieldType.gftCharacter)), True)
        CheckedListBox2.Items.Add((New ColumnInfo("监测持续时间", "RH4", "RHeader", GRFieldType.gftCharacter)), True)
        CheckedListBox2.Items.Add((New ColumnInfo("酸反流分析（远端）", "RH4", "RHeader", GRFieldType.gftCharacter)), True)
        CheckedListBox2.Items.Add((New ColumnInfo(DeMeesterScore, "RH4", "RHeader", GRFieldType.gftCharacter)), True)
        CheckedListBox2.Items.Add((New ColumnInfo("报告描述", "RF8", "RFooter", GRFieldType.gftCharacter)), True)
        CheckedListBox2.Items.Add((New ColumnInfo("结论", "RF9", "RFooter", GRFieldType.gftCharacter)), True)
    End Sub

    ''' <summary>
    ''' 清空左侧CheckedListbox，设置默认值
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearCheckedListBox1()
        ' Default optional sections, all unchecked. FrmSetup_Load looks for the first item's text
        ' to decide whether a loaded list is usable.
        CheckedListBox1.Items.Clear()
        ' ColumnInfo takes the display text, a field name, a section kind (StaticBox, RHeader,
        ' RFooter or SubDetailGrid) and a field type; SaveReportDetailInfo persists the first
        ' three for this list.
        CheckedListBox1.Items.Add(New ColumnInfo("酸反流分析（近端）", "RH8", "RHeader", GRFieldType.gftCharacter), False)
        CheckedListBox1.Items.Add(New ColumnInfo("pH阻抗监测特征图谱", "RH3", "RHeader", GRFieldType.gftCharacter), False)
        CheckedListBox1.Items.Add(New ColumnInfo("阻抗反流表", "RH5", "RHeader", GRFieldType.gftCharacter), False)
        CheckedListBox1.Items.Add(New ColumnInfo("反流范围结果", "RH6", "RHeader", GRFieldType.gftCharacter), False)

        CheckedListBox1.Items.Add(New ColumnInfo("反流症状关联", "RF1", "RFooter", GRFieldType.gftCharacter), False)
        ' The three SubDetailGrid entries use plain numbers as field names rather than header or
        ' footer names.
        CheckedListBox1.Items.Add(New ColumnInfo("反流症状指数（SI）", "1", "SubDetailGrid", GRFieldType.gftCharacter), False)
        CheckedListBox1.Items.Add(New ColumnInfo("反流症状敏感指数（SSI）", "2", "SubDetailGrid", GRFieldType.gftCharacter), False)
        CheckedListBox1.Items.Add(New ColumnInfo("反流症状相关概率（SAP）", "3", "SubDetailGrid", GRFieldType.gftCharacter), False)
        CheckedListBox1.Items.Add(New ColumnInfo("反流结果与正常值（酸、弱酸和无酸）", "RF5", "RFooter", GRFieldType.gftCharacter), False)
        CheckedListBox1.Items.Add(New ColumnInfo("反流结果与正常值（液体/混合/气体）", "RF6", "RFooter", GRFieldType.gftCharacter), False)
        CheckedListBox1.Items.Add(New ColumnInfo("患者日志", "RF10", "RFooter", GRFieldType.gftCharacter), False)
    End Sub

    '使用医院名称
    Private Sub HospitalLOGEnable(ByVal b As Boolean)
        ' The logo upload button and GroupBox1 follow the logo checkbox together.
        btnHospLogo.Enabled = b
        GroupBox1.Enabled = b
    End Sub

    '上传Logo图片
    Public Sub btnHospLogo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHospLogo.Click
        ' Checks the chosen image and shows it, then replaces the LogoImg folder's contents with a
        ' copy so only the current logo is kept there. logoImg is updated only after the save
        ' succeeds, so a failure leaves the previous name in place.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Try
                Dim m_image = OpenFileDialog1.FileName
                Dim img As Image = Image.FromFile(m_image)
                Dim FWidth As Integer = img.Width
                Dim FHeight As Integer = img.Height
                ' Images wider or taller than 1000 pixels are rejected. For example, 1200x800
                ' fails because its width exceeds 1000 even though its height does not, while
                ' 1000x1000 passes.
                If FWidth > 1000 OrElse FHeight > 1000 Then
                    MessageBox.Show("上传医院LOGO图片尺寸宽度和高度不大于1000pix")
                    ' Dispose releases the handle that Image.FromFile keeps open on the source
                    ' file.
                    img.Dispose()
                    Exit Sub
                End If
                PictureBox1.BackgroundImage = img

                Dim basePath As String = Application.StartupPath & "\LogoImg"
                If Not Directory.Exists(basePath) Then
                    Dim Df As DirectoryInfo = Directory.CreateDirectory(basePath)
                    If Not Df.Exists Then
                        MessageBox.Show("创建文件夹LogoImg 失败!")
                        Return
                    End If
                End If

                ' Empties the folder so it ends up holding just the new image. DeleteFolderContent
                ' swallows its own errors, so a file it cannot delete stays behind without
                ' stopping the upload.
                DeleteFolderContent(basePath)

                ' Keeps the text after the last backslash. For example, "C:\pics\logo.png" has its
                ' last backslash at index 7, so Substring(8) gives "logo.png".
                Dim fileName As String = m_image.Substring(m_image.LastIndexOf("\") + 1)
                ' The copy is written from the in-memory image under its original file name, so a
                ' later xmlLoad finds it only if that exact name still exists in LogoImg.
                img.Save(basePath & "\" & fileName)

                img = Nothing
                logoImg = fileName

            Catch ex As Exception
                MsgBox("上传图片失败!" & vbCrLf & "原因: " & ex.Message, MsgBoxStyle.Information, "提示")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A signature's upload button is usable only when that signature is enabled and its picture
    ''' option is chosen, while the group holding the options follows the checkbox alone. Doctor and
    ''' operator are handled the same way, independently of each other.
    ''' </summary>
    Private Sub signBtnEnabled()
        Dim ckDoctor As Boolean = ckbSign.Checked
        If ckDoctor AndAlso rbSignPic.Checked Then
            btnSign.Enabled = True
        Else
            btnSign.Enabled = False
        End If
        grpSign.Enabled = ckDoctor

        Dim ckOperator As Boolean = ckbSignOperator.Checked
        If ckOperator AndAlso rbSignPicOperator.Checked Then
            btnSignOperator.Enabled = True
        Else
            btnSignOperator.Enabled = False
        End If
        grpSignOperator.Enabled = ckOperator
    End Sub

    '选择医院名称
    Public Sub btnHospName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHospName.Click
        ' Same flow as the logo upload, but for the hospital-name image in HospNameImg, and no
        ' width or height check is made here.
        If OpenFileDialog2.ShowDialog() = DialogResult.OK Then
            Try
                Dim m_image = OpenFileDialog2.FileName
                Dim img As Image = Image.FromFile(m_image)
                Dim FWidth As Integer = img.Width
                Dim FHeight As Integer = img.Height
                PictureBox2.BackgroundImage = img

                Dim basePath As String = Application.StartupPath & "\HospNameImg"
                If Not Directory.Exists(basePath) Then
                    Dim Df As DirectoryInfo = Directory.CreateDirectory(basePath)
                    If Not Df.Exists Then
                        MessageBox.Show("创建文件夹HospNameImg失败!")
                        Return
                    End If
                End If

                DeleteFolderContent(basePath)

                Dim fileName As String = m_image.Substring(m_image.LastIndexOf("\") + 1)
                img.Save(Application.StartupPath & "\HospNameImg\" & fileName)

                ' Set last, after the copy is saved, so a failed save leaves the previous name.
                hospNameImg = fileName
            Catch ex As Exception
                MsgBox("上传图片失败!" & vbCrLf & "原因: " & ex.Message, MsgBoxStyle.Information, "提示")
            End Try
        End If
    End Sub

    '保存报表
    Public Sub TSMSave1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSMSave1.Click
        ' Validation runs in a fixed order and stops at the first problem: logo, doctor signature,
        ' operator signature, hospital name (text mode only), then report name. Nothing is written
        ' until all of them pass.
        Dim reportFile As ColumnInfo = Nothing

        Dim useHospLogo As Boolean = ckbLogo.Checked
        ' A logo is required only when the logo option is ticked; logoImg comes from an upload or
        ' from Report.xml.
        If String.IsNullOrEmpty(logoImg) AndAlso useHospLogo Then
            MessageBox.Show("请上传医院LOGO图片！")
            Exit Sub
        End If

        If ckbSign.Checked Then
            ' With the signature enabled, one of the two modes must be chosen, and picture mode
            ' also needs an uploaded image. Text mode needs nothing more, so an empty signature
            ' text is accepted.
            If Not rbSignPic.Checked AndAlso Not rbSignTxt.Checked Then
                MessageBox.Show("请选择医生签名类型！")
                Exit Sub
            ElseIf rbSignPic.Checked Then
                If String.IsNullOrEmpty(doctorSignImg) Then
                    MessageBox.Show("请上传医生签名图片！")
                    Exit Sub
                End If
            ElseIf rbSignTxt.Checked Then
            End If

        End If

        If ckbSignOperator.Checked Then
            If Not rbSignPicOperator.Checked AndAlso Not rbSignTxtOperator.Checked Then
                MessageBox.Show("请选择操作者签名类型！")
                Exit Sub
            ElseIf rbSignPicOperator.Checked Then
                If String.IsNullOrEmpty(doctorSignImgOperator) Then
                    MessageBox.Show("请上传操作者签名图片！")
                    Exit Sub
                End If
            ElseIf rbSignTxtOperator.Checked Then
            End If
        End If


        ' The hospital name is required only in text mode; image mode does not check that
        ' hospNameImg is set.
        If RbText.Checked Then
            If txtHospName.Text = "" Then
                MessageBox.Show("请输入医院名称！")
                txtHospName.Focus()
                Exit Sub
            End If
        End If

        If txtReportName.Text = "" Then
            MessageBox.Show("请输入报表名称！")
            txtReportName.Focus()
            Exit Sub
        End If

        '判断是否存在Report文件夹，不存在则创建
        Dim path As String = Application.StartupPath & "\Report"
        ' The Report folder must exist before either XML writer opens its file inside it.
        If Not Directory.Exists(path) Then
            Dim Df As DirectoryInfo = Directory.CreateDirectory(path)
            If Not Df.Exists Then
                MessageBox.Show("创建文件夹Report 失败!")
                Return
            End If
        End If
        '保存Report.xml报告标题设置项
        Dim reportTitleL As Boolean = SaveReportTitleInfo()
        '保存报告细则
        Dim reportTitleR As Boolean = SaveReportDetailInfo(cmbCatheterType.Text)
        ' Both files have already been written at this point, and each one reports its own error.
        ' The success message appears only when both returned True. The detail file is keyed by
        ' the combo's current text, not by sCatheterType.
        If reportTitleL And reportTitleR Then
            MessageBox.Show("保存成功！")
        End If
    End Sub

    ''' <summary>
    ''' 保存报告细则文件。
    ''' </summary>
    ''' <param name="sCatheterType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveReportDetailInfo(ByVal sCatheterType As String) As Boolean

        ' An empty type is rejected because it would produce the path Report\Report_.xml.
        If String.IsNullOrEmpty(sCatheterType) Then
            MessageBox.Show("导管类型不能为空!")
            Return False
        End If
        '保存报表文件
        Dim savefile As String = Combine(Application.StartupPath, "Report\Report_" & sCatheterType & ".xml")
        ' The whole file is rewritten: the old one is deleted, then a Settings root is written
        ' with a CatheterType element and one item element per entry of the left-hand list. For
        ' catheter type "A" the path is <startup folder>\Report\Report_A.xml.
        Try
            If File.Exists(savefile) Then
                File.Delete(savefile)
            End If
            Dim objXmlTextWriter As New XmlTextWriter(savefile, System.Text.Encoding.GetEncoding("UTF-8"))
            objXmlTextWriter.Formatting = Formatting.Indented
            ' WriteRaw emits the declaration text exactly as given; the writer adds none of its
            ' own because WriteStartDocument is not called.
            objXmlTextWriter.WriteRaw("<?xml version=""1.0"" encoding=""utf-8"" ?>")
            objXmlTextWriter.WriteStartElement("Settings") '1
            objXmlTextWriter.WriteElementString("CatheterType", sCatheterType)
            '往xml文件中写入类型导管所有可选项。
            For Each col As ColumnInfo In Me.CheckedListBox1.Items
                objXmlTextWriter.WriteStartElement("item") '2

                objXmlTextWriter.WriteAttributeString("fieldText", col.m_TitleText)
                objXmlTextWriter.WriteAttributeString("fieldName", col.m_FieldName)
                objXmlTextWriter.WriteAttributeString("fieldType", col.m_Type)
                ' The checked flag is stored as "True" or "False", the form that Boolean.Parse in
                ' xmlLoadDetail reads back, and it is looked up through the item's index in the
                ' list.
                objXmlTextWriter.WriteAttributeString("fieldBool", Convert.ToString(Me.CheckedListBox1.GetItemChecked(Me.CheckedListBox1.Items.IndexOf(col))))

                objXmlTextWriter.WriteEndElement() '2
            Next
            objXmlTextWriter.WriteEndElement() '1
            ' Close flushes the buffered XML to disk, and True is returned only after that.
            objXmlTextWriter.Close()
            Return True
        Catch ex As Exception
            MsgBox("保存失败!" & vbCrLf & "原因: " & ex.Message, MsgBoxStyle.Information, "提示")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 保存报告标题，报告图片或者文字的配置文件
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveReportTitleInfo() As Boolean
        ' Writes one element per setting under Settings, with names matching the Case labels in
        ' xmlLoad, which is how the two methods stay in step. Images are stored as bare file names
        ' and flags as "True" or "False".
        Dim savefile As String = Combine(Application.StartupPath, "Report\Report.xml")
        'Report.xml
        Try
            If File.Exists(savefile) Then
                File.Delete(savefile)
            End If
            Dim objXmlTextWriter As New XmlTextWriter(savefile, System.Text.Encoding.GetEncoding("UTF-8"))
            objXmlTextWriter.Formatting = Formatting.Indented
            objXmlTextWriter.WriteRaw("<?xml version=""1.0"" encoding=""utf-8"" ?>")
            objXmlTextWriter.WriteStartElement("Settings")
            ' When an image field is still Nothing, the element is written without text. xmlLoad
            ' then sees no Text node for it and leaves the field Nothing again.
            objXmlTextWriter.WriteElementString("logoImg", logoImg)
            objXmlTextWriter.WriteElementString("hospNameImg", hospNameImg)
            objXmlTextWriter.WriteElementString("txtHospName", Me.txtHospName.Text)
            objXmlTextWriter.WriteElementString("txtReportName", Me.txtReportName.Text)
            objXmlTextWriter.WriteElementString("RbImg", Convert.ToString(Me.RbImg.Checked))
            objXmlTextWriter.WriteElementString("RbText", Convert.ToString(Me.RbText.Checked))
            objXmlTextWriter.WriteElementString("CkbSign", Convert.ToString(Me.ckbSign.Checked))
            objXmlTextWriter.WriteElementString("doctorSignImg", Me.doctorSignImg)
            objXmlTextWriter.WriteElementString("doctorSignTxt", Me.txtSign.Text)
            objXmlTextWriter.WriteElementString("RbSignPic", Convert.ToString(Me.rbSignPic.Checked))
            objXmlTextWriter.WriteElementString("RbSignTxt", Convert.ToString(Me.rbSignTxt.Checked))
            '操作者信息
            objXmlTextWriter.WriteElementString("CkbSignOperator", Convert.ToString(Me.ckbSignOperator.Checked))
            objXmlTextWriter.WriteElementString("doctorSignImgOperator", Me.doctorSignImgOperator)
            objXmlTextWriter.WriteElementString("doctorSignTxtOperator", Me.txtSignOperator.Text)
            objXmlTextWriter.WriteElementString("RbSignPicOperator", Convert.ToString(Me.rbSignPicOperator.Checked))
            objXmlTextWriter.WriteElementString("RbSignTxtOperator", Convert.ToString(Me.rbSignTxtOperator.Checked))

            ' xmlLoad applies values in document order, so the order of these elements also
            ' decides which CheckedChanged handlers fire after which.
            objXmlTextWriter.WriteElementString("CkbLogo", Convert.ToString(Me.ckbLogo.Checked))
            objXmlTextWriter.WriteEndElement()
            objXmlTextWriter.Close()
            Return True
        Catch ex As Exception
            MsgBox("保存失败!" & vbCrLf & "原因: " & ex.Message, MsgBoxStyle.Information, "提示")
            Return False
        End Try
    End Function

    '打印预览
    Public Sub TSMPrintPreview1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSMPrintPreview1.Click
        '设置状态
        frmSetupType = True

        ' Opened modeless with Show, so both forms stay usable at the same time.
        Dim dayPrint As New FrmPrint
        dayPrint.Show()
    End Sub

    '全选
    Public Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Checks every optional item, then clears "select none". That raises
        ' CheckBox2_CheckedChanged, which does nothing because its box is now unchecked.
        If CheckBox1.Checked = True Then
            Dim i As Integer
            For i = 0 To CheckedListBox1.Items.Count - 1
                CheckedListBox1.SetItemChecked(i, True)
            Next
            CheckBox2.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' 加载Report.xml文件
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function xmlLoad() As Boolean '读取xml文件
        ' Walks Report.xml node by node, remembering the last element name in m_Text so the Text
        ' node that follows is applied to the matching control or field. Returns False without
        ' touching anything when the file is missing, and returns False after showing the error
        ' when it cannot be read or a flag fails to parse. Values applied before such a failure
        ' remain.
        Dim loadfile As String = Combine(Application.StartupPath, "Report\Report.xml")
        Dim objXmlDocument As XmlDocument
        Dim objReader As XmlNodeReader
        Dim m_Text As String
        Dim ckbSignChecked As Nullable(Of Boolean)
        If File.Exists(loadfile) Then
            Try
                'read the file
                objXmlDocument = New XmlDocument
                ' With XmlResolver set to Nothing, the document does not resolve external
                ' resources such as a DTD while loading.
                objXmlDocument.XmlResolver = Nothing
                objXmlDocument.Load(loadfile)
                'Extract each instance of the child element
                objReader = New XmlNodeReader(objXmlDocument)
                m_Text = ""
                ckbSignChecked = Nothing
                While Not objReader.EOF
                    ' Read is called at the top of the loop, so the last pass runs after the final
                    ' node, when NodeType is None; that pass matches no Case.
                    objReader.Read()
                    Select Case objReader.NodeType 'get the node type
                        Case XmlNodeType.Element 'if it's an element
                            m_Text = objReader.Name 'get it's name

                        ' Only Text nodes carry values, so an empty element such as <logoImg />
                        ' never reaches these cases.
                        Case XmlNodeType.Text 'if it's text
                            Select Case m_Text

                                Case "logoImg"
                                    logoImg = objReader.Value
                                    ' ReadImageFile returns Nothing when the file is missing or
                                    ' unreadable, so the picture box is left empty rather than
                                    ' failing the whole load.
                                    PictureBox1.BackgroundImage = ReadImageFile(Application.StartupPath & "\LogoImg\" & logoImg)
                                Case "doctorSignImg"
                                    doctorSignImg = objReader.Value
                                    picSign.BackgroundImage = ReadImageFile(Application.StartupPath & "\doctorSignImg\" & doctorSignImg)
                                Case "doctorSignImgOperator"
                                    doctorSignImgOperator = objReader.Value
                                    picSignOperator.BackgroundImage = ReadImageFile(Application.StartupPath & "\doctorSignImgOperator\" & doctorSignImgOperator)
                                Case "doctorSignTxt"
                                    txtSign.Text = objReader.Value
                                Case "doctorSignTxtOperator"
                                    txtSignOperator.Text = objReader.Value
                                Case "hospNameImg"
                                    hospNameImg = objReader.Value
                                    PictureBox2.BackgroundImage = ReadImageFile(Application.StartupPath & "\HospNameImg\" & hospNameImg)
                                Case "txtHospName"
                                    txtHospName.Text = objReader.Value
                                Case "txtReportName"
                                    txtReportName.Text = objReader.Value
                                Case "RbImg"
                                    RbImg.Checked = Boolean.Parse(objReader.Value)
                                Case "RbText"
                                    RbText.Checked = True
                                Case "CkbSign"
                                    ' The doctor signature flag is held until after the loop
                                    ' instead of being applied here.
                                    ckbSignChecked = Boolean.Parse(objReader.Value)
                                Case "RbSignPic"
                                    rbSignPic.Checked = Boolean.Parse(objReader.Value)
                                Case "RbSignTxt"
                                    rbSignTxt.Checked = Boolean.Parse(objReader.Value)

                                    '操作者信息
                                Case "CkbSignOperator"
                                    ckbSignOperator.Checked = Boolean.Parse(objReader.Value)
                                Case "RbSignPicOperator"
                                    rbSignPicOperator.Checked = Boolean.Parse(objReader.Value)
                                Case "RbSignTxtOperator"
                                    rbSignTxtOperator.Checked = Boolean.Parse(objReader.Value)


                                Case "CkbLogo"
                                    ckbLogo.Checked = Boolean.Parse(objReader.Value)
                            End Select
                    End Select
                End While
                ' A Report.xml without a CkbSign element turns the doctor signature on by default.
                ' If that changes the checkbox, ckbSign_CheckedChanged runs and updates the
                ' signature buttons.
                If Not ckbSignChecked.HasValue Then
                    ckbSignChecked = True
                End If
                ckbSign.Checked = ckbSignChecked.Value

                'Clean up the reader
                objReader.Close()
                Return True
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString, "xmlLoad_Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 加载报告文本描述细则
    ''' </summary>
    ''' <param name="sCatheterType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function xmlLoadDetail(ByVal sCatheterType As String) As Boolean
        ' Rebuilds the left-hand list from Report_<type>.xml: the list is cleared first, then one
        ' ColumnInfo is added per item element with its saved check state. Returns False and
        ' leaves the list untouched when the file does not exist. On a read or parse error the
        ' list may be partly filled, and callers restore defaults when False is returned.
        Dim loadfile As String = Combine(Application.StartupPath, "Report\Report_" & sCatheterType & ".xml")
        Dim objXmlDocument As XmlDocument
        Dim objReader As XmlNodeReader
        Dim m_Text As String
        If File.Exists(loadfile) Then
            Try
                'read the file
                objXmlDocument = New XmlDocument
                objXmlDocument.XmlResolver = Nothing
                objXmlDocument.Load(loadfile)
                'Extract each instance of the child element
                objReader = New XmlNodeReader(objXmlDocument)
                m_Text = ""

                If CheckedListBox1.Items.Count > 0 Then
                    CheckedListBox1.Items.Clear()
                End If

                While Not objReader.EOF
                    objReader.Read()
                    Select Case objReader.NodeType 'get the node type
                        Case XmlNodeType.Element 'if it's an element
                            m_Text = objReader.Name 'get it's name

                            If m_Text = "item" Then
                                ' GetAttribute returns Nothing for a missing attribute, and a
                                ' missing or non-boolean fieldBool makes Boolean.Parse throw,
                                ' landing in the Catch. Every loaded item gets the character field
                                ' type, since the file does not store it.
                                CheckedListBox1.Items.Add(New ColumnInfo(objReader.GetAttribute("fieldText"), objReader.GetAttribute("fieldName"), objReader.GetAttribute("fieldType"), GRFieldType.gftCharacter), Boolean.Parse(objReader.GetAttribute("fieldBool")))

                            End If

                    End Select
                End While

                'Clean up the reader
                objReader.Close()
                Return True
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString, "xmlLoadDetail_Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    '读取图片
    Private Function ReadImageFile(ByVal path As String) As System.Drawing.Bitmap
        ' Loads the whole file into memory, decodes it from a MemoryStream and copies it into a
        ' new Bitmap, so the returned image does not keep the file open. Any failure is swallowed
        ' and Nothing is returned.
        Dim bmp As Bitmap = Nothing
        Try
            Dim fStream As System.IO.FileStream = System.IO.File.OpenRead(path)
            Dim len As Integer = 0
            len = CType(fStream.Length, Integer)
            ' VB array bounds are inclusive, so len - 1 gives exactly len bytes; a 2048-byte file
            ' gives indices 0 to 2047. CType to Integer overflows for files larger than
            ' Integer.MaxValue bytes, and the empty Catch turns that into Nothing.
            Dim buffer(len - 1) As Byte
            fStream.Read(buffer, 0, len) 'offset-0
            Dim img As Image = Image.FromStream(New MemoryStream(buffer))
            fStream.Close()
            bmp = New Bitmap(img)
        Catch
        End Try
        Return bmp
    End Function

    '全不选
    Public Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ' Mirror of the select-all handler: unchecks every optional item, then clears "select
        ' all".
        If CheckBox2.Checked = True Then
            Dim i As Integer
            For i = 0 To CheckedListBox1.Items.Count - 1
                CheckedListBox1.SetItemChecked(i, False)
            Next
            CheckBox1.Checked = False
        End If
    End Sub

    Public Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged

    End Sub

    '选择图片控件，激发文本控件设置为不可用
    Public Sub RbImg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RbImg.CheckedChanged
        ' In image mode the typed hospital name is disabled; the text-mode handler below switches
        ' the image button the same way.
        If RbImg.Checked = True Then
            txtHospName.Enabled = False
        Else
            txtHospName.Enabled = True
        End If
    End Sub

    '选择文本控件，激发图片上传设置为不可用
    Public Sub RbText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RbText.CheckedChanged
        If RbText.Checked = True Then
            btnHospName.Enabled = False
        Else
            btnHospName.Enabled = True
        End If
    End Sub

    Private Sub btnPatient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPatient.Click
        ' The form is opened modally and disposed here, since a form shown with ShowDialog is not
        ' disposed when it closes.
        Dim frm As New FrmPatientFieldSet
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub rbSignPic_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbSignPic.CheckedChanged
        signBtnEnabled()
    End Sub

    Private Sub rbSignTxt_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbSignTxt.CheckedChanged

    End Sub

    Private Sub txtSign_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSign.TextChanged

    End Sub

    ''' <summary>
    ''' Toggling the doctor signature updates its group and upload button through signBtnEnabled.
    ''' </summary>
    Private Sub ckbSign_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckbSign.CheckedChanged
        signBtnEnabled()
    End Sub

    Private Sub btnSign_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSign.Click
        If OpenFileDialog3.ShowDialog() = DialogResult.OK Then
            Try
                Dim m_image = OpenFileDialog3.FileName
                Dim img As Image = Image.FromFile(m_image)
                Dim FWidth As Integer = img.Width
                Dim FHeight As Integer = img.Height
                If FWidth > 1000 OrElse FHeight > 1000 Then
                    MessageBox.Show("上传签名图片尺寸宽度和高度不大于1000pix")
                    img.Dispose()
                    Exit Sub
                End If
                picSign.BackgroundImage = img
                Dim basePath As String = Application.StartupPath & "\doctorSignImg"
                If Not Directory.Exists(basePath) Then
                    Dim Df As DirectoryInfo = Directory.CreateDirectory(basePath)
                    If Not Df.Exists Then
                        MessageBox.Show("创建文件夹doctorSignImg失败!")
                        Return
                    End If
                End If

                DeleteFolderContent(basePath)

                Dim fileName As String = m_image.Substring(m_image.LastIndexOf("\") + 1)
                img.Save(basePath & "\" & fileName)

                img = Nothing
                doctorSignImg = fileName

            Catch ex As Exception
                MsgBox("上传图片失败!" & vbCrLf & "原因: " & ex.Message, MsgBoxStyle.Information, "提示")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes the files first, then each subfolder with its contents, leaving the folder itself in
    ''' place; a folder that does not exist is left alone. Any exception ends the pass and is only
    ''' written to the console, so callers continue as if it had succeeded.
    ''' </summary>
    Private Sub DeleteFolderContent(ByVal folderPath As String)
        Try
            ' 检查文件夹是否存在
            If Directory.Exists(folderPath) Then
                ' 删除文件夹中的所有文件
                For Each filePath As String In Directory.GetFiles(folderPath)
                    File.Delete(filePath)
                Next

                ' 删除文件夹中的所有子文件夹及其内容
                For Each subFolderPath As String In Directory.GetDirectories(folderPath)
                    Directory.Delete(subFolderPath, True)
                Next
            End If
        Catch ex As Exception
            ' 处理任何可能出现的异常
            Console.WriteLine("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the logo controls in step with the checkbox, including when xmlLoad sets it.
    ''' </summary>
    Private Sub ckbLogo_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckbLogo.CheckedChanged
        HospitalLOGEnable(ckbLogo.Checked)
    End Sub

    ''' <summary>
    ''' Returns early when the text is empty, such as when no entry is selected. The right list is
    ''' rebuilt first, then the left one is loaded for the new type, falling back to defaults when
    ''' that type has no file yet. Unlike FrmSetup_Load, a loaded list lacking the proximal entry is
    ''' kept here.
    ''' </summary>
    Private Sub cmbCatheterType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCatheterType.SelectedIndexChanged
        If String.IsNullOrEmpty(cmbCatheterType.Text) Then
            Exit Sub
        End If
        ClearCheckedListBox2(cmbCatheterType.Text)
        Dim loadSuccess As Boolean = xmlLoadDetail(cmbCatheterType.Text)
        If Not loadSuccess Then
            ClearCheckedListBox1()
        End If
    End Sub

    Private Sub cmbCatheterType_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles cmbCatheterType.KeyPress
    End Sub

    Private Sub ckbSignOperator_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckbSignOperator.CheckedChanged
        signBtnEnabled()
    End Sub

    ''' <summary>
    ''' Same flow as the doctor signature upload, but the copy goes into the doctorSignImgOperator
    ''' folder and its name into the doctorSignImgOperator field.
    ''' </summary>
    Private Sub btnSignOperator_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSignOperator.Click
        If OpenFileDialog4.ShowDialog() = DialogResult.OK Then
            Try
                Dim m_image = OpenFileDialog4.FileName
                Dim img As Image = Image.FromFile(m_image)
                Dim FWidth As Integer = img.Width
                Dim FHeight As Integer = img.Height
                If FWidth > 1000 OrElse FHeight > 1000 Then
                    MessageBox.Show("上传签名图片尺寸宽度和高度不大于1000pix")
                    img.Dispose()
                    Exit Sub
                End If

                picSignOperator.BackgroundImage = img

                Dim basePath As String = Application.StartupPath & "\doctorSignImgOperator"
                If Not Directory.Exists(basePath) Then
                    Dim Df As DirectoryInfo = Directory.CreateDirectory(basePath)
                    If Not Df.Exists Then
                        MessageBox.Show("创建文件夹doctorSignImgOperator失败!")
                        Return
                    End If
                End If

                DeleteFolderContent(basePath)

                Dim fileName As String = m_image.Substring(m_image.LastIndexOf("\") + 1)
                img.Save(basePath & "\" & fileName)

                img = Nothing
                doctorSignImgOperator = fileName

            Catch ex As Exception
                MsgBox("上传图片失败!" & vbCrLf & "原因: " & ex.Message, MsgBoxStyle.Information, "提示")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Re-evaluates both signature button states whenever the operator picture option changes.
    ''' </summary>
    Private Sub rbSignPicOperator_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbSignPicOperator.CheckedChanged
        signBtnEnabled()
    End Sub
End Class
