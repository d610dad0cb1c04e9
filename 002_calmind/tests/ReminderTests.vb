''' <summary>
''' calmind's jobs through its real Form1 and Form2, in a program folder of its own. Paths that
''' reach End, the timer and the second copy run calmind.exe as a child process.
''' </summary>
Public Class ReminderTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so every test gets its own copied
    ''' program folder, which NewFolder also makes the current folder.
    ''' </summary>
    Private ReadOnly dir As String = NewFolder("002_calmind", "calmind")
    ''' <summary>
    ''' A WAV file that the tests queue as a playable audio reminder.
    ''' </summary>
    Private ReadOnly wav As String = Path.Combine(Root, "003_LittleDoc10", "src", "identity", "showme.wav")

    ''' <summary>Appends a record as the program writes it: the quoted text, then its date.</summary>
    Private Shared Sub Rec(ByVal file As String, ByVal text As String, ByVal d As DateTime)
        ' The path is built from CurDir(), so the record lands in this test's program folder. The
        ' quotes let Input read the text back as one field even when it holds commas.
        FileOpen(30, CurDir() & "\" & file, OpenMode.Append)
        PrintLine(30, """" & text & """")
        PrintLine(30, d)
        FileClose(30)
    End Sub

    ''' <summary>
    ''' Output mode replaces the file with this single unquoted value. It is used for flag files
    ''' such as fs, apstrt and audtmp.
    ''' </summary>
    Private Shared Sub Put(ByVal file As String, ByVal value As Object)
        FileOpen(30, CurDir() & "\" & file, OpenMode.Output)
        PrintLine(30, value)
        FileClose(30)
    End Sub

    ''' <summary>The entry dialog over the queue files that every start makes.</summary>
    Private Function Entry() As Form2
        ' Creates any missing queue file empty, as a start does. Existing contents are kept, so
        ' records a test wrote beforehand stay in place.
        For Each f As String In {"messagelog.txt", "que.txt", "audio que.txt"}
            If Not File.Exists(f) Then File.WriteAllText(f, "")
        Next
        Dim d As New Form2
        d.Show()
        Return d
    End Function

    ''' <summary>
    ''' Closes forms left by the test, then kills every calmind child, including copies that a test
    ''' started itself.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseForms()
        For Each p As Process In Process.GetProcessesByName("calmind")
            p.Kill()
        Next
        ' A killed copy is counted by name until it is reaped; the next test must not meet it.
        WaitFor(Function() Process.GetProcessesByName("calmind").Length = 0, 30)
    End Sub

    Private Shared Function Calmind() As Process
        ' Runs the folder's calmind file with calmind.exe as its argument and does not wait. The
        ' child's working folder is the current one, so it shares this test's files.
        Return Start(Path.Combine(CurDir(), "calmind"), {"calmind.exe"})
    End Function

    ''' <summary>
    ''' calmind started with fs 2, as calmindst starts it, once its start has run: the Startup
    ''' shortcut is copied after the queues are rewritten, and checkexpire follows at once.
    ''' </summary>
    Private Function StartedByCalmindst() As Process
        ' Writing 2 to fs first is what makes this start behave like one launched by calmindst.
        Put("fs", 2)
        Dim child As Process = Calmind()
        ' The shortcut appears only once the queues are rewritten, so waiting for it (up to 30 s)
        ' orders the test after the start.
        Assert.True(WaitFor(Function() File.Exists(Path.Combine(dir, "Startup", "calmindst.lnk")), 30))
        ' Leaves time for checkexpire to finish before the caller adds records of its own.
        Threading.Thread.Sleep(2000)
        Return child
    End Function

    <Fact>
    Sub C1_FirstStartMovesDueQueueCopiesShortcutAndShowsDueReminders()
        ' The #'# marks stand for quotes in stored text, so the dialog is expected to show Call
        ' "Bob".
        Rec("que.txt", "Call #'#Bob#'#", Today)
        Rec("que.txt", "Next week", Today.AddDays(7))
        ' Due a minute ago, so the first start should play it.
        Rec("audio que.txt", wav, Now.AddMinutes(-1))
        ' reminddate holds the date expected as the dialog's preset value.
        FileOpen(30, CurDir() & "\reminddate", OpenMode.Append)
        PrintLine(30, #1/2/2031 10:00:00 AM#)
        FileClose(30)
        Dim shown As String = "", preset As DateTime, played As String = ""
        Dim main As New Form1
        ' Form1's start opens Form2 modally. The single answer reads it and closes it, and audtmp
        ' is read while the dialog is still open.
        Run(Sub() main.Show(), Sub(f)
                                   Dim d As Form2 = DirectCast(f, Form2)
                                   shown = d.RichTextBox1.Text
                                   preset = d.DateTimePicker1.Value
                                   played = Read("audtmp")
                                   d.Close()
                               End Sub)
        Assert.Equal("Call ""Bob""", shown)
        Assert.Equal(#1/2/2031 10:00:00 AM#, preset)
        Assert.Contains("showme.wav", played)
        ' The play is checked by sound-card.raw growing non-empty, waiting up to 10 s.
        Assert.True(WaitFor(Function() File.Exists("sound-card.raw") AndAlso New FileInfo("sound-card.raw").Length > 0, 10))
        ' Today's queued record went to the dialog and not into the log, while the one due next
        ' week stays queued.
        Assert.Equal("", Read("messagelog.txt"))
        Assert.Contains("Next week", Read("que.txt"))
        Assert.DoesNotContain("Bob", Read("que.txt"))
        Assert.Equal("", Read("audio que.txt"))
        Assert.True(File.Exists(Path.Combine(dir, "Startup", "calmindst.lnk")))
        ' fs ends at 1 after a plain first start.
        Assert.Equal("1", Read("fs").Trim())
        main.Dispose()
    End Sub

    <Fact>
    Sub C1_ABrokenLogRecordIsReportedOnceAndASoundThatCannotPlayIsStillTakenFromTheQueue()
        Rec("messagelog.txt", "Due now", Now.AddMinutes(-1))
        ' A quoted line with no date line after it makes the log unreadable at that point.
        File.AppendAllText("messagelog.txt", """No date line""" & vbCrLf)
        ' Kept so that the log can be checked as left untouched after the error.
        Dim log As String = Read("messagelog.txt")
        ' A path that cannot play, queued ahead of the good one.
        Rec("audio que.txt", "/moved away.wav", Now.AddMinutes(-1))
        Rec("audio que.txt", wav, Now.AddMinutes(-1))
        Dim shown As String = ""
        Dim main As New Form1
        ' One OK for each of the two error boxes, then the entry dialog, which still shows the
        ' readable due record.
        Run(Sub() main.Show(), Click("OK"), Click("OK"), Sub(f)
                                                             shown = DirectCast(f, Form2).RichTextBox1.Text
                                                             f.Close()
                                                         End Sub)
        Assert.Equal({"Error checking current messages", "Error getting qued today"}, Messages)
        Assert.Equal("Due now", shown)
        ' The broken log is reported but not rewritten.
        Assert.Equal(log, Read("messagelog.txt"))
        ' Both audio records are removed, the unplayable one included.
        Assert.Equal("", Read("audio que.txt"))
        main.Dispose()
    End Sub

    <Fact>
    Sub C2_ApplyRefusesPastTimeAndEmptyText()
        Dim d As Form2 = Entry()
        d.RichTextBox1.Text = "Too late"
        ' A time one minute in the past must be refused.
        d.DateTimePicker1.Value = Now.AddMinutes(-1)
        Run(Sub() d.Button1.PerformClick(), Click("OK"))
        Assert.Equal("Please select a new date/time for this reminder", Messages(0))
        d.RichTextBox1.Text = ""
        d.DateTimePicker1.Value = Now.AddDays(1)
        Run(Sub() d.Button1.PerformClick(), Click("OK"))
        Assert.Equal("Enter text of reminder before saving.", Messages(0))
        ' Neither refusal wrote anything.
        Assert.Equal("", Read("messagelog.txt") & Read("que.txt"))
        File.Delete("que.txt")
        ' A folder in place of que.txt makes the write for a later day fail, and only the error
        ' box may appear.
        Directory.CreateDirectory("que.txt")
        d.RichTextBox1.Text = "Dentist"
        Run(Sub() d.Button1.PerformClick(), Click("OK"))
        Assert.Equal({"Error in placing message"}, Messages)
    End Sub

    <Fact>
    Sub C2_ApplyRoutesLaterTodayToLogAndLaterDayToQueue()
        ' Waits up to 150 s until two minutes from now is still today. At 23:59, for example,
        ' Now+1 minute would fall tomorrow and go to que.txt instead of the log.
        WaitFor(Function() Now.AddMinutes(2).Date = Today, 150)
        Dim d As Form2 = Entry()
        d.RichTextBox1.Text = "Take the ""blue"" pill"
        d.DateTimePicker1.Value = Now.AddMinutes(1)
        d.Button1.PerformClick()
        d = Entry()
        d.RichTextBox1.Text = "Dentist"
        d.DateTimePicker1.Value = Now.AddDays(2)
        d.Button1.PerformClick()
        ' A quote typed by the user is stored as #'#.
        Assert.StartsWith("""Take the #'#blue#'# pill""", Read("messagelog.txt"))
        Assert.StartsWith("""Dentist""", Read("que.txt"))
        Assert.DoesNotContain("Dentist", Read("messagelog.txt"))
    End Sub

    <Fact>
    Sub C3_AudioMessageGoesToAudioQueueAndASecondPickIsRefused()
        Dim d As Form2 = Entry()
        ' PickFile types the path into the open-file dialog and presses Open.
        Run(Sub() d.Button4.PerformClick(), PickFile(wav))
        Assert.Contains(wav, Read("audio.txt"))
        Assert.StartsWith(wav, d.RichTextBox1.Text)
        ' A second pick on the same entry only brings up the refusal box.
        Run(Sub() d.Button4.PerformClick(), Click("OK"))
        Assert.Equal("Only one audio message allowed per entry.", Messages(0))
        d.RichTextBox1.AppendText("Feed the cat")
        d.DateTimePicker1.Value = Now.AddDays(1)
        d.Button1.PerformClick()
        ' Apply splits the entry: the path goes quoted into the audio queue and the typed text
        ' into que.txt.
        Assert.StartsWith("""" & wav & """", Read("audio que.txt"))
        Assert.StartsWith("""Feed the cat""", Read("que.txt"))
    End Sub

    <Fact>
    Sub C4_PendingListShowsAllThreeQueuesAndExitReturns()
        Rec("messagelog.txt", "Lunch", Now.AddHours(1))
        Rec("que.txt", "Say #'#hi#'#", Now.AddDays(3))
        Rec("audio que.txt", wav, Now.AddDays(3))
        Dim d As Form2 = Entry()
        d.Button3.PerformClick()
        ' The list shows the log, then que.txt, then the audio queue, each with its text decoded.
        Assert.Equal(New Object() {"Lunch", "Say ""hi""", wav}, d.ListBox1.Items.Cast(Of Object)().ToArray())
        Assert.True(d.ListBox1.Visible And Not d.RichTextBox1.Visible)
        d.Button2.PerformClick()
        Assert.True(d.RichTextBox1.Visible And Not d.ListBox1.Visible)
        Assert.Equal("Message", d.Label2.Text)
        File.AppendAllText("messagelog.txt", """No date line""" & vbCrLf)
        ' With no answers, any box opened here is closed and noted, and the listed items must stay
        ' the same.
        Run(Sub() d.Button3.PerformClick())
        Assert.Equal(New Object() {"Lunch", "Say ""hi""", wav}, d.ListBox1.Items.Cast(Of Object)().ToArray())
        ' Without que.txt the list keeps only the log record, so the audio record goes too.
        File.Delete("que.txt")
        Run(Sub() d.Button3.PerformClick())
        Assert.Equal(New Object() {"Lunch"}, d.ListBox1.Items.Cast(Of Object)().ToArray())
    End Sub

    <Fact>
    Sub C5_DoubleClickDeletesOnYesAndKeepsOnNo()
        Rec("messagelog.txt", "Dentist", Now.AddHours(1))
        Rec("que.txt", "Dentist", Now.AddDays(3))
        Rec("que.txt", "Gym", Now.AddDays(3))
        Dim d As Form2 = Entry()
        d.Button3.PerformClick()
        ' OnDoubleClick is protected, so reflection is the way to raise ListBox1's DoubleClick
        ' from a test.
        Dim doubleClick As Reflection.MethodInfo = GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        d.ListBox1.SelectedItem = "Gym"
        ' No keeps the record in que.txt.
        Run(Sub() doubleClick.Invoke(d.ListBox1, {EventArgs.Empty}), Click("No"))
        Assert.Contains("Gym", Read("que.txt"))
        d.ListBox1.SelectedItem = "Dentist"
        ' Dentist is in both the log and the queue, so two Yes answers are needed, one for each
        ' record.
        Run(Sub() doubleClick.Invoke(d.ListBox1, {EventArgs.Empty}), Click("Yes"), Click("Yes"))
        Assert.Equal("", Read("messagelog.txt"))
        Assert.DoesNotContain("Dentist", Read("que.txt"))
        Assert.Contains("Gym", Read("que.txt"))
        Assert.Equal(New Object() {"Gym"}, d.ListBox1.Items.Cast(Of Object)().ToArray())
        ' With no log file, deleting a queued record must still work with a single Yes.
        File.Delete("messagelog.txt")
        d.ListBox1.SelectedItem = "Gym"
        Run(Sub() doubleClick.Invoke(d.ListBox1, {EventArgs.Empty}), Click("Yes"))
        Assert.Equal("", Read("que.txt"))
    End Sub

    <Fact>
    Sub C6_CancelDropsTheAttachedAudio()
        Dim d As Form2 = Entry()
        ' audio.txt holds the sound attached to this entry, and audtmp the one already played.
        Put("audio.txt", """" & wav & """")
        Rec("audio que.txt", wav, Now.AddDays(1))
        Rec("audio que.txt", "/keep.wav", Now.AddDays(1))
        Put("audtmp", """/played.wav""")
        Rec("audio que.txt", "/played.wav", Now.AddDays(1))
        ' Cancel removes both the attached and the played sound from the audio queue, and only
        ' /keep.wav and its date line remain.
        d.Button2.PerformClick()
        Assert.Equal("""/keep.wav""", Read("audio que.txt").Split(ControlChars.Lf)(0).Trim())
        Assert.Equal(2, Read("audio que.txt").Trim().Split(ControlChars.Lf).Length)
        Assert.Equal("", Read("audio.txt") & Read("audtmp"))
        Assert.False(d.Visible)
        d = Entry()
        ' The queue is missing under each of its spellings, as a missing file is on Windows.
        For Each f As String In {"audio que.txt", "Audio que.txt", "audio Que.txt", "Audio Que.txt"}
            File.Delete(f)
        Next
        ' Even with no audio queue, Cancel still empties audio.txt and hides the dialog.
        Put("audio.txt", """" & wav & """")
        d.Button2.PerformClick()
        Assert.Equal("", Read("audio.txt"))
        Assert.False(d.Visible)
    End Sub
    <Fact>
    Sub C6_CancelInTheOnlyCopyAsksWhetherToKeepLooking()
        ' fs set to 1 before start gives the only-copy case.
        Put("fs", 1)
        Dim child As Process = Calmind()
        Assert.True(WaitFor(Function() HasWindow("Cancel"), 30))
        File.Delete("pollstop")
        ' Yes closes the dialog but the process keeps running.
        Assert.True(ClickWindow("Cancel") And ClickWindow("Yes"))
        Assert.True(WaitFor(Function() Not HasWindow("Reminder Message"), 20))
        Assert.False(child.HasExited)
        child.Kill()
        child = Calmind()
        Assert.True(WaitFor(Function() HasWindow("Cancel"), 30))
        File.Delete("pollstop")
        ' No, then the closing OK box, ends the program with exit code 0.
        Assert.True(ClickWindow("Cancel") And ClickWindow("No") And ClickWindow("OK"))
        Assert.True(child.WaitForExit(20000))
        Assert.Equal(0, child.ExitCode)
    End Sub

    <Fact>
    Sub C7_TickMovesTodaysQueueShowsDueMessagesAndPlaysDueAudio()
        Dim child As Process = StartedByCalmindst()
        Rec("que.txt", "Pay rent", Today)
        Rec("que.txt", "Later", Today.AddDays(1))
        ' Due 15 s ahead, so it is the timer tick, not the start, that has to pick these up.
        Rec("messagelog.txt", "Water plants", Now.AddSeconds(15))
        Rec("audio que.txt", wav, Now.AddSeconds(15))
        ' Waits up to 90 s for the tick to show the message.
        Assert.True(WaitFor(Function() HasWindow("Reminder Message"), 90))
        ' fs reads 3 after a tick has done its work.
        Assert.Equal("3", Read("fs").Trim())
        Assert.StartsWith("""Later""", Read("que.txt"))
        Assert.Equal("", Read("messagelog.txt") & Read("audio que.txt"))
        Assert.Contains(wav, Read("audtmp"))
        Assert.True(New FileInfo("sound-card.raw").Length > 0)
    End Sub

    <Fact>
    Sub C7_ApplyAsksToRetainPlayedAudio()
        Dim d As Form2 = Entry()
        Put("audtmp", """" & wav & """")
        d.RichTextBox1.Text = "Again tomorrow"
        d.DateTimePicker1.Value = Now.AddDays(1)
        ' The played sound in audtmp prompts the retain question, and Yes puts it back in the
        ' audio queue.
        Run(Sub() d.Button1.PerformClick(), Click("Yes"))
        Assert.Equal("Do you want me to retain audio messages?", Messages(0))
        Assert.StartsWith("""" & wav & """", Read("audio que.txt"))
        Assert.Equal("", Read("audtmp"))
    End Sub

    <Fact>
    Sub C8_SecondCopyOnlyShowsTheEntryDialogThenEnds()
        Dim first As Process = StartedByCalmindst()
        ' A start by calmindst shows no entry dialog.
        Assert.False(HasWindow("Reminder Message"))
        Dim second As Process = Calmind()
        ' The second copy shows only the entry dialog and sets fs to 1, and Cancel ends it with
        ' code 0 while the first copy keeps running.
        Assert.True(WaitFor(Function() HasWindow("Reminder Message"), 30))
        Assert.Equal("1", Read("fs").Trim())
        Assert.True(ClickWindow("Cancel"))
        Assert.True(second.WaitForExit(20000))
        Assert.Equal(0, second.ExitCode)
        Assert.False(first.HasExited)
    End Sub

    <Fact>
    Sub C9_TickRestartsAfterTwoHoursAndTheNewCopyRenewsTheStart()
        Dim first As Process = StartedByCalmindst()
        ' A start time three hours back makes the first copy's tick end it.
        Put("apstrt", Now.AddHours(-3))
        Assert.True(first.WaitForExit(90000))
        Assert.Equal(0, first.ExitCode)
        ' fs at 1 again means a new copy has started.
        Assert.True(WaitFor(Function() Read("fs").Trim() = "1", 30))
        Dim renewed As DateTime
        ' apstrt is read back as a date to check that the new copy renewed it within the last two
        ' minutes.
        FileOpen(30, CurDir() & "\apstrt", OpenMode.Input)
        Input(30, renewed)
        FileClose(30)
        Assert.True(renewed > Now.AddMinutes(-2))
        ' pgrep exits with 0 only when a matching process exists, so some copy of calmind.exe is
        ' still running.
        Assert.Equal(0, Shell("pgrep", "-f", "calmind.exe"))
        ' The new copy's own tick counts it as the only copy and does its work.
        Assert.True(WaitFor(Function() Read("fs").Trim() = "3", 90))
    End Sub
End Class
