''' <summary>
''' A LittleDoc program folder of its own, made from the build output and the shipped identity
''' folder, and the steps the tests share.
''' </summary>
Public MustInherit Class LittleDocTest
    Implements IDisposable

    Protected ReadOnly dir As String = NewFolder("003_LittleDoc10", "littledoc")

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseForms()
        Shell("pkill", "-f", "LittleDoc10.exe")
    End Sub

    Protected Shared Sub Put(ByVal file As String, ByVal ParamArray lines() As String)
        IO.File.WriteAllLines(CurDir() & "/identity/" & file, lines)
    End Sub

    Protected Shared Function Started() As Form1
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    Protected Shared Sub Choose(ByVal f As Form1, ByVal item As String, ByVal ParamArray answers() As Action(Of Form))
        Run(Sub() f.ListBox1.SelectedItem = item, answers)
    End Sub

    ''' <summary>Clicks a control that has no PerformClick (a picture box, the form itself).</summary>
    Protected Shared Sub ClickOn(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Protected Shared Function Items(ByVal list As ListBox) As String()
        Return list.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
    End Function

End Class
