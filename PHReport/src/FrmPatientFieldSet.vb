' Lets the user choose which patient fields appear on a report, what each is called and in what
' order, with a live report preview embedded beside the grid. On load, defaults are applied, the
' field grid is bound and the preview form is hosted in pnlReport. The Up and Down buttons swap
' row values in the bound DataTable, and the text colours are then recomputed. Required fields are
' drawn in red, and CellClick reads that colour to stop them being hidden. Save validates every
' row first, writes three config keys per field, then closes the old preview and builds a new one.
Imports System.Windows.Forms

Public Class FrmPatientFieldSet

    Private Sub FrmPatientFieldSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetDefaultReportPatient()
        ShowFiledData()

        ' The preview is created only after the grid has been bound.
        Reportshow()

    End Sub

    ''' <summary>
    ''' 显示报告
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Reportshow()
        Dim printForm As New FrmPrint
        With printForm
            .WindowState = FormWindowState.Normal
            .bToolbarHide = True
            .FormBorderStyle = FormBorderStyle.None
            ' TopLevel must be False before Parent is set, because Windows Forms refuses to add a
            ' top-level form to a container control.
            .TopLevel = False
            .Parent = pnlReport
            .Dock = DockStyle.Fill
            .Show()
        End With
    End Sub

    ''' <summary>
    ''' 绑定字段数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowFiledData()
        dgPatient.DataSource = GetPatientFields()
        SetFieldsColor()
    End Sub

    ''' <summary>
    ''' 设置字体颜色
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFieldsColor()
        For i = 0 To dgPatient.Rows.Count - 1
            Dim fieldName As String
            ' An empty cell gives Nothing, and VB string comparison treats Nothing as "", so that
            ' row is coloured black.
            fieldName = dgPatient.Rows(i).Cells("fieldName").Value?.ToString
            ' These three names are the required fields, and their red colour is the marker that
            ' CellClick checks.
            If fieldName = "病人编号" OrElse fieldName = "病人名称" OrElse fieldName = "性别" Then
                dgPatient.Rows(i).Cells("fieldName").Style.ForeColor = Color.Red
            Else
                ' Black is set explicitly so that colours follow the field names after a swap
                ' moves values between grid rows.
                dgPatient.Rows(i).Cells("fieldName").Style.ForeColor = Color.Black
            End If
        Next
    End Sub

    '保存
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' The first pass only counts, so nothing is written unless both checks pass for every row.
        Dim 选择显示的字段数 = 0, 显示名称为空的行数 = 0

        For i = 0 To dgPatient.Rows.Count - 1
            Dim reportShowing As Boolean
            Dim showName As String
            reportShowing = Convert.ToBoolean(dgPatient.Rows(i).Cells("reportShowing").Value)
            showName = dgPatient.Rows(i).Cells("showName").Value?.ToString
            If reportShowing = True Then 选择显示的字段数 += 1
            If String.IsNullOrEmpty(showName) Then 显示名称为空的行数 += 1
        Next
        If 显示名称为空的行数 > 0 Then
            MessageBox.Show("显示名称不能为空！", "提示")
        ElseIf 选择显示的字段数 > 12 Then
            MessageBox.Show("为了不影响报告显示效果，最多只允许选择12个字段！", "提示")
        Else
            '保存
            For i = 0 To dgPatient.Rows.Count - 1
                Dim fieldName As String '字段名称
                Dim reportShowing As Boolean '是否显示到报告
                Dim showName As String '显示名称

                fieldName = dgPatient.Rows(i).Cells("fieldName").Value?.ToString
                reportShowing = Convert.ToBoolean(dgPatient.Rows(i).Cells("reportShowing").Value)
                showName = dgPatient.Rows(i).Cells("showName").Value?.ToString

                ' The keys are prefixed with the field name, and booleans are written as
                ' lower-case "true" or "false".
                JsonConfigHelper.WriteConfig(fieldName + "_reportShowing", reportShowing.ToString().ToLower())
                ' The first pass guarantees that showName is not empty here.
                JsonConfigHelper.WriteConfig(fieldName + "_showName", showName.ToString())
                ' The sort value is the 1-based grid position, so the field in grid row 0 is saved
                ' with sort "1", which reflects any Up or Down moves.
                JsonConfigHelper.WriteConfig(fieldName + "_sort", (i + 1).ToString())
            Next
            MessageBox.Show("保存成功！", "提示")

            '关闭当前窗口
            CloseControl()
            '重新显示报告
            Reportshow()
        End If
    End Sub

    ''' <summary>
    ''' 交换行数据
    ''' </summary>
    ''' <param name="dt">表</param>
    ''' <param name="rowIndex1">行1</param>
    ''' <param name="rowIndex2">行2</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SwapRows(ByVal dt As DataTable, ByVal rowIndex1 As Integer, ByVal rowIndex2 As Integer) As DataTable
        ' Both indexes are checked before any write, so a bad index leaves the table unchanged.
        If rowIndex1 < 0 OrElse rowIndex1 >= dt.Rows.Count OrElse rowIndex2 < 0 OrElse rowIndex2 >= dt.Rows.Count Then
            Throw New ArgumentOutOfRangeException("行索引超出范围")
        End If

        ' 创建两个行数据的副本  
        Dim rowData1(dt.Columns.Count - 1) As Object
        Dim rowData2(dt.Columns.Count - 1) As Object
        ' Both rows are copied first, because writing row 1 directly would overwrite values still
        ' needed for row 2.
        For i As Integer = 0 To dt.Columns.Count - 1
            rowData1(i) = dt.Rows(rowIndex1)(i)
            rowData2(i) = dt.Rows(rowIndex2)(i)
        Next

        ' 交换行数据  
        For i As Integer = 0 To dt.Columns.Count - 1
            dt.Rows(rowIndex1)(i) = rowData2(i)
            dt.Rows(rowIndex2)(i) = rowData1(i)
        Next

        ' 返回修改后的DataTable  
        Return dt
    End Function

    Private Function TableRowIndex(ByVal dt As DataTable, ByVal gridRowIndex As Integer) As Integer
        ' Grid positions are mapped to DataTable positions through the bound DataRowView, because
        ' the two can differ when the view is sorted.
        Return dt.Rows.IndexOf(CType(dgPatient.Rows(gridRowIndex).DataBoundItem, DataRowView).Row)
    End Function

    '上移
    Private Sub BtnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUp.Click
        If dgPatient.CurrentCell.RowIndex <= 0 Then
            MessageBox.Show("已经是第一行了！", "提示")
            Exit Sub
        End If
        Dim dt As DataTable = TryCast(dgPatient.DataSource, DataTable)
        ' Only cell values are swapped, so the DataRow objects stay where they are. For example,
        ' moving grid row 3 up exchanges the contents of the table rows behind grid rows 2 and 3.
        Dim newdt As DataTable = SwapRows(dt, TableRowIndex(dt, dgPatient.CurrentCell.RowIndex - 1), TableRowIndex(dt, dgPatient.CurrentCell.RowIndex))
        dgPatient.DataSource = newdt
        ' The selection moves with the field to its new row.
        dgPatient.CurrentCell = dgPatient.Rows(dgPatient.CurrentCell.RowIndex - 1).Cells(0)

        SetFieldsColor()
    End Sub

    '下移
    Private Sub BtnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDown.Click
        If dgPatient.CurrentCell.RowIndex >= dgPatient.RowCount - 1 Then
            MessageBox.Show("已经是最后一行了！", "提示")
            Exit Sub
        End If
        Dim dt As DataTable = TryCast(dgPatient.DataSource, DataTable)
        Dim newdt As DataTable = SwapRows(dt, TableRowIndex(dt, dgPatient.CurrentCell.RowIndex), TableRowIndex(dt, dgPatient.CurrentCell.RowIndex + 1))

        dgPatient.DataSource = newdt
        ' The selection moves with the field to its new row.
        dgPatient.CurrentCell = dgPatient.Rows(dgPatient.CurrentCell.RowIndex + 1).Cells(0)

        SetFieldsColor()
    End Sub

    Private Sub dgPatient_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgPatient.CellClick
        If dgPatient.CurrentCell Is Nothing Then Exit Sub
        ' Column index 2 is treated as the reportShowing check box. The whole grid becomes
        ' read-only while a red, required row is clicked, so its box cannot be toggled.
        If e.ColumnIndex = 2 Then

            Dim fieldNameColor As Color = dgPatient.Rows.Item(dgPatient.CurrentCell.RowIndex).Cells("fieldName").Style.ForeColor
            If fieldNameColor = Color.Red Then
                dgPatient.ReadOnly = True
            Else
                dgPatient.ReadOnly = False
            End If

            Dim dt As DataTable = TryCast(dgPatient.DataSource, DataTable)
            Dim checkBoxValue As Object = dt.Rows(TableRowIndex(dt, dgPatient.CurrentCell.RowIndex)).Item("reportShowing")
            ' A required field whose value is true has True written back to both the table and the
            ' cell, so it always stays shown.
            If checkBoxValue Then
                If fieldNameColor = Color.Red Then
                    MessageBox.Show("必填项不能取消！", "提示")
                    dt.Rows(TableRowIndex(dt, dgPatient.CurrentCell.RowIndex)).Item("reportShowing") = True
                    dgPatient.Rows(dgPatient.CurrentCell.RowIndex).Cells("reportShowing").Value = True
                End If

            End If
            dgPatient.DataSource = dt
        Else
            dgPatient.ReadOnly = False
        End If

    End Sub

    Private Sub FrmPatientFieldSet_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Closing this dialog also closes the embedded preview.
        CloseControl()
    End Sub
    ''' <summary>
    ''' 关闭当前窗体
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CloseControl()
        ' Save calls this before Reportshow, so the old preview at index 0 is closed before a new
        ' one is added.
        If pnlReport.Controls.Count > 0 Then
            TryCast(pnlReport.Controls(0), Form).Close()
        End If
    End Sub
End Class
