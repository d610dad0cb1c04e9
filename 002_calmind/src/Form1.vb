' Runs a hidden reminder form that moves dated messages from a queue file into a message log, pops
' up due messages, plays due audio files and relaunches itself after two hours. State lives in
' small files in the current directory: fs holds a numeric mode that Form1_Load, Timer1_Tick and
' checkexpire write and read to decide whether the editor dialog opens, and apstrt holds the start
' time that triggers the relaunch. Form1_Load runs setupques and checkexpire once, then
' InitializeTimer starts a one-minute tick that calls quecheck and checkexpire. Queue and log
' files hold pairs of a quoted text and a date, rewritten through temporary files.
Imports Microsoft.Win32

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Windows message sent when the session is ending; WndProc compares each incoming message with
    ''' this value.
    ''' </summary>
    Private Shared WM_QUERYENDSESSION As Integer = &H11
    ''' <summary>
    ''' Set by WndProc when the session ends and read by Form1_Closing; it is Shared, so every Form1
    ''' sees the same flag.
    ''' </summary>
    Private Shared systemShutdown As Boolean = False
    ''' <summary>
    ''' Application.Run keeps the message loop going while the form stays hidden, which is what lets
    ''' Timer1 keep ticking.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New Form1)
    End Sub
    ''' <summary>
    ''' Chooses one of three start-up paths: the relaunch path when apstrt is over two hours old and
    ''' fs is 43 or 2, the editor-only path when another calmind process is running, and the full
    ''' start-up that prepares files, places the Startup shortcut and shows due messages.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim reminddate As DateTime
        Dim starttime As DateTime
        Dim form2 As Form2 = New Form2
        Dim fs As Integer
        Dim starter As String

        If System.IO.File.Exists(CurDir() & "\apstrt") = True Then
            If System.IO.File.Exists(CurDir() & "\fs") = True Then
                FileOpen(1, CurDir() & "\fs", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Input(1, fs)
                FileClose(1)
                FileOpen(1, CurDir() & "\apstrt", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Input(1, starttime)
                FileClose(1)
                ' Example: apstrt holds 08:00 and it is now 10:30, so 08:00 is earlier than 08:30
                ' and this branch runs; at 09:30 it would fall through to the checks below.
                If starttime < (Now.Subtract(System.TimeSpan.FromHours(2))) Then
                    ' Timer1_Tick writes 43 just before launching a new copy, so this branch lets
                    ' the new copy reset apstrt to now and fs to 1 and go straight to the timer,
                    ' skipping the file setup and checkexpire.
                    If fs = 43 Or fs = 2 Then
                        Try
                            starttime = Now()
                            FileOpen(1, CurDir() & "\apstrt", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                            PrintLine(1, starttime)
                            FileClose(1)
                            fs = 1
                            FileOpen(1, CurDir() & "\fs", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                            PrintLine(1, fs)
                            FileClose(1)
                            InitializeTimer()
                            Return
                        Catch
                            InitializeTimer()
                            Return
                        End Try
                    Else
                        ' For any other fs value with a stale start time, form2 opens as an editor
                        ' for a new message, with its picker set from reminddate.
                        Try
                            form2.RichTextBox1.Visible = True
                            form2.ListBox1.Visible = False
                            form2.Button1.Visible = True
                            form2.Button2.Text = "Cancel"
                            form2.DateTimePicker1.Enabled = True
                            form2.Label2.Text = "Message"
                            FileOpen(12, CurDir() & "\reminddate", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                            ' Reads to the end so the picker gets the last date written in
                            ' reminddate.
                            Do While Not EOF(12)
                                Input(12, reminddate)
                            Loop
                            FileClose(12)
                            form2.DateTimePicker1.Value = reminddate
                            ' A forms timer still fires while ShowDialog pumps messages, so Timer1
                            ' is kept off during the modal dialog.
                            Timer1.Enabled = False
                            form2.ShowDialog()
                            Dim runningProcesses As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("calmind")
                            ' GetUpperBound plus one is the number of processes named calmind, and
                            ' 0 when none is found; with exactly 1 this copy keeps running on the
                            ' timer, otherwise it ends.
                            Dim Count As Integer = runningProcesses.GetUpperBound(0)
                            Count = Count + 1
                            If Count = 1 Then
                                InitializeTimer()
                            Else
                                End
                            End If
                            Return
                        Catch
                            End
                        End Try
                    End If
                End If
            End If
        End If
        ' Counted the same way; a value of 1 means no other calmind process is running.
        Dim runningProcesses2 As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("calmind")
        Dim Count2 As Integer = runningProcesses2.GetUpperBound(0)
        Count2 = Count2 + 1
        If Count2 = 1 Then
            If System.IO.File.Exists(CurDir() & "\fs") = True Then
                FileOpen(1, CurDir() & "\fs", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Input(1, fs)
                FileClose(1)
                ' A 3 left by Timer1_Tick is reset to 1, so checkexpire at the end of this method
                ' opens the dialog with the remind date even when nothing is due.
                If fs = 3 Then

                    FileOpen(1, CurDir() & "\fs", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                    PrintLine(1, 1)
                    FileClose(1)
                End If
            End If
            FileOpen(1, CurDir() & "\pollstop", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
            FileClose(1)
        End If
        ' With more than one calmind process, fs is set to 1, the editor opens for a new message
        ' and this process then ends; any error also ends it.
        If Count2 > 1 Then
            Try
                FileOpen(1, CurDir() & "\fs", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                PrintLine(1, 1)
                FileClose(1)
                form2.RichTextBox1.Visible = True
                form2.ListBox1.Visible = False
                form2.Button1.Visible = True
                form2.Button2.Text = "Cancel"
                form2.DateTimePicker1.Enabled = True
                form2.Label2.Text = "Message"
                FileOpen(12, CurDir() & "\reminddate", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Do While Not EOF(12)
                    Input(12, reminddate)
                Loop
                FileClose(12)
                form2.DateTimePicker1.Value = reminddate
                Timer1.Enabled = False
                form2.ShowDialog()
                End
            Catch
                End
            End Try
        End If

        ' On first run fs starts at 1, which makes checkexpire open the dialog.
        If Not System.IO.File.Exists(CurDir() & "\fs") = True Then
            FileOpen(1, CurDir() & "\fs", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
            PrintLine(1, 1)
            FileClose(1)

        End If
        ' Opening audio.txt for Output creates it or empties it.
        FileOpen(25, CurDir() & "\audio.txt", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
        FileClose(25)
        ' Timer1_Tick compares this start time with the clock to relaunch after two hours.
        starttime = Now()
        FileOpen(1, CurDir() & "\apstrt", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
        PrintLine(1, starttime)
        FileClose(1)
        ' setupques runs before checkexpire so that queued messages dated today or earlier are
        ' already in messagelog.txt when it is scanned.
        Call setupques()
        ' Reads the per-user Startup folder path from the Shell Folders key.
        starter = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").GetValue("Startup")
        ' When the shortcut is not in Startup it is copied there from the current directory if
        ' present; otherwise fs is set to 1 so the dialog opens.
        If Not System.IO.File.Exists(starter & "\calmindst.lnk") Then
            If System.IO.File.Exists(CurDir() & "\calmindst.lnk") Then
                System.IO.File.Copy(CurDir() & "\calmindst.lnk", starter & "\calmindst.lnk", True)
            Else
                FileOpen(1, CurDir() & "\fs", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                PrintLine(1, 1)
                FileClose(1)
            End If
        End If

        Call checkexpire()
        InitializeTimer()

    End Sub

    ''' <summary>
    ''' Notes a session-end query, then passes every message to the base handler so normal
    ''' processing is unchanged.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_QUERYENDSESSION Then
            systemShutdown = True
        End If

        MyBase.WndProc(m)

    End Sub

    ''' <summary>
    ''' During session end the timer stops and the close is allowed; the flag ends as true, as it
    ''' began.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If systemShutdown = True Then

            systemShutdown = False

            Timer1.Enabled = False

            e.Cancel = False

            systemShutdown = True

        End If

    End Sub

    Public Sub InitializeTimer()
        ' 60000 ms gives one tick a minute; the form is hidden again each time the timer starts.
        Timer1.Interval = 60000
        Me.Visible = False
        Timer1.Enabled = True
    End Sub
    ''' <summary>
    ''' Each minute, when this is the only calmind process, fs is set to 3, queued messages up to
    ''' today move into the log and anything due is shown, with the timer off meanwhile so ticks do
    ''' not pile up behind a dialog. Every copy then checks apstrt and relaunches itself after two
    ''' hours.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick


        Dim starttime As Date
        Dim form2 As Form2 = New Form2

        Dim runningProcesses As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("calmind")
        Dim Count As Integer = runningProcesses.GetUpperBound(0)
        Count = Count + 1
        If Count = 1 Then


            ' fs 3 makes checkexpire open the dialog only when a message was shown or audio was
            ' played.
            FileOpen(1, CurDir() & "\fs", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
            PrintLine(1, 3)
            FileClose(1)
            Timer1.Enabled = False
            Call quecheck(Now.Date)
            checkexpire()
            Timer1.Enabled = True

        End If
        FileOpen(1, CurDir() & "\apstrt", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
        Input(1, starttime)
        FileClose(1)
        ' Example: started at 08:00, the first tick after 10:00 writes 43, starts calmind.exe from
        ' the current directory and ends this process; the new process then takes the relaunch
        ' path in Form1_Load.
        If starttime < (Now.Subtract(System.TimeSpan.FromHours(2))) Then
            FileOpen(1, CurDir() & "\fs", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
            PrintLine(1, 43)
            FileClose(1)
            System.Diagnostics.Process.Start(IO.Path.Combine(CurDir(), "calmind.exe"))
            End
        End If

    End Sub


    ''' <summary>
    ''' Moves each que.txt record whose calendar day is on or before d2 to the end of messagelog.txt
    ''' and writes the rest to tempq, which then replaces que.txt.
    ''' </summary>
    Private Sub quecheck(ByVal d2 As DateTime)

        Dim m4 As String
        Dim d3 As DateTime
        Dim d4 As DateTime
        If System.IO.File.Exists(CurDir() & "\que.txt") Then
            Try
                FileOpen(4, CurDir() & "\que.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                FileOpen(5, CurDir() & "\messagelog.txt", OpenMode.Append, OpenAccess.Default, OpenShare.Default)
                FileOpen(6, CurDir() & "\tempq", OpenMode.Append, OpenAccess.Default, OpenShare.Default)
                Do While Not EOF(4)
                    Input(4, m4)
                    Input(4, d3)
                    ' Only the date part is compared, so with d2 set to today a record for today
                    ' at 23:00 moves now, while one for tomorrow stays.
                    d4 = d3.Date()
                    If d2 >= d4 Then
                        ' The text is written inside quotes so Input reads it back as a single
                        ' field even when it contains commas.
                        PrintLine(5, """" & m4 & """")
                        PrintLine(5, d3)
                    Else
                        PrintLine(6, """" & m4 & """")
                        PrintLine(6, d3)
                    End If

                Loop
                FileClose(4)
                FileClose(5)
                FileClose(6)

                ' tempq exists after any successful pass, even when empty, so que.txt ends up
                ' empty once every record has moved.
                If System.IO.File.Exists(CurDir() & "\tempq") = True Then
                    System.IO.File.Copy(CurDir() & "\tempq", CurDir() & "\que.txt", True)
                    System.IO.File.Delete(CurDir() & "\tempq")
                End If
            Catch

                ' On failure the handles close and tempq is deleted, so que.txt keeps its previous
                ' contents.
                FileClose(4)
                FileClose(5)
                FileClose(6)
                System.IO.File.Delete(CurDir() & "\tempq")
                Return
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Gathers log messages whose date and time have passed into form2's text box, plays due audio
    ''' files, removes the shown messages from the log, then opens form2 according to the fs mode.
    ''' </summary>
    Private Sub checkexpire()
        Dim soundplayer As SoundClass = New SoundClass
        ' Holds the texts of due messages, indices 0 to 5000, later matched against the log to
        ' decide which records to drop.
        Dim duemessages(5000) As String
        Dim duecount As Integer
        Dim tomsg2 As String
        Dim d2 As DateTime
        Dim d3 As DateTime

        Dim fs As Integer
        Dim form2 As Form2 = New Form2
        Dim audioplayed As Integer
        Dim audiopath As String
        Dim showncount As Integer
        Dim matched As Integer
        Dim i As Integer
        Me.Visible = False
        duecount = 0


        form2.RichTextBox1.Visible = True
        form2.ListBox1.Visible = False
        form2.Button1.Visible = True
        form2.Button2.Text = "Cancel"
        form2.DateTimePicker1.Enabled = True
        form2.Label2.Text = "Message"
        If System.IO.File.Exists(CurDir() & "\messagelog.txt") = True Then
            form2.RichTextBox1.Text = ""
        Else
            ' With no log there is nothing to show, and showncount stays 0.
            GoTo skip1
        End If
        Try
            'open current queue for input
            showncount = 0
            FileOpen(8, CurDir() & "\messagelog.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            Do While Not EOF(8)
                'get current date
                d3 = Now()
                Input(8, tomsg2)
                Input(8, d2)
                ' #'# is the stored form of a double quote inside a message; it is turned back
                ' into a quote for display and for matching.
                tomsg2 = Replace(tomsg2, "#'#", """")
                'compare current date to message date 
                If d2 <= d3 Then
                    showncount = showncount + 1
                    form2.RichTextBox1.Text.Trim()
                    ' Each message after the first is preceded by a blank line.
                    If showncount > 1 Then
                        form2.RichTextBox1.Text = form2.RichTextBox1.Text & vbCrLf & vbCrLf
                        form2.RichTextBox1.Text = form2.RichTextBox1.Text & tomsg2
                    Else
                        form2.RichTextBox1.Text = form2.RichTextBox1.Text & tomsg2
                    End If

                    ' The picker ends on the date of the last due message read.
                    form2.DateTimePicker1.Value = d2
                    duemessages(duecount) = tomsg2
                    duecount = duecount + 1
                End If
            Loop
            FileClose(8)
            form2.RichTextBox1.Text.TrimEnd()
        Catch
            FileClose(8)
            MsgBox("Error checking current messages")
        End Try
skip1:
        ' Audio queue records are a file path and a date; due paths are played and appended to
        ' audtmp without their date, the rest go to tmpa, which then replaces audio que.txt.
        If System.IO.File.Exists(CurDir() & "\audio que.txt") = True Then
            Try
                If Not System.IO.File.Exists(CurDir() & "\audtmp") = True Then
                    FileOpen(26, CurDir() & "\audtmp", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                    FileClose(26)
                End If
                audioplayed = 0
                FileOpen(25, CurDir() & "\audio que.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                FileOpen(26, CurDir() & "\audtmp", OpenMode.Append, OpenAccess.Default, OpenShare.Default)
                FileOpen(27, CurDir() & "\tmpa", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                Do While Not EOF(25)
                    'get current date
                    d3 = Now()
                    Input(25, audiopath)
                    Input(25, d2)
                    'compare current date to message date 
                    If d2 <= d3 Then
                        audiopath = Replace(audiopath, "#'#", """")
                        ' A sound that fails to play is ignored, yet it still counts as played and
                        ' leaves the queue.
                        Try
                            soundplayer.PlaySoundFile(audiopath)
                        Catch
                        End Try
                        audioplayed = 1
                        ' Quotes in the path are escaped again as #'# before it is written.
                        audiopath = Replace(audiopath, """", "#'#")
                        PrintLine(26, """" & audiopath & """")
                    Else
                        PrintLine(27, """" & audiopath & """")
                        PrintLine(27, d2)
                    End If
                Loop
                FileClose(26)
                FileClose(25)
                FileClose(27)
                System.IO.File.Copy(CurDir() & "\tmpa", CurDir() & "\audio que.txt", True)
                System.IO.File.Delete(CurDir() & "\tmpa")

            Catch
                FileClose(26)
                FileClose(25)
                FileClose(27)
            End Try
        End If
        'popup display message

        If form2.RichTextBox1.Text <> "" Then
            ' Rewrites the log without the messages just shown: a record is dropped when its text
            ' equals any due text, so a not-yet-due record with the same wording goes too, and
            ' every other record is appended to tempm.
            Try
                FileOpen(8, CurDir() & "\messagelog.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Do While Not EOF(8)
                    Input(8, tomsg2)
                    Input(8, d2)
                    tomsg2 = Replace(tomsg2, "#'#", """")
                    'open temp que for append
                    matched = 0
                    For i = 0 To duecount
                        If duemessages(i) = tomsg2 Then
                            matched = 1
                        End If
                    Next
                    If matched = 0 Then
                        ' tempm is opened and closed for each kept record in Append mode, so it
                        ' grows one pair at a time.
                        FileOpen(9, CurDir() & "\tempm", OpenMode.Append, OpenAccess.Default, OpenShare.Default)

                        tomsg2 = Replace(tomsg2, """", "#'#")
                        PrintLine(9, """" & tomsg2 & """")
                        PrintLine(9, d2)
                        FileClose(9)
                    End If

                Loop
                FileClose(8)

            Catch
                FileClose(8)
                FileClose(9)
                System.IO.File.Delete(CurDir() & "\tempm")
                MsgBox("Error getting qued today")
                ' The log is then kept as it is: with matched 0 it is neither truncated nor replaced.
                matched = 0
            End Try
            ' matched holds the result for the last record read. With no tempm, every record matched
            ' a due message, so the log is truncated.
            If System.IO.File.Exists(CurDir() & "\tempm") = False And matched = 1 Then
                Try
                    FileOpen(9, CurDir() & "\messagelog.txt", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                    FileClose(9)
                Catch
                    FileClose(9)
                End Try
            End If

            ' Kept records replace the log, so messages not yet due remain for later ticks.
            If System.IO.File.Exists(CurDir() & "\tempm") = True Then
                System.IO.File.Copy(CurDir() & "\tempm", CurDir() & "\messagelog.txt", True)
                System.IO.File.Delete(CurDir() & "\tempm")
            End If
        End If

        ' fs picks the dialog: 2 or 3 open it only if a message was shown or audio played, 1
        ' always opens it with the last date from reminddate, and other values open nothing.
        ' Example: after a tick writes 3 with nothing due, showncount and audioplayed are 0 and no
        ' dialog appears.
        FileOpen(1, CurDir() & "\fs", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
        Input(1, fs)
        FileClose(1)
        If fs = 2 Then

            If audioplayed > 0 Or showncount > 0 Then
                form2.ShowDialog()
            End If
        Else
            If fs = 1 Then

                FileOpen(12, CurDir() & "\reminddate", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Do While Not EOF(12)
                    Input(12, d2)
                Loop
                FileClose(12)
                form2.DateTimePicker1.Value = d2
                form2.ShowDialog()
            Else
                If fs = 3 Then
                    If audioplayed > 0 Or showncount > 0 Then
                        form2.ShowDialog()
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Run once from Form1_Load: creates empty messagelog.txt, que.txt and audio que.txt when
    ''' missing, then moves queued messages dated today or earlier into the log, as quecheck does
    ''' for today but reporting errors in a message box.
    ''' </summary>
    Private Sub setupques()

        Dim quemess As String
        Dim d5 As DateTime
        Dim d4 As DateTime
        Dim d3 As DateTime

        If Not System.IO.File.Exists(CurDir() & "\messagelog.txt") = True Then
            'build messagelog file
            FileOpen(1, CurDir() & "\messagelog.txt", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
            FileClose(1)
        End If

        If Not System.IO.File.Exists(CurDir() & "\que.txt") = True Then
            FileOpen(1, CurDir() & "\que.txt", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
            FileClose(1)
        End If
        If Not System.IO.File.Exists(CurDir() & "\audio que.txt") = True Then
            FileOpen(1, CurDir() & "\audio que.txt", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
            FileClose(1)
        End If

        If System.IO.File.Exists(CurDir() & "\que.txt") Then
            Try
                FileOpen(4, CurDir() & "\que.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                FileOpen(5, CurDir() & "\messagelog.txt", OpenMode.Append, OpenAccess.Default, OpenShare.Default)
                FileOpen(6, CurDir() & "\tempq", OpenMode.Append, OpenAccess.Default, OpenShare.Default)
                Do While Not EOF(4)
                    Input(4, quemess)
                    Input(4, d3)
                    'compare current date to message date 
                    d4 = d3.Date()
                    d5 = Date.Today()
                    If d4 <= d5 Then
                        PrintLine(5, """" & quemess & """")
                        PrintLine(5, d3)
                    Else
                        PrintLine(6, """" & quemess & """")
                        PrintLine(6, d3)
                    End If

                Loop
                FileClose(4)
                FileClose(5)
                FileClose(6)

            Catch
                FileClose(4)
                FileClose(5)
                FileClose(6)
                System.IO.File.Delete(CurDir() & "\tempq")
                MsgBox("Problem transferring today's messages.")
            End Try

            ' tempq replaces que.txt only after a completed pass; after an error it has already
            ' been deleted and que.txt stays as it was.
            If System.IO.File.Exists(CurDir() & "\tempq") = True Then

                System.IO.File.Copy(CurDir() & "\tempq", CurDir() & "\que.txt", True)
                System.IO.File.Delete(CurDir() & "\tempq")
            End If
        End If

    End Sub


    ''' <summary>
    ''' Hides the form on every paint so it does not stay on screen.
    ''' </summary>
    Private Sub Form1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Me.Visible = False
    End Sub
End Class
