Imports System.Linq
Imports System.Reflection

''' <summary>
''' 测试用：测试期间弹出的消息框记下其文字后按"确定"关闭，测试不因消息框而停住。
''' </summary>
Friend NotInheritable Class DialogCloser
    Implements IDisposable

    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, even inside the modal loop of MessageBox.Show,
    ''' so boxes are closed on the thread that opened them.
    ''' </summary>
    Private ReadOnly timer As New Timer With {.Interval = 50}
    Public ReadOnly Texts As New List(Of String)

    Public Sub New()
        AddHandler timer.Tick, AddressOf CloseBoxes
        timer.Start()
    End Sub

    Private Sub CloseBoxes(ByVal sender As Object, ByVal e As EventArgs)
        ' Forms are matched by runtime type name only, and copied to a list before closing.
        For Each box As Form In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            ' If the private field is not there, GetField returns Nothing and the call throws.
            Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            ' Setting DialogResult ends the modal loop, so MessageBox.Show returns OK.
            box.DialogResult = DialogResult.OK
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
