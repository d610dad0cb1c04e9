''' <summary>
''' LittleDoc's main window (Form1, with Form3 where it opens). Paths that reach End run the
''' program as a child process.
''' </summary>
Public Class MainWindowTests
    Inherits LittleDocTest

    <Fact>
    Sub L1_StartShowsTitleLogoIndexAndRecordsTheTrial()
        ' A first start writes the trial record: a date 30 days after today in LDtck and OPEN in
        ' LDtck2. It also shows the title, the logo and the two top-level categories.
        Dim f As Form1 = Started()
        Assert.Equal("LittleDoc", f.Text)
        Assert.NotNull(f.PictureBox1.Image)
        Assert.Equal({"Getting Started", "Recipes"}, Items(f.ListBox1))
        ' Button2 stays hidden unless the stored user name is Admin, as the last start in this
        ' test shows.
        Assert.False(f.Button2.Visible)
        Assert.Equal(Today.AddDays(30), CDate(Read("C:/Program Files/WS/LDtck").Trim()))
        Assert.Equal("OPEN", Read("C:/Program Files/WS/LDtck2").Trim())
        Put("seq", "0")
        Assert.NotNull(Started().PictureBox1.Image)
        Put("user.bal", "Admin")
        Assert.True(Started().Button2.Visible)
    End Sub

    <Fact>
    Sub L1_L5_ExpiredTrialShowsTheActivationDialogRefusesAWrongCodeAndEnds()
        ' The trial date is set one day in the past so start-up takes the expired path, and LDtck2
        ' must read Close once the activation dialog is up.
        Directory.CreateDirectory("C:/Program Files/WS")
        IO.File.WriteAllText("C:/Program Files/WS/LDtck", Today.AddDays(-1).ToString("MM/dd/yyyy"))
        IO.File.WriteAllText("C:/Program Files/WS/LDtck2", "OPEN")
        Shell("bash", Path.Combine(Root, "stubs", "host.sh"), "littledoc", dir)
        Dim child As Process = Start("mono", {"LittleDoc10.exe"})
        ' The three OK clicks answer the expiry notice, the activation dialog with no code typed,
        ' and the LittleDoc10 refusal box. After them the child must end within 20 seconds.
        Assert.True(ClickWindow("OK"))
        Assert.True(WaitFor(Function() HasWindow("Product Activation"), 30))
        Assert.Equal("Close", Read("C:/Program Files/WS/LDtck2").Trim())
        Assert.True(ClickWindow("OK"))
        Assert.True(WaitFor(Function() HasWindow("LittleDoc10"), 30))
        Assert.True(ClickWindow("OK"))
        Assert.True(child.WaitForExit(20000))
        Assert.Equal("""0""", Read("identity/commandfile/seek").Trim())
    End Sub

    <Fact>
    Sub L2_BrowseCategoryQuestionAnswerAndBack()
        Dim f As Form1 = Started()
        Choose(f, "Getting Started")
        ' Choosing a category stores its name, quoted, in curcat.bal and replaces the list with
        ' that category's questions.
        Assert.Equal("""Getting Started""", Read("identity/curcat.bal").Trim())
        Assert.Contains("What is LittleDoc?", Items(f.ListBox1))
        Choose(f, "What is LittleDoc?")
        ' The answer has the saved user name put in; with no name saved it reads Anonymous.
        Assert.Equal("Hello Anonymous! Pick a question to read its answer.", f.RichTextBox1.Text)
        Assert.True(f.RichTextBox1.Visible And Not f.ListBox1.Visible)
        ' Button3 goes back from an answer to the same category's questions, and Button4 goes back
        ' to the category list.
        f.Button3.PerformClick()
        Assert.Equal("Select Item", f.Label1.Text)
        Choose(f, "Read the guide")
        Assert.Equal("This is the guide.", f.RichTextBox1.Text.Trim())
        f.Button4.PerformClick()
        Assert.Equal({"Getting Started", "Recipes"}, Items(f.ListBox1))
        Choose(f, "Recipes")
        Choose(f, "Make tea")
        ' The stored answer holds #'# for each double quote, and the window must show plain quotes
        ' again.
        Assert.Equal("Pour hot water over the ""green"" tea.", f.RichTextBox1.Text)
    End Sub

    <Fact>
    Sub L3_QuestionsInCommandCategoriesRunTheirCommands()
        ' The script is registered in commandfile/PERM.BAL under the same text that Getting
        ' Started lists, so choosing that question must run it and create the file noted.
        IO.File.WriteAllText("note.sh", "#!/bin/sh" & vbLf & "touch noted" & vbLf)
        Shell("chmod", "+x", "note.sh")
        IO.File.AppendAllText("identity/commandfile/PERM.BAL", """Make a note""" & vbLf & """" & dir & "/note.sh""" & vbLf)
        IO.File.AppendAllText("identity/Getting Started/PERM.BAL", """Make a note""" & vbLf & """Noting.""" & vbLf)
        Dim f As Form1 = Started()
        Choose(f, "Getting Started")
        Choose(f, "Play a sound")
        Assert.True(New FileInfo("sound-card.raw").Length > 0)
        f.Button3.PerformClick()
        Choose(f, "Visit our web site")
        Assert.True(WaitFor(Function() Read("browser.log").Contains("http://www.software.example/"), 10))
        f.Button3.PerformClick()
        Choose(f, "Make a note")
        Assert.True(WaitFor(Function() File.Exists("noted"), 10))
        f.Button3.PerformClick()
        Choose(f, "Write to us")
        ' The mail question shows a fixed notice in place of a stored answer.
        Assert.Equal("Opening your mail.", f.RichTextBox1.Text)
    End Sub

    <Fact>
    Sub L4_YourNameIsSavedAndBlankBecomesAnonymous()
        Dim f As Form1 = Started()
        Choose(f, "Getting Started")
        ' A name with quotes is saved with each quote as #'#, while the thank-you text shows it as
        ' typed.
        Choose(f, "Your Name", Sub(d)
                                   DirectCast(d, Form3).TextBox1.Text = "Ann ""A"""
                                   DirectCast(d, Form3).Button1.PerformClick()
                               End Sub)
        Assert.Equal("Ann #'#A#'#", Read("identity/user.bal").Trim())
        Assert.Equal("Thank you, Ann ""A"".", f.RichTextBox1.Text)
        f.Button3.PerformClick()
        Choose(f, "Your Name", Sub(d)
                                   ' Whitespace alone counts as blank and is saved as Anonymous.
                                   DirectCast(d, Form3).TextBox1.Text = "   "
                                   DirectCast(d, Form3).Button1.PerformClick()
                               End Sub)
        Assert.Equal("Anonymous", Read("identity/user.bal").Trim())
    End Sub

    <Fact>
    Sub L5_ActivateProductShowsTheProductCode()
        Dim f As Form1 = Started()
        Choose(f, "Getting Started")
        Dim label As String = ""
        Choose(f, "Activate Product", Sub(d)
                                          ' The label is captured inside the callback while Form3
                                          ' is still open, and checked after Choose returns.
                                          label = DirectCast(d, Form3).Label2.Text
                                          Assert.Equal("Product Activation", d.Text)
                                          d.Close()
                                      End Sub)
        Assert.Equal("Product Code: LD-10-0001", label)
    End Sub

    <Fact>
    Sub L6_LogoAnimationModesFourAndFiveStepCurcount()
        ' With the third seq field at 4 and curcount at 1, a logo click steps curcount to 2 and
        ' two form clicks bring it back to 1. With 5 in that field, curcount goes from 1 to 3 and
        ' then back to 1.
        Put("seq", "3,""prop"",4,1")
        Put("curcount", "1")
        Dim f As Form1 = Started()
        ClickOn(f.PictureBox1)
        Assert.Equal("2", Read("identity/curcount").Trim())
        ClickOn(f)
        ClickOn(f)
        Assert.Equal("1", Read("identity/curcount").Trim())
        Put("seq", "3,""prop"",5,1")
        ClickOn(f.PictureBox1)
        Assert.Equal("3", Read("identity/curcount").Trim())
        ClickOn(f.PictureBox1)
        Assert.Equal("1", Read("identity/curcount").Trim())
    End Sub

    <Fact>
    Sub L7_ExitEndsTheProgram()
        ' Exit in the child process must end it with exit code 0 within 20 seconds.
        Dim child As Process = Start("mono", {"LittleDoc10.exe"})
        Assert.True(ClickWindow("Exit"))
        Assert.True(child.WaitForExit(20000))
        Assert.Equal(0, child.ExitCode)
    End Sub

    <Fact>
    Sub L8_WorkshopButtonAsksForThePasswordWhenOneIsSet()
        Put("user.bal", "Admin")
        Dim f As Form1 = Started()
        ' With Admin as user and no password set, the workshop button shows a prompt to create one
        ' and still opens Form2.
        Run(Sub() f.Button2.PerformClick(), Click("OK"))
        Assert.StartsWith("Hello!  You should create a password", Messages(0))
        Dim shop As Form2 = Application.OpenForms.OfType(Of Form2)().Single()
        shop.ListBox1.SelectedItem = "Create Lab Password"
        shop.Button1.PerformClick()
        Dim pw As Form3 = Application.OpenForms.OfType(Of Form3)().Single()
        pw.TextBox1.Text = "Open, sesame "
        pw.TextBox2.Text = "Open, sesame "
        pw.Button1.PerformClick()
        ' The forms are closed and a new main window started, so the second Button2 click must ask
        ' for the saved password.
        CloseForms()
        f = Started()
        f.Button2.PerformClick()
        Dim ask As Form3 = Application.OpenForms.OfType(Of Form3)().Single()
        Assert.Equal("Password", ask.Text)
        ask.TextBox1.Text = "wrong"
        Run(Sub() ask.Button1.PerformClick(), Click("OK"))
        Assert.Equal("Incorrect password.  Access Denied.", Messages(0))
        Assert.Empty(Application.OpenForms.OfType(Of Form2)())
        ' The saved text in capitals, trailing space kept, is accepted after the wrong one was
        ' refused, so the comparison ignores case.
        ask.TextBox1.Text = "OPEN, SESAME "
        Run(Sub() ask.Button1.PerformClick())
        Assert.Single(Application.OpenForms.OfType(Of Form2)())
    End Sub
End Class
