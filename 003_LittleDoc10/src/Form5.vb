''' <summary>
''' Lets the user reorder either the category list or the current category's questions by moving
''' entries from ListBox1 into ListBox2 in the wanted order, then writing that order back to the
''' files under the identity folder. The radio buttons choose the mode, and each mode's
''' CheckedChanged handler fills ListBox1 from the matching file. Save (MenuItem2) works only once
''' ListBox1 is empty, so every entry has a place in the new order. All files store one quoted
''' string per line, with each double quote in the text written as #'# so the quoted field stays
''' whole, and it is turned back into a quote on reading.
''' </summary>
Public Class Form5

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Form5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "Category List"
        Label2.Text = "New Order"
        ' Both lists are only emptied here; ListBox1 is filled by RadioButton1_CheckedChanged.
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        RadioButton1.Text = "Sort Category Listing"
        RadioButton2.Text = "Sort Current Category Items"
        RadioButton1.Select()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not ListBox1.SelectedItems Is "" Then
            ' Selected items move across one at a time, in selection order, until no item in
            ' ListBox1 is selected.
            Do While Not ListBox1.SelectedItem = ""
                ListBox2.Items.Add(ListBox1.SelectedItem)
                ListBox1.Items.Remove(ListBox1.SelectedItem)
            Loop
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not ListBox2.SelectedItems Is "" Then
            ' Mirror of Button1_Click: this sends selected items back from the new order to the
            ' source list.
            Do While Not ListBox2.SelectedItem = ""
                ListBox1.Items.Add(ListBox2.SelectedItem)
                ListBox2.Items.Remove(ListBox2.SelectedItem)
            Loop
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Close()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim j As Long
        ' Category mode rewrites catfile.bal in ListBox2's order; the file is replaced, not
        ' appended to.
        If RadioButton1.Checked And ListBox1.Items.Count = 0 Then
            FileOpen(1, CurDir() + "\identity\catfile.bal", OpenMode.Output)
            For j = 1 To ListBox2.Items.Count
                PrintLine(1, """" + Replace(ListBox2.Items(j - 1), """", "#'#") + """")
            Next
            FileClose(1)
            MsgBox("Save Completed")
        ElseIf RadioButton1.Checked And ListBox1.Items.Count > 0 Then
            MsgBox("You must include all items in the new sort list before saving settings")
        End If
        If RadioButton2.Checked And ListBox1.Items.Count = 0 Then
            ' curcat.bal's first field names the current category folder. Its ansfiles lists that
            ' folder's answer files.
            FileOpen(1, CurDir() + "\identity\curcat.bal", OpenMode.Input)
            Dim curcat As String
            Input(1, curcat)
            curcat = Replace(curcat, "#'#", """")
            FileClose(1)
            ' Opening tempsort for Output and closing it at once leaves an empty file to append
            ' into.
            FileOpen(1, CurDir() + "\identity\tempsort", OpenMode.Output)
            FileClose(1)
            FileOpen(1, CurDir() + "\identity\" + curcat + "\ansfiles", OpenMode.Input)
            Do While Not EOF(1)
                Dim ansFile As String
                Input(1, ansFile)
                ansFile = Replace(ansFile, "#'#", """")
                ' Each answer file is rescanned once per new-order position. For order [B, A] and
                ' pairs A/1 then B/2, position 1 writes B/2 and position 2 writes A/1. Questions
                ' from other answer files match nothing here.
                For j = 1 To ListBox2.Items.Count
                    FileOpen(2, CurDir() + "\identity\" + curcat + "\" + ansFile, OpenMode.Input)
                    Do While Not EOF(2)
                        Dim qu As String
                        Dim an As String
                        Input(2, qu)
                        ' The answer is read even when unused so the next Input starts on the next
                        ' question.
                        Input(2, an)
                        qu = Replace(qu, "#'#", """")
                        an = Replace(an, "#'#", """")
                        ' A repeated question's pairs are all written at its first place in the new order.
                        If ListBox2.Items(j - 1) = qu And ListBox2.Items.IndexOf(qu) = j - 1 Then
                            FileOpen(3, CurDir() + "\identity\tempsort", OpenMode.Append)
                            qu = Replace(qu, """", "#'#")
                            an = Replace(an, """", "#'#")
                            PrintLine(3, """" + qu + """")
                            PrintLine(3, """" + an + """")
                            FileClose(3)
                        End If
                    Loop
                    FileClose(2)
                Next
                ' The sorted pairs overwrite the answer file, and tempsort is emptied again before
                ' the next file.
                System.IO.File.Copy(CurDir() + "\identity\tempsort", CurDir() + "\identity\" + curcat + "\" + ansFile, True)
                FileOpen(3, CurDir() + "\identity\tempsort", OpenMode.Output)
                FileClose(3)
            Loop
            FileClose(1)
            MsgBox("Save Completed")
        ElseIf RadioButton2.Checked And Not ListBox1.Items.Count = 0 Then
            MsgBox("You must include all items in the new sort list before saving settings")
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        ' This handler runs when RadioButton2 is checked and also when it is unchecked, reloading
        ' the item list either way.
        FileOpen(1, CurDir() + "\identity\curcat.bal", OpenMode.Input)
        Dim curcat As String
        Input(1, curcat)
        curcat = Replace(curcat, "#'#", """")
        FileClose(1)
        Label1.Text = curcat + " Category Item List"
        Label2.Text = "New Order"
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        FileOpen(1, CurDir() + "\identity\" + curcat + "\ansfiles", OpenMode.Input)
        Do While Not EOF(1)
            Dim ansFile As String
            Dim qu As String
            Dim an As String
            Input(1, ansFile)
            ansFile = Replace(ansFile, "#'#", """")
            FileOpen(2, CurDir() + "\identity\" + curcat + "\" + ansFile, OpenMode.Input)
            Do While Not EOF(2)
                Input(2, qu)
                Input(2, an)
                qu = Replace(qu, "#'#", """")
                an = Replace(an, "#'#", """")
                ' Only questions are listed, in the order of ansfiles and then of each file's
                ' pairs; answers are read to keep the reads paired.
                ListBox1.Items.Add(qu)
            Loop
            FileClose(2)
        Loop
        FileClose(1)
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        Label1.Text = "Category List"
        Label2.Text = "New Order"
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ' Each quoted field in catfile.bal becomes one category entry.
        FileOpen(1, CurDir() + "\identity\catfile.bal", OpenMode.Input)
        Do While Not EOF(1)
            Dim catitem As String
            Input(1, catitem)
            catitem = Replace(catitem, "#'#", """")
            ListBox1.Items.Add(catitem)
        Loop
        FileClose(1)
    End Sub

    Private Sub Form5_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' curcat.bal is reread on every activation, so a category changed while the form was
        ' inactive is noticed here.
        FileOpen(1, CurDir() + "\identity\curcat.bal", OpenMode.Input)
        Dim curcat As String
        Input(1, curcat)
        curcat = Replace(curcat, "#'#", """")
        FileClose(1)
        ' The whole label is compared, so a change from "Dogs" to "Dog" reloads too.
        If Not Label1.Text = curcat + " Category Item List" And RadioButton2.Checked Then
            Label1.Text = curcat + " Category Item List"
            Label2.Text = "New Order"
            ListBox1.Items.Clear()
            ListBox2.Items.Clear()
            ' File number 12 is used for ansfiles while number 2 reads each answer file; the
            ' reload repeats RadioButton2_CheckedChanged.
            FileOpen(12, CurDir() + "\identity\" + curcat + "\ansfiles", OpenMode.Input)
            Do While Not EOF(12)
                Dim ansFile As String
                Dim qu As String
                Dim an As String
                Input(12, ansFile)
                ansFile = Replace(ansFile, "#'#", """")
                FileOpen(2, CurDir() + "\identity\" + curcat + "\" + ansFile, OpenMode.Input)
                Do While Not EOF(2)
                    Input(2, qu)
                    Input(2, an)
                    qu = Replace(qu, "#'#", """")
                    an = Replace(an, "#'#", """")
                    ListBox1.Items.Add(qu)
                Loop
                FileClose(2)
            Loop
            FileClose(12)
        End If
    End Sub
End Class
