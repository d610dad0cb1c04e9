' Shows the current category's stored selection and response pairs in ListBox2. quesans reads the
' category name from curcat.bal, then that category's ansfiles list, and reads each listed file
' whose name starts with PERM.BAL. File number 1 holds the list and number 2 holds each answer
' file in turn.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.Odbc
Imports System.Data.SqlClient
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub quesans()
        ListBox2.Items.Clear()
        Dim curcat As String
        FileOpen(1, CurDir() & "\identity\curcat.bal", OpenMode.Input)
        Input(1, curcat)
        ' The sequence #'# stands for a double quote, so it is restored before the name is used in
        ' a path.
        curcat = Replace(curcat, "#'#", Chr(34))
        FileClose(1)
        FileOpen(1, CurDir() & "\Identity\" & curcat & "\ansfiles", OpenMode.Input)
        Dim ansfile As String
        Dim field As String
        While Not EOF(1)
            Input(1, ansfile)
            ' Matching ignores case and checks only the first eight characters, so "perm.bal2" is
            ' read and "other.bal" is skipped.
            If UCase(Mid(ansfile, 1, 8)) = "PERM.BAL" Then
                Try
                    FileOpen(2, CurDir() & "\Identity\" & curcat & "\" & ansfile, OpenMode.Input)
                    While Not EOF(2)
                        ' Each pass reads two values, a selection and then its response, and adds
                        ' four labelled lines.
                        Input(2, field)
                        field = Replace(field, "#'#", Chr(34))
                        ListBox2.Items.Add("User Selection:")
                        ListBox2.Items.Add(field)
                        ListBox2.Items.Add("Response:")
                        Input(2, field)
                        field = Replace(field, "#'#", Chr(34))
                        ListBox2.Items.Add(field)
                    End While
                    FileClose(2)
                Catch ex As Exception
                    ' Closing on error frees file number 2 for the next answer file, and any lines
                    ' already added stay in the list.
                    FileClose(2)
                End Try
            End If
        End While
        FileClose(1)
    End Sub


    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
