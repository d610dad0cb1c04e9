Option Strict Off
Option Explicit On

''' <summary>
''' A Windows form that browses a question-and-answer library stored as files under an identity
''' folder in the current directory. On load it sets the title, shows the first splash frame, shows
''' or hides the workshop button by comparing the stored user id with a privileged name, fills the
''' list with categories and runs the activation or trial check. Label1.Text acts as the mode flag.
''' "Index" makes a selection mean a category, which fills the list with that category's questions.
''' "Select Item" makes it mean a question, which shows the answer with the user name filled in and
''' fires any matching command entries. Button3 and Button4 step back to the question and category
''' views, and a shared routine animates the picture box using settings from a sequence file.
''' </summary>
Public Class Form1

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run before anything else so that the controls exist by the time
    ''' Form1_Load uses them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'open product name and set to text property
        FileOpen(1, CurDir() + "\identity\prodtitle.bal", OpenMode.Input)
        Dim x As String
        Dim framecount As Long
        Input(1, x)
        x = Replace(x, "#'#", """")
        FileClose(1)
        Me.Text = x
        'load splash screen
        x = ""
        FileOpen(1, CurDir() + "\identity\seq", OpenMode.Input)
        Dim framehold As Long
        Dim animation As Integer
        ' Each record holds a frame count and, only when that count is positive, a prefix, an
        ' animation type and a hold count; x ends up holding the prefix from the last positive
        ' record.
        Do Until EOF(1)
            Input(1, framecount)
            If framecount > 0 Then

                Input(1, x)
                x = Replace(x, "#'#", """")
                Input(1, animation)
                Input(1, framehold)

            End If
        Loop
        FileClose(1)
        ' If no record had a positive count, x is still empty and the fallback prefix "prop" is
        ' used, giving prop1.jpg as the first frame.
        If x = "" Then
            x = "prop"
        End If
        Dim curspot As String
        ' Frame files are named prefix plus a 1-based index plus .jpg, so prefix "prop" gives
        ' identity\animate\prop1.jpg.
        curspot = CurDir() + "\identity\animate\" + x + "1.jpg"
        PictureBox1.Image = Image.FromFile(curspot)
        PictureBox1.Refresh()
        'determine and set to proper save privleges for this screen
        FileOpen(1, CurDir() + "\identity\seg.bal", OpenMode.Input)

        ' Only the second field of seg.bal matters, because the second Input overwrites the first.
        Dim specialname, userid As String
        Input(1, specialname)
        specialname = Replace(specialname, "#'#", """")
        Input(1, specialname)
        specialname = Replace(specialname, "#'#", """")
        FileClose(1)
        FileOpen(1, CurDir() + "\identity\user.bal", OpenMode.Input)
        Input(1, userid)
        userid = Replace(userid, "#'#", """")
        FileClose(1)
        ' The workshop button appears only when the user id exactly matches that field, using the
        ' default binary, case-sensitive string comparison.
        If userid = specialname Then
            Button2.Visible = True
        Else
            Button2.Visible = False
        End If
        ' The form starts in category mode: list shown, answer box hidden, Label1 set to "Index".
        RichTextBox1.Visible = False
        ListBox1.Visible = True
        'Read in entire catfile and store in listbox

        ListBox1.Items.Clear()
        Label1.Text = "Index"
        ' catfile.bal holds one category name per field; Button4_Click rebuilds the list the same
        ' way.
        FileOpen(1, CurDir() + "\identity\catfile.bal", OpenMode.Input)
        Do Until EOF(1)
            Input(1, userid)
            userid = Replace(userid, "#'#", """")
            ListBox1.Items.Add(userid)
        Loop
        FileClose(1)
        Dim olddate As DateTime
        Dim intv As Double
        FileOpen(1, CurDir() + "\identity\commandfile\seek", OpenMode.Input)
        Dim chkact As String
        ' Only the first field of the seek file is read; if it matches the fixed activation code,
        ' compared in upper case, the whole trial block is skipped.
        Input(1, chkact)
        FileClose(1)
        If UCase(chkact) <> "A122504" Then
            'Activation code not keyed check for trail period
            If System.IO.File.Exists("C:\Program files\WS\LDtck") = True Then

                FileOpen(1, "C:\Program Files\WS\LDtck", OpenMode.Input)
                ' Reading to EOF leaves the last date in olddate; the LDtck2 loop then leaves its
                ' last field in userid, which here holds the trial state word.
                Do Until EOF(1)
                    Input(1, olddate)
                Loop
                FileClose(1)
                FileOpen(1, "C:\Program Files\WS\LDtck2", OpenMode.Input)
                Do Until EOF(1)
                    Input(1, userid)
                    userid = Replace(userid, "#'#", """")
                Loop
                FileClose(1)
                Dim curdate As DateTime
                curdate = Today
                ' The trial ends when today reaches the stored date or the state word is anything
                ' but OPEN; because the test is >=, the stored day itself already counts as
                ' expired.
                If curdate >= olddate Or UCase(userid) <> "OPEN" Then
                    'This product has expired
                    Dim prodcode As String
                    ' Writing Close makes every later run fail the OPEN test, whatever the date
                    ' says.
                    FileOpen(1, "C:\Program Files\WS\LDTck2", OpenMode.Output)
                    PrintLine(1, "Close")
                    FileClose(1)
                    ' shad holds pairs of fields; the loop keeps the last pair, and its first
                    ' field is shown as the product code.
                    FileOpen(1, CurDir() + "\identity\commandfile\shad", OpenMode.Input)
                    Do Until EOF(1)
                        Input(1, prodcode)
                        Input(1, userid)
                    Loop
                    FileClose(1)
                    Dim newseek As New Form3
                    newseek.TextBox1.Show()
                    newseek.TextBox2.Hide()
                    newseek.Label1.Text = "Enter Activation Code"
                    newseek.Label2.Text = "Product Code: " & prodcode
                    newseek.Text = "Product Activation"
                    ' The activation dialog is modal; once it returns, End stops the application,
                    ' so an expired trial never reaches the main view.
                    newseek.ShowDialog()
                    End
                End If
            Else
                ' make time limited years
                Dim curdate As DateTime
                curdate = Today
                ' INTV gives the trial length in days, with the last field winning. For example,
                ' 30 sets olddate to today plus 30 days, which is written to LDtck while OPEN goes
                ' to LDtck2.
                FileOpen(1, CurDir() + "\identity\INTV", OpenMode.Input)
                Do Until EOF(1)
                    Input(1, intv)
                Loop
                FileClose(1)
                olddate = curdate.AddDays(intv)
                ' CreateDirectory succeeds quietly if the folder already exists, so the Output
                ' opens below always have a folder to write into.
                System.IO.Directory.CreateDirectory("c:\program files\WS\")
                FileOpen(1, "C:\Program Files\WS\LDtck", OpenMode.Output)
                PrintLine(1, olddate)
                FileClose(1)
                FileOpen(1, "C:\Program Files\WS\LDtck2", OpenMode.Output)
                PrintLine(1, "OPEN")
                FileClose(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' End terminates the whole application, not only this form.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        End
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'determine if password is already set if not then create one.  if yes then display.
        Dim passcd As String
        passcd = ""
        ' Reading to EOF leaves passcd holding the file's last field, or empty when the file has
        ' none.
        FileOpen(1, CurDir() + "\Identity\ltech.bal", OpenMode.Input)
        Do Until EOF(1)
            Input(1, passcd)
        Loop
        FileClose(1)
        ' With no password, Form2 opens with its inputs disabled; otherwise Form3 opens modelessly
        ' as a password prompt. The two conditions exclude each other, so exactly one form opens.
        If passcd = "" Then
            MsgBox("Hello!  You should create a password for my secret workshop to keep it private.")
            Dim newseek1 As New Form2
            newseek1.TextBox1.Enabled = False
            newseek1.RichTextBox1.Enabled = False
            newseek1.Show()

        End If
        If passcd <> "" Then
            Dim newseek As New Form3
            newseek.Text = "Password"
            newseek.TextBox2.Hide()
            newseek.Label2.Hide()
            newseek.Show()
        End If
    End Sub


    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        'determine if an index item or category item has been selected
        Dim curcat As String
        Dim curitem, temp1, commandname, temp As String
        Dim userid As String
        Dim t As Double
        Dim b As Integer
        Dim answerinfo As String
        Dim chkact As String
        ' The sound player is used only for SOUNDCOM command entries further down.
        Dim soundplayer As New SoundClass()


        ' The selected text is captured before Clear because clearing the list can raise this
        ' event again with nothing selected; the temp <> "" tests stop such a call from acting on
        ' a category or a question.
        temp = ListBox1.SelectedItem
        ListBox1.Items.Clear()
        If Label1.Text = "Index" And temp <> "" Then
            ListBox1.Visible = True
            RichTextBox1.Visible = False

            Label2.Text = temp & " Category"
            Label2.Visible = True
            Button4.Enabled = True


            'open up category files for that category and display qa
            'first save current categoryt name for use in keyword search
            FileOpen(1, CurDir() + "\identity\curcat.bal", OpenMode.Output)
            ' The name is encoded and wrapped in literal quotes so that Input reads it back as a
            ' single field even if it contains commas; it is decoded again straight after for use
            ' in paths.
            temp = Replace(temp, """", "#'#")
            PrintLine(1, """" + temp + """")
            FileClose(1)
            temp = Replace(temp, "#'#", """")
            curcat = temp
            'skip if categoryfile doesnt exist
            ListBox1.Items.Clear()
            ' Each category has a folder of the same name; if its ansfiles index is missing, the
            ' handler falls back to the category view through Button4.
            If System.IO.File.Exists(CurDir() + "\identity\" + curcat + "\ansfiles") = True Then
                FileOpen(1, CurDir() + "\identity\" + curcat + "\ansfiles", OpenMode.Input)

                ' ansfiles lists answer files in the category folder, and each answer file holds
                ' question/answer pairs; only the question is listed, and the second Input
                ' discards the answer.
                Do Until EOF(1)
                    Input(1, answerinfo)
                    answerinfo = Replace(answerinfo, "#'#", """")
                    FileOpen(2, CurDir() + "\identity\" + curcat + "\" + answerinfo, OpenMode.Input)

                    Do Until EOF(2)
                        Input(2, temp1)
                        temp1 = Replace(temp1, "#'#", """")
                        ListBox1.Items.Add(temp1)
                        Input(2, temp1)
                    Loop
                    FileClose(2)
                Loop
                FileClose(1)
                Label1.Text = "Select Item"
            Else
                Button4.PerformClick()
            End If

        Else
            ' "Your Name" is a special item that opens Form3 as a plain-text name prompt, with
            ' PasswordChar cleared, instead of showing an answer.
            If Label1.Text = "Select Item" And temp = "Your Name" Then
                Dim newseek As New Form3
                newseek.Text = "Your Name"
                newseek.Label1.Text = "Your Name"
                newseek.Label2.Text = ""
                newseek.TextBox1.PasswordChar = ""
                newseek.TextBox2.Hide()
                newseek.Label2.Hide()
                newseek.ShowDialog()
            End If
            ' This If is separate from the "Your Name" test, so a "Your Name" selection also
            ' continues into the Else below and looks up an answer under that text.
            If temp = "Activate Product" Then
                ListBox1.Items.Clear()
                'display current activation code and determine if they want a new one
                Button3.Enabled = True
                FileOpen(1, CurDir() + "\Identity\commandfile\seek", OpenMode.Input)
                Input(1, chkact)
                FileClose(1)

                ' Same pair format as in Form1_Load; temp1 ends with the product code from the
                ' last pair.
                FileOpen(1, CurDir() + "\Identity\commandfile\shad", OpenMode.Input)
                Do Until EOF(1)
                    Input(1, temp1)
                    Input(1, curitem)
                Loop
                FileClose(1)
                If UCase(chkact) <> "A122504" Then
                    'first do password request
                    Dim newseek As New Form3
                    newseek.TextBox1.Show()
                    newseek.TextBox2.Hide()
                    newseek.Label1.Text = "Enter Activation Code"
                    newseek.Label2.Text = "Product Code: " & temp1
                    newseek.Text = "Product Activation"
                    newseek.ShowDialog()

                Else
                    MsgBox("Product is already activated.  Your product code is " & temp1)
                End If

            Else
                'determine if valid index item
                FileOpen(1, CurDir() + "\identity\user.bal", OpenMode.Input)
                Input(1, userid) 'user id
                userid = Replace(userid, "#'#", """")
                FileClose(1)
                'check to see if user has correct privleges to modify file
                FileOpen(1, CurDir() + "\identity\seg.bal", OpenMode.Input)
                ' Same privilege rule as on load: the second field of seg.bal is compared with the
                ' user id.
                Input(1, chkact)
                Input(1, chkact)
                chkact = Replace(chkact, "#'#", """")
                FileClose(1)
                If userid = chkact Then
                    Button2.Visible = True
                Else
                    Button2.Visible = False
                End If
                If Label1.Text = "Select Item" And temp <> "" Then
                    'read index name out of /ansfiles entry
                    'first get current category opened
                    FileOpen(1, CurDir() + "\identity\curcat.bal", OpenMode.Input)
                    ' The current category is reread from curcat.bal because the category and
                    ' question selections arrive in separate event calls.
                    Input(1, curcat)
                    curcat = Replace(curcat, "#'#", """")
                    FileClose(1)


                    ' Every matching pair in every answer file of the category is appended, so a
                    ' question that appears twice shows both answers one after the other.
                    RichTextBox1.Text = ""
                    'read in each question file and compare for question chosen
                    'then otpem display answer
                    FileOpen(1, CurDir() + "\identity\" + curcat + "\ansfiles", OpenMode.Input)
                    Do Until EOF(1)
                        Input(1, answerinfo)
                        answerinfo = Replace(answerinfo, "#'#", """")
                        FileOpen(2, CurDir() + "\identity\" + curcat + "\" + answerinfo, OpenMode.Input)
                        Do Until EOF(2)
                            Input(2, temp1)
                            Input(2, curitem)
                            temp1 = Replace(temp1, "#'#", """")
                            curitem = Replace(curitem, "#'#", """")

                            If temp1 = temp Then
                                ' Each "##" in the answer is replaced with the user id. The For
                                ' loop replaces the first one found and jumps t to the end; b = 1
                                ' makes the Do scan again, and a pass with no "##" leaves b at 0
                                ' and exits. For example, "Hi ##!" with user Sam becomes "Hi
                                ' Sam!".
                                Do
                                    For t = 1 To Len(curitem)
                                        If Mid(curitem, t, 2) = "##" Then
                                            curitem = Mid(curitem, 1, t - 1) + userid + Mid(curitem, t + 2, Len(curitem) - t + 1)
                                            b = 1
                                            t = Len(curitem)
                                        End If
                                    Next
                                    If b <> 1 Then Exit Do
                                    b = 0
                                Loop
                                Label1.Text = ""
                                Label2.Text = ""
                                RichTextBox1.Text = RichTextBox1.Text + curitem
                                ' Quote decoding is repeated over the whole accumulated text after
                                ' each append.
                                RichTextBox1.Text = Replace(RichTextBox1.Text, "#'#", """")
                            End If
                        Loop
                        FileClose(2)
                    Loop
                    FileClose(1)
                    'cycle through commandfiles and activate them when question is selected

                    FileOpen(1, CurDir() + "\identity\comcat.bal", OpenMode.Input)
                    Do Until EOF(1)
                        Input(1, curcat)
                        curcat = Replace(curcat, "#'#", """")
                        FileOpen(2, CurDir() + "\identity\" + curcat + "\ansfiles", OpenMode.Input)
                        Do Until EOF(2)
                            Input(2, answerinfo)
                            answerinfo = Replace(answerinfo, "#'#", """")
                            FileOpen(3, CurDir() + "\identity\" + curcat + "\" + answerinfo, OpenMode.Input)
                            Do Until EOF(3)
                                Input(3, temp1)
                                Input(3, curitem)
                                temp1 = Replace(temp1, "#'#", """")
                                curitem = Replace(curitem, "#'#", """")
                                If temp = temp1 Then
                                    commandname = UCase(curcat)
                                    If commandname = "INTERNETCOM" Then
                                        Try
                                            ' Start errors, such as a missing program or target,
                                            ' are swallowed so that a bad command entry never
                                            ' stops the answer from showing.
                                            System.Diagnostics.Process.Start("C:\Program Files\Internet Explorer\IExplore.exe", curitem)
                                        Catch
                                        End Try

                                    ElseIf commandname = "EMAILCOM" Then
                                        Try
                                            ' The mailto: prefix hands the address to the system's
                                            ' default mail handler.
                                            System.Diagnostics.Process.Start("MAILTO:" & curitem)
                                        Catch


                                        End Try
                                    ElseIf commandname = "COMMANDFILE" Then
                                        Try
                                            ' COMMANDFILE targets are passed to Start as they are,
                                            ' so they can name a program or a document that opens
                                            ' in its associated application.
                                            System.Diagnostics.Process.Start(curitem)
                                        Catch
                                        End Try
                                    ElseIf commandname = "SOUNDCOM" Then
                                        Try
                                            soundplayer.PlaySoundFile(curitem)
                                        Catch
                                        End Try
                                    End If
                                End If
                            Loop
                            FileClose(3)
                        Loop
                        FileClose(2)
                    Loop
                    FileClose(1)
                    ' After a question, the view switches to the answer box; Button3 goes back to
                    ' the question list and Button4 to the categories.
                    ListBox1.Items.Clear()
                    ListBox1.Visible = False
                    RichTextBox1.Visible = True
                    Button3.Enabled = True
                    Button4.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the question list for the category saved in curcat.bal, the same way the category
    ''' branch of the selection handler does, and returns the form to "Select Item" mode.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RichTextBox1.Visible = False
        ListBox1.Visible = True
        FileOpen(1, CurDir() + "\identity\curcat.bal", OpenMode.Input)
        Dim curcat, temp, temp1 As String
        Input(1, curcat)
        curcat = Replace(curcat, "#'#", """")
        FileClose(1)
        'item that was selected will be the answer file
        FileOpen(1, CurDir() + "\Identity\" + curcat + "\ansfiles", OpenMode.Input)
        RichTextBox1.Text = ""
        ListBox1.Items.Clear()
        Do Until EOF(1)
            Input(1, temp)
            temp = Replace(temp, "#'#", """")
            temp1 = ""
            FileOpen(2, CurDir() + "\identity\" + curcat + "\" + temp, OpenMode.Input)

            Do Until EOF(2)
                Input(2, temp1)
                temp1 = Replace(temp1, "#'#", """")
                ListBox1.Items.Add(temp1)
                ' The second field of each pair is the answer, read only to move past it.
                Input(2, temp1)
                temp1 = Replace(temp1, "#'#", """")
            Loop
            FileClose(2)
        Loop
        FileClose(1)
        Label1.Text = "Select Item"
        Button3.Enabled = False
        Label2.Visible = True
    End Sub

    ''' <summary>
    ''' Returns to category mode: with Label1 set to "Index", the next selection is treated as a
    ''' category, and Button3 and Button4 are disabled because there is no level to go back to.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        RichTextBox1.Visible = False
        ListBox1.Visible = True
        ListBox1.Items.Clear()
        Label1.Text = "Index"
        Dim temp As String
        FileOpen(1, CurDir() + "\identity\catfile.bal", OpenMode.Input)
        Do Until EOF(1)

            Input(1, temp)
            temp = Replace(temp, "#'#", """")
            ListBox1.Items.Add(temp)
        Loop
        FileClose(1)
        Button4.Enabled = False
        Button3.Enabled = False
        Label2.Visible = False
    End Sub

    ''' <summary>
    ''' Clicking the picture replays the animation using the current settings.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        pictureboxanimate(PictureBox1)
    End Sub

    ''' <summary>
    ''' Repaints the whole form whenever the list changes size.
    ''' </summary>
    Private Sub ListBox1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SizeChanged
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Shared so that other forms can animate their own picture box with the same settings by
    ''' passing it in.
    ''' </summary>
    Friend Shared Sub pictureboxanimate(ByVal PictureBox1 As PictureBox)
        Dim curfile, frameprefix As String
        Dim curpos, framecount As Long
        Dim animation As Integer
        Dim I, J As Integer
        Dim framehold As Long
        ' Any error, such as a missing frame image or settings file, jumps to resume10, which
        ' closes file 1 so that the number is free for the next open.
        On Error GoTo resume10
        FileOpen(1, CurDir() + "\identity\seq", OpenMode.Input)
        ' Same record format as in Form1_Load; the prefix, type and hold come from the last
        ' positive record, but framecount comes from the last record read, so a trailing zero
        ' record turns the animation off.
        Do Until EOF(1)
            Input(1, framecount)
            If framecount > 0 Then
                Input(1, frameprefix)
                frameprefix = Replace(frameprefix, "#'#", """")
                Input(1, animation)
                Input(1, framehold)

            End If
        Loop
        FileClose(1)
        If framecount > 0 Then


            ' The animation value picks the order: 1 plays frames from framecount down to 1, 2
            ' plays from 1 up, 3 plays up then down, 4 shows one frame per call and 5 alternates
            ' direction per call.
            Select Case animation
                'countdown
                Case 1
                    For I = framecount To 1 Step -1
                        curfile = CurDir() & "\identity\animate\" & frameprefix & I & ".jpg"
                        ' framehold sets how long each frame stays: because J starts at 0, the
                        ' image is loaded and repainted framehold + 1 times, so 0 shows each frame
                        ' once.
                        For J = 0 To framehold
                            PictureBox1.Image = Image.FromFile(curfile)
                            PictureBox1.Refresh()
                        Next
                    Next
                    'countup
                Case 2
                    For I = 1 To framecount
                        curfile = CurDir() & "\identity\animate\" & frameprefix & I & ".jpg"
                        For J = 0 To framehold
                            PictureBox1.Image = Image.FromFile(curfile)
                            PictureBox1.Refresh()
                        Next
                    Next
                    'down up
                Case 3
                    For I = 1 To framecount
                        curfile = CurDir() & "\identity\animate\" & frameprefix & I & ".jpg"
                        For J = 0 To framehold
                            PictureBox1.Image = Image.FromFile(curfile)
                            PictureBox1.Refresh()
                        Next
                    Next

                    For I = framecount To 1 Step -1
                        curfile = CurDir() & "\identity\animate\" & frameprefix & I & ".jpg"
                        For J = 0 To framehold
                            PictureBox1.Image = Image.FromFile(curfile)
                            PictureBox1.Refresh()
                        Next
                    Next
                    'cycle a single array item at a time
                Case 4
                    ' curcount keeps the last shown frame between calls; it advances by one and
                    ' wraps past framecount to 1, so with 4 frames a stored 4 becomes 1.
                    FileOpen(1, CurDir() & "\identity\curcount", OpenMode.Input)
                    Input(1, curpos)
                    FileClose(1)
                    curpos = curpos + 1
                    If curpos > framecount Then
                        curpos = 1
                    End If
                    FileOpen(1, CurDir() & "\identity\curcount", OpenMode.Output)
                    PrintLine(1, curpos)
                    FileClose(1)
                    curfile = CurDir() & "\identity\animate\" & frameprefix & curpos & ".jpg"
                    For J = 0 To framehold
                        PictureBox1.Image = Image.FromFile(curfile)
                        PictureBox1.Refresh()
                    Next

                Case 5

                    FileOpen(1, CurDir() & "\identity\curcount", OpenMode.Input)
                    Input(1, curpos)
                    FileClose(1)
                    ' A stored 1 plays the frames downward and then stores framecount; any other
                    ' value plays them upward and stores 1, so successive calls alternate between
                    ' down and up.
                    If curpos = 1 Then
                        For I = framecount To 1 Step -1
                            curfile = CurDir() & "\identity\animate\" & frameprefix & I & ".jpg"
                            For J = 0 To framehold
                                PictureBox1.Image = Image.FromFile(curfile)
                                PictureBox1.Refresh()
                            Next
                        Next
                        FileOpen(1, CurDir() & "\identity\curcount", OpenMode.Output)
                        PrintLine(1, framecount)
                        FileClose(1)
                    Else
                        For I = 1 To framecount
                            curfile = CurDir() & "\identity\animate\" & frameprefix & I & ".jpg"
                            For J = 0 To framehold
                                PictureBox1.Image = Image.FromFile(curfile)
                                PictureBox1.Refresh()
                            Next
                        Next
                        FileOpen(1, CurDir() & "\identity\curcount", OpenMode.Output)
                        PrintLine(1, 1)
                        FileClose(1)
                    End If
            End Select
        End If
' Reached both by normal flow and from the error jump, so this close is the cleanup for both
' paths.
resume10:
        FileClose(1)
    End Sub


    ''' <summary>
    ''' When the text ends in ".rtf*", the text minus the asterisk is treated as a file path and
    ''' loaded as rich text, so "notes.rtf*" loads notes.rtf. Starting Mid at Len - 4 takes the last
    ''' five characters. Any error, including a start below 1 for text shorter than five characters,
    ''' jumps to gohere and is ignored.
    ''' </summary>
    Private Sub RichTextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox1.TextChanged
        On Error GoTo gohere
        If Mid(RichTextBox1.Text, Len(RichTextBox1.Text) - 4, Len(RichTextBox1.Text)) = ".rtf*" Then
            RichTextBox1.LoadFile(Mid(RichTextBox1.Text, 1, Len(RichTextBox1.Text) - 1), RichTextBoxStreamType.RichText)
        End If
gohere:
    End Sub

    Private Sub Form1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' Clicking the form background runs the same animation as clicking the picture.
        pictureboxanimate(PictureBox1)
    End Sub

End Class
