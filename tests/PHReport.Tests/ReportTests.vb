Imports System.Drawing
Imports System.Linq
Imports System.Reflection
Imports PH_Report

''' <summary>
''' 报表部件的各窗口：打印、报表设置、描述和结论、患者字段、酸反流特性、分析结果。
''' </summary>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' Format N gives 32 hex digits without hyphens, so each test instance has its own database
    ''' file for Dispose to delete.
    ''' </summary>
    Private ReadOnly database As String = Path.Combine(Path.GetTempPath(), "phreport_" & Guid.NewGuid().ToString("N") & ".mdb")

    ' 每个测试一个临时数据库，由发布的建库脚本建立
    Public Sub New()
        ' Both values are set on the helper type, not an instance, so each test points them at its
        ' own file before any form connects.
        EvtatroDataAccess.OleHelper.SchemaFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "GI.sql")
        EvtatroDataAccess.OleHelper.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & database
    End Sub

    ''' <summary>
    ''' File.Delete does nothing for a missing file, so tests that never create the database or
    ''' picture still clean up.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.Delete(database)
        IO.File.Delete(Path.Combine(Path.GetTempPath(), "phreport_shot.png"))
    End Sub

    ''' <summary>
    ''' Runs once before the first test; files are copied only when the output folder differs from
    ''' Application.StartupPath.
    ''' </summary>
    Shared Sub New()
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        ' 报表设置和模板按程序的做法从 Application.StartupPath 读取（测试时是测试运行器的目录）
        If Path.GetFullPath(here).TrimEnd("/"c) <> Path.GetFullPath(Application.StartupPath).TrimEnd("/"c) Then
            Directory.CreateDirectory(Path.Combine(Application.StartupPath, "Report"))
            ' GetFiles is not recursive: only files directly under Report and top-level *.grf
            ' files are copied.
            For Each file As String In Directory.GetFiles(Path.Combine(here, "Report")).Concat(Directory.GetFiles(here, "*.grf"))
                ' The target keeps the relative path: with here "/out/" and file
                ' "/out/Report/Report.xml", the trimmed "/out" has 4 characters, Substring(5)
                ' gives "Report/Report.xml", and any older copy is overwritten.
                IO.File.Copy(file, Path.Combine(Application.StartupPath, file.Substring(here.TrimEnd("/"c).Length + 1)), True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Labels each cell with the prefix and zero-based indexes, e.g. M(7, 5, "A") holds "A3.2" at
    ''' (3, 2), so a test can find one cell in exported text. A row count of 0 declares upper bound
    ''' -1 and gives an empty matrix.
    ''' </summary>
    Private Shared Function M(ByVal rows As Integer, ByVal cols As Integer, ByVal prefix As String) As String(,)
        Dim a(rows - 1, cols - 1) As String
        For i As Integer = 0 To rows - 1
            For j As Integer = 0 To cols - 1
                a(i, j) = prefix & i & "." & j
            Next
        Next
        Return a
    End Function

    Private Shared Function PatientInfo(ByVal name As String, ByVal studyId As String) As String()
        Dim picture As String = Path.Combine(Path.GetTempPath(), "phreport_shot.png")
        Using bmp As New Bitmap(40, 20)
            bmp.Save(picture)
        End Using
        ' Sixteen elements, as IniParameter checks: 0 number, 2 examination time, 3 name, 13 the
        ' blank picture rewritten at one temp path, 14 studyId.
        Return {"T001", "Z9", "2024-01-05 09:30:15", name, "男", "45", "170", "", "", "", "", "", "", picture, studyId, ""}
    End Function

    ''' <summary>FrmPrint.IniParameter，与 pHDisplayForm 打印报告时的参数形状相同。</summary>
    Private Shared Function Fill(ByVal f As FrmPrint, ByVal name As String, ByVal catheter As String, Optional ByVal resultRows As Integer = 3) As Boolean
        ' Only name, catheter and result row count vary; tests expect the catheter to decide which
        ' sections print, and resultRows sets the rows of the ten-column R matrix.
        Return f.IniParameter(PatientInfo(name, ""), {"23:10", "15:00", "8:10", "2:00"}, M(7, 5, "A"), {"1.5", "2", "3", "4", "5", "6"},
                              M(4, 4, "I"), M(resultRows, 10, "R"), {"烧心"}, M(2, 7, "S"), M(2, 5, "SI"), M(2, 5, "SS"), M(2, 5, "SA"),
                              M(3, 5, "N"), M(3, 3, "V"), M(4, 13, "H"), M(3, 6, "L"), catheter, M(3, 10, "G"), "描述", "结论", 0, M(7, 5, "B"))
    End Function

    Private Shared Sub Handler(ByVal form As Object, ByVal name As String)
        ' Invokes a handler by name, public or not, with the form as sender; an unknown name makes
        ' GetMethod return Nothing and the call throw.
        form.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(form, {form, EventArgs.Empty})
    End Sub

    Private Shared Function ReportOf(ByVal form As Object) As grproLib.GridppReport
        ' Reads the private Report field so the prepared report can be exported without a preview.
        Return CType(form.GetType().GetField("Report", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), grproLib.GridppReport)
    End Function

    Private Shared Function Ctl(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' Find also searches nested containers; with no match the (0) index throws.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>报告导出为 RTF，返回其中的文字（\uN? 转回字符）。</summary>
    Private Shared Function ExportText(ByVal report As grproLib.GridppReport) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), "phreport_" & Guid.NewGuid().ToString("N") & ".rtf")
        Assert.True(report.ExportDirect(grproLib.GRExportType.gretRTF, file, False, False))
        Dim content As String = System.Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText(file), "\\u(-?\d+)\?", Function(m) ChrW(CInt(m.Groups(1).Value) And &HFFFF))
        IO.File.Delete(file)
        Return content
    End Function

    Private Shared Function OpenPrint(ByVal name As String, ByVal catheter As String, Optional ByVal resultRows As Integer = 3) As FrmPrint
        ' The form is never shown: it is filled and its load handler is invoked directly.
        Dim f As New FrmPrint
        Assert.True(Fill(f, name, catheter, resultRows))
        Handler(f, "Form1_Load")
        Return f
    End Function

    <Fact>
    Public Sub FrmPrint_ExportsPatientAndResults()
        Using closer As New DialogCloser
            Dim text As String = ExportText(ReportOf(OpenPrint("张三", "MS-p2-I8-01")))
            Assert.Contains("姓名：张三", text)
            ' A3.2 is a cell of the first matrix and R2.9 the last cell of the 3×10 result matrix;
            ' 食管 is in no argument, so it comes from the shipped settings or template.
            Assert.Contains("A3.2", text)
            Assert.Contains("R2.9", text)
            Assert.Contains("食管", text)
        End Using
    End Sub

    <Fact>
    Public Sub FrmPrint_PhCatheterLeavesOutImpedanceSections()
        Using closer As New DialogCloser
            ' With this catheter the first matrix still prints while the impedance table and
            ' result cells are expected to be absent.
            Dim text As String = ExportText(ReportOf(OpenPrint("李四", "MS-p1-01")))
            Assert.Contains("A0.0", text)
            Assert.DoesNotContain("阻抗反流表", text)
            Assert.DoesNotContain("R0.2", text)
        End Using
    End Sub

    <Fact>
    Public Sub FrmPrint_SingleImpedanceRowHidesRangeResult()
        Using closer As New DialogCloser
            ' One result row keeps the impedance table but drops the range result section.
            Dim text As String = ExportText(ReportOf(OpenPrint("王五", "MS-p2-I8-01", 1)))
            Assert.Contains("阻抗反流表", text)
            Assert.DoesNotContain("反流范围结果", text)
        End Using
    End Sub

    <Fact>
    Public Sub FrmSetup_SavedSettingsShownInFrmPrint()
        ' The shipped settings are kept as raw bytes and written back in Finally, so saved test
        ' values never reach other tests, even after a failed assertion.
        Dim files As String() = {Path.Combine(Application.StartupPath, "Report", "Report.xml"), Path.Combine(Application.StartupPath, "Report", "Report_MS-p2-I8-01.xml")}
        Dim shipped As Byte()() = files.Select(Function(file) IO.File.ReadAllBytes(file)).ToArray()
        Try
            Using closer As New DialogCloser
                Dim s As New FrmSetup With {.sCatheterType = "MS-p2-I8-01"}
                s.FrmSetup_Load(s, EventArgs.Empty)
                Ctl(Of TextBox)(s, "txtHospName").Text = "测试医院"
                Ctl(Of TextBox)(s, "txtReportName").Text = "@测试报告"
                s.TSMSave1_Click(s, EventArgs.Empty)
                Assert.Contains("保存成功！", closer.Texts)

                ' A new print form must show the saved hospital name, and the leading @ of the
                ' report name as 食管.
                Dim report As grproLib.GridppReport = ReportOf(OpenPrint("张三", "MS-p2-I8-01"))
                Assert.Equal("测试医院", report.ControlByName("HospText").AsStaticBox.Text)
                Assert.Equal("食管测试报告", report.ControlByName("ReportName").AsStaticBox.Text)
            End Using
        Finally
            For i As Integer = 0 To files.Length - 1
                IO.File.WriteAllBytes(files(i), shipped(i))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub FrmPatientLog_SavesDiagnosisAndReadsItBack()
        Using closer As New DialogCloser
            Dim log As New FrmPatientLog With {.doctorName = "李医生"}
            Assert.True(log.IniParameter(PatientInfo("张三", "20001"), {"1", "2", "3", "4"}, M(7, 5, "A"), {"1", "2", "3", "4", "5", "6"}, M(4, 4, "I"),
                                         M(3, 10, "R"), {"烧心"}, M(2, 7, "S"), M(2, 5, "SI"), M(2, 5, "SS"), M(2, 5, "SA"), M(3, 5, "N"), M(3, 3, "V"),
                                         M(4, 13, "H"), M(3, 6, "L"), "MS-p2-I8-01", M(3, 10, "G"), "", "", 0))
            log.FrmPatientLog_Load(log, EventArgs.Empty)
            Ctl(Of TextBox)(log, "txtszReportDescription").Text = "食管酸暴露时间增加"
            Ctl(Of TextBox)(log, "txtszReportResult").Text = "胃食管反流病"
            log.TSMSave_Click(log, EventArgs.Empty)
            Assert.Contains("保存成功！", closer.Texts)

            ' This form gets no IniParameter call, yet its load is expected to show the saved
            ' text, read back from this test's database.
            Dim again As New FrmPatientLog
            again.FrmPatientLog_Load(again, EventArgs.Empty)
            Assert.Equal("食管酸暴露时间增加", Ctl(Of TextBox)(again, "txtszReportDescription").Text)
            Assert.Equal("胃食管反流病", Ctl(Of TextBox)(again, "txtszReportResult").Text)
        End Using
    End Sub

    <Fact>
    Public Sub FrmPatientFieldSet_WritesChosenFieldsToConfig()
        Using closer As New DialogCloser
            Dim f As New FrmPatientFieldSet
            Handler(f, "FrmPatientFieldSet_Load")
            Dim grid As DataGridView = Ctl(Of DataGridView)(f, "dgPatient")
            Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("fieldName").Value) = "身高")
            row.Cells("reportShowing").Value = False
            row.Cells("showName").Value = "身高（厘米）"
            Handler(f, "BtnSave_Click")
            Assert.Contains("保存成功！", closer.Texts)
            ' Values are expected as strings keyed by field name and column, the boolean in lower
            ' case.
            Assert.Equal("false", JsonConfigHelper.ReadConfig("身高_reportShowing"))
            Assert.Equal("身高（厘米）", JsonConfigHelper.ReadConfig("身高_showName"))
            f.Close()
        End Using
        ' Removed from the current directory after the form closes, so the next field-set test
        ' starts without saved choices.
        IO.File.Delete("config.json")
    End Sub

    <Fact>
    Public Sub FrmPatientFieldSet_MovesUpTheChosenRowOfASortedGrid()
        Using closer As New DialogCloser
            Dim f As New FrmPatientFieldSet
            Handler(f, "FrmPatientFieldSet_Load")
            Dim grid As DataGridView = Ctl(Of DataGridView)(f, "dgPatient")
            ' 按列头排序后，表格的行序不再是数据表的行序
            grid.Sort(grid.Columns("reportShowing"), System.ComponentModel.ListSortDirection.Ascending)
            Dim first As String = CStr(grid.Rows(0).Cells("fieldName").Value), second As String = CStr(grid.Rows(1).Cells("fieldName").Value)
            ' Row 1 is made current, so Up should swap it with row 0 of the sorted grid, not with
            ' its neighbour in the data table.
            grid.CurrentCell = grid.Rows(1).Cells(0)
            Handler(f, "BtnUp_Click")
            Assert.Equal({second, first}, {CStr(grid.Rows(0).Cells("fieldName").Value), CStr(grid.Rows(1).Cells("fieldName").Value)})
            f.Close()
        End Using
        IO.File.Delete("config.json")
    End Sub

    <Fact>
    Public Sub FrmPatientFieldSet_RefusesMoreThanTwelveFields()
        Using closer As New DialogCloser
            Dim f As New FrmPatientFieldSet
            Handler(f, "FrmPatientFieldSet_Load")
            Dim grid As DataGridView = Ctl(Of DataGridView)(f, "dgPatient")
            ' Checking every row assumes the grid lists more than twelve fields.
            For Each row As DataGridViewRow In grid.Rows
                row.Cells("reportShowing").Value = True
            Next
            Handler(f, "BtnSave_Click")
            Assert.Contains("为了不影响报告显示效果，最多只允许选择12个字段！", closer.Texts)
            ' An unwritten key reads as an empty string, showing the refused save wrote nothing.
            Assert.Equal("", JsonConfigHelper.ReadConfig("住址_reportShowing"))
            f.Close()
        End Using
        IO.File.Delete("config.json")
    End Sub

    <Fact>
    Public Sub FrmAcidReflux_ListsItsEpisodes()
        Using closer As New DialogCloser
            Dim f As New FrmAcidReflux
            ' Two rows of eight columns; values from both rows are looked for in the export.
            Assert.True(f.IniParameter({{"1", "08:15:20", "35", "12.5", "3.9", "1.2", "2.6", "烧心"}, {"2", "13:02:11", "48", "20.1", "3.8", "1.5", "2.4", ""}}, ""))
            Handler(f, "FrmAcidReflux_Load")
            Dim text As String = ExportText(ReportOf(f))
            Assert.Contains("08:15:20", text)
            Assert.Contains("13:02:11", text)
            Assert.Contains("20.1", text)
        End Using
    End Sub

    <Fact>
    Public Sub FormDataAnalysis_ShowsItsRows()
        Dim f As New FormDataAnalysis
        Dim data As String()() = {Enumerable.Range(1, 15).Select(Function(i) "a" & i).ToArray(), Enumerable.Range(1, 15).Select(Function(i) "b" & i).ToArray()}
        Assert.True(f.IniParameter(PatientInfo("张三", ""), data))
        Dim grid As DataGridView = Ctl(Of DataGridView)(f, "dgvResult")
        ' Cells(14) is the fifteenth column, holding b15.
        Assert.Equal(2, grid.Rows.Count)
        Assert.Equal("b15", grid.Rows(1).Cells(14).Value)
        Assert.Contains("张三", Ctl(Of Label)(f, "lblPatient").Text)
    End Sub

    <Fact>
    Public Sub FormDataAnalysis_RefusesShortRows()
        Using closer As New DialogCloser
            Dim f As New FormDataAnalysis
            ' New String(13) {} has upper bound 13, so the row has 14 elements and fails the
            ' 15-column check after the 16-element patient info passes; one message, empty grid.
            Assert.False(f.IniParameter(PatientInfo("张三", ""), {New String(13) {}}))
            Assert.Single(closer.Texts)
            Assert.Equal(0, Ctl(Of DataGridView)(f, "dgvResult").Rows.Count)
        End Using
    End Sub
End Class
