''' <summary>
''' The workshop (Form2) and the forms it opens (Form3, Form4, Form5), each function chosen in
''' ListBox1 and carried out by Button1 as the user does it.
''' </summary>
Public Class WorkshopTests
    Inherits LittleDocTest

    ''' <summary>
    ''' Each test gets its own workshop, shown in the constructor so its lists and boxes raise their
    ''' events as on screen.
    ''' </summary>
    Private ReadOnly w As New Form2

    Public Sub New()
        w.Show()
    End Sub

    ''' <summary>Chooses a function, fills the boxes and clicks Button1.</summary>
    Private Sub Apply(ByVal func As String, ByVal text As String, ByVal response As String, ByVal ParamArray answers() As Action(Of Form))
        ' The function is selected first because selecting it can fill the boxes, as W4 and W7
        ' show. The given text and response are written afterwards, and Nothing leaves a box as
        ' the selection left it.
        w.ListBox1.SelectedItem = func
        If text IsNot Nothing Then w.TextBox1.Text = text
        If response IsNot Nothing Then w.RichTextBox1.Text = response
        ' The answers are passed to Run in order, one for each dialog the click is expected to
        ' raise.
        Run(Sub() w.Button1.PerformClick(), answers)
    End Sub

    Private Sub Current(ByVal category As String)
        ' curcat.bal sets the category that Add Record, Move Content, Delete Record and the sort
        ' dialog work on.
        Put("curcat.bal", category)
    End Sub

    <Fact>
    Sub W1_SortOperationsSavesOnlyWhenEveryEntryIsMoved()
        ' A name containing a comma is stored quoted and must come back as a single entry.
        Put("catfile.bal", "Getting Started", "Recipes", """Soups, Stews""")
        Apply("Sort Operations", Nothing, Nothing)
        Dim sort As Form5 = Application.OpenForms.OfType(Of Form5)().Single()
        Assert.Equal({"Getting Started", "Recipes", "Soups, Stews"}, Items(sort.ListBox1))
        sort.ListBox1.SelectedItem = "Recipes"
        ' Button1 moves the selected entry into the new order. Saving with only one of three
        ' entries moved is refused, and the file is not rewritten.
        sort.Button1.PerformClick()
        Run(Sub() sort.MenuItem2.PerformClick(), Click("OK"))
        Assert.Equal("You must include all items in the new sort list before saving settings", Messages(0))
        For Each c As String In {"Soups, Stews", "Getting Started"}
            sort.ListBox1.SelectedItem = c
            sort.Button1.PerformClick()
        Next
        Run(Sub() sort.MenuItem2.PerformClick(), Click("OK"))
        ' Once all three are moved, the file holds them quoted in the order they were clicked.
        Assert.Equal({"""Recipes""", """Soups, Stews""", """Getting Started"""}, IO.File.ReadAllLines("identity/catfile.bal"))
        Current("Recipes")
        ' RadioButton2 switches the list to the current category's questions. Saving writes each
        ' question followed by its answer, so every pair moves as a unit.
        sort.RadioButton2.Checked = True
        Assert.Equal({"Boil an egg", "Make tea"}, Items(sort.ListBox1))
        sort.ListBox1.SelectedItem = "Make tea"
        sort.Button1.PerformClick()
        sort.ListBox1.SelectedItem = "Boil an egg"
        sort.Button1.PerformClick()
        Run(Sub() sort.MenuItem2.PerformClick(), Click("OK"))
        Assert.Equal({"""Make tea""", """Pour hot water over the #'#green#'# tea.""", """Boil an egg""", """Boil it for eight minutes."""},
                     IO.File.ReadAllLines("identity/Recipes/PERM.BAL"))
    End Sub

    <Fact>
    Sub W1_SortItemsKeepsEachAnswerFilesOwnPairsWithRepeatedQuestions()
        Current("Recipes")
        ' A second Make tea pair in PERM.BAL, plus a pair in PERM2.BAL listed in ansfiles, gives
        ' four entries across two files.
        IO.File.AppendAllText("identity/Recipes/PERM.BAL", """Make tea""" & vbCrLf & """Or use a bag.""" & vbCrLf)
        IO.File.WriteAllText("identity/Recipes/PERM2.BAL", """Fry an egg""" & vbCrLf & """Use butter.""" & vbCrLf)
        IO.File.AppendAllText("identity/Recipes/ansfiles", """PERM2.BAL""" & vbCrLf)
        Apply("Sort Operations", Nothing, Nothing)
        Dim sort As Form5 = Application.OpenForms.OfType(Of Form5)().Single()
        sort.RadioButton2.Checked = True
        Assert.Equal({"Boil an egg", "Make tea", "Make tea", "Fry an egg"}, Items(sort.ListBox1))
        ' Fry an egg is moved first yet stays in PERM2.BAL. PERM.BAL is rewritten with its own
        ' three pairs in clicked order, and the two Make tea answers keep their earlier order.
        For Each q As String In {"Fry an egg", "Make tea", "Make tea", "Boil an egg"}
            sort.ListBox1.SelectedItem = q
            sort.Button1.PerformClick()
        Next
        Run(Sub() sort.MenuItem2.PerformClick(), Click("OK"))
        Assert.Equal({"""Make tea""", """Pour hot water over the #'#green#'# tea.""", """Make tea""", """Or use a bag.""", """Boil an egg""", """Boil it for eight minutes."""},
                     IO.File.ReadAllLines("identity/Recipes/PERM.BAL"))
        Assert.Equal({"""Fry an egg""", """Use butter."""}, IO.File.ReadAllLines("identity/Recipes/PERM2.BAL"))
    End Sub

    <Fact>
    Sub W2_LogoAnimationTesterPlaysTheAnimation()
        ' The setup matches L6: one click in the tester's PictureBox1 steps curcount from 1 to 2,
        ' and the image stays set.
        Put("seq", "3,""prop"",4,1")
        Put("curcount", "1")
        Apply("Logo Animation Tester", Nothing, Nothing)
        Dim tester As Form4 = Application.OpenForms.OfType(Of Form4)().Single()
        ClickOn(tester.PictureBox1)
        Assert.Equal("2", Read("identity/curcount").Trim())
        Assert.NotNull(tester.PictureBox1.Image)
    End Sub

    <Fact>
    Sub W3_ChangeSpecialUsername()
        Apply("Change Special Username", "Boss ""B""", Nothing)
        ' seg.bal keeps "0" on its first line and gets the new name on the second, with each quote
        ' written as #'#.
        Assert.Equal({"""0""", """Boss #'#B#'#"""}, IO.File.ReadAllLines("identity/seg.bal"))
    End Sub

    <Fact>
    Sub W4_UpdateApNameRefusesAnEmptyName()
        ' Selecting Update Ap Name loads the current title into RichTextBox1. ClearSelected lets
        ' Apply select the same item again, so the selection change fires anew and the response
        ' set after it is not overwritten.
        w.ListBox1.SelectedItem = "Update Ap Name"
        Assert.Equal("LittleDoc", w.RichTextBox1.Text)
        w.ListBox1.ClearSelected()
        Apply("Update Ap Name", Nothing, "", Click("OK"))
        Assert.Equal("You must enter a product name.  Update not completed.", Messages(0))
        w.RichTextBox1.Text = "My ""Doc"""
        ' The function stays selected, so a second click retries it with the corrected text, which
        ' is stored quoted with #'# escapes.
        Run(Sub() w.Button1.PerformClick(), Click("OK"))
        Assert.Equal("""My #'#Doc#'#""", Read("identity/prodtitle.bal").Trim())
    End Sub

    <Fact>
    Sub W5_UpdateIdentityNeedsBothNames()
        ' The callback first leaves the last name empty, which must be refused, then fills both
        ' names. The two messages are answered in order by the two OK clicks.
        Dim identity As Action(Of Form) = Sub(d)
                                              Dim f3 As Form3 = DirectCast(d, Form3)
                                              Assert.Equal("First Name", f3.TextBox1.Text)
                                              f3.TextBox2.Text = ""
                                              f3.Button1.PerformClick()
                                              f3.TextBox1.Text = "Ann"
                                              f3.TextBox2.Text = "Lee"
                                              f3.Button1.PerformClick()
                                          End Sub
        w.ListBox1.ClearSelected()
        ' Here selecting the function is what opens Form3, so Run wraps the selection rather than
        ' a Button1 click.
        Run(Sub() w.ListBox1.SelectedItem = "Update Identity", identity, Click("OK"), Click("OK"))
        Assert.Equal({"You must enter First and Last Names.", "Identity updated. Restart application for changes to take effect."}, Messages)
        Assert.Equal({"""Ann""", """Lee"""}, IO.File.ReadAllLines("identity/idlabels.bal"))
    End Sub

    <Fact>
    Sub W6_ListCategoryFilesAndDeleteOneOnYesOnly()
        IO.File.WriteAllText("identity/Getting Started/PERM2.BAL", """Q"",""A""")
        ' The extra answer file is only listed because ansfiles names it.
        IO.File.AppendAllText("identity/Getting Started/ansfiles", """PERM2.BAL""" & vbCrLf)
        w.ListBox1.SelectedItem = "List Category Files"
        Assert.Equal({"PERM.BAL", "PERM2.BAL"}, Items(w.ListBox2))
        w.ListBox1.SelectedItem = "Delete Category File"
        ' Selecting in ListBox2 starts the delete and asks first, and No leaves the file in place.
        ' ClearSelected is needed so that selecting the same item again fires once more.
        Run(Sub() w.ListBox2.SelectedItem = "PERM2.BAL", Click("No"))
        Assert.True(File.Exists("identity/Getting Started/PERM2.BAL"))
        w.ListBox2.ClearSelected()
        Run(Sub() w.ListBox2.SelectedItem = "PERM2.BAL", Click("Yes"))
        ' Yes removes the file, its line in ansfiles and its ListBox2 entry.
        Assert.False(File.Exists("identity/Getting Started/PERM2.BAL"))
        Assert.Equal({"""PERM.BAL"""}, IO.File.ReadAllLines("identity/Getting Started/ansfiles"))
        Assert.Equal({"PERM.BAL"}, Items(w.ListBox2))
    End Sub

    <Fact>
    Sub W7_EditProfile()
        w.ListBox1.SelectedItem = "Edit Profile"
        ' Selecting Edit Profile shows the stored profile text, here the placeholder. Saving
        ' writes the new text quoted, with #'# for each quote.
        Assert.Equal("No profile yet.", w.RichTextBox1.Text)
        w.ListBox1.ClearSelected()
        Apply("Edit Profile", Nothing, "I help with ""tea"".", Click("OK"))
        Assert.Equal("""I help with #'#tea#'#.""", Read("identity/identity.txt").Trim())
    End Sub

    <Fact>
    Sub W8_MoveContentAppendsRegistersAndRefusesBadNames()
        Current("Recipes")
        ' TextBox1 names the source file and RichTextBox1 the target. A blank source is refused,
        ' and so is a target that differs from the source only in letter case.
        Apply("Move Content", "", "PERM2.BAL", Click("OK"))
        Assert.Equal("File transfer cannot contain a blank name", Messages(0))
        Apply("Move Content", "perm.bal", "PERM.BAL", Click("OK"))
        Assert.Equal("You cannot use identical file names for this operation.", Messages(0))
        ' A move with a lower-case target appends the source records to PERM2.BAL, empties the
        ' source, and lists PERM2.BAL in ansfiles in capitals.
        Apply("Move Content", "PERM.BAL", "perm2.bal", Click("OK"))
        Assert.Equal({"Move Content completed"}, Messages)
        Assert.Equal("", Read("identity/Recipes/PERM.BAL"))
        Assert.Contains("Boil an egg", Read("identity/Recipes/PERM2.BAL"))
        Assert.Equal({"""PERM.BAL""", """PERM2.BAL"""}, IO.File.ReadAllLines("identity/Recipes/ansfiles"))
        ' In COMMANDFILE the target is registered in comfiles rather than ansfiles.
        Current("COMMANDFILE")
        IO.File.WriteAllText("identity/commandfile/PERM.BAL", """Note"",""note.sh""")
        Apply("Move Content", "PERM.BAL", "MORE.BAL", Click("OK"))
        Assert.Equal("""MORE.BAL""", Read("identity/commandfile/comfiles").Trim())
        Assert.Contains("note.sh", Read("identity/commandfile/MORE.BAL"))
    End Sub

    <Fact>
    Sub W9_CueSoundsPlayOnlyWithSeg0AndSoundOn()
        Apply("Sound On", Nothing, Nothing)
        Assert.Equal("""On""", Read("identity/sound.bal").Trim())
        ' The Add Category refusal plays the cue while sound.bal is On and the first seg.bal line
        ' is "0".
        Apply("Add Category", "", Nothing, Click("OK"))
        Assert.True(New FileInfo("sound-card.raw").Length > 0)
        File.Delete("sound-card.raw")
        Put("seg.bal", """1""", """Admin""")
        Apply("Add Category", "", Nothing, Click("OK"))
        Put("seg.bal", """0""", """Admin""")
        Apply("Sound Off", Nothing, Nothing)
        Assert.Equal("""Off""", Read("identity/sound.bal").Trim())
        Apply("Add Category", "", Nothing, Click("OK"))
        ' The cue file was deleted after the first check, so its absence here shows that neither
        ' the seg "1" refusal nor the Sound Off refusal played a sound.
        Assert.False(File.Exists("sound-card.raw"))
    End Sub

    <Fact>
    Sub W10_SwitchCategoryByClickingItAndShowTheCurrentOne()
        Apply("Switch Category", Nothing, Nothing, Click("OK"))
        Assert.Equal("Click the category you want in the Response List.", Messages(0))
        ' ListBox2 is the Response List here. It leaves out Getting Started, the current category,
        ' and includes the reserved names.
        Assert.Equal({"Recipes", "INTERNETCOM", "EMAILCOM", "COMMANDFILE", "SOUNDCOM"}, Items(w.ListBox2))
        w.ListBox2.SelectedItem = "Recipes"
        ' Selecting a category writes it to curcat.bal at once, and Current Category then shows
        ' only that name.
        Assert.Equal("""Recipes""", Read("identity/curcat.bal").Trim())
        Apply("Current Category", Nothing, Nothing, Click("OK"))
        Assert.Equal({"Recipes"}, Items(w.ListBox2))
    End Sub

    <Fact>
    Sub W11_CreateLabPasswordRefusesAMismatch()
        Apply("Create Lab Password", Nothing, Nothing)
        Dim pw As Form3 = Application.OpenForms.OfType(Of Form3)().Single()
        ' Form3 opens titled New Password, and mismatched entries leave ltech.bal empty.
        Assert.Equal("New Password", pw.Text)
        pw.TextBox1.Text = "abc"
        pw.TextBox2.Text = "abd"
        Run(Sub() pw.Button1.PerformClick(), Click("OK"))
        Assert.Equal("Password did not match. Try Again.", Messages(0))
        Assert.Equal("", Read("identity/ltech.bal"))
        pw.TextBox1.Text = "Open, sesame "
        pw.TextBox2.Text = "Open, sesame "
        pw.Button1.PerformClick()
        Assert.NotEqual("", Read("identity/ltech.bal").Trim())
        ' The saved value must not be empty and must not contain the password text in any letter
        ' case.
        Assert.DoesNotContain("sesame", Read("identity/ltech.bal").ToLower())
    End Sub

    <Fact>
    Sub W12_AddCategoryRefusesExistingReservedAndEmptyNames()
        ' Existing names are matched ignoring case, Blank counts as reserved, and empty input only
        ' brings up a prompt.
        Apply("Add Category", "recipes", Nothing, Click("OK"))
        Assert.Equal("Sorry, that category already exists...try a different name.", Messages(0))
        Apply("Add Category", "Blank", Nothing, Click("OK"))
        Assert.Equal("Sorry, try a different name, that one is already special to me.", Messages(0))
        Apply("Add Category", "", Nothing, Click("OK"))
        Assert.Equal("Type in the new category name you want to create.", Messages(0))
        Apply("Add Category", "Soups, Stews", Nothing)
        ' A new category gets a folder with ansfiles and perm.bal, its quoted name as the last
        ' line of catfile.bal, and an entry in ListBox2.
        Assert.True(File.Exists("identity/Soups, Stews/ansfiles") And File.Exists("identity/Soups, Stews/perm.bal"))
        Assert.Equal("""Soups, Stews""", IO.File.ReadAllLines("identity/catfile.bal").Last())
        Assert.Contains("Soups, Stews", Items(w.ListBox2))
    End Sub

    <Fact>
    Sub W13_DeleteCategoryAsksAndRefusesReservedCurrentAndEmpty()
        ' Reserved names, the current category and an empty name are refused before any
        ' confirmation is asked. A No answer to the confirmation is followed by one OK.
        Apply("Delete Category", "INTERNETCOM", Nothing, Click("OK"))
        Assert.Equal("You cannot delete this category.", Messages(0))
        Apply("Delete Category", "Getting Started", Nothing, Click("OK"))
        Assert.Equal("You cannot delete the current category, switch categories and try again.", Messages(0))
        Apply("Delete Category", "", Nothing, Click("OK"))
        Assert.Equal("Enter the name of the category you want to delete", Messages(0))
        Apply("Delete Category", "Recipes", Nothing, Click("No"), Click("OK"))
        Assert.True(Directory.Exists("identity/Recipes"))
        Apply("Delete Category", "Recipes", Nothing, Click("Yes"))
        Assert.False(Directory.Exists("identity/Recipes"))
        ' Yes removes the folder and its line in catfile.bal.
        Assert.Equal({"""Getting Started"""}, IO.File.ReadAllLines("identity/catfile.bal"))
    End Sub

    <Fact>
    Sub W14_AddRecordAppendsAPairAndRefusesBadEntries()
        Current("Recipes")
        ' Both boxes are required, and the question must not be typed starting with the User
        ' Selection: heading.
        Apply("Add Record", "", "Knead it.", Click("OK"))
        Assert.StartsWith("Entry requires both", Messages(0))
        Apply("Add Record", "User Selection: bread", "Knead it.", Click("OK"))
        Assert.StartsWith("You do not need to type", Messages(0))
        Apply("Add Record", "Bake ""bread""", "Knead it.")
        ' The file already holds two pairs, so Skip(4) lands on the new pair, with its quotes
        ' written as #'#.
        Assert.Equal({"""Bake #'#bread#'#""", """Knead it."""}, IO.File.ReadAllLines("identity/Recipes/PERM.BAL").Skip(4))
        Assert.Contains("Bake ""bread""", Items(w.ListBox2))
        Current("EMAILCOM")
        ' In EMAILCOM a multi-line response brings up a warning and only its first line is stored.
        ' The pair follows the one already there, so Skip(2).
        Apply("Add Record", "Mail Bob", "bob@example.org" & vbLf & "and more", Click("OK"))
        Assert.StartsWith("You can only have one command", Messages(0))
        Assert.Equal({"""Mail Bob""", """bob@example.org"""}, IO.File.ReadAllLines("identity/EMAILCOM/PERM.BAL").Skip(2))
    End Sub

    <Fact>
    Sub W15_DeleteRecordAsksAndRefusesHeadingOrNoSelection()
        Current("Recipes")
        w.ListBox1.SelectedItem = "Delete Record"
        ' Deletion is refused with no ListBox2 selection and also when the heading line is
        ' selected.
        Run(Sub() w.Button1.PerformClick(), Click("OK"))
        Assert.Equal("Select the item you wish to delete from the Responses List", Messages(0))
        w.ListBox2.SelectedItem = "User Selection:"
        Run(Sub() w.Button1.PerformClick(), Click("OK"))
        Assert.StartsWith("Select the Selection/Response combination", Messages(0))
        w.ListBox2.SelectedItem = "Make tea"
        ' No to the confirmation is followed by an OK, and the pair stays. Yes removes both lines
        ' of the pair and its list entry.
        Run(Sub() w.Button1.PerformClick(), Click("No"), Click("OK"))
        Assert.Contains("Make tea", Read("identity/Recipes/PERM.BAL"))
        w.ListBox2.SelectedItem = "Make tea"
        Run(Sub() w.Button1.PerformClick(), Click("Yes"))
        Assert.Equal({"""Boil an egg""", """Boil it for eight minutes."""}, IO.File.ReadAllLines("identity/Recipes/PERM.BAL"))
        Assert.DoesNotContain("Make tea", Items(w.ListBox2))
    End Sub

    <Fact>
    Sub W16_EditRecordLoadsThePairThenWritesTheChange()
        Current("Recipes")
        IO.File.AppendAllText("identity/Recipes/PERM.BAL", """Prune #'#hard#'#""" & vbCrLf & """In late winter, cut back by a third.""" & vbCrLf)
        w.ListBox1.SelectedItem = "Edit Record"
        ' ListBox2 shows the question without escapes. The first click loads the pair and sets
        ' Label4 to Response To Edit, and the second writes the change in place and sets it back
        ' to New Response.
        w.ListBox2.SelectedItem = "Prune ""hard"""
        Run(Sub() w.Button1.PerformClick())
        Assert.Equal("Response To Edit", w.Label4.Text)
        Assert.Equal("Prune ""hard""", w.TextBox1.Text)
        Assert.Equal("In late winter, cut back by a third.", w.RichTextBox1.Text)
        w.RichTextBox1.Text = "Use ""sharp"" shears."
        Run(Sub() w.Button1.PerformClick())
        Assert.Equal("New Response", w.Label4.Text)
        Assert.Equal({"""Boil an egg""", """Boil it for eight minutes.""", """Make tea""", """Pour hot water over the #'#green#'# tea.""", """Prune #'#hard#'#""", """Use #'#sharp#'# shears."""},
                     IO.File.ReadAllLines("identity/Recipes/PERM.BAL"))
    End Sub

    <Fact>
    Sub W17_EraseCategoryRecordsEmptiesEveryListedFileOnYes()
        Current("Recipes")
        ' No keeps the records and is followed by an OK. Yes empties the listed answer files but
        ' keeps ansfiles itself.
        Apply("Erase Category Records", Nothing, Nothing, Click("No"), Click("OK"))
        Assert.Contains("Boil", Read("identity/Recipes/PERM.BAL"))
        Apply("Erase Category Records", Nothing, Nothing, Click("Yes"))
        Assert.Equal("", Read("identity/Recipes/PERM.BAL"))
        Assert.True(File.Exists("identity/Recipes/ansfiles"))
    End Sub
End Class
