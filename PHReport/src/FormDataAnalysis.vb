''' <summary>
''' 分析结果窗体：列出受试者的反流分析结果，每行 15 列（序号、开始、结束、持续时间、最大/最小/平均 pH、
''' 酸类型、反流类型、Z6～Z1）。
''' </summary>
Public Class FormDataAnalysis

    ''' <summary>
    ''' allPatientInfo 与 FrmPrint.IniParameter 相同（16 项，3 为姓名）；data 每行 15 列。
    ''' 参数不全时提示并返回 False，不改动已显示的结果。
    ''' </summary>
    Public Function IniParameter(ByVal allPatientInfo() As String, ByVal data()() As String) As Boolean
        ' The length check runs first, so wrong patient info stops here and the rows are never
        ' checked.
        If allPatientInfo.Length <> 16 Then
            MessageBox.Show("allPatientInfo 数组长度不够，必须初始化为 allPatientInfo(16) ！")
            Return False
        End If
        ' All rows are checked before the grid is cleared, so one short or long row returns False
        ' with the old rows still shown.
        For Each row As String() In data
            If row.Length <> 15 Then
                MessageBox.Show("分析结果数据不完整，每行必须为 15 列 ！")
                Return False
            End If
        Next

        lblPatient.Text = "编号：" & allPatientInfo(0) & "    姓名：" & allPatientInfo(3) & "    性别：" & allPatientInfo(4) &
                          "    年龄：" & allPatientInfo(5) & "    检测日期：" & allPatientInfo(2)
        ' An empty data array passes both checks, empties the grid and returns True.
        dgvResult.Rows.Clear()
        For Each row As String() In data
            ' Add takes the string array as its cell values, one per column in order.
            dgvResult.Rows.Add(row)
        Next
        Return True
    End Function
End Class
