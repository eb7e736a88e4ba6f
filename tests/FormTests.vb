Imports System.IO

''' <summary>
''' Drives Form1 as the program builds it: the form is shown, its boxes filled and its buttons
''' clicked. Modal dialogs are answered from a timer that runs inside their message loop.
''' </summary>
Public Class FormTests

    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ''' <summary>Once a dialog is open over Form1, hands it to answer.</summary>
    Private Shared Sub Answer(answer As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread, so its Tick still runs while a modal
        ' dialog's own message loop has control and the test's click call is blocked waiting for
        ' that dialog.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each o As Form In Application.OpenForms
                                   If TypeOf o IsNot Form1 AndAlso o.Visible Then
                                       ' The timer stops before the handler is called, so each
                                       ' Answer handles exactly one dialog; a second dialog needs
                                       ' its own Answer call registered before it opens.
                                       t.Stop()
                                       answer(o)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Matches the button caption exactly and throws from First when no button carries that text,
    ''' so a misspelt caption fails the test instead of leaving the dialog open.
    ''' </summary>
    Private Shared Sub Press(dialog As Form, text As String)
        dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Sub

    Private Function Write(name As String, ParamArray lines() As String) As String
        Dim file As String = Path.Combine(Dir, name)
        ' Test data is written with "|" as a readable column separator and turned into tabs here,
        ' so input files are tab-separated; the returned path is the full file name inside Dir.
        System.IO.File.WriteAllLines(file, lines.Select(Function(l) l.Replace("|", vbTab)))
        Return file
    End Function

    ''' <summary>A shown form with good input files and an empty output folder.</summary>
    Private Function Ready() As Form1
        Dim f As New Form1
        f.Show()
        ' The prefix "T" shows up later in every output name, such as "T RUIS Rooms.txt", and in
        ' keys like KEY_T_3_E2.
        f.TextBox5.Text = "T"
        f.TextBox1.Text = Write("depts.txt",
            "FacultyKey|FacultyName|SchoolKey|SchoolName|DeptKey|DeptName",
            "SCI|Science|PHY|Physics|OPT|Optics",
            "ART|Arts|HIS|History|ANC|Ancient")
        f.TextBox2.Text = Write("rooms.txt",
            "RoomKey|Name|RoomController|Campus|Precinct|Building|RoomType|Notes|Capacity|Area",
            "R1|Lab 1|D_OPT|Main||B1|Lab|x|25|",
            "R2||Unknown||||Lecture|x|0|abc",
            "R3|Hall|D_ANC|North|P2|B3|Lab|x|40|100")
        f.TextBox3.Text = Write("events.txt",
            "EventKey|EventID|EventType|EventOwner|EventSize|RoomKey|Day|Start|Finish|Week",
            "E1|100|Lec|OPT|30|R1|Mon|09:10|10:10|1",
            "E2|101|Lec|OPT|50|R1|Mon|09:20|10:05|1",
            "E3|102|Tut|ANC|0|R3|Tue|22:45|24:00|2",
            "E4|103|Tut|ANC|5||Wed|10:00|11:00|3",
            "E5|104|Tut|ANC|5|R3|Wed|10:00||3",
            "E6|105|Lec|OPT||R1|Thu|09:00|10:00|4")
        f.TextBox4.Text = Directory.CreateDirectory(Path.Combine(Dir, "out")).FullName
        Return f
    End Function

    Private Function Output(name As String) As String()
        ' Reverses the tab change made by Write, so expected lines can be written with "|" just
        ' like the inputs.
        Return System.IO.File.ReadAllLines(Path.Combine(Dir, "out", "T RUIS " & name & ".txt")).Select(Function(l) l.Replace(vbTab, "|")).ToArray()
    End Function

    <Fact>
    Public Sub StartOpensTheWindow()
        Using f As New Form1
            f.Show()
            Assert.Equal("CELCAT RUIS DTI", f.Text)
            Assert.Equal("Ready.......", f.Label6.Text)
            Assert.Equal({">>>", ">>>", ">>>", ">>>", "Start", "Exit"},
                         {f.Button1.Text, f.Button2.Text, f.Button3.Text, f.Button6.Text, f.Button4.Text, f.Button5.Text})
        End Using
    End Sub

    ''' <summary>Clicks a file picker and answers its dialog with file, or cancels it when file is Nothing.</summary>
    Private Shared Function Pick(f As Form1, picker As Button, file As String) As String()
        Answer(Sub(d)
                   If file Is Nothing Then
                       Press(d, "Cancel")
                       Return
                   End If
                   ' Only a control whose runtime type is exactly ComboBox and whose text is still
                   ' empty receives the path; subclasses of ComboBox are skipped.
                   d.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.Text = "").Text = file
                   Press(d, "Open")
               End Sub)
        picker.PerformClick()
        ' The click returns only after the dialog closes, so these four values are the state after
        ' the picker finished.
        Return {f.TextBox1.Text, f.TextBox2.Text, f.TextBox3.Text, f.TextBox4.Text}
    End Function

    <Fact>
    Public Sub DepartmentsPickerFillsItsBoxAndResetsTheOthers()
        Using f As New Form1
            f.Show()
            f.TextBox2.Text = "rooms"
            f.TextBox3.Text = "events"
            ' Cancelling leaves all four boxes exactly as they were before the click.
            Assert.Equal({"", "rooms", "events", ""}, Pick(f, f.Button1, Nothing))
            Dim file As String = Write("depts.txt")
            ' Choosing a file puts placeholder prompts in the two later boxes and sets the output
            ' folder to the folder holding the chosen file, here Dir.
            Assert.Equal({file, "Please Select A CELCAT Rooms File....", "Please Select A CELCAT Events File....", Dir}, Pick(f, f.Button1, file))
        End Using
    End Sub

    <Fact>
    Public Sub RoomsPickerFillsItsBoxAndResetsEvents()
        Using f As New Form1
            f.Show()
            f.TextBox1.Text = "depts"
            f.TextBox3.Text = "events"
            Dim file As String = Write("rooms.txt")
            Assert.Equal({"depts", file, "Please Select A CELCAT Events File....", Dir}, Pick(f, f.Button2, file))
        End Using
    End Sub

    <Fact>
    Public Sub EventsPickerFillsItsBox()
        Using f As New Form1
            f.Show()
            f.TextBox1.Text = "depts"
            f.TextBox2.Text = "rooms"
            Dim file As String = Write("events.txt")
            Assert.Equal({"depts", "rooms", file, Dir}, Pick(f, f.Button3, file))
        End Using
    End Sub

    <Fact>
    Public Sub OutputFolderPickerTakesTheChosenFolder()
        Using f As New Form1
            f.Show()
            f.TextBox4.Text = Dir
            Answer(Sub(d)
                       ' Takes the second child of the tree's first root node, then expands it and
                       ' its first child before searching that child's nodes for the Tag "/tmp".
                       Dim computer As TreeNode = d.Controls.OfType(Of TreeView)().First().Nodes(0).Nodes(1)
                       computer.Expand()
                       computer.Nodes(0).Expand()
                       computer.TreeView.SelectedNode = computer.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Tag.ToString() = "/tmp")
                       Press(d, "OK")
                   End Sub)
            f.Button6.PerformClick()
            Assert.Equal("/tmp", f.TextBox4.Text)
        End Using
    End Sub

    <Fact>
    Public Sub StartWritesTheFourFiles()
        ' Disposing the form at End Using does not affect the checks below, because the files were
        ' written during the click.
        Using f As Form1 = Ready()
            f.Button4.PerformClick()
            Assert.Equal("RUIS Files Successfully Written!", f.Label6.Text)
        End Using
        ' Keys gain F_, S_ and D_ prefixes, and a final Unknown row is appended for every level.
        Assert.Equal({"FacultyKey|FacultyName|SchoolKey|SchoolName|DeptKey|DeptName",
                      "F_SCI|Science|S_PHY|Physics|D_OPT|Optics",
                      "F_ART|Arts|S_HIS|History|D_ANC|Ancient",
                      "F_Unknown Faculty|Unknown Faculty|S_Unknown School|Unknown School|D_Unknown Dept|Unknown Dept"},
                     Output("Org Structure"))
        ' Traced from the inputs: R1's empty Area becomes 50 (2 × capacity 25); R2's capacity 0
        ' becomes 1 and "abc" becomes 2 (2 × 1); R3's area 100 is kept. An empty Precinct takes
        ' the Campus value ("Main") or Unknown.
        Assert.Equal({"RoomKey|Name|RoomController|Campus|Precinct|Building|RoomType|BenchmarkType|Capacity|RoomArea|Bookable|NTUsage",
                      "R1|Lab 1|D_OPT|Main|Main|B1|Lab|Lab|25|50|Y",
                      "R2|Unknown|Unknown Dept|Unknown|Unknown|Unknown|Lecture|Lecture|1|2|Y",
                      "R3|Hall|D_ANC|North|P2|B3|Lab|Lab|40|100|Y"},
                     Output("Rooms"))
        ' Both room types in the rooms file produce one Targets row each, with the same fixed
        ' figures and today's date formatted day first.
        Dim targets As String = "|70|80|2.0|40|100|Created on: " & Format(Date.Now, "dd/MM/yyyy")
        Assert.Equal({"Name|Room Type|RFF|SOF|SqMPerSeat|MaxHrsPW|MaxLoadPerEvent|Comment",
                      "T Targets|Lab" & targets,
                      "T Targets|Lecture" & targets},
                     Output("Targets"))
        ' E1 shares E2's rounded slot and is smaller; E4 has no room, E5 no finish and E6 no size.
        Assert.Equal({"EventKey|EventID|EventType|EventOwner|EventSize|RoomKey|Day|Start|Finish|Week",
                      "KEY_T_3_E2|ID_3_101|Lec|OPT|50|R1|Mon|09:00|10:30|1",
                      "KEY_T_7_E6|ID_7_105|Lec|OPT|1|R1|Thu|09:00|10:00|4",
                      "KEY_T_4_E3|ID_4_102|Tut|ANC|1|R3|Tue|22:30|23:30|2"},
                     Output("Events"))
    End Sub

    <Fact>
    Public Sub StartRefusesBadInputWithAMessageAndWritesNothing()
        ' The cases are: an empty prefix, a prefix containing ':', the rooms box left at its
        ' prompt, and a departments header reading "Name" instead of "FacultyName".
        Dim breaks As New List(Of Action(Of Form1)) From {
            Sub(f) f.TextBox5.Text = "",
            Sub(f) f.TextBox5.Text = "a:b",
            Sub(f) f.TextBox2.Text = "Please Select A CELCAT Rooms File....",
            Sub(f) f.TextBox1.Text = Write("bad.txt", "FacultyKey|Name|SchoolKey|SchoolName|DeptKey|DeptName")}
        For Each break As Action(Of Form1) In breaks
            ' Each case gets a fresh form from Ready, but all cases share the same out folder, so
            ' a file written by one case would also make every later case fail.
            Using f As Form1 = Ready()
                break(f)
                Dim title As String = Nothing
                ' The dialog's title is recorded before it is dismissed, so the assertion can
                ' check it after the click returns.
                Answer(Sub(d)
                           title = d.Text
                           Press(d, "OK")
                       End Sub)
                f.Button4.PerformClick()
                Assert.EndsWith("RUIS Interface", title)
                Assert.Empty(Directory.GetFiles(f.TextBox4.Text))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgram()
        Dim f As New Form1
        ' ended stays True unless the guard fires, so the test passes only when Exit ends
        ' Application.Run within five seconds.
        Dim ended As Boolean = True
        Dim guard As New Timer With {.Interval = 5000, .Enabled = True}
        AddHandler guard.Tick, Sub()
                                   ended = False
                                   ' Closing the form from the guard ends Application.Run, so a
                                   ' broken Exit button fails the test instead of hanging it.
                                   f.Close()
                               End Sub
        ' The click waits for Shown, so Exit is pressed inside the running message loop rather
        ' than before it starts.
        AddHandler f.Shown, Sub() f.Button5.PerformClick()
        Application.Run(f)
        guard.Stop()
        Assert.True(ended)
    End Sub

End Class
