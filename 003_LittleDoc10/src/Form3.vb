Option Strict Off
Option Explicit On

Public Class Form3

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Runs only when the form is opened as the activation dialog; the trial file LDtck2 decides
    ''' whether the expiry notice appears before the user can enter a code.
    ''' </summary>
    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strL As String
        If Me.Text = "Product Activation" Then
            FileOpen(1, "C:\Program Files\WS\LDtck2", OpenMode.Input)
            ' Input splits on commas and quotes, so the loop keeps only the last field in the
            ' file.
            Do Until EOF(1)
                Input(1, strL)
                ' Files written by this form store each double quote as #'#, because Input would
                ' treat a real quote as a delimiter; this restores them before comparing.
                strL = Replace(strL, "#'#", Chr(34), 1, , 0)
            Loop
            FileClose(1)

            ' UCase makes the check blind to case, so "open" or "Open" also skip the notice.
            If UCase(strL) <> "OPEN" Then
                MsgBox("Your free trial period has expired for this product.  To activate your copy, you must first purchase the software.  To purchase the software, contact us at 555-0100. You can also purchase the product online at http://www.software.example/store, then email us your product code, shown on the following entry form, to receive your product activation code.  Thank you for trying LittleDoc, and we hope to have an opportunity to serve you as our valued customer.")
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strline As String
        Dim intCount As Integer
        Dim strText As String
        Dim strPass As String
        Dim space As Integer
        ' Me.Text picks which dialog this form is acting as; each block below handles one caption.
        If Me.Text = "Product Activation" Then
            FileOpen(1, CurDir & "\identity\commandfile\shad", OpenMode.Input)
            ' shad is read as pairs of fields, and only the last pair survives the loop, so its
            ' second field is the expected activation code.
            Do Until EOF(1)
                Input(1, strText)
                Input(1, strPass)
            Loop
            FileClose(1)


            ' An exact, case-sensitive match; on success LDtck2 gets OPEN so the next Load skips
            ' the expiry notice.
            If TextBox1.Text = strPass Then
                FileOpen(1, CurDir & "\identity\commandfile\seek", OpenMode.Output)
                PrintLine(1, "A122504")
                FileClose(1)
                FileOpen(1, "C:\Program Files\WS\LDtck2", OpenMode.Output)
                PrintLine(1, "OPEN")
                FileClose(1)
                Me.Close()
            Else
                MsgBox("You must use the appropriate activation code.  Contact Technical Support for assistance at 555-0100, or email support@software.example.")
                ' The last field of email2.bal is taken as the support address; an empty value or
                ' "none" opens no mail client, and End then quits the whole application.
                FileOpen(1, CurDir & "\identity\email2.bal", OpenMode.Input)
                Do Until EOF(1)
                    Input(1, strPass)
                Loop

                If strPass <> "" And strPass <> "none" Then
                    Process.Start("MAILTO:" & strPass)
                End If

                End
            End If

        End If
        If Me.Text = "Identity Information" Then
            ' Both names are required; the quote encoding is applied only for writing and undone
            ' at once, so the text boxes keep what the user typed.
            If TextBox1.Text <> "" And TextBox2.Text <> "" Then
                FileOpen(1, CurDir & "\Identity\idlabels.bal", OpenMode.Output)
                TextBox1.Text = Replace(TextBox1.Text, Chr(34), "#'#")
                PrintLine(1, Chr(34) & TextBox1.Text & Chr(34))
                TextBox1.Text = Replace(TextBox1.Text, "#'#", Chr(34))

                TextBox2.Text = Replace(TextBox2.Text, Chr(34), "#'#")
                PrintLine(1, Chr(34) & TextBox2.Text & Chr(34))
                TextBox2.Text = Replace(TextBox2.Text, "#'#", Chr(34))

                FileClose(1)
                MsgBox("Identity updated. Restart application for changes to take effect.")
                Me.Close()
            Else
                MsgBox("You must enter First and Last Names.")
            End If
        End If
        If Me.Text = "New Password" Then
            ' Both entries must match and be non-empty; passing an empty stored value to
            ' PasswordHash draws a fresh salt for this password.
            If TextBox1.Text = TextBox2.Text And TextBox1.Text <> "" Then
                FileOpen(1, CurDir & "\Identity\ltech.bal", OpenMode.Output)
                PrintLine(1, Chr(34) & PasswordHash(TextBox1.Text, "") & Chr(34))
                FileClose(1)
                Me.Close()
            Else
                MsgBox("Password did not match. Try Again.")
                TextBox1.Text = ""
                TextBox2.Text = ""
            End If
        End If
        If Me.Text = "Password" Then
            ' Only the first field is read, which is the whole "salt:hash" string written by the
            ' New Password block.
            FileOpen(1, CurDir & "\Identity\ltech.bal", OpenMode.Input)
            Input(1, strPass)
            strPass = Replace(strPass, "#'#", Chr(34))
            FileClose(1)
            ' Rehashing with the stored salt reproduces the stored string only for the same
            ' password, ignoring case.
            If PasswordHash(TextBox1.Text, strPass) = strPass Then
                Dim frm As New Form2
                frm.Show()
                Me.Close()
            Else
                FileOpen(12, CurDir & "\identity\seg.bal", OpenMode.Input)
                Input(12, strline)
                FileClose(12)
                MsgBox("Incorrect password.  Access Denied.")
                TextBox1.Text = ""
            End If
        End If
        If Me.Text = "Your Name" Then
            ' Blank input becomes Anonymous before counting; otherwise an empty name would pass
            ' the all-spaces test only by 0 = 0.
            If TextBox1.Text = "" Then
                TextBox1.Text = "Anonymous"
            End If
            For space = 1 To Len(TextBox1.Text)
                If Mid(TextBox1.Text, space, 1) = " " Then
                    intCount = intCount + 1
                End If
            Next
            ' A name made only of spaces, such as three spaces giving a count of 3 equal to its
            ' length of 3, is replaced by Anonymous.
            If intCount = Len(TextBox1.Text) Then
                TextBox1.Text = "Anonymous"
            End If
            FileOpen(1, CurDir & "\Identity\user.bal", OpenMode.Output)
            TextBox1.Text = Replace(TextBox1.Text, Chr(34), "#'#")
            ' Unlike idlabels.bal, the name is written without surrounding quotes, but embedded
            ' quotes are still stored as #'#.
            PrintLine(1, TextBox1.Text)
            FileClose(1)

            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' ltech.bal keeps the lab password only as a salted PBKDF2 hash of its upper-case text, so the
    ''' check stays blind to case. The salt is taken from the stored value, or drawn anew for a new one.
    ''' </summary>
    Private Shared Function PasswordHash(ByVal password As String, ByVal stored As String) As String
        Dim salt(15) As Byte
        ' Base64 never contains a colon, so a colon marks a stored "salt:hash" value and an empty
        ' or colon-free value gets a new 16-byte salt.
        If InStr(stored, ":") = 0 Then
            System.Security.Cryptography.RandomNumberGenerator.Create().GetBytes(salt)
        Else
            salt = Convert.FromBase64String(Split(stored, ":")(0))
        End If
        ' 100,000 rounds of PBKDF2 with SHA-256 give a 32-byte key; Base64 has no double quotes,
        ' so the quoted line written to ltech.bal reads back intact.
        Dim kdf As New System.Security.Cryptography.Rfc2898DeriveBytes(UCase(password), salt, 100000, System.Security.Cryptography.HashAlgorithmName.SHA256)
        Return Convert.ToBase64String(salt) & ":" & Convert.ToBase64String(kdf.GetBytes(32))
    End Function

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

End Class
