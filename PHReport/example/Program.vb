''' <summary>
''' 报表部件示例：打开 FrmMain，其按钮分别打开打印预览、报表设置、报表描述和结论、酸反流特性窗口。
''' </summary>
Module Program
    <STAThread()>
    Sub Main()
        ' Visual styles are enabled before the first window is created.
        Application.EnableVisualStyles()
        Application.Run(New PH_Report.FrmMain())
    End Sub
End Module
