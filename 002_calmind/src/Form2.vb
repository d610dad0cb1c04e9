' A form for entering a reminder message with an optional .wav attachment, saving it to plain-text
' record files in the current directory, and listing or deleting saved entries. messagelog.txt,
' que.txt and audio que.txt hold pairs of records: a quoted text field and a date, written with
' PrintLine and read back with Input. Double quotes inside the text are stored as "#'#" and
' restored on reading. audio.txt holds the path attached to the current entry, and audtmp holds a
' list of audio entries; closing the form empties both. Button4_Click fills audio.txt and puts the
' path at the front of the message box, and Button1_Click splits that prefix off again when
' saving. displayquedata and Button2_Click_1 switch the same controls between entry mode and list
' mode.
Option Strict Off
Option Explicit On
Public Class Form2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Output mode creates or truncates audio.txt, so no attachment from an earlier showing counts
    ''' as part of this entry; Button4_Click only offers a new attachment while this file is empty.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FileOpen(25, CurDir() & "\audio.txt", OpenMode.Output)
        FileClose(25)
    End Sub


    ''' <summary>
    ''' Saves the reminder. Text for today goes to messagelog.txt and text for a later day goes to
    ''' que.txt. An attached path goes to audio que.txt with the picker date. Afterwards, entries in
    ''' audtmp are either queued or purged, depending on the user's answer.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim tdate As Date = DateTimePicker1.Value.Date
        Dim currentdate As Date = Date.Today()
        Dim tempaudio As String = ""
        Dim audoutcome As MsgBoxResult
        Dim prompt As String
        Dim buttonstyle As MsgBoxStyle
        Dim title As String
        Dim tempaudiomessage As String
        ' Compares the full date and time, so a later time today passes; after this check tdate
        ' can never be earlier than currentdate.
        If DateTimePicker1.Value <= Now Then
            MsgBox("Please select a new date/time for this reminder")
            Exit Sub
        End If
        ' Input reads one field per call and the loop keeps only the last one, which is the single
        ' quoted path written by Button4_Click; here it is only used for the empty-entry check.
        If IO.File.Exists(CurDir() & "\audio.txt") = True Then
            FileOpen(25, CurDir() & "\audio.txt", OpenMode.Input)
            Do While EOF(25) = False
                Input(25, tempaudio)
            Loop
            tempaudio = Replace(tempaudio, "#'#", """")
            FileClose(25)
        End If
        tempaudiomessage = ""
        ' Keeps only the last audtmp entry; it feeds the empty-entry check and decides whether the
        ' retention prompt appears at the end.
        If IO.File.Exists(CurDir() & "\audtmp") = True Then
            FileOpen(5, CurDir() & "\audtmp", OpenMode.Input)
            Do While EOF(5) = False
                Input(5, tempaudiomessage)
                tempaudiomessage = Replace(tempaudiomessage, "#'#", """")
            Loop
            FileClose(5)
        End If
        ' The entry is refused only when there is no attached path, no audtmp entry and no typed
        ' text.
        If tempaudiomessage = "" And tempaudio = "" And RichTextBox1.Text = "" Then
            MsgBox("Enter text of reminder before saving.")
            Exit Sub
        End If
        If RichTextBox1.Text <> "" Then
            Try
                ' Given the earlier check, this holds only for a reminder later today, e.g. 17:00
                ' today when Now is 09:00; any later day skips this branch and ends in que.txt.
                If tdate <= currentdate Then
                    tempaudio = ""
                    If IO.File.Exists(CurDir() & "\audio.txt") = True Then
                        FileOpen(25, CurDir() & "\audio.txt", OpenMode.Input)
                        Do While EOF(25) = False
                            Input(25, tempaudio)

                        Loop
                        tempaudio = Replace(tempaudio, "#'#", """")
                        FileClose(25)
                    End If
                    If tempaudio <> "" Then
                        ' Button4_Click put the path at the start of the box, so equal lengths
                        ' mean the box holds nothing but the path. Otherwise Mid drops the prefix:
                        ' path "C:\a.wav" (8 characters) and text "C:\a.wav Call" leave " Call",
                        ' taken from position 9.
                        If Len(RichTextBox1.Text) = Len(tempaudio) Then
                            RichTextBox1.Text = ""
                            FileOpen(26, CurDir() & "\audio que.txt", OpenMode.Append)
                            ' Quotes are escaped before the field is wrapped in quotes, so a later
                            ' Input on audio que.txt reads it as one field.
                            tempaudio = Replace(tempaudio, """", "#'#")
                            PrintLine(26, """" & tempaudio & """")
                            PrintLine(26, DateTimePicker1.Value)
                            FileClose(26)
                        Else
                            RichTextBox1.Text = Mid(RichTextBox1.Text, Len(tempaudio) + 1, Len(RichTextBox1.Text))
                            FileOpen(26, CurDir() & "\audio que.txt", OpenMode.Append)
                            tempaudio = Replace(tempaudio, """", "#'#")
                            PrintLine(26, """" & tempaudio & """")
                            PrintLine(26, DateTimePicker1.Value)
                            FileClose(26)
                        End If
                    End If


                    ' An audio-only reminder has nothing left to log, so the text record is
                    ' skipped.
                    If RichTextBox1.Text = "" Then
                        Exit Try
                    End If
                    FileOpen(10, CurDir() & "\messagelog.txt", OpenMode.Append)
                    ' Replace acts on the box itself; after this only emptiness is tested, so the
                    ' escaped form does no harm.
                    RichTextBox1.Text = Replace(RichTextBox1.Text, """", "#'#")
                    PrintLine(10, """" & RichTextBox1.Text & """")
                    PrintLine(10, DateTimePicker1.Value)
                    FileClose(10)
                    ' Leaves the Try so the later-day branch below does not also run.
                    Exit Try
                End If
                ' Later-day path: the attachment is handled exactly as above, and any remaining
                ' text goes to que.txt instead of messagelog.txt.
                tempaudio = ""
                If IO.File.Exists(CurDir() & "\audio.txt") = True Then
                    FileOpen(25, CurDir() & "\audio.txt", OpenMode.Input)
                    Do While EOF(25) = False
                        Input(25, tempaudio)
                        tempaudio = Replace(tempaudio, "#'#", """")
                    Loop
                    FileClose(25)
                End If
                If tempaudio <> "" Then
                    If Len(RichTextBox1.Text) = Len(tempaudio) Then
                        RichTextBox1.Text = ""
                        FileOpen(26, CurDir() & "\audio que.txt", OpenMode.Append)
                        tempaudio = Replace(tempaudio, """", "#'#")
                        PrintLine(26, """" & tempaudio & """")
                        PrintLine(26, DateTimePicker1.Value)
                        FileClose(26)
                    Else
                        RichTextBox1.Text = Mid(RichTextBox1.Text, Len(tempaudio) + 1, Len(RichTextBox1.Text))
                        FileOpen(26, CurDir() & "\audio que.txt", OpenMode.Append)
                        tempaudio = Replace(tempaudio, """", "#'#")
                        PrintLine(26, """" & tempaudio & """")
                        PrintLine(26, DateTimePicker1.Value)
                        FileClose(26)
                    End If
                End If
                If RichTextBox1.Text <> "" Then
                    FileOpen(10, CurDir() & "\que.txt", OpenMode.Append)
                    RichTextBox1.Text = Replace(RichTextBox1.Text, """", "#'#")
                    PrintLine(10, """" & RichTextBox1.Text & """")
                    PrintLine(10, DateTimePicker1.Value)
                    FileClose(10)
                End If
            Catch
                FileClose(10, 25, 26)
                MsgBox("Error in placing message")
            End Try
        End If
        ' And binds tighter than Or, so this is true exactly when tempaudiomessage is non-empty,
        ' whatever the box holds.
        If RichTextBox1.Text <> "" And tempaudiomessage <> "" Or tempaudiomessage <> "" Then
            prompt = "Do you want me to retain audio messages?"
            buttonstyle = MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Critical
            title = "Audio Message Retention"
            audoutcome = MsgBox(prompt, buttonstyle, title)
            ' Yes queues every audtmp entry in audio que.txt with the picker date, then truncates
            ' audtmp.
            If audoutcome = MsgBoxResult.Yes Then
                If IO.File.Exists(CurDir() & "\audtmp") = True Then
                    FileOpen(5, CurDir() & "\audtmp", OpenMode.Input)
                    FileOpen(6, CurDir() & "\audio que.txt", OpenMode.Append)
                    Do While EOF(5) = False
                        Input(5, tempaudio)
                        PrintLine(6, """" & tempaudio & """")
                        PrintLine(6, DateTimePicker1.Value)
                    Loop
                    FileClose(5)
                    FileClose(6)
                End If
                FileOpen(5, CurDir() & "\audtmp", OpenMode.Output)
                FileClose(5)
            Else
                ' No: for each audtmp entry, audio que.txt is rewritten through tmpa without any
                ' record whose path contains that entry. Once all entries are processed, none
                ' remain queued, and audtmp is then truncated.
                FileOpen(7, CurDir() & "\audtmp", OpenMode.Input)
                Do While EOF(7) = False
                    Input(7, tempaudiomessage)
                    tempaudiomessage = Replace(tempaudiomessage, "#'#", """")
                    FileOpen(6, CurDir() & "\tmpa", OpenMode.Output)
                    FileOpen(8, CurDir() & "\audio que.txt", OpenMode.Input)
                    Do While EOF(8) = False
                        Input(8, tempaudio)
                        ' tdate is reused to hold each record's date; the picker's date is not
                        ' needed after this point.
                        Input(8, tdate)
                        tempaudio = Replace(tempaudio, "#'#", """")
                        If InStr(tempaudio, tempaudiomessage) = 0 Then
                            tempaudio = Replace(tempaudio, """", "#'#")
                            PrintLine(6, """" & tempaudio & """")
                            PrintLine(6, tdate)
                        End If
                    Loop
                    FileClose(6)
                    FileClose(8)
                    ' tmpa is copied over the queue file only after both handles are closed, and
                    ' is then removed.
                    IO.File.Copy(CurDir() & "\tmpa", CurDir() & "\audio que.txt", True)
                    IO.File.Delete(CurDir() & "\tmpa")
                Loop
                FileClose(7)
                FileOpen(5, CurDir() & "\audtmp", OpenMode.Output)
                FileClose(5)
            End If
        End If
        ' Closing raises Form2_Closing, which empties audtmp and audio.txt again.
        Me.Close()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub holder()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        displayquedata()
    End Sub

    ''' <summary>
    ''' Switches to list mode: hides the editor and the save and attach buttons, locks the picker,
    ''' and sets Button2's caption to "Exit", which Button2_Click_1 tests. It then fills ListBox1
    ''' with the text field of every record in the three files; dates are read but not shown. Line
    ''' feeds become spaces so each entry fits on one row, and ListBox1_DoubleClick flattens text
    ''' the same way before matching.
    ''' </summary>
    Private Sub displayquedata()
        Dim tdate As Date
        Dim tmsg As String
        RichTextBox1.Visible = False
        ListBox1.Visible = True
        Button1.Visible = False
        Button4.Visible = False
        DateTimePicker1.Enabled = False
        Label2.Text = "Double click enteries to delete"
        ListBox1.Items.Clear()
        Button2.Text = "Exit"
        Try

            ' messagelog.txt may not exist yet, so it is checked first and read in its own Try.
            If IO.File.Exists(CurDir() & "\messagelog.txt") = True Then
                FileOpen(10, CurDir() & "\messagelog.txt", OpenMode.Input)
                Do While EOF(10) = False
                    Input(10, tmsg)
                    Input(10, tdate)
                    tmsg = Replace(tmsg, "#'#", """")
                    tmsg = tmsg.Replace(vbLf, " ")
                    ListBox1.Items.Add(tmsg)
                Loop
                FileClose(10)
            End If
        Catch ex As Exception
            FileClose(10)
        End Try
        ' que.txt and audio que.txt share one Try with no existence check, so if que.txt cannot be
        ' opened, the exception also skips listing audio que.txt.
        Try
            FileOpen(10, CurDir() & "\que.txt", OpenMode.Input)
            Do While EOF(10) = False
                Input(10, tmsg)
                Input(10, tdate)
                tmsg = Replace(tmsg, "#'#", """")
                tmsg = tmsg.Replace(vbLf, " ")
                ListBox1.Items.Add(tmsg)
            Loop
            FileClose(10)
            FileOpen(10, CurDir() & "\audio que.txt", OpenMode.Input)
            Do While EOF(10) = False
                Input(10, tmsg)
                Input(10, tdate)
                tmsg = Replace(tmsg, "#'#", """")
                tmsg = tmsg.Replace(vbLf, " ")
                ListBox1.Items.Add(tmsg)
            Loop
            FileClose(10)
        Catch ex As Exception
            FileClose(10)
        End Try
    End Sub

    ''' <summary>
    ''' Removes entries matching the selected row. Each record file is copied into tempd, leaving
    ''' out records whose flattened text contains the selected text and whose deletion the user
    ''' confirms; every other record is escaped again and written unchanged. tempd then replaces the
    ''' file. Matching is by containment, so selecting "Call" also matches "Call Bob", and each
    ''' match asks separately.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        Dim tmsg As String
        Dim tmsg1 As String
        Dim tdate As Date
        Dim prompt As String
        Dim buttonstyle As MsgBoxStyle
        Dim title As String
        Dim msgoutcome As MsgBoxResult
        Try
            FileOpen(10, CurDir() & "\messagelog.txt", OpenMode.Input)
            FileOpen(11, CurDir() & "\tempd", OpenMode.Output)
            Do While EOF(10) = False
                Input(10, tmsg)
                Input(10, tdate)
                tmsg = Replace(tmsg, "#'#", """")
                tmsg1 = tmsg
                tmsg1 = tmsg1.Replace(vbLf, " ")
                ' SelectedItem is an Object; Option Strict Off lets it pass to InStr as a string.
                If InStr(tmsg1, ListBox1.SelectedItem) <> 0 Then
                    ' The prompt shows the stored text with its real line feeds, followed by the
                    ' record's date.
                    prompt = "Are you sure you want to delete this item: " & vbLf & tmsg & vbLf & tdate
                    buttonstyle = MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Critical
                    title = "Delete reminder message"
                    msgoutcome = MsgBox(prompt, buttonstyle, title)
                    ' Writing nothing in the Yes case is how the record is removed from the copy.
                    If msgoutcome = MsgBoxResult.Yes Then

                    Else
                        tmsg = Replace(tmsg, """", "#'#")
                        PrintLine(11, """" & tmsg & """")
                        PrintLine(11, tdate)
                    End If
                Else
                    tmsg = Replace(tmsg, """", "#'#")
                    PrintLine(11, """" & tmsg & """")
                    PrintLine(11, tdate)
                End If
            Loop
            FileClose(10)
            FileClose(11)
            ' Reached only if the whole file was copied; a missing file throws at FileOpen, and
            ' the Catch leaves the original untouched.
            IO.File.Copy(CurDir() & "\tempd", CurDir() & "\messagelog.txt", True)
            IO.File.Delete(CurDir() & "\tempd")
        Catch ex As Exception
            FileClose(10)
            FileClose(11)
        End Try
        Try
            FileOpen(10, CurDir() & "\que.txt", OpenMode.Input)
            FileOpen(11, CurDir() & "\tempd", OpenMode.Output)
            Do While EOF(10) = False
                Input(10, tmsg)
                Input(10, tdate)
                tmsg = Replace(tmsg, "#'#", """")
                tmsg1 = tmsg
                tmsg1 = tmsg1.Replace(vbLf, " ")
                If InStr(tmsg1, ListBox1.SelectedItem) <> 0 Then
                    prompt = "Are you sure you want to delete this item: " & vbLf & tmsg & vbLf & tdate
                    buttonstyle = MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Critical
                    title = "Delete reminder message"
                    msgoutcome = MsgBox(prompt, buttonstyle, title)
                    If msgoutcome = MsgBoxResult.Yes Then

                    Else
                        tmsg = Replace(tmsg, """", "#'#")
                        PrintLine(11, """" & tmsg & """")
                        PrintLine(11, tdate)
                    End If
                Else
                    tmsg = Replace(tmsg, """", "#'#")
                    PrintLine(11, """" & tmsg & """")
                    PrintLine(11, tdate)
                End If
            Loop
            FileClose(10)
            FileClose(11)
            IO.File.Copy(CurDir() & "\tempd", CurDir() & "\que.txt", True)
            IO.File.Delete(CurDir() & "\tempd")
        Catch ex As Exception
            FileClose(10)
            FileClose(11)
        End Try
        Try
            ' Windows file names ignore case, so "Audio que.txt" is the same file written
            ' elsewhere as "audio que.txt".
            FileOpen(10, CurDir() & "\Audio que.txt", OpenMode.Input)
            FileOpen(11, CurDir() & "\tempd", OpenMode.Output)
            Do While EOF(10) = False
                Input(10, tmsg)
                Input(10, tdate)
                tmsg = Replace(tmsg, "#'#", """")
                tmsg1 = tmsg
                tmsg1 = tmsg1.Replace(vbLf, " ")
                If InStr(tmsg1, ListBox1.SelectedItem) <> 0 Then
                    prompt = "Are you sure you want to delete this item: " & vbLf & tmsg & vbLf & tdate
                    buttonstyle = MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Critical
                    title = "Delete reminder message"
                    msgoutcome = MsgBox(prompt, buttonstyle, title)
                    If msgoutcome = MsgBoxResult.Yes Then

                    Else
                        tmsg = Replace(tmsg, """", "#'#")
                        PrintLine(11, """" & tmsg & """")
                        PrintLine(11, tdate)
                    End If
                Else
                    tmsg = Replace(tmsg, """", "#'#")
                    PrintLine(11, """" & tmsg & """")
                    PrintLine(11, tdate)
                End If
            Loop
            FileClose(10)
            FileClose(11)
            IO.File.Copy(CurDir() & "\tempd", CurDir() & "\audio que.txt", True)
            IO.File.Delete(CurDir() & "\tempd")
        Catch ex As Exception
            FileClose(10)
            FileClose(11)
        End Try
        ' Rebuilds the list from the rewritten files so that removed records disappear.
        ListBox1.Items.Clear()
        displayquedata()
    End Sub

    Private Sub RichTextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox1.TextChanged

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged

    End Sub

    ''' <summary>
    ''' Attaches one .wav file to the entry being written; a non-empty audio.txt means a path is
    ''' already attached, so the dialog is not shown.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim openFileDialog1 As New OpenFileDialog
        Dim tempaudio As String
        tempaudio = ""
        If IO.File.Exists(CurDir() & "\audio.txt") = True Then
            FileOpen(25, CurDir() & "\audio.txt", OpenMode.Input)
            Do While EOF(25) = False
                Input(25, tempaudio)
                tempaudio = Replace(tempaudio, "#'#", """")
            Loop
            FileClose(25)
        End If
        If tempaudio <> "" Then
            MsgBox("Only one audio message allowed per entry.")
        End If
        If tempaudio = "" Then
            openFileDialog1.Multiselect = False
            openFileDialog1.Filter = "Sound Files (*.wav) |*.wav"
            openFileDialog1.Title = "Select An Audio Message File"
            openFileDialog1.InitialDirectory = "C:\"
            openFileDialog1.RestoreDirectory = True
            If openFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The path is stored escaped and quoted in audio.txt, where Button1_Click and
                ' Button2_Click_1 read it back.
                tempaudio = openFileDialog1.FileName
                FileOpen(23, CurDir() & "\Audio.txt", OpenMode.Output)
                tempaudio = Replace(tempaudio, """", "#'#")
                PrintLine(23, """" & tempaudio & """")
                FileClose(23)
                ' The path goes in front of the message so Button1_Click can split it off by
                ' length; a selection of that length is coloured red and protected against
                ' editing, which keeps the prefix length that the split relies on.
                RichTextBox1.Text = tempaudio & RichTextBox1.Text
                RichTextBox1.SelectionLength = Len(tempaudio)
                RichTextBox1.SelectionColor = Color.Red
                RichTextBox1.SelectionProtected = True
            End If
        End If
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Serves as both Exit, which leaves list mode, and Cancel, which discards the entry being
    ''' written. Cancel removes from audio que.txt every record whose path is contained in the
    ''' audio.txt path or in an audtmp entry, truncates both files, and closes the form. If this is
    ''' the only calmind process and no pollstop file exists, the user chooses whether the program
    ''' keeps running.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim tmsg As String
        Dim Tmsg1 As String
        Dim tdate As Date
        Dim runningProcesses() As System.Diagnostics.Process
        Dim NumProc As Integer
        ' GetUpperBound(0) is one less than the element count, so NumProc ends up as the number of
        ' processes named calmind; an empty array gives -1 + 1 = 0.
        runningProcesses = System.Diagnostics.Process.GetProcessesByName("calmind")
        NumProc = runningProcesses.GetUpperBound(0)
        NumProc = NumProc + 1
        ' List mode is recognised by the button caption or by the label text set in
        ' displayquedata; this restores the entry-mode controls and the "Cancel" caption.
        If Button2.Text = "Exit" Or Label2.Text = "Double click enteries to delete" Then
            ListBox1.Visible = False
            RichTextBox1.Visible = True
            Button1.Visible = True
            DateTimePicker1.Enabled = True
            Button2.Text = "Cancel"
            Button4.Visible = True
            Label2.Text = "Message"
        Else
            If IO.File.Exists(CurDir() & "\audio.txt") = True And IO.File.Exists(CurDir() & "\audio Que.txt") = True Then
                FileOpen(2, CurDir() & "\audio.txt", OpenMode.Input)
                Do While EOF(2) = False
                    Input(2, Tmsg1)
                    tmsg = Replace(tmsg, "#'#", """")
                    FileOpen(1, CurDir() & "\audio Que.txt", OpenMode.Input)
                    FileOpen(3, CurDir() & "\tmpa", OpenMode.Output)
                    Do While EOF(1) = False
                        Input(1, tmsg)
                        Input(1, tdate)
                        tmsg = Replace(tmsg, "#'#", """")
                        ' A queued record is kept only if its text does not occur inside the
                        ' attached path, so the path's own record is dropped while others stay.
                        If InStr(Tmsg1, tmsg) = 0 Then
                            tmsg = Replace(tmsg, """", "#'#")
                            PrintLine(3, """" & tmsg & """")
                            PrintLine(3, tdate)
                        End If
                    Loop
                    FileClose(1)
                    FileClose(3)
                    IO.File.Copy(CurDir() & "\tmpa", CurDir() & "\Audio Que.txt", True)
                    IO.File.Delete(CurDir() & "\tmpa")
                Loop
                FileClose(2)
            End If
            ' Same purge for each audtmp entry, with quote markers restored before comparing.
            If IO.File.Exists(CurDir() & "\audtmp") = True And IO.File.Exists(CurDir() & "\Audio Que.txt") = True Then
                FileOpen(2, CurDir() & "\audtmp", OpenMode.Input)
                Do While EOF(2) = False
                    Input(2, Tmsg1)
                    Tmsg1 = Replace(Tmsg1, "#'#", """")
                    FileOpen(3, CurDir() & "\tmpa", OpenMode.Output)
                    FileOpen(1, CurDir() & "\Audio Que.txt", OpenMode.Input)
                    Do While EOF(1) = False
                        Input(1, tmsg)
                        Input(1, tdate)
                        tmsg = Replace(tmsg, "#'#", """")
                        If InStr(Tmsg1, tmsg) = 0 Then
                            tmsg = Replace(tmsg, """", "#'#")
                            PrintLine(3, """" & tmsg & """")
                            PrintLine(3, tdate)
                        End If
                    Loop
                    FileClose(1)
                    FileClose(3)
                    IO.File.Copy(CurDir() & "\tmpa", CurDir() & "\Audio Que.txt", True)
                    IO.File.Delete(CurDir() & "\tmpa")
                Loop
                FileClose(2)
            End If
            ' Truncating both working files means the next showing starts with no attachment.
            FileOpen(4, CurDir() & "\audtmp", OpenMode.Output)
            FileClose(4)
            FileOpen(4, CurDir() & "\audio.txt", OpenMode.Output)
            FileClose(4)
            ' Only when this is the last running calmind process is the question asked; with
            ' others running, the form just closes.
            If NumProc = 1 Then
                ' If a pollstop file is present, the question is skipped and the form simply
                ' closes.
                If Not IO.File.Exists(CurDir() & "\pollstop") Then
                    Dim prompt As String
                    Dim buttonstyle As MsgBoxStyle
                    Dim title As String
                    Dim msgoutcome As MsgBoxResult
                    prompt = "Do you want me to continue looking for new messages?"
                    buttonstyle = MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Critical
                    title = "Delete Attached Files From Category"
                    msgoutcome = MsgBox(prompt, buttonstyle, title)
                    ' Yes truncates the working files again and closes only this form, so the
                    ' program keeps running.
                    If msgoutcome = MsgBoxResult.Yes Then
                        FileOpen(1, CurDir() & "\audtmp", OpenMode.Output)
                        FileClose(1)
                        FileOpen(1, CurDir() & "\audio.txt", OpenMode.Output)
                        FileClose(1)
                        Me.Close()
                    Else
                        ' No: after the notice, End stops the whole application at once.
                        MsgBox("I will look for new messages the next time this program starts.")
                        End
                    End If
                End If
                Me.Close()
            Else
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on every close, including the Me.Close calls in Button1_Click and Button2_Click_1, and
    ''' truncates audtmp and audio.txt so no attachment state carries into the next showing.
    ''' </summary>
    Private Sub Form2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        FileOpen(1, CurDir() & "\audtmp", OpenMode.Output)
        FileClose(1)
        FileOpen(1, CurDir() & "\audio.txt", OpenMode.Output)
        FileClose(1)
    End Sub
End Class
