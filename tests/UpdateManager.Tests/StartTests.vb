''' <summary>
''' Checks that the program starts into its start form, that the start form adds a driver from an
''' org file, that reset deletes app data only after Yes, that the org list reads season folders in
''' and out of debug mode, and a few small text and XML helpers. Most tests call TestEnv.Init first,
''' and tests that delete folders or change globals call it again at the end so the next test starts
''' clean. MessageBoxAnswer answers boxes from a timer while a click runs, and Run captures the
''' output of an outside program.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' Starts the built program from a copy of its folder named "2025fall BQF Quiz", with HOME in a
    ''' temporary folder, and reads its window title through xdotool.
    ''' </summary>
    <Fact> Public Sub ProgramStartsFromItsFolderToFrmStart()
        ' A fresh home folder per run, so that Assert.Single on the log files cannot pick up logs
        ' from earlier runs.
        Dim Home As String = Path.Combine(Path.GetTempPath(), "UpdateManager.Start " & Guid.NewGuid.ToString("N"))
        ' The expected window title is built from parts of this folder's name.
        Dim Folder As String = Path.Combine(Home, "2025fall BQF Quiz")
        Directory.CreateDirectory(Folder)
        ' Copies the whole test output folder, which holds the program together with the libraries
        ' it loads.
        For Each F In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(F, Path.Combine(Folder, Path.GetFileName(F)))
        Next
        Dim Psi As New ProcessStartInfo("mono", "UpdateManager.exe") With {.WorkingDirectory = Folder, .UseShellExecute = False}
        Psi.EnvironmentVariables("HOME") = Home
        ' Makes Mono match file paths without regard to case.
        Psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using Prog As Process = Process.Start(Psi)
            Try
                Dim Title As String = ""
                ' Polls up to 120 times, 500 ms apart, so it waits about a minute for the window.
                For Tries = 1 To 120
                    Threading.Thread.Sleep(500)
                    ' The [|] matches a literal bar. getwindowname prints nothing until such a
                    ' window exists, so Title stays empty until then.
                    Title = Run("xdotool", "search --name ""^Update Manager [|]"" getwindowname")
                    If Title <> "" Then Exit For
                Next
                ' The build number from the assembly version appears in the title's version.
                Dim Build As Integer = GetType(FrmStart).Assembly.GetName.Version.Build
                Assert.Equal("Update Manager | BQF | 2025fall." & Build & " - Quiz", Title)
                Dim Logs() As String = Directory.GetFiles(Home, "UpdateManager *.txt", SearchOption.AllDirectories)
                ' Exactly one log must exist under the home folder, in a Logs folder under a
                ' folder named like the install folder.
                Assert.Contains("BrideRex/2025fall BQF Quiz/Logs/", Assert.Single(Logs))
                Assert.Contains("Program started", File.ReadAllText(Logs(0)))
            Finally
                ' Killed in Finally, so the program never outlives a failed assertion.
                Prog.Kill()
            End Try
        End Using
    End Sub

    <Fact> Public Sub StartFormAddsTheOrgFileDriver()
        TestEnv.Init()
        ' The start form turns an "Org X.datadb" file into driver X. For example, "Org
        ' BQF_Sample.datadb" gives "BQF_Sample".
        File.WriteAllText(PathProgFiles & "/Org BQF_Sample.datadb", "")
        Using Frm As New FrmStart
            Frm.Show()
            Assert.Contains("BQF_Sample", FtpDrivers)
        End Using
    End Sub

    <Fact> Public Sub ResetDeletesTheAppDataFolderAfterYesOnly()
        TestEnv.Init()
        Using Frm As New FrmStart
            Frm.Show()
            ' Each answer timer is disposed after its click, so No and Yes are never both live.
            Using Answer = MessageBoxAnswer("No")
                Frm.ButExReset.PerformClick()
            End Using
            Assert.True(Directory.Exists(PathAppData))
            Using Answer = MessageBoxAnswer("Yes")
                Frm.ButExReset.PerformClick()
            End Using
            Assert.False(Directory.Exists(PathAppData))
        End Using
        ' Rebuilds the folders the reset deleted, for the tests that follow.
        TestEnv.Init()
    End Sub

    <Fact> Public Sub DebugModeOrgListsSeasonFoldersAndTakesTheTickedOne()
        TestEnv.Init()
        DebugMode = True
        SystemProgramFilesDirectory = TestEnv.Root & "/Program Files"
        ' The folder prefix uses the program's major version followed by "fall".
        Dim Major As String = Global.UpdateManager.My.MyProject.Application.Info.Version.Major & "fall "
        For Each Name In {"BQF Quiz", "AG Kids", "AG Kids - Copy", "XYZ Other"}
            ' Four folders yield only the rows AG and BQF, in that order.
            Directory.CreateDirectory(SystemProgramFilesDirectory & "/" & Major & Name)
        Next
        ' Cleared, so the final assertion shows that the tick stored the org.
        Global.UpdateManager.My.MySettings.Default.StartOrgcode = ""
        Dim Frm As New FrmOrg
        Frm.Show()
        Assert.Equal({"AG", "BQF"}, Frm.LsvExOrg.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems("Orgcode").Text))
        ' Ticking the AG row closes and disposes the form. Season, org and theme are then taken
        ' from that row's folder, so "AG Kids" gives org AG and theme Kids.
        Frm.LsvExOrg.Items(0).Checked = True
        Assert.True(Frm.IsDisposed)
        Assert.Equal(Major.Trim, Season & SeasonSub)
        Assert.Equal(EnumOrgcodex.AG, OrgCodex)
        Assert.Equal("Kids", Theme)
        Assert.Equal("AG", Global.UpdateManager.My.MySettings.Default.StartOrgcode)
        TestEnv.Init()
    End Sub

    <Fact> Public Sub ComputerIdIsTheComputersName()
        ' Only letters and digits are kept. For example, "my-pc.01" gives "mypc01".
        Assert.Equal(New String(Environment.MachineName.Where(Function(C) Char.IsLetterOrDigit(C)).ToArray), ComputerNameGet)
    End Sub

    ' Shared helpers of ModCommon on plain input.
    <Fact> Public Sub XmlReadReadsTheGivenFileAndXmlRemoveDropsASelfClosingElement()
        TestEnv.Init()
        Dim File As String = PathAppDataTemp & "/Groups.xml"
        FileWriteAllText(File, Join({"<?xml version=""1.0""?>", "<Root>", XmlFormat(1, True, "Node", ""), XmlFormat(2, False, "Name", "A"), XmlFormat(1, False, "Node", ""),
                                     XmlFormat(1, True, "Node", ""), XmlFormat(2, False, "Name", "B"), XmlFormat(1, False, "Node", ""), "</Root>"}, vbCrLf), False)
        ' Each Node element yields one collection of child nodes, and XmlGet reads its Name.
        Assert.Equal({"A", "B"}, XmlRead(File).Select(Function(Nodes) XmlGet(Nodes, "Name")))
        ' The self-closing img is dropped, and the b element goes together with its text "x",
        ' leaving "line two.".
        Assert.Equal("Line one, line two.", XmlRemove("Line one,<img src=""a.png"" /> line <b>x</b>two."))
    End Sub

    <Fact> Public Sub TextHelpersTakeAnEmptyTagOrTextAndALineStart()
        Using Rtx As New RichTextBox With {.Text = "ab" & vbLf & "cd"}
            ' "ab" and the line feed take offsets 0 to 2, so offset 3 falls in the second
            ' paragraph, "cd".
            Assert.Equal("cd", RtxParText(Rtx, 3))
        End Using
        ' An empty filter returns the array unchanged.
        Assert.Equal({"x", "y"}, ArrayFilter({"x", "y"}, "", True, 0))
        Assert.Equal("", DivisionSub(EnumDivision.CMA))
        Using Bmp As New Drawing.Bitmap(1, 1), G As Drawing.Graphics = Drawing.Graphics.FromImage(Bmp), Fnt As New Drawing.Font("DejaVu Sans", 10)
            ' Empty text measures zero height.
            Assert.Equal(0.0F, MeasureTextHeight(G, "", Fnt))
        End Using
    End Sub

    <Fact> Public Sub OrgListsSeasonFoldersOutsideDebugMode()
        TestEnv.Init()
        ' Outside debug mode the folders are read from this directory.
        SystemProgramFilesDirectory = TestEnv.Root & "/Program Files (x86)"
        Directory.CreateDirectory(SystemProgramFilesDirectory & "/" & Global.UpdateManager.My.MyProject.Application.Info.Version.Major & "fall BQF Quiz")
        Using Frm As New FrmOrg
            Frm.Show()
            Assert.Equal("BQF", Assert.Single(Frm.LsvExOrg.Items.Cast(Of ListViewItem)).SubItems("Orgcode").Text)
        End Using
        TestEnv.Init()
    End Sub

    ''' <summary>
    ''' Clicks the button with that text, or OK, on each message box the code shows until disposed.
    ''' </summary>
    Private Function MessageBoxAnswer(Text As String) As Timer
        Dim Tmr As New Timer With {.Interval = 100}
        AddHandler Tmr.Tick, Sub()
                                 For Each Frm In Application.OpenForms.Cast(Of Form).Where(Function(F) F.GetType.Name = "MessageBoxForm").ToList
                                     ' Also clicks OK, so plain information boxes that follow the
                                     ' answer are dismissed too.
                                     For Each But In Frm.Controls.OfType(Of Button).Where(Function(B) B.Text = Text Or B.Text = "OK").ToList
                                         But.PerformClick()
                                     Next
                                 Next
                             End Sub
        Tmr.Start()
        Return Tmr
    End Function

    Private Function Run(Program As String, Args As String) As String
        Dim Psi As New ProcessStartInfo(Program, Args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using P As Process = Process.Start(Psi)
            ' Reads all of the output before WaitForExit, so a full output pipe cannot stall the
            ' child process. Trim drops the trailing newline.
            Dim Out As String = P.StandardOutput.ReadToEnd.Trim
            P.WaitForExit()
            Return Out
        End Using
    End Function

End Class
