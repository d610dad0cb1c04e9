' Handles the form's one action button, which either finishes a pending record edit or runs
' whichever maintenance action is selected in ListBox1, keeping all data in flat files under
' CurDir()\Identity. The current category name comes from curcat.bal. Each category folder holds
' ansfiles, a list of its data files, and a file whose name starts with PERM.BAL that stores user
' selection and response pairs as alternating quoted fields. Double quotes inside stored text are
' written as #'# and turned back into quotes after each read, so a quote never ends a quoted field
' early. Edit Record and the top branch form a two-click sequence: the original pair passes
' through edithold.bal, and Label4's text marks that an edit is pending. Rewrites of record and
' list files go to a temporary file first, which is then copied over the original and deleted.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each click takes one of two routes: the edit-completion branch when Label4 reads "Response
    ''' To Edit", otherwise the Select Case on ListBox1.SelectedItem. Both exits of the edit branch,
    ''' and most menu actions, end by jumping to label 2000 or 1000, and both labels lead straight
    ''' out of the handler.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

            Dim curdat As String
            Dim seg As String
            Dim ii As Integer
            Dim dirx As Integer
            Dim soundplayer As New SoundClass
            Dim segfield As String
            Dim op As Double
            Dim ansfiledat As Object
            Dim perm As String
            Dim ansfile As String
            Dim response2 As Microsoft.VisualBasic.MsgBoxResult
            Dim hold1 As String
            Dim permdat As String
            Dim namedat As String
            Dim msgdat As String
            Dim checkstring As String
            ' refusal is the per-action verdict. A value of 0 lets the action write its files, and
            ' a nonzero value records why it was refused so the matching message is shown. Values
            ' 1 and 2 mean different things in each case, and in Delete Record and Edit Record any
            ' nonzero value simply skips the file work.
            Dim refusal As Integer
            Dim commandname As String
            Dim comdat As String
            Dim checker As String
            Dim message As String
            Dim style1 As Microsoft.VisualBasic.MsgBoxStyle
            Dim title1 As String
        ' Edit Record sets Label4 to this text after loading a pair into the boxes, so the next
        ' click lands here and writes the changed pair back instead of running a menu action. Both
        ' exits of this branch reset the labels, and that is what returns later clicks to the
        ' menu.
        If Label4.Text = "Response To Edit" Then
            '*********************************************************************
            'completion of edit proceedure starts here

            FileOpen(1, CurDir() + "\identity\curcat.bal", OpenMode.Input)
            ' Input reads one comma-delimited field, and a quoted field keeps its commas. Quotes
            ' were stored as #'#, so replacing #'# with Chr(34) gives back the category name as it
            ' was typed.
            Input(1, curdat)
            curdat = Replace(curdat, "#'#", Chr(34))
            FileClose(1)

            'place field delimiter in fields in TextBox1 and RichTextBox1
            refusal = 0

            ' Quotes are escaped before the checks and before the text is written, so a typed
            ' quote cannot end a quoted field in PERM.BAL. Later Replace calls that escape Chr(34)
            ' again find nothing left to change in this text.
            TextBox1.Text = Replace(TextBox1.Text, Chr(34), "#'#")
            RichTextBox1.Text = Replace(RichTextBox1.Text, Chr(34), "#'#")
            'Response condition #2
            If TextBox1.Text = "" Or RichTextBox1.Text = "" Then
                ' A sound cue plays only when the first field of seg.bal is "0" and the first
                ' field of sound.bal is "On". If either check fails, the sound is skipped and the
                ' message below is still shown.
                FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                Input(12, seg)
                FileClose(12)
                If seg = "0" Then
                    FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                    Input(6, seg)
                    FileClose(6)
                    If seg = "On" Then
                        soundplayer.PlaySoundFile(CurDir() + "\Identity\readbook.wav")
                    End If
                End If
                MsgBox("Entry requires both a user selection and a response action that will trigger a command or display text.")
                ' Both boxes are cleared and refusal is set to 1, so the rewrite below is skipped
                ' and the else branch only resets the labels. The prefix check that follows then
                ' sees empty text and does not fire.
                TextBox1.Text = ""
                RichTextBox1.Text = ""
                refusal = 1
            End If
            'Response condition #3
            If UCase(Mid(TextBox1.Text, 1, 15)) = "USER SELECTION:" Or UCase(Mid(TextBox1.Text, 1, 9)) = "RESPONSE:" Then
                ' Reached when the user selection starts with the heading words shown in the
                ' response list, compared without case. For example, the first 15 characters of
                ' "user selection: hello" upper-case to "USER SELECTION:", so it is refused.
                ' "Response: hi" matches on its first 9 characters. Only TextBox1 is tested, but
                ' both boxes are cleared.
                FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                Input(12, seg)
                FileClose(12)
                If seg = "0" Then
                    FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                    Input(6, seg)
                    FileClose(6)
                    If seg = "On" Then
                        soundplayer.PlaySoundFile(CurDir() + "\Identity\takeeasy.wav")
                    End If
                End If
                MsgBox("You do not need to type the words User Selection: and Response: with your entries.")
                TextBox1.Text = ""
                RichTextBox1.Text = ""
                refusal = 1
            End If
            '*******************************************************************************
            'Hasn't gone to any action, so oK to open basic file
            FileOpen(14, CurDir() + "\identity\curcat.bal", OpenMode.Input)
            ' The category is read again to choose the command rule. In the four command
            ' categories named below, a response may hold only one line; text in any other
            ' category passes through unchanged.
            Input(14, curdat)
            curdat = Replace(curdat, "#'#", Chr(34))
            FileClose(14)
            'Check for mutitple commands in one response, only allow one command per response
            commandname = UCase(curdat)
            '*****************************************************
            '
            '            ACTION  CHECK
            '
            '*****************************************************
            If commandname = "EMAILCOM" Then
                ' The loop bound is fixed from the starting length, so truncating inside the loop
                ' does no harm: later Mid calls past the new end return an empty string and match
                ' nothing. The warning appears only when text follows the break beyond a single CR
                ' LF pair. "abc" + CR + LF has length 5 and its CR is at op 4; 5 > 5 is false, so
                ' it silently becomes "abc". "abc" + LF + "def" has length 7 and 7 > 5, so the
                ' user is warned before it becomes "abc".
                For op = 1 To Len(RichTextBox1.Text()) Step 1
                    If Mid(RichTextBox1.Text, op, 1) = vbCr Or Mid(RichTextBox1.Text, op, 1) = vbLf Then
                        If Len(RichTextBox1.Text()) > (op + 1) Then
                            MsgBox("You can only have one command for each command entry.  Your entry has been truncated. For longer commands, type continuously and do not use the enter key until the complete command is entered.")
                        End If
                        RichTextBox1.Text() = Mid(RichTextBox1.Text, 1, op - 1)
                    End If
                Next op
            ElseIf commandname = "COMMANDFILE" Then
                ' Same one-line rule and the same truncation as the loop above, applied when the
                ' current category is COMMANDFILE.
                For op = 1 To Len(RichTextBox1.Text()) Step 1
                    If Mid(RichTextBox1.Text, op, 1) = vbCr Or Mid(RichTextBox1.Text, op, 1) = vbLf Then
                        If Len(RichTextBox1.Text()) > (op + 1) Then
                            MsgBox("You can only have one command for each command entry.  Your entry has been truncated. For longer commands, type continuously and do not use the enter key until the complete command is entered.")
                        End If
                        RichTextBox1.Text() = Mid(RichTextBox1.Text, 1, op - 1)
                    End If
                Next op
            ElseIf commandname = "SOUNDCOM" Then
                ' Same one-line rule for SOUNDCOM, where the response holds a single sound
                ' command.
                For op = 1 To Len(RichTextBox1.Text()) Step 1
                    If Mid(RichTextBox1.Text, op, 1) = vbCr Or Mid(RichTextBox1.Text, op, 1) = vbLf Then
                        If Len(RichTextBox1.Text()) > (op + 1) Then
                            MsgBox("You can only have one command for each command entry.  Your entry has been truncated. For longer commands, type continuously and do not use the enter key until the complete command is entered.")
                        End If
                        RichTextBox1.Text() = Mid(RichTextBox1.Text, 1, op - 1)
                    End If
                Next op
            ElseIf commandname = "INTERNETCOM" Then
                ' Same one-line rule for INTERNETCOM. Categories not named in these four tests
                ' keep line breaks in their responses.
                For op = 1 To Len(RichTextBox1.Text()) Step 1
                    If Mid(RichTextBox1.Text, op, 1) = vbCr Or Mid(RichTextBox1.Text, op, 1) = vbLf Then
                        If Len(RichTextBox1.Text()) > (op + 1) Then
                            MsgBox("You can only have one command for each command entry.  Your entry has been truncated. For longer commands, type continuously and do not use the enter key until the complete command is entered.")
                        End If
                        RichTextBox1.Text() = Mid(RichTextBox1.Text, 1, op - 1)
                    End If
                Next op
            End If
            '***************************
            If refusal = 0 Then
                ' refusal is still 0 only if both checks above passed. edithold.bal was written by
                ' Edit Record. Its first field is the user selection being edited and its second
                ' field is the original response.
                FileOpen(1, CurDir() + "\identity\edithold.bal", OpenMode.Input)
                ' Only checker, the original user selection with its quotes restored, is used to
                ' find the record below. It then compares equal to the unescaped fields read from
                ' PERM.BAL.
                Input(1, checker)
                checker = Replace(checker, "#'#", Chr(34))
                Input(1, checkstring)
                checkstring = Replace(checkstring, "#'#", Chr(34))
                FileClose(1)
                '*********************************
                'checking for occurance
                FileOpen(1, CurDir() + "\identity\" + curdat + "\PERM.BAL", OpenMode.Input)
                ' Every pair from PERM.BAL is copied to tempo in order, and the matching pair is
                ' swapped for the boxes' contents, so the record keeps its position. Reading two
                ' fields per pass relies on the file holding whole pairs.
                FileOpen(2, CurDir() + "\identity\tempo", OpenMode.Output)
                Do While EOF(1) = False
                    Input(1, namedat)
                    namedat = Replace(namedat, "#'#", Chr(34))
                    Input(1, msgdat)
                    msgdat = Replace(msgdat, "#'#", Chr(34))

                    ' The comparison is exact and case-sensitive. If several pairs share the
                    ' original user selection, each is replaced by the new pair. If none matches,
                    ' tempo ends up as an unchanged copy.
                    If checker = namedat Then
                        namedat = TextBox1.Text
                        msgdat = RichTextBox1.Text
                    End If
                    ' Untouched records had #'# turned into quotes when they were read, so they
                    ' are escaped again here. The substituted box text was escaped at the start
                    ' and passes through unchanged.
                    namedat = Replace(namedat, Chr(34), "#'#")
                    PrintLine(2, Chr(34) + namedat + Chr(34))
                    msgdat = Replace(msgdat, Chr(34), "#'#")
                    PrintLine(2, Chr(34) + msgdat + Chr(34))
                Loop
                FileClose(2)
                FileClose(1)
                ' Both files are closed first because the Visual Basic file functions keep a file
                ' open until FileClose. Copy with overwrite True then replaces PERM.BAL, and the
                ' temporary file is removed.
                System.IO.File.Copy(CurDir() & "\identity\tempo", CurDir() & "\identity\" + curdat + "\PERM.BAL", True)
                System.IO.File.Delete(CurDir() & "\identity\tempo")
                ' Restoring the label texts ends edit mode, so the next click is handled by the
                ' menu actions again. Clearing both list selections leaves no stale row selected
                ' for Delete Record or Edit Record.
                Label3.Text = "New User Selection"
                Label4.Text = "New Response"
                TextBox1.Text = ""
                RichTextBox1.Text = ""
                ListBox2.ClearSelected()
                ListBox1.ClearSelected()
                ' quesans is called only after PERM.BAL has been replaced and tempo deleted, so it
                ' works from the updated file.
                quesans()
                GoTo 2000
            Else
                'end of subroutine if there is no user selection or no response.
                Label3.Text = "New User Selection"
                ' Reached when a validation failed. The edit is abandoned, PERM.BAL is not
                ' touched, the original pair stays as it was, and the form leaves edit mode.
                Label4.Text = "New Response"
                TextBox1.Text = ""
                RichTextBox1.Text = ""
                ListBox2.ClearSelected()
                ListBox1.ClearSelected()
                GoTo 2000
            End If

        End If

        '*******************************************************************************************************
        'select menu actions start here
        '*******************************************************************************************************
        Select Case ListBox1.SelectedItem
            '*********************************************************
            '
            '       Setup
            '
            '********************************************************
            Case "Sort Operations"
                ' Sort Operations and Logo Animation Tester each open a new modeless form instance
                ' on every click and return at once. No files are read or written here.
                Dim sorter As Form5
                sorter = New Form5
                sorter.Show()
                sorter.Focus()
                '**************************************************
            Case "Logo Animation Tester"
                Dim tester As Form4
                tester = New Form4
                tester.Show()
                tester.Focus()
                '***************************************************
            Case "Change Special Username"
                ' op counts the fields read from seg.bal. The second field is replaced by the
                ' typed name, and every other field, including the first one read by the sound
                ' checks, is written back as it was. With a file of "0","Old" and the name New,
                ' tempname becomes "0","New". If seg.bal holds only one field, the name is not
                ' written at all.
                op = 0
                FileOpen(1, CurDir() + "\identity\seg.bal", OpenMode.Input)
                FileOpen(2, CurDir() + "\identity\tempname", OpenMode.Output)
                Do While EOF(1) = False
                    Input(1, segfield)
                    segfield = Replace(segfield, "#'#", Chr(34))
                    op = op + 1
                    If op = 2 Then
                        TextBox1.Text = Replace(TextBox1.Text, Chr(34), "#'#")
                        ' The name is escaped only for the write and then restored, so a quote
                        ' typed in it survives the round trip into the quoted field.
                        PrintLine(2, Chr(34) + TextBox1.Text + Chr(34))
                        TextBox1.Text = Replace(TextBox1.Text, "#'#", Chr(34))
                    Else
                        segfield = Replace(segfield, Chr(34), "#'#")
                        PrintLine(2, Chr(34) + segfield + Chr(34))
                    End If
                Loop
                FileClose(1)
                FileClose(2)
                ' seg.bal is replaced with the rebuilt copy in one overwrite, and tempname is
                ' deleted.
                System.IO.File.Copy(CurDir() & "\identity\tempname", CurDir() & "\identity\seg.bal", True)
                System.IO.File.Delete(CurDir() & "\identity\tempname")
                TextBox1.Text = ""
                GoTo 2000
                '*****************************************************************
            Case "Update Ap Name"
                'replace field delimiters for code and then put them back in.
                If RichTextBox1.Text <> "" Then
                    ' Output mode truncates prodtitle.bal, so it ends up holding just this one
                    ' quoted field. The handler does not read prodtitle.bal back, which is why the
                    ' message asks for a restart.
                    FileOpen(1, CurDir() + "\Identity\prodtitle.bal", OpenMode.Output)
                    RichTextBox1.Text = Replace(RichTextBox1.Text, Chr(34), "#'#")
                    PrintLine(1, Chr(34) + RichTextBox1.Text + Chr(34))
                    RichTextBox1.Text = Replace(RichTextBox1.Text, "#'#", Chr(34))
                    FileClose(1)
                    MsgBox("Update completed. Restart application to allow new name to take effect.")
                Else
                    ' Only an empty box is refused; a name made only of spaces is still written.
                    MsgBox("You must enter a product name.  Update not completed.")
                End If
                GoTo 2000
                '*********************************************************
            Case "Edit Profile"
                ' identity.txt is overwritten with all of RichTextBox1 as one quoted field, line
                ' breaks included. Unlike Update Ap Name there is no empty check, so an empty box
                ' writes an empty quoted field.
                FileOpen(1, CurDir() + "\Identity\identity.txt", OpenMode.Output)
                RichTextBox1.Text = Replace(RichTextBox1.Text, Chr(34), "#'#")
                PrintLine(1, Chr(34) + RichTextBox1.Text + Chr(34))
                RichTextBox1.Text = Replace(RichTextBox1.Text, "#'#", Chr(34))
                FileClose(1)
                RichTextBox1.Clear()
                MsgBox("Update completed.")
                GoTo 2000
                '************************************************************
            Case "Move Content"

                'This code checks for valid input and transfers text files.
                If TextBox1.Text.Trim <> "" And RichTextBox1.Text.Trim <> "" Then
                    ' Trim applies only to the emptiness test above, so a name made only of spaces
                    ' is refused there. This identical-name test ignores case but does not trim,
                    ' so "Notes" into "NOTES" is refused.
                    If UCase(TextBox1.Text) = UCase(RichTextBox1.Text) Then
                        MsgBox("You cannot use identical file names for this operation.")
                    Else
                        Try
                            ' Everything from here to moveend sits in one Try. Any failure jumps
                            ' to the Catch, which closes file numbers 1 to 3 and shows a general
                            ' message.
                            FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                            Input(1, curdat)
                            curdat = Replace(curdat, "#'#", Chr(34))
                            FileClose(1)

                            ' The source name must appear in the category's ansfiles, compared
                            ' without case. If it is not listed, nothing is moved, but the target
                            ' is still registered below and the completion message still appears.
                            FileOpen(2, CurDir() & "\Identity\" + curdat + "\ansfiles", OpenMode.Input)
                            Do While EOF(2) = False
                                Input(2, ansfile)
                                ansfile = Replace(ansfile, "#'#", Chr(34))
                                If UCase(TextBox1.Text) = UCase(ansfile) Then
                                    '*******************************************
                                    FileOpen(1, CurDir() + "\Identity\" + curdat + "\" + TextBox1.Text, OpenMode.Input)
                                    ' The target name is upper-cased, the same form in which it is
                                    ' added to ansfiles below. Append mode keeps what the target
                                    ' already holds, so the moved fields go after it, each on its
                                    ' own line as a quoted field.
                                    FileOpen(3, CurDir() + "\Identity\" + curdat + "\" + UCase(RichTextBox1.Text), OpenMode.Append)
                                    Do While EOF(1) = False
                                        Input(1, namedat)
                                        namedat = Replace(namedat, Chr(34), "#'#")
                                        PrintLine(3, Chr(34) + namedat + Chr(34))
                                    Loop
                                    FileClose(3)
                                    FileClose(1)
                                    ' Opening the source in Output mode and closing it at once
                                    ' empties the file. It stays in place and stays listed in
                                    ' ansfiles, which completes the move.
                                    FileOpen(1, CurDir() + "\Identity\" + curdat + "\" + TextBox1.Text, OpenMode.Output)
                                    FileClose(1)
                                    '*******************************
                                End If
                            Loop
                            FileClose(2)
                            ' Trailing CR and LF characters are stripped from the target name
                            ' before it is stored as a list entry. The loop runs once per
                            ' character but only ever looks at the last one, so "NOTES" + CR + LF
                            ' loses the LF, then the CR, and stays "NOTES" on later passes.
                            For dirx = 1 To Len(RichTextBox1.Text()) Step 1
                                If Mid(RichTextBox1.Text, Len(RichTextBox1.Text()), 1) = vbCr Or Mid(RichTextBox1.Text, Len(RichTextBox1.Text()), 1) = vbLf Then
                                    RichTextBox1.Text = Mid(RichTextBox1.Text, 1, Len(RichTextBox1.Text()) - 1)
                                End If
                            Next dirx
                            '******************************************************
                            FileOpen(2, CurDir() & "\Identity\" + curdat + "\ansfiles", OpenMode.Input)
                            ' ii records whether the target is already listed in ansfiles. The
                            ' upper-cased name is appended only when no entry matched, so repeated
                            ' moves into the same file do not add a duplicate entry.
                            ii = 0
                            Do While EOF(2) = False
                                Input(2, ansfile)
                                ansfile = Replace(ansfile, "#'#", Chr(34))
                                If UCase(RichTextBox1.Text) = UCase(ansfile) Then
                                    ii = 1
                                End If
                            Loop
                            FileClose(2)
                            If ii = 0 Then
                                FileOpen(2, CurDir() & "\Identity\" + curdat + "\ansfiles", OpenMode.Append)
                                RichTextBox1.Text = Replace(RichTextBox1.Text, Chr(34), "#'#")
                                PrintLine(2, Chr(34) + UCase(RichTextBox1.Text) + Chr(34))
                                RichTextBox1.Text = Replace(RichTextBox1.Text, "#'#", Chr(34))
                                FileClose(2)
                            End If

                            '********************************************************
                            FileOpen(2, CurDir() + "\Identity\curcat.bal", OpenMode.Input)
                            ' The category is read again to decide whether the target must also be
                            ' registered as a command name in comfiles.
                            Input(2, curdat)
                            curdat = Replace(curdat, "#'#", Chr(34))
                            FileClose(2)
                            commandname = UCase(curdat)
                            '*******************************************************8
                            If commandname = "COMMANDFILE" Then
                                'checking to see if the comarand exists in the comcat.bat command catgeory
                                ii = 0
                                ' In COMMANDFILE, EMAILCOM and INTERNETCOM the target name is
                                ' looked up in comfiles without case. An existing entry jumps to
                                ' moveend and skips the append; a new one is added upper-cased.
                                FileOpen(2, CurDir() & "\Identity\" + curdat + "\comfiles", OpenMode.Input)
                                Do While EOF(2) = False
                                    Input(2, comdat)
                                    comdat = Replace(comdat, "#'#", Chr(34))
                                    If UCase(RichTextBox1.Text) = UCase(comdat) Then
                                        ii = 1
                                    End If
                                Loop
                                FileClose(2)
                                If ii = 1 Then
                                    GoTo moveend
                                End If
                                FileOpen(2, CurDir() & "\Identity\" + curdat + "\comfiles", OpenMode.Append)
                                RichTextBox1.Text = Replace(RichTextBox1.Text, Chr(34), "#'#")
                                PrintLine(2, Chr(34) + UCase(RichTextBox1.Text) + Chr(34))
                                RichTextBox1.Text = Replace(RichTextBox1.Text, "#'#", Chr(34))
                                FileClose(2)

                            ElseIf commandname = "EMAILCOM" Then
                                'checking to see if the comarand exists in the emailcom.bat command catgeory
                                ii = 0

                                FileOpen(2, CurDir() & "\Identity\" + curdat + "\comfiles", OpenMode.Input)
                                Do While EOF(2) = False
                                    Input(2, comdat)
                                    comdat = Replace(comdat, "#'#", Chr(34))
                                    If UCase(RichTextBox1.Text) = UCase(comdat) Then
                                        ii = 1
                                    End If
                                Loop
                                FileClose(2)
                                If ii = 1 Then
                                    GoTo moveend
                                End If
                                FileOpen(2, CurDir() & "\Identity\" + curdat + "\comfiles", OpenMode.Append)
                                RichTextBox1.Text = Replace(RichTextBox1.Text, Chr(34), "#'#")
                                PrintLine(2, Chr(34) + UCase(RichTextBox1.Text) + Chr(34))
                                RichTextBox1.Text = Replace(RichTextBox1.Text, "#'#", Chr(34))
                                FileClose(2)

                                'Part of routine that checks to see if record can be added to the inetcom.bat category
                            ElseIf commandname = "INTERNETCOM" Then
                                'checking to see if the command exists in the inetcom.bat command catgeory
                                ii = 0
                                FileOpen(2, CurDir() & "\Identity\" + curdat + "\comfiles", OpenMode.Input)
                                Do While EOF(2) = False
                                    Input(2, comdat)
                                    comdat = Replace(comdat, "#'#", Chr(34))

                                    If UCase(RichTextBox1.Text) = UCase(comdat) Then
                                        ii = 1
                                    End If
                                Loop
                                FileClose(2)
                                If ii = 1 Then
                                    GoTo moveend
                                End If
                                FileOpen(2, CurDir() + "\Identity\" + curdat + "\comfiles", OpenMode.Append)
                                RichTextBox1.Text = Replace(RichTextBox1.Text, Chr(34), "#'#")
                                PrintLine(2, Chr(34) + UCase(RichTextBox1.Text) + Chr(34))
                                RichTextBox1.Text = Replace(RichTextBox1.Text, "#'#", Chr(34))
                                FileClose(2)
                            ElseIf commandname = "SOUNDCOM" Then
                                ' SOUNDCOM turns the test around: the append and the file copy
                                ' happen only when no entry matched, and otherwise control falls
                                ' through to moveend.
                                ii = 0
                                FileOpen(2, CurDir() + "\Identity\" + curdat + "\comfiles", OpenMode.Input)
                                Do While EOF(2) = False
                                    Input(2, comdat)
                                    comdat = Replace(comdat, "#'#", Chr(34))
                                    If UCase(RichTextBox1.Text) = UCase(comdat) Then
                                        ii = 1
                                    End If
                                Loop
                                FileClose(2)

                                If ii = 0 Then
                                    FileOpen(2, CurDir() & "\Identity\" + curdat + "\comfiles", OpenMode.Append)
                                    RichTextBox1.Text = Replace(RichTextBox1.Text, Chr(34), "#'#")
                                    PrintLine(2, Chr(34) + UCase(RichTextBox1.Text) + Chr(34))
                                    RichTextBox1.Text = Replace(RichTextBox1.Text, "#'#", Chr(34))
                                    FileClose(2)
                                    ' For a sound command, the file of the same name is copied
                                    ' from the Identity folder into the category folder,
                                    ' overwriting any copy there. The copy uses RichTextBox1 as
                                    ' typed, not upper-cased. If it throws, the Catch shows the
                                    ' general message after comfiles has already gained the entry.
                                    System.IO.File.Copy(CurDir() + "\Identity\" + RichTextBox1.Text, CurDir() & "\Identity\" + curdat + "\" + RichTextBox1.Text, True)

                                End If
                            End If


' moveend is reached both after an append and when the command already existed, so the completion
' message below follows in both cases.
moveend:

                        Catch

                            ' All three file numbers used inside the Try are closed, so a failure
                            ' at any step does not leave one open for the next action.
                            FileClose(1)
                            FileClose(2)
                            FileClose(3)
                            MsgBox("A problem occurred in trying to complete this operation.  Try again.  If the problem persists, contact JalriRex Support for assistance.")
                            ' Leaving through GoTo 2000 from the Catch skips the completion
                            ' message.
                            GoTo 2000

                        End Try
                        MsgBox("Move Content completed")
                    End If
                Else
                    ' Shown when either name is empty or only spaces; no file is opened.
                    MsgBox("File transfer cannot contain a blank name")
                End If

                GoTo 2000
                '******************************************************************8
            Case "Switch Category"
                ' Switch Category only plays a cue and tells the user where to click; no file is
                ' changed here.
                FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                Input(12, seg)
                FileClose(12)
                If seg = "0" Then
                    FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                    Input(6, seg)
                    FileClose(6)
                    If seg = "On" Then
                        soundplayer.PlaySoundFile(CurDir() + "\Identity\showme.wav")
                    End If
                End If
                MsgBox("Click the category you want in the Response List.")
                GoTo 2000
                '***************************************************************
            Case "Current Category"
                ' Current Category likewise only plays a cue and shows a message; curcat.bal is
                ' not read.
                FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                Input(12, seg)
                FileClose(12)
                If seg = "0" Then
                    FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                    Input(6, seg)
                    FileClose(6)
                    If seg = "On" Then
                        soundplayer.PlaySoundFile(CurDir() + "\Identity\currentcategory.wav")
                    End If
                End If
                MsgBox("Category shown in Response List is the current category.")
                GoTo 2000
                '**********************************************
            Case "Delete Category"
                Dim dirdat As String
                Dim qtemp As String
                Dim response_del As Microsoft.VisualBasic.MsgBoxResult
                ' Here refusal 1 means the name is listed in nod.bal, and 2 means it is the
                ' current category; both compares ignore case. The current-category test runs
                ' second, so a name that is both protected and current ends with 2 and gets the
                ' switch message.
                refusal = 0
                ' nod.bal lists categories that cannot be deleted. A match sets refusal to 1.
                FileOpen(1, CurDir() + "\Identity\nod.bal", OpenMode.Input)
                Do While EOF(1) = False
                    Input(1, dirdat)
                    dirdat = Replace(dirdat, "#'#", Chr(34))
                    If UCase(TextBox1.Text) = UCase(dirdat) Then
                        refusal = 1
                    End If
                Loop
                FileClose(1)
                'check for current category
                FileOpen(1, CurDir() + "\Identity\curcat.bal", OpenMode.Input)
                Input(1, dirdat)
                dirdat = Replace(dirdat, "#'#", Chr(34))
                If UCase(TextBox1.Text) = UCase(dirdat) Then
                    refusal = 2
                End If
                FileClose(1)
                'condition one
                If refusal = 0 And TextBox1.Text <> "" Then


                    ' The style flags are added together. DefaultButton2 makes No the default, so
                    ' pressing Enter cancels the deletion, and Critical shows the stop icon.
                    message = "Are you sure you want to delete this category?"
                    style1 = MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Critical
                    title1 = "Delete Category"

                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\choice.wav")
                        End If
                    End If

                    response_del = MsgBox(message, style1, title1)
                    If response_del = MsgBoxResult.Yes Then    ' User chose Yes.
                        Try
                            ' Directory.Delete with True removes the category folder and
                            ' everything in it. If it throws, for example because the folder does
                            ' not exist, the Catch skips the catfile.bal rewrite and shows no
                            ' message.
                            System.IO.Directory.Delete(CurDir() & "\Identity\" + TextBox1.Text, True)
                            'the next section of code removes the category from catfile.bal
                            FileOpen(1, CurDir() + "\Identity\catfile.bal", OpenMode.Input)
                            ' catfile.bal is rebuilt without the deleted name. Each kept entry is
                            ' written back as a quoted field, so a comma in a name stays in it.
                            Do While EOF(1) = False
                                ' temp1 is opened in Append mode and closed around each kept
                                ' entry, so it grows by one line per category that is not being
                                ' deleted.
                                Input(1, qtemp)
                                qtemp = Replace(qtemp, "#'#", Chr(34))
                                If UCase(TextBox1.Text) <> UCase(qtemp) Then
                                    FileOpen(2, CurDir() + "\Identity\temp1", OpenMode.Append)
                                    qtemp = Replace(qtemp, Chr(34), "#'#")
                                    PrintLine(2, Chr(34) + qtemp + Chr(34))
                                    FileClose(2)
                                End If
                            Loop
                            FileClose(1)
                            ' catfile.bal is replaced in one overwrite, then temp1 is deleted.
                            ' Because temp1 is appended to, removing it keeps old lines from
                            ' reappearing in the next Delete Category.
                            System.IO.File.Copy(CurDir() & "\Identity\temp1", CurDir() & "\Identity\catfile.bal", True)
                            System.IO.File.Delete(CurDir() & "\Identity\temp1")
                        Catch
                            FileClose(1)
                            FileClose(2)
                        End Try
                    Else    ' User chose No.
                        FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                        Input(12, seg)
                        FileClose(12)
                        If seg = "0" Then
                            FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                            Input(6, seg)
                            FileClose(6)
                            If seg = "On" Then
                                soundplayer.PlaySoundFile(CurDir() + "\Identity\nothing.wav")
                            End If
                        End If
                        MsgBox("Operation cancelled")
                        ' Nothing is deleted.
                    End If
                    'display catgeories again after deleting one
                    showcats()
                End If

                ' The messages below fire only for their own refusal values and only when a name
                ' was typed. An empty name gets its own message instead.
                If refusal = 1 And TextBox1.Text <> "" Then
                    ' A name listed in nod.bal gets only this message; the delete block above did
                    ' not run for it.
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\cannot.wav")
                        End If
                    End If
                    MsgBox("You cannot delete this category.")
                End If

                If refusal = 2 And TextBox1.Text <> "" Then
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\switch.wav")
                        End If
                    End If
                    MsgBox("You cannot delete the current category, switch categories and try again.")
                End If

                ' An empty name gets its own prompt. The delete block above also needed a
                ' non-empty name, so nothing was deleted.
                If TextBox1.Text = "" Then
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\ouch.wav")
                        End If
                    End If
                    MsgBox("Enter the name of the category you want to delete")
                End If
                ' TextBox1 is cleared whatever the outcome, so the next action starts from an
                ' empty name.
                TextBox1.Text = ""
                GoTo 2000
                '**********************************************************************
            Case "Add Category"
                Dim dirdat As String
                ' Here refusal 1 means the name is already in catfile.bal or comcat.bal, and 2
                ' means it is in nod.bal; all compares ignore case. The nod.bal check runs last,
                ' so a name found in both kinds of list gets the "special" message.
                refusal = 0
                'check for category in catfile.bal file
                FileOpen(1, CurDir() + "\Identity\catfile.bal", OpenMode.Input)
                Do While EOF(1) = False
                    Input(1, dirdat)
                    dirdat = Replace(dirdat, "#'#", Chr(34))
                    If UCase(TextBox1.Text) = UCase(dirdat) Then
                        refusal = 1
                    End If
                Loop
                FileClose(1)
                'check for category in comcat.bal file
                FileOpen(1, CurDir() + "\Identity\comcat.bal", OpenMode.Input)
                Do While EOF(1) = False
                    Input(1, dirdat)
                    dirdat = Replace(dirdat, "#'#", Chr(34))
                    If UCase(TextBox1.Text) = UCase(dirdat) Then
                        refusal = 1
                    End If
                Loop
                FileClose(1)
                'check for category in nod.bal file
                FileOpen(1, CurDir() + "\Identity\nod.bal", OpenMode.Input)
                Do While EOF(1) = False
                    Input(1, dirdat)
                    dirdat = Replace(dirdat, "#'#", Chr(34))
                    If UCase(TextBox1.Text) = UCase(dirdat) Then
                        refusal = 2
                    End If
                Loop
                FileClose(1)
                ' Each check below is independent. The folder is created further down only when
                ' refusal is 0 and a name was typed.
                If refusal = 1 Then
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\moan.wav")
                        End If
                    End If
                    MsgBox("Sorry, that category already exists...try a different name.")
                End If
                If refusal = 2 Then
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\moan.wav")
                        End If
                    End If
                    MsgBox("Sorry, try a different name, that one is already special to me.")
                End If

                If TextBox1.Text = "" Then
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\doright.wav")
                        End If
                    End If
                    MsgBox("Type in the new category name you want to create.")
                End If

                'This code checks for valid input and creates a new directory+answerfiles
                If refusal = 0 And TextBox1.Text <> "" Then
                    Try
                        ' The new folder is seeded from the blank template folder with its
                        ' ansfiles and perm.bal. File.Copy without overwrite throws if a target
                        ' file already exists, and an invalid folder name throws at
                        ' CreateDirectory. In either case the Catch shows the character warning
                        ' and catfile.bal is not appended.
                        System.IO.Directory.CreateDirectory(CurDir() & "\Identity\" + TextBox1.Text)
                        System.IO.File.Copy(CurDir() & "\Identity\blank\ansfiles", CurDir() & "\Identity\" + TextBox1.Text & "\ansfiles")
                        System.IO.File.Copy(CurDir() & "\Identity\blank\perm.bal", CurDir() & "\Identity\" + TextBox1.Text & "\perm.bal")

                        FileOpen(1, CurDir() + "\Identity\catfile.bal", OpenMode.Append)
                        TextBox1.Text = Replace(TextBox1.Text, Chr(34), "#'#")
                        ' catfile.bal entries are written as quoted fields, as Delete Category
                        ' rebuilds the file, so a comma in a name stays in it.
                        PrintLine(1, Chr(34) + TextBox1.Text + Chr(34))
                        TextBox1.Text = Replace(TextBox1.Text, "#'#", Chr(34))
                        FileClose(1)
                        ' showcats runs after catfile.bal has been closed with the new entry in
                        ' it.
                        showcats()
                    Catch
                        MsgBox("Do not use quotations or other characters that cannot be used in a directory name")

                    End Try
                End If
                ' The name is cleared on every outcome, including a refusal.
                TextBox1.Text = ""
                GoTo 2000
                '********************************************
            Case "Add Record"
                ' The checks mirror the edit-completion branch. Both boxes must be non-empty, and
                ' the user selection must not start with the heading words. Either failure clears
                ' both boxes and sets refusal to 1.
                refusal = 0

                FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                Input(1, curdat)
                curdat = Replace(curdat, "#'#", Chr(34))
                FileClose(1)

                'replace field delimiters in TextBox1 and RichTextBox1
                TextBox1.Text = Replace(TextBox1.Text, Chr(34), "#'#")
                ' The response is escaped along with the user selection before the checks, so a
                ' quote typed in either cannot break the quoted fields written below.
                RichTextBox1.Text = Replace(RichTextBox1.Text, Chr(34), "#'#")
                'Response condition #1
                If TextBox1.Text = "" Or RichTextBox1.Text = "" Then
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\readbook.wav")
                        End If
                    End If
                    MsgBox("Entry requires both a user selection and a response that will execute a command or display text.")
                    ' Clearing the boxes and setting refusal to 1 stops the append below, and the
                    ' later checks still run on the cleared text.
                    TextBox1.Text = ""
                    RichTextBox1.Text = ""
                    refusal = 1

                End If

                'Response condition #2
                If UCase(Mid(TextBox1.Text, 1, 15)) = "USER SELECTION:" Or UCase(Mid(TextBox1.Text, 1, 9)) = "RESPONSE:" Then
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\takeeasy.wav")
                        End If
                    End If
                    MsgBox("You do not need to type the words User Selection: and Response: with your entries.")
                    TextBox1.Text = ""
                    RichTextBox1.Text = ""
                    refusal = 1
                End If

                ' The category is read again to apply the one-line rule to command categories
                ' before the pair is saved.
                FileOpen(14, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                Input(14, curdat)
                curdat = Replace(curdat, "#'#", Chr(34))
                FileClose(14)
                commandname = UCase(curdat)
                '**************************************
                If commandname = "EMAILCOM" Then
                    'ELIMINATE EXCESS CHAR/STRINGS IN EMAILCOM
                    For op = 1 To Len(RichTextBox1.Text()) Step 1
                        ' Same truncation as in the edit-completion branch. For example, a
                        ' SOUNDCOM response "ding.wav" + CR + LF is saved as "ding.wav" without a
                        ' warning.
                        If Mid(RichTextBox1.Text, op, 1) = vbCr Or Mid(RichTextBox1.Text, op, 1) = vbLf Then
                            If Len(RichTextBox1.Text()) > (op + 1) Then
                                MsgBox("You can only have one command for each command entry.  Your entry has been truncated. For longer commands, type continuously and do not use the enter key until the complete command is entered.")
                            End If
                            RichTextBox1.Text() = Mid(RichTextBox1.Text, 1, op - 1)
                        End If
                    Next op
                ElseIf commandname = "COMMANDFILE" Then
                    'ELIMINATE EXCESS CHAR/STRINGS IN COMMANDFILE
                    For op = 1 To Len(RichTextBox1.Text()) Step 1
                        If Mid(RichTextBox1.Text, op, 1) = vbCr Or Mid(RichTextBox1.Text, op, 1) = vbLf Then
                            If Len(RichTextBox1.Text()) > (op + 1) Then
                                MsgBox("You can only have one command for each command entry.  Your entry has been truncated. For longer commands, type continuously and do not use the enter key until the complete command is entered.")
                            End If
                            RichTextBox1.Text() = Mid(RichTextBox1.Text, 1, op - 1)
                        End If
                    Next op
                ElseIf commandname = "SOUNDCOM" Then
                    'ELIMINATE EXCESS CHAR/STRINGS IN SOUNDCOM
                    For op = 1 To Len(RichTextBox1.Text()) Step 1
                        If Mid(RichTextBox1.Text, op, 1) = vbCr Or Mid(RichTextBox1.Text, op, 1) = vbLf Then
                            If Len(RichTextBox1.Text()) > (op + 1) Then
                                MsgBox("You can only have one command for each command entry.  Your entry has been truncated. For longer commands, type continuously and do not use the enter key until the complete command is entered.")
                            End If
                            RichTextBox1.Text() = Mid(RichTextBox1.Text, 1, op - 1)
                        End If
                    Next op
                ElseIf commandname = "INTERNETCOM" Then
                    'ELIMINATE EXCESS CHAR/STRINGS IN INTERNETCOM
                    For op = 1 To Len(RichTextBox1.Text()) Step 1
                        If Mid(RichTextBox1.Text, op, 1) = vbCr Or Mid(RichTextBox1.Text, op, 1) = vbLf Then
                            If Len(RichTextBox1.Text()) > (op + 1) Then
                                MsgBox("You can only have one command for each command entry.  Your entry has been truncated. For longer commands, type continuously and do not use the enter key until the complete command is entered.")
                            End If
                            RichTextBox1.Text() = Mid(RichTextBox1.Text, 1, op - 1)
                        End If
                    Next op
                End If
                '*******************************************************
                'Response condition #0

                If refusal = 0 Then
                    ' refusal = 0 means both entries are non-empty and neither starts with a label
                    ' word.
                    FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                    Input(1, curdat)
                    curdat = Replace(curdat, "#'#", Chr(34))
                    FileClose(1)
                    'Opening the ansfile.bal file to check for occurance
                    FileOpen(1, CurDir() & "\Identity\" + curdat + "\ansfiles", OpenMode.Input)
                    ' The data file is the ansfiles entry whose first 8 characters upper-case to
                    ' PERM.BAL. If several entries match, the last one read wins; if none matches,
                    ' perm is never assigned.
                    Do While EOF(1) = False
                        Input(1, ansfiledat)
                        ansfiledat = Replace(ansfiledat, "#'#", Chr(34))
                        If UCase(Mid(ansfiledat, 1, 8)) = "PERM.BAL" Then
                            perm = ansfiledat
                        End If
                    Loop
                    FileClose(1)
                    'response condition #4
                    Try
                        ' Append adds the pair at the end of the file: the user selection line,
                        ' then the response line, each as a quoted field. Each text is escaped
                        ' only for its PrintLine and restored after it.
                        FileOpen(1, CurDir() + "\Identity\" + curdat + "\" + perm, OpenMode.Append)
                        TextBox1.Text = Replace(TextBox1.Text, Chr(34), "#'#")
                        PrintLine(1, Chr(34) + TextBox1.Text + Chr(34))
                        TextBox1.Text = Replace(TextBox1.Text, "#'#", Chr(34))
                        RichTextBox1.Text = Replace(RichTextBox1.Text, Chr(34), "#'#")
                        PrintLine(1, Chr(34) + RichTextBox1.Text + Chr(34))
                        RichTextBox1.Text = Replace(RichTextBox1.Text, "#'#", Chr(34))
                        FileClose(1)
                        TextBox1.Text = ""
                        RichTextBox1.Text = ""
                        quesans()
                    Catch
                        ' The Catch clears the boxes and calls quesans for any error. Only an
                        ' IOException or UnauthorizedAccessException adds the capacity warning;
                        ' any other error passes without a message.
                        FileClose(1)
                        TextBox1.Text = ""
                        RichTextBox1.Text = ""
                        quesans()
                        If TypeOf Err.GetException Is System.IO.IOException Or TypeOf Err.GetException Is UnauthorizedAccessException Then
                            FileClose(1)
                            MsgBox("Caution: Category may be too full to add more information.")
                            TextBox1.Text = ""
                            RichTextBox1.Text = ""
                        End If
                    End Try   'End of response condition #4
                End If
                ' Focus returns to TextBox1 after every Add Record outcome, ready for the next
                ' entry.
                TextBox1.Focus()
                GoTo 2000
                '********************************************************************************
            Case "Delete Record"

                'for statement to look at text of item in listbox2.selecteditem.
                refusal = 0
                'this code block ensures some kind of selection is made before the delete routine is invoked.
                If ListBox2.SelectedItem = "User Selection:" Or ListBox2.SelectedItem = "Response:" Then
                    ' The heading rows shown in the response list do not match any record, so they
                    ' are refused, and refusal 1 skips the file rebuild.
                    MsgBox("Select the Selection/Response combination you want to delete by choosing the actual user selection or response text.")
                    refusal = 1
                End If

                ' An empty selected row is refused in the same way, so the rebuild below runs only
                ' for a row with text in it.
                If ListBox2.SelectedItem = "" Then
                    MsgBox("Select the item you wish to delete from the Responses List")
                    refusal = 1
                End If

                If refusal = 0 Then
                    FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                    Input(1, curdat)
                    curdat = Replace(curdat, "#'#", Chr(34))
                    FileClose(1)
                    'Opening the ansfile.bal file to check for occurance
                    FileOpen(1, CurDir() & "\Identity\" + curdat + "\ansfiles", OpenMode.Input)
                    Do While EOF(1) = False
                        Input(1, ansfiledat)
                        ansfiledat = Replace(ansfiledat, "#'#", Chr(34))
                        If UCase(Mid(ansfiledat, 1, 8)) = "PERM.BAL" Then
                            perm = ansfiledat
                        End If
                    Loop
                    FileClose(1)
                    ' The data file is read pair by pair while qtemp is written as the new version
                    ' of it.
                    FileOpen(1, CurDir() & "\Identity\" + curdat + "\" + perm, OpenMode.Input)

                    FileOpen(2, CurDir() + "\Identity\qtemp", OpenMode.Output)
                    Do While EOF(1) = False
                        Input(1, hold1)
                        Input(1, permdat)
                        hold1 = Replace(hold1, "#'#", Chr(34))
                        permdat = Replace(permdat, "#'#", Chr(34))
                        ' A pair matches when the selected row equals either its user selection or
                        ' its response, case-sensitively. Each matching pair is offered in turn,
                        ' so two pairs with the same response text give two prompts.
                        If ListBox2.SelectedItem = hold1 Or ListBox2.SelectedItem = permdat Then

                            message = "Do you want to delete this item?" + vbLf + "User Selection:" & vbLf & hold1 + vbLf + "Response:" + vbLf + permdat + vbLf
                            style1 = MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Critical
                            title1 = "Delete Item"

                            FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                            Input(12, seg)
                            FileClose(12)

                            response2 = MsgBox(message, style1, title1)
                            If response2 = MsgBoxResult.Yes Then
                                ' Blanking both fields and writing nothing for this pass drops the
                                ' pair from qtemp, which is how a record leaves the file.
                                hold1 = ""
                                permdat = ""

                            Else
                                ' this code replaces the deletion sujkb "hold1" and "permdat" values in the text file.
                                'This should fix the "deletion" problem that occured in versions 1-5
                                MsgBox("Item Not Deleted")
                                ' Writing the declined pair back in the same place keeps the
                                ' record order identical to the original file.
                                hold1 = Replace(hold1, Chr(34), "#'#")
                                PrintLine(2, Chr(34) + hold1 + Chr(34))
                                permdat = Replace(permdat, Chr(34), "#'#")
                                PrintLine(2, Chr(34) + permdat + Chr(34))
                                refusal = 3
                            End If
                        Else
                            ' Non-matching pairs are escaped again and copied through in order.
                            hold1 = Replace(hold1, Chr(34), "#'#")
                            PrintLine(2, Chr(34) + hold1 + Chr(34))
                            permdat = Replace(permdat, Chr(34), "#'#")
                            PrintLine(2, Chr(34) + permdat + Chr(34))
                        End If
                    Loop
                    FileClose(2)
                    FileClose(1)
                    ' The old data file is deleted before the copy because this Copy has no
                    ' overwrite flag. qtemp is then removed, so the next rebuild starts from a new
                    ' file.
                    System.IO.File.Delete(CurDir() & "\Identity\" + curdat + "\" + perm)
                    System.IO.File.Copy(CurDir() & "\Identity\qtemp", CurDir() & "\Identity\" + curdat + "\" + perm)
                    System.IO.File.Delete(CurDir() & "\Identity\qtemp")
                    quesans()
                End If
                '******************************************************
            Case "Erase Category Records"
                ' Only the current category is affected; its name comes from curcat.bal.
                FileOpen(1, CurDir() + "\identity\curcat.bal", OpenMode.Input)
                Input(1, curdat)
                curdat = Replace(curdat, "#'#", Chr(34))
                FileClose(1)

                ' As in Delete Category, No is the default button, so pressing Enter cancels.
                message = "Do you want to delete all your entries for this category?"
                style1 = MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Critical
                title1 = "Delete All Category Records"

                FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                Input(12, seg)
                FileClose(12)
                If seg = "0" Then
                    FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                    Input(6, seg)
                    FileClose(6)
                    If seg = "On" Then
                        soundplayer.PlaySoundFile(CurDir() + "\Identity\choice.wav")
                    End If
                End If
                response2 = MsgBox(message, style1, title1)
                If response2 = MsgBoxResult.Yes Then
                    ' Every file listed in ansfiles, not only the PERM.BAL one, is opened in
                    ' Output mode and closed, which truncates it to zero length. The files stay
                    ' listed, and a listed name with no file behind it is created empty.
                    FileOpen(2, CurDir() & "\Identity\" + curdat + "\ansfiles", OpenMode.Input)
                    Do While EOF(2) = False
                        Input(2, ansfiledat)
                        ansfiledat = Replace(ansfiledat, "#'#", Chr(34))
                        perm = ansfiledat
                        FileOpen(1, CurDir() & "\Identity\" + curdat + "\" + perm, OpenMode.Output)
                        FileClose(1)
                    Loop
                    FileClose(2)
                Else
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\opcancel.wav")
                        End If
                    End If
                    MsgBox("Operation Cancelled")
                End If
                ' quesans runs whether the user confirmed or cancelled.
                quesans()
                '***************************************************************************
            Case "Edit Record"
                ' Edit Record refuses the heading rows and an empty row first, each with its own
                ' message and cue; refusal 1 skips everything else.
                refusal = 0
                'Response Condition #1
                If ListBox2.SelectedItem = "User Selection:" Or ListBox2.SelectedItem = "Response:" Then
                    ' The heading rows cannot be edited. refusal = 1 skips the lookup below.
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\assistant.wav")
                        End If
                    End If
                    MsgBox("Select the User Selection/Response combination you want to edit by choosing the actual user selection or response text.")
                    refusal = 1
                End If
                'Response Condition #2
                If ListBox2.SelectedItem = "" Then
                    ' Each refusal has its own cue file, played under the same seg.bal and
                    ' sound.bal check used throughout.
                    FileOpen(12, CurDir() + "\identity\seg.bal", OpenMode.Input)
                    Input(12, seg)
                    FileClose(12)
                    If seg = "0" Then
                        FileOpen(6, CurDir() + "\Identity\sound.bal", OpenMode.Input)
                        Input(6, seg)
                        FileClose(6)
                        If seg = "On" Then
                            soundplayer.PlaySoundFile(CurDir() + "\Identity\eat.wav")
                        End If
                    End If
                    MsgBox("Select the item you wish to edit from the Responses List")
                    refusal = 1
                End If

                If refusal = 0 Then
                    FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                    Input(1, curdat)
                    curdat = Replace(curdat, "#'#", Chr(34))
                    FileClose(1)
                    'Opening the ansfile.bal file to check for occurance
                    FileOpen(1, CurDir() & "\Identity\" + curdat + "\ansfiles", OpenMode.Input)
                    ' Same lookup as Add Record: the last ansfiles entry starting with PERM.BAL is
                    ' taken as the data file.
                    Do While EOF(1) = False
                        Input(1, ansfiledat)
                        ansfiledat = Replace(ansfiledat, "#'#", Chr(34))
                        If UCase(Mid(ansfiledat, 1, 8)) = "PERM.BAL" Then
                            perm = ansfiledat
                        End If
                    Loop
                    FileClose(1)

                    Try
                        'response condition #3
                        'condition #3 fails if this file is not present, ie. no information has been added
                        'to a response cateogory.
                        FileOpen(1, CurDir() + "\Identity\" + curdat + "\" + perm, OpenMode.Input)
                        'Response Condition #3 kicks in if the selected "selecteditem" pair is in listbox2
                        FileOpen(2, CurDir() + "\Identity\qtemp", OpenMode.Output)
                        ' The whole file is copied to qtemp unchanged, including the matched pair,
                        ' so the later copy over the data file leaves the records as they were.
                        ' The change itself is written by the edit-completion branch on the next
                        ' click.
                        Do While EOF(1) = False
                            Input(1, hold1)
                            hold1 = Replace(hold1, "#'#", Chr(34))
                            Input(1, permdat)
                            permdat = Replace(permdat, "#'#", Chr(34))
                            ' Same match rule as Delete Record. If several pairs match, each one
                            ' overwrites the boxes and edithold.bal in turn, so the last matching
                            ' pair is the one that ends up being edited.
                            If ListBox2.SelectedItem = hold1 Or ListBox2.SelectedItem = permdat Then
                                ' These label texts put the form into edit mode. The next Button1
                                ' click is sent to the completion branch because Label4 now reads
                                ' "Response To Edit".
                                Label3.Text = "User Selection To Edit"
                                Label4.Text = "Response To Edit"
                                hold1 = Replace(hold1, "#'#", Chr(34))
                                TextBox1.Text = hold1
                                permdat = Replace(permdat, "#'#", Chr(34))
                                RichTextBox1.Text = permdat
                                hold1 = Replace(hold1, Chr(34), "#'#")
                                PrintLine(2, Chr(34) + hold1 + Chr(34))
                                permdat = Replace(permdat, Chr(34), "#'#")
                                PrintLine(2, Chr(34) + permdat + Chr(34))
                                ' Output mode replaces any earlier edithold.bal, so only the pair
                                ' found on this click is pending.
                                FileOpen(17, CurDir() + "\identity\edithold.bal", OpenMode.Output)
                                hold1 = Replace(hold1, Chr(34), "#'#")
                                PrintLine(17, Chr(34) + hold1 + Chr(34))
                                permdat = Replace(permdat, Chr(34), "#'#")
                                PrintLine(17, Chr(34) + permdat + Chr(34))
                                FileClose(17)
                                ' Both boxes are enabled so the loaded text can be changed before
                                ' the next click.
                                TextBox1.Enabled = True
                                RichTextBox1.Enabled = True
                            Else
                                hold1 = Replace(hold1, Chr(34), "#'#")
                                PrintLine(2, Chr(34) + hold1 + Chr(34))
                                permdat = Replace(permdat, Chr(34), "#'#")
                                PrintLine(2, Chr(34) + permdat + Chr(34))
                            End If

                        Loop
                        FileClose(2)
                        FileClose(1)
                        'End response condition #3

                    Catch
                        ' The Catch closes every file number the Try may have opened, including 17
                        ' for edithold.bal, and shows no message.
                        FileClose(2)
                        FileClose(1)
                        FileClose(17)
                    End Try

                    'the following code must enclosed in a try loop in case there are no records saved for the current category
                    'In this case, the ansfiles file does not have a permfile.bal listed.

                    Try
                        ' Delete, then Copy with overwrite, put qtemp's unchanged copy back in
                        ' place of the data file. Any exception here is ignored, and quesans is
                        ' then skipped.
                        System.IO.File.Delete(CurDir() & "\Identity\" + curdat + "\" + perm)
                        System.IO.File.Copy(CurDir() & "\Identity\qtemp", CurDir() & "\Identity\" + curdat + "\" + perm, True)
                        System.IO.File.Delete(CurDir() & "\Identity\qtemp")
                        quesans()
                    Catch
                    End Try
                End If
                GoTo 2000
2000:
            Case "Create Lab Password"
                ' A new Form3 is titled "New Password", and both of its text boxes and labels are
                ' shown before the form itself. Show returns without waiting for the dialog.
                Dim passworddialog As Form3
                passworddialog = New Form3
                passworddialog.Text = "New Password"
                passworddialog.TextBox1.Show()
                passworddialog.TextBox2.Show()
                passworddialog.Label1.Show()
                passworddialog.Label2.Show()
                passworddialog.Show()
                ' Label 1000 is the last statement of the handler, so this jump ends it.
                GoTo 1000
                '*************************************************************************
        End Select
1000:
    End Sub

End Class
