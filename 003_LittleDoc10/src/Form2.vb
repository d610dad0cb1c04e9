' Provides a maintenance window where picking a function in ListBox1 reconfigures the labels,
' input boxes and ListBox2, and loads whichever data files under the Identity folder of the
' current directory that function needs. Those files hold quoted fields read with the VB Input
' statement, with embedded double quotes stored as #'#, so each read turns #'# back into a quote
' and each write here does the reverse. Label2's text doubles as a mode flag: ListBox2's handler
' acts only when it reads "Choose Category" or "Category File To Delete", so ListBox1's handler
' must set Label2 before ListBox2 is clicked. showcats fills ListBox2 from the two category lists
' for the add and delete category functions.
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its SelectedItem text is matched exactly, case included, against the Case strings in
    ''' ListBox1_SelectedIndexChanged, so a renamed item falls through every case.
    ''' </summary>
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Filled and cleared by both handlers; whether a click here does anything depends only on
    ''' Label2's text.
    ''' </summary>
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Its Text is rebuilt in place when a file is loaded into it, so callers see the loaded text
    ''' once the handler returns.
    ''' </summary>
    Public WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox

    ''' <summary>
    ''' Clears ListBox2, resets Label2 to "Response List", then runs the one Case whose string
    ''' equals the chosen function, which sets enabled states and captions and may read or write
    ''' files. A selection with no matching Case leaves ListBox2 empty and Label2 at "Response
    ''' List", so ListBox2 clicks do nothing. File number 1 is reused by every case, so each
    ''' FileOpen(1) is paired with a FileClose(1) before the next open.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim quest As String
        Dim catname As String
        Dim tempstr As String
        Dim tempstr2 As String
        Dim f3 As Form3
        ' A fresh Form3 is created on every selection, but only "Update Identity" fills it and
        ' shows it.
        f3 = New Form3
        ' Clearing here also raises ListBox2's SelectedIndexChanged when an item was selected;
        ' that handler exits because SelectedItem is then Nothing.
        ListBox2.Items.Clear()
        FileOpen(1, CurDir() & "\Identity\idlabels.bal", OpenMode.Input)
        While Not (EOF(1))
            Input(1, tempstr)
            tempstr = Replace(tempstr, "#'#", Chr(34))
            Input(1, tempstr2)
            tempstr2 = Replace(tempstr2, "#'#", Chr(34))
        End While
        FileClose(1)
        'catch the user choicess
        Label2.Text = "Response List"
        Select Case ListBox1.SelectedItem
            Case Is = "Sort Operations"
                ListBox2.Enabled = False
                Label2.Text = ""
                Label3.Text = ""
                Label4.Text = ""
                TextBox1.Enabled = False
                RichTextBox1.Enabled = False
                ListBox2.Enabled = False
            Case Is = "Logo Animation Tester"
                ListBox2.Enabled = False
                Label2.Text = ""
                Label3.Text = ""
                Label4.Text = ""
                TextBox1.Enabled = False
                RichTextBox1.Enabled = False
                ListBox2.Enabled = False

            Case Is = "Change Special Username"
                ListBox2.Enabled = False
                Label1.Text = "Functions"
                Label3.Text = ""
                Label2.Text = ""
                Label4.Text = ""
                TextBox1.Enabled = True
                RichTextBox1.Enabled = False
                ListBox1.Enabled = True
                Label3.Visible = True
                Label3.Text = "Enter New Special Username"
            Case Is = "Update Ap Name"
                RichTextBox1.Enabled = True
                TextBox1.Enabled = False
                ListBox2.Enabled = False
                ListBox1.Enabled = True
                Label1.Text = "Functions"
                Label2.Text = ""
                Label3.Text = ""
                Label4.Text = "Product Name"
                RichTextBox1.Text = ""

                ' The product title file's fields are appended with nothing between them, because
                ' Input strips the quotes and stops at each comma or line end.
                FileOpen(1, CurDir() & "\Identity\prodtitle.bal", OpenMode.Input)
                While Not (EOF(1))
                    Input(1, quest)
                    quest = Replace(quest, "#'#", Chr(34))
                    RichTextBox1.Text = RichTextBox1.Text & quest
                End While
                FileClose(1)
            Case Is = "Update Identity"
                RichTextBox1.Enabled = False
                TextBox1.Enabled = False
                ListBox2.Enabled = False
                Label1.Text = "Functions"
                Label2.Text = ""
                Label3.Text = ""
                Label4.Text = ""
                ListBox1.Enabled = True
                ' Relabels the shared Form3 dialog for a first and last name before loading the
                ' values into it.
                f3.Text = "Identity Information"
                f3.Label1.Text = "First Name"
                f3.Label2.Text = "Last Name"
                f3.TextBox1.PasswordChar = ""
                f3.TextBox2.PasswordChar = ""
                FileOpen(1, CurDir() & "\Identity\idlabels.bal", OpenMode.Input)
                'the onpen above supplies the identity information labels
                'they need to be retrieved and displayed in the dialogue box
                Input(1, f3.TextBox1.Text)
                f3.TextBox1.Text = Replace(f3.TextBox1.Text, "#'#", Chr(34))
                Input(1, f3.TextBox2.Text)
                f3.TextBox2.Text = Replace(f3.TextBox2.Text, "#'#", Chr(34))
                FileClose(1)
                f3.TextBox1.Show()
                f3.TextBox2.Show()
                f3.Label1.Show()
                f3.Label2.Show()
                ' ShowDialog blocks until Form3 closes, so this handler does not return before the
                ' dialog is dismissed.
                f3.ShowDialog()
            Case Is = "Delete Category File"
                RichTextBox1.Enabled = False
                TextBox1.Enabled = False
                ListBox2.Enabled = True
                ListBox1.Enabled = True
                Label1.Text = "Functions"
                ' This caption is the exact text ListBox2's handler checks before deleting a
                ' clicked file; changing one without the other disables deletion.
                Label2.Text = "Category File To Delete"
                Label3.Text = ""
                Label4.Text = ""
                'get current category
                FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                Input(1, catname)
                catname = Replace(catname, "#'#", Chr(34))
                FileClose(1)
                'open current category
                FileOpen(1, CurDir() & "\Identity\" & catname & "\ansfiles", OpenMode.Input)
                While Not (EOF(1))
                    Input(1, quest)
                    quest = Replace(quest, "#'#", Chr(34))
                    ListBox2.Items.Add(quest)
                End While
                FileClose(1)

            ' Fills the list the same way as "Delete Category File", but Label2 gets a caption
            ' ListBox2's handler does not act on, so clicks only select.
            Case Is = "List Category Files"
                RichTextBox1.Enabled = False
                TextBox1.Enabled = False
                ListBox2.Enabled = True
                ListBox1.Enabled = True
                Label1.Text = "Functions"
                Label2.Text = "Category Files"
                Label3.Text = ""
                Label4.Text = ""
                'get current category
                FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                Input(1, catname)
                catname = Replace(catname, "#'#", Chr(34))
                FileClose(1)
                FileOpen(1, CurDir() & "\Identity\" & catname & "\ansfiles", OpenMode.Input)
                While Not (EOF(1))
                    Input(1, quest)
                    quest = Replace(quest, "#'#", Chr(34))
                    ListBox2.Items.Add(quest)
                End While
                FileClose(1)
            Case Is = "Edit Profile"
                Label3.Text = ""
                Label4.Text = "Profile Info"
                ListBox2.Enabled = False
                ListBox1.Enabled = True
                TextBox1.Enabled = False
                RichTextBox1.Enabled = True
                Label1.Text = "Functions"
                Label2.Text = ""
                Label3.Text = ""
                Label4.Text = "Profile Information"
                RichTextBox1.Clear()
                TextBox1.Clear()
                'bring up presnent profile in order that user can edit it
                FileOpen(4, CurDir() & "\Identity\identity.txt", OpenMode.Input)
                While Not (EOF(4))
                    Input(4, quest)
                    quest = Replace(quest, "#'#", Chr(34))
                    RichTextBox1.Text = RichTextBox1.Text & quest
                End While
                FileClose(4)
            ' Lists the current category's files but disables ListBox2, so the list is shown for
            ' reference while the names go into TextBox1 and RichTextBox1 under the "From File"
            ' and "To File" captions.
            Case Is = "Move Content"
                ListBox2.Items.Clear()
                Label2.Text = "Existing Files For Category"
                'get current category
                FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                Input(1, catname)
                catname = Replace(catname, "#'#", Chr(34))
                FileClose(1)
                FileOpen(1, CurDir() & "\identity\" & catname & "\ansfiles", OpenMode.Input)
                While Not (EOF(1))
                    Input(1, quest)
                    quest = Replace(quest, "#'#", Chr(34))
                    ListBox2.Items.Add(quest)
                End While
                FileClose(1)
                Label3.Text = "From File"
                Label4.Text = "To File"
                ListBox2.Enabled = False
                ListBox1.Enabled = True
                TextBox1.Enabled = True
                RichTextBox1.Enabled = True
                Label1.Text = "Functions"
                RichTextBox1.Text = ""
                TextBox1.Text = ""
            Case Is = "Sound Off"
                ' OpenMode.Output truncates sound.bal, leaving only the one quoted word written
                ' below; no controls or captions change.
                FileOpen(1, CurDir() & "\Identity\sound.bal", OpenMode.Output)
                PrintLine(1, Chr(34) & "Off" & Chr(34))
                FileClose(1)
            Case Is = "Sound On"
                FileOpen(1, CurDir() & "\Identity\sound.bal", OpenMode.Output)
                PrintLine(1, Chr(34) & "On" & Chr(34))
                FileClose(1)
            Case Is = "Switch Category"
                ListBox2.Enabled = True
                ListBox1.Enabled = True
                TextBox1.Enabled = False
                RichTextBox1.Enabled = False
                Label1.Text = "Functions"
                ' Puts ListBox2 into the mode where its handler writes the clicked name to
                ' curcat.bal.
                Label2.Text = "Choose Category"
                Label3.Text = ""
                Label4.Text = ""
                ListBox2.Items.Clear()
                FileOpen(1, CurDir() & "\Identity\curcat.bal", OpenMode.Input)
                Input(1, catname)
                catname = Replace(catname, "#'#", Chr(34))
                FileClose(1)
                FileOpen(1, CurDir() & "\Identity\catfile.bal", OpenMode.Input)
                While Not (EOF(1))
                    Input(1, quest)
                    quest = Replace(quest, "#'#", Chr(34))
                    ' UCase makes the comparison case-insensitive, so with "Science" as current
                    ' category both "science" and "SCIENCE" are left out of the list; the same
                    ' filter is applied to comcat.bal below.
                    If UCase(quest) <> UCase(catname) Then
                        ListBox2.Items.Add(quest)
                    End If
                End While
                FileClose(1)
                FileOpen(1, CurDir() & "\Identity\comcat.bal", OpenMode.Input)
                While Not (EOF(1))
                    Input(1, quest)
                    quest = Replace(quest, "#'#", Chr(34))
                    If UCase(quest) <> UCase(catname) Then
                        ListBox2.Items.Add(quest)
                    End If

                End While
                FileClose(1)
            ' Shows the single current name; the caption leaves ListBox2's handler inactive, so
            ' clicking it changes nothing.
            Case Is = "Current Category"
                ListBox2.Enabled = True
                ListBox1.Enabled = True
                TextBox1.Enabled = False
                RichTextBox1.Enabled = False
                Label1.Text = "Functions"
                Label2.Text = "Current Category Name"
                Label3.Text = ""
                Label4.Text = ""
                ListBox2.Items.Clear()
                FileOpen(1, CurDir() & "\Identity\curcat.bal", OpenMode.Input)
                Input(1, quest)
                quest = Replace(quest, "#'#", Chr(34))
                FileClose(1)
                ListBox2.Items.Add(quest)
            Case Is = "Create Lab Password"
                ListBox2.Enabled = False
                ListBox1.Enabled = True
                TextBox1.Enabled = False
                RichTextBox1.Enabled = False
                Label1.Text = "Functions"
                Label2.Text = ""
                Label3.Text = ""
                Label4.Text = ""
            Case Is = "Add Category"
                ListBox2.Enabled = True
                ListBox1.Enabled = True
                TextBox1.Enabled = True
                RichTextBox1.Enabled = False
                Label3.Text = "New Category Name"
                Label1.Text = "Functions"
                Label2.Text = "Categories"
                Label4.Text = ""
                ' Both lists are shown in full, with the current category included, unlike "Switch
                ' Category".
                showcats()
                TextBox1.Focus()
            Case Is = "Delete Category"
                ListBox2.Enabled = False
                ListBox1.Enabled = True
                TextBox1.Enabled = True
                RichTextBox1.Enabled = False
                Label1.Text = "Functions"
                Label2.Text = "Categories"
                Label4.Text = ""
                Label3.Text = "Category To Delete"
                showcats()
                TextBox1.Focus()
            Case Is = "Add Record"
                ListBox2.Enabled = True
                ListBox1.Enabled = True
                Label1.Text = "Functions"
                Label2.Text = "Response List"
                quesans()
                FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                ' Reads every field of curcat.bal, so catname ends up holding the last one rather
                ' than the first.
                While Not (EOF(1))
                    Input(1, catname)
                    catname = Replace(catname, "#'#", Chr(34))
                End While
                FileClose(1)
                TextBox1.Enabled = True
                RichTextBox1.Enabled = True
                TextBox1.Text = ""
                RichTextBox1.Text = ""
                Label3.Text = "New User Selection"
                Label4.Text = "New Response"
                TextBox1.Focus()
            Case Is = "Delete Record"
                Label1.Text = "Functions"
                Label2.Text = "Choose Record to Delete"
                Label3.Text = ""
                Label4.Text = ""
                ListBox2.Enabled = True
                ListBox1.Enabled = True
                quesans()
                TextBox1.Enabled = False
                RichTextBox1.Enabled = False
            Case Is = "Edit Record"
                ListBox2.Enabled = True
                ListBox1.Enabled = True
                Label1.Text = "Functions"
                Label2.Text = "Choose Record to Edit"
                Label3.Text = ""
                Label4.Text = ""
                quesans()
                TextBox1.Enabled = False
                RichTextBox1.Enabled = False
            Case Is = "Erase Category Records"
                ListBox2.Enabled = True
                ListBox1.Enabled = True
                quesans()
                TextBox1.Enabled = False
                RichTextBox1.Enabled = False
                Label1.Text = "Functions"
                Label2.Text = "Response List"
                Label3.Text = ""
                Label4.Text = ""
        End Select
    End Sub
    ''' <summary>
    ''' The Response List acts for two functions only: under "Choose Category" the clicked category
    ''' becomes current, and under "Category File To Delete" the clicked file is deleted, after a
    ''' Yes, and dropped from the category's ansfiles.
    ''' </summary>
    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        Dim catname As String
        Dim quest As String
        ' ListBox2 is only ever filled with strings, so the assignment is a direct string
        ' conversion of the selected item.
        Dim chosen As String = ListBox2.SelectedItem
        ' In VB a Nothing string equals "", so this also returns when SelectedItem is Nothing
        ' after a Clear or the Remove below, which raise this event again.
        If chosen = "" Then Exit Sub
        If Label2.Text = "Choose Category" Then
            FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Output)
            ' Output mode replaces curcat.bal with just the chosen name, quoted, with its own
            ' quotes turned into #'#, the form every reader of curcat.bal undoes.
            PrintLine(1, Chr(34) & Replace(chosen, Chr(34), "#'#") & Chr(34))
            FileClose(1)
        ElseIf Label2.Text = "Category File To Delete" Then
            ' DefaultButton2 makes No the default, so pressing Enter at the prompt keeps the file.
            If MsgBox("Delete " & chosen & " from this category?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Critical, "Delete Category File") = MsgBoxResult.Yes Then
                FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
                Input(1, catname)
                catname = Replace(catname, "#'#", Chr(34))
                FileClose(1)
                ' The file itself is removed before its name is dropped from ansfiles.
                System.IO.File.Delete(CurDir() & "\Identity\" & catname & "\" & chosen)
                FileOpen(1, CurDir() & "\Identity\" & catname & "\ansfiles", OpenMode.Input)
                ' The surviving names are written to tempans in the Identity folder while ansfiles
                ' is still open as file 1, so the two file numbers must differ.
                FileOpen(2, CurDir() & "\Identity\tempans", OpenMode.Output)
                While Not (EOF(1))
                    Input(1, quest)
                    quest = Replace(quest, "#'#", Chr(34))
                    ' The comparison is exact and case-sensitive, and every entry equal to the
                    ' chosen name is dropped; for ansfiles "a", "b", "a" with "a" chosen, only "b"
                    ' is written back.
                    If quest <> chosen Then
                        PrintLine(2, Chr(34) & Replace(quest, Chr(34), "#'#") & Chr(34))
                    End If
                End While
                FileClose(1)
                FileClose(2)
                ' Overwriting ansfiles with the temporary copy and then deleting tempans leaves a
                ' single up-to-date list in the category folder.
                System.IO.File.Copy(CurDir() & "\Identity\tempans", CurDir() & "\Identity\" & catname & "\ansfiles", True)
                System.IO.File.Delete(CurDir() & "\Identity\tempans")
                ' Removing the item raises this event again with no selection, and the check at
                ' the top ends that call.
                ListBox2.Items.Remove(chosen)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists the categories from catfile.bal followed by those from comcat.bal, in file order,
    ''' after clearing ListBox2; names in both files appear twice, and no entry is filtered out.
    ''' </summary>
    Private Sub showcats()
        Dim quest As String

        ListBox2.Items.Clear()
        FileOpen(1, CurDir() & "\Identity\catfile.bal", OpenMode.Input)
        While Not (EOF(1))
            Input(1, quest)
            quest = Replace(quest, "#'#", Chr(34))
            ListBox2.Items.Add(quest)
        End While
        FileClose(1)
        FileOpen(1, CurDir() & "\Identity\comcat.bal", OpenMode.Input)
        While Not (EOF(1))
            Input(1, quest)
            quest = Replace(quest, "#'#", Chr(34))
            ListBox2.Items.Add(quest)
        End While
        FileClose(1)
    End Sub
End Class
