Imports System.Collections.Generic
Imports System.Diagnostics

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helper: program folders made from a part's build output and prepared by stubs/host.sh,
''' the answers to the modal windows (MsgBox and the programs' own dialogs) that a step opens, and
''' the programs run as child processes.
''' </summary>
Public Module Ui
    Public ReadOnly Root As String = FindRoot(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location))
    ''' <summary>The texts of the message boxes answered during the last Run.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Answered As New HashSet(Of Form)

    Private Function FindRoot(ByVal dir As String) As String
        Do Until Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return dir
    End Function

    ''' <summary>
    ''' Copies a part's build output into a new program folder, prepares it with host.sh and makes
    ''' it the current folder.
    ''' </summary>
    Public Function NewFolder(ByVal part As String, ByVal host As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "programs-under-test", Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(Path.GetDirectoryName(dir))
        Shell("cp", "-r", Path.Combine(Root, part, "src", "bin", "Debug", "net48"), dir)
        Shell("bash", Path.Combine(Root, "stubs", "host.sh"), host, dir)
        ChDir(dir)
        Return dir
    End Function

    ''' <summary>Runs a command to its end and returns its exit code.</summary>
    Public Function Shell(ByVal file As String, ByVal ParamArray args() As String) As Integer
        Dim p As Process = Start(file, args, True)
        p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return p.ExitCode
    End Function

    Public Function Start(ByVal file As String, ByVal args() As String, Optional ByVal quiet As Boolean = False) As Process
        Dim info As New ProcessStartInfo(file, String.Join(" ", Array.ConvertAll(args, Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.RedirectStandardOutput = quiet
        info.WorkingDirectory = CurDir()
        Return Process.Start(info)
    End Function

    ''' <summary>
    ''' Runs act. Each modal window that opens meanwhile is handed, in turn, to the next answer; one
    ''' that finds no answer left is noted in Messages and closed.
    ''' </summary>
    Public Sub Run(ByVal act As Action, ByVal ParamArray answers() As Action(Of Form))
        Messages.Clear()
        Dim queue As New Queue(Of Action(Of Form))(answers)
        Dim seen As HashSet(Of Form) = Answered
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In New ArrayList(Application.OpenForms)
                                       If f.Modal AndAlso f.Visible AndAlso seen.Add(f) Then
                                           Dim answer As Action(Of Form) = If(queue.Count = 0, Nothing, queue.Dequeue())
                                           f.BeginInvoke(New MethodInvoker(Sub()
                                                                               Try
                                                                                   If answer Is Nothing Then
                                                                                       Messages.Add("unexpected: " & MessageText(f))
                                                                                       f.Close()
                                                                                   Else
                                                                                       answer(f)
                                                                                   End If
                                                                               Catch ex As Exception
                                                                                   If failure Is Nothing Then failure = ex
                                                                                   f.Close()
                                                                               End Try
                                                                           End Sub))
                                       End If
                                   Next
                               End Sub
        timer.Start()
        ' A step that never returns (a retry loop) ends the test run, so it fails instead of hanging.
        Dim watchdog As New Threading.Timer(Sub(s)
                                                Console.Error.WriteLine("A step ran over 60 s; the test run is stopped.")
                                                Environment.Exit(1)
                                            End Sub, Nothing, 60000, Threading.Timeout.Infinite)
        Try
            act()
        Finally
            timer.Dispose()
            watchdog.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("answer failed", failure)
        Assert.Empty(queue)
    End Sub

    Private Function MessageText(ByVal f As Form) As String
        Dim field As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, f.Text, CStr(field.GetValue(f)))
    End Function

    ''' <summary>Answers a message box (or any dialog) by clicking the button with this text.</summary>
    Public Function Click(ByVal button As String) As Action(Of Form)
        Return Sub(f)
                   Messages.Add(MessageText(f))
                   Find(Of Button)(f, Function(b) b.Text.Replace("&", "") = button).PerformClick()
               End Sub
    End Function

    ''' <summary>Answers an open-file dialog with this file.</summary>
    Public Function PickFile(ByVal file As String) As Action(Of Form)
        Return Sub(f)
                   Find(Of ComboBox)(f, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   Find(Of Button)(f, Function(b) b.Text = "Open").PerformClick()
               End Sub
    End Function

    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal test As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso test(DirectCast(c, T)) Then Return DirectCast(c, T)
            Dim inner As T = Find(c, test)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Waits for a window of a running program and clicks it: under Mono each control of a child
    ''' process is an X window named by its text.
    ''' </summary>
    Public Function ClickWindow(ByVal name As String) As Boolean
        Return WaitFor(Function() Shell("bash", "-c", "n=0; for w in $(xdotool search --onlyvisible --name '^" & name & "$'); do xdotool mousemove --window $w 5 5 click 1; n=1; done; [ $n = 1 ]") = 0, 30)
    End Function

    Public Function HasWindow(ByVal name As String) As Boolean
        Return Shell("xdotool", "search", "--onlyvisible", "--name", "^" & name & "$") = 0
    End Function

    ''' <summary>Closes every form a test left open, so that no window of the test runner stays.</summary>
    Public Sub CloseForms()
        For Each f As Form In New ArrayList(Application.OpenForms)
            f.Dispose()
        Next
        ' A dialog shown with ShowDialog stays undisposed, and Mono's finalizer for it fails.
        For Each f As Form In Answered
            f.Dispose()
        Next
        Answered.Clear()
        Application.DoEvents()
    End Sub

    ''' <summary>Waits up to the given seconds for a condition.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim until As DateTime = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > until Then Return False
            Threading.Thread.Sleep(250)
        Loop
        Return True
    End Function

    Public Function Read(ByVal file As String) As String
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function
End Module
