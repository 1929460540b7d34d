' Holds shared report state and helpers for building patient reports with the grproLib report
' engine. A fixed catheter table maps each spec string to flags by shared index, and patient
' details travel in the PatientInfo structure. FillRecordToReport copies DataTable rows into a
' report's detail recordset by matching column names. SetDefaultReportPatient seeds per-field
' display settings in config.json through JsonConfigHelper, and GetPatientFields reads them back
' for each patient column to produce a sorted field list.
Imports grproLib
Imports System.Data.OleDb


Module Module1
    Public frmSetupType As Boolean = False
    Public strPatientInfo As PatientInfo 'add on 11.06.2008, to store the patient information
    ''' <summary>
    ''' Parallel table: index i here and in the three Boolean arrays below describes the same
    ''' catheter, so all four must keep the same 14 entries in the same order.
    ''' </summary>
    Public szPH_CatheterSpec() As String = {"MS-p1-I8-01", "MS-p1-I7-02", "MS-p1-I7-03", "MS-p1-01", "MS-p1-03", "MS-p2-I8-01", "MS-p2-I7-02", "MS-p2-I8-11", "MS-p2-I8-12", _
                                            "MS-p2-I8-13", "MS-p2-I8-14", "MS-p2-I7-15", "MS-p2-I7-16", "MS-p2-02"}
    Public bPH_RefluxHigh() As Boolean = {True, False, True, False, False, False, True, True, True, True, True, False, False, False}
    'True: 表示food数据有高低；
    'False: 表示food数据不分高低；

    Public bImpedanceCatheter() As Boolean = {True, True, True, False, False, True, True, True, True, True, True, True, True, False}
    'True: 表示阻抗管；
    'False: 表示pH管；

    Public bChildren() As Boolean = {False, True, False, True, False, False, False, False, False, False, False, True, True, False}
    ' 01.06.2020, 增加儿童管标志：  其中婴幼儿, 就是在成人和儿童导管一样的

    Public Function Get_ChildrenState(ByVal sCatheterType As String) As Boolean
        ' Looks up the spec ignoring case and returns its children flag; for example "ms-p1-i7-02"
        ' matches index 1 and gives True. Nothing or an empty string compares equal to
        ' vbNullString and returns False before ToUpper is reached, and an unknown spec also
        ' returns False.
        If sCatheterType = vbNullString Then Return False
        Dim i As Integer
        Dim szTmp As String
        szTmp = sCatheterType.ToUpper
        For i = 0 To szPH_CatheterSpec.Length - 1
            If szTmp = szPH_CatheterSpec(i).ToUpper Then
                Return bChildren(i)
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Value type: assigning it copies the string fields, but the array fields are references, so
    ''' copies share the same arrays. Each array stays Nothing until it is ReDim'd or assigned.
    ''' </summary>
    Public Structure PatientInfo
        Dim HzNum As String
        Dim HospNum As String
        Dim DetectionDate As String
        Dim Names As String
        Dim Sex As String
        Dim Age As String
        Dim Heights As String
        Dim OpenDoctor As String
        Dim ApplyDoctor As String
        Dim ReportDoctor As String
        Dim ClSymptoms As String
        Dim MainSymptoms As String
        Dim MedSituation As String


        Dim RefluxProperty(,) As String
        Dim frmAcidRefluxName As String
        Dim szRefluxSymptomCommon(,) As String          '9行，单核卡方检测值。
        Dim szRefluxSymptomSI(,) As String              '7行，单核卡方检测值。
        Dim szRefluxSymptomSSI(,) As String
        Dim szRefluxSymptomSAP(,) As String
        Dim szphPicturePath As String
        Dim szContinueRecordingTime() As String
        Dim szRefluxAnalysis(,) As String
        Dim szRefluxAnalysis2(,) As String
        Dim szDeMessterAnalysis() As String
        Dim szImpedanceReflux(,) As String         '阻抗的
        Dim szImpedanceRefluxResult(,) As String   '阻抗检测结果
        Dim szImpedanceRefluxResult_GAS(,) As String   '阻抗检测结果
        Dim PatientLogs(,) As String
        Dim szRefluxResultNormalValue1(,) As String
        Dim szRefluxResultNormalValue2(,) As String
        Dim szMedHopkins(,) As String

        Dim ReportResult As String      '检测结果, 02.06.2020
        Dim ReportDescription As String ' 检测结果描述, 11.06.2020

        '20.07.2020, 检测医生建议
        Dim DoctorAdvice As String

        '20.07.2020, ReportAETDescription,检测描述
        Dim ReportAETDescription As String

        Dim ApplyID As String
    End Structure
    Public studyId As String
    Public iAdultOrChild As Integer
    ''' <summary>
    ''' Pairs a report field with the index of the DataTable column that has the same name.
    ''' </summary>
    Private Structure MatchFieldPairType
        Dim grField As IGRField
        Dim MatchColumnIndex As Integer
    End Structure

    ''' <summary>
    ''' Replaces the detail recordset's records with the table's rows, writing only columns whose
    ''' names match a report field, ignoring case.
    ''' </summary>
    Public Sub FillRecordToReport(Report As IGridppReport, dt As DataTable)
        Dim MatchFieldPair() As MatchFieldPairType
        ' ReDim takes an upper bound, so the array has one more slot than the smaller count.
        ' Example: report fields Name and Age with table columns name, age and id give three slots
        ' and two matches.
        ReDim MatchFieldPair(Math.Min(CInt(Report.DetailGrid.Recordset.Fields.Count), dt.Columns.Count))
        Dim MatchFieldIndex As Integer = 0
        MatchFieldIndex = 0

        ' 匹配数据表中的字段和报表中定义的字段
        Dim i As Integer = 0
        For i = 0 To dt.Columns.Count - 1
            Dim grField As IGRField = Nothing
            ' The first field whose name matches wins, and Exit For stops the search for this
            ' column.
            For Each grField In Report.DetailGrid.Recordset.Fields
                If String.Compare(CStr(grField.Name), dt.Columns(i).ColumnName, True) = 0 Then
                    ' 找到名称相同的字段
                    MatchFieldPair(MatchFieldIndex).grField = grField
                    MatchFieldPair(MatchFieldIndex).MatchColumnIndex = i
                    MatchFieldIndex += 1
                    Exit For
                End If
            Next
        Next

        ' 清除数据集中的所有记录
        Report.DetailGrid.Recordset.Empty()
        ' 将数据表中的记录写入数据集
        Dim dr As DataRow = Nothing
        ' Each row becomes one new record: Append opens it, matched values are set, and Post
        ' commits it. Null cells are skipped, so those fields keep whatever the new record starts
        ' with.
        For Each dr In dt.Rows
            Report.DetailGrid.Recordset.Append() ' 先创建一个空记录
            For i = 0 To MatchFieldIndex - 1
                ' 遍历所有匹配的字段，将数据写入
                If Not dr.IsNull(MatchFieldPair(i).MatchColumnIndex) Then
                    MatchFieldPair(i).grField.Value = dr(MatchFieldPair(i).MatchColumnIndex)
                End If
            Next i
            Report.DetailGrid.Recordset.Post() ' 添加记录
        Next
    End Sub
    ''' <summary>
    ''' Writes the showing flag, caption and sort order (1 to 12) for twelve patient fields, but
    ''' only when either of the first two showing keys is missing or empty. The ReadConfig calls
    ''' above load config.json into memory first, so each WriteConfig keeps existing keys while
    ''' rewriting the whole file once per call.
    ''' </summary>
    Public Sub SetDefaultReportPatient()
        Dim sValue As String = JsonConfigHelper.ReadConfig("病人编号_reportShowing")
        Dim sValue1 As String = JsonConfigHelper.ReadConfig("病人名称_reportShowing")

        If String.IsNullOrEmpty(sValue) OrElse String.IsNullOrEmpty(sValue1) Then
            JsonConfigHelper.WriteConfig("病人编号_reportShowing", "true")
            JsonConfigHelper.WriteConfig("病人编号_showName", "编号")
            JsonConfigHelper.WriteConfig("病人编号_sort", "1")

            JsonConfigHelper.WriteConfig("病人名称_reportShowing", "true")
            JsonConfigHelper.WriteConfig("病人名称_showName", "姓名")
            JsonConfigHelper.WriteConfig("病人名称_sort", "2")

            JsonConfigHelper.WriteConfig("性别_reportShowing", "true")
            JsonConfigHelper.WriteConfig("性别_showName", "性别")
            JsonConfigHelper.WriteConfig("性别_sort", "3")

            JsonConfigHelper.WriteConfig("年龄_reportShowing", "true")
            JsonConfigHelper.WriteConfig("年龄_showName", "年龄")
            JsonConfigHelper.WriteConfig("年龄_sort", "4")

            JsonConfigHelper.WriteConfig("身高_reportShowing", "true")
            JsonConfigHelper.WriteConfig("身高_showName", "身高(cm)")
            JsonConfigHelper.WriteConfig("身高_sort", "5")

            JsonConfigHelper.WriteConfig("体重_reportShowing", "true")
            JsonConfigHelper.WriteConfig("体重_showName", "体重(kg)")
            JsonConfigHelper.WriteConfig("体重_sort", "6")

            JsonConfigHelper.WriteConfig("婚否_reportShowing", "true")
            JsonConfigHelper.WriteConfig("婚否_showName", "婚否")
            JsonConfigHelper.WriteConfig("婚否_sort", "7")

            JsonConfigHelper.WriteConfig("出生年月_reportShowing", "true")
            JsonConfigHelper.WriteConfig("出生年月_showName", "出生年月")
            JsonConfigHelper.WriteConfig("出生年月_sort", "8")

            JsonConfigHelper.WriteConfig("主要症状_reportShowing", "true")
            JsonConfigHelper.WriteConfig("主要症状_showName", "主要症状")
            JsonConfigHelper.WriteConfig("主要症状_sort", "9")

            JsonConfigHelper.WriteConfig("住院号_reportShowing", "true")
            JsonConfigHelper.WriteConfig("住院号_showName", "门诊/住院号")
            JsonConfigHelper.WriteConfig("住院号_sort", "10")

            JsonConfigHelper.WriteConfig("登记日期_reportShowing", "true")
            JsonConfigHelper.WriteConfig("登记日期_showName", "检测日期")
            JsonConfigHelper.WriteConfig("登记日期_sort", "11")

            JsonConfigHelper.WriteConfig("ID_reportShowing", "true")
            JsonConfigHelper.WriteConfig("ID_showName", "ID")
            JsonConfigHelper.WriteConfig("ID_sort", "12")
        End If
    End Sub

    ''' <summary>
    ''' Builds one row per column of the patient reader, merges in the config.json settings, and
    ''' returns a copy sorted by the sort column.
    ''' </summary>
    Public Function GetPatientFields() As DataTable
        Dim patientBus As ImpedanceBusiness.PatientBusiness = New ImpedanceBusiness.PatientBusiness
        Dim reader As System.Data.Common.DbDataReader = patientBus.GetPatientReader

        Dim table As DataTable = New DataTable
        table.Columns.Add("fieldName", GetType(String))
        table.Columns.Add("require", GetType(Boolean))
        table.Columns.Add("reportShowing", GetType(Boolean))
        table.Columns.Add("showName", GetType(String))
        table.Columns.Add("sort", GetType(Integer))

        For i = 0 To reader.FieldCount - 1
            Dim row As DataRow = table.NewRow
            Dim fieldName As String = reader.GetName(i).ToString

            Dim require As Boolean = False
            ' These three fields are flagged as required whatever the configuration says.
            If fieldName = "病人编号" OrElse fieldName = "病人名称" OrElse fieldName = "性别" Then
                require = True
            End If

            row(0) = fieldName
            row(1) = require

            Dim curValue As String = JsonConfigHelper.ReadConfig(fieldName & "_reportShowing")
            ' Only a stored "true", in any letter case, shows the field; a missing or other value
            ' hides it.
            If Not String.IsNullOrEmpty(curValue) AndAlso curValue.ToLower = "true" Then
                row(2) = True
            Else
                row(2) = False
            End If

            ' Without a stored caption, the raw column name is used as the display name.
            Dim curValue1 As String = JsonConfigHelper.ReadConfig(fieldName & "_showName")
            If Not String.IsNullOrEmpty(curValue1) Then
                row(3) = curValue1
            Else
                row(3) = fieldName
            End If

            ' Each field costs three ReadConfig calls, and each call reloads the file.
            Dim curValue2 As String = JsonConfigHelper.ReadConfig(fieldName & "_sort")
            If Not String.IsNullOrEmpty(curValue2) Then
                ' A non-numeric stored sort value makes Convert.ToInt32 throw.
                row(4) = Convert.ToInt32(curValue2)
            Else
                ' Unconfigured fields get 99, so they sort after the seeded orders 1 to 12.
                row(4) = 99
            End If

            table.Rows.Add(row)
        Next

        Dim dtView As DataView = table.DefaultView
        dtView.Sort = "sort Asc"
        ' ToTable returns a new table with rows in the view's sort order.
        Return dtView.ToTable
    End Function

    Public Class ColumnInfo
        Public m_TitleText As String    ' 标题文字
        Public m_FieldName As String    ' 对应的字段名
        Public m_Type As String         ' 类型
        Public m_FieldType As GRFieldType ' 数据集中实际的字段类型

        ' 构造函数
        Public Sub New(ByVal TitleText As String, ByVal FieldName As String, ByVal Type As String, ByVal FieldType As GRFieldType)
            m_TitleText = TitleText
            m_FieldName = FieldName
            m_Type = Type
            m_FieldType = FieldType
        End Sub

        ''' <summary>
        ''' Returns only the title, so anything that displays the object through ToString shows its
        ''' caption.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim szTmp As String = ""
            szTmp = m_TitleText
            Return szTmp
        End Function

    End Class
End Module
