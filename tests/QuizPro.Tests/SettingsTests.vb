''' <summary>
''' Start-up settings, the season and org names, and the main window. Each test starts from what
''' CommonStart sets after the security key check: season 2025 fall, org BQF, paths in a new
''' temporary folder.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "QuizProSettings" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        ModCommon.Season = 2025
        ModCommon.SeasonSub = "fall"
        ModCommon.OrgCodex = EnumOrgcodex.BQF
        FontnameDefault = "Tahoma"
        ProgInfo.Id = EnumProgId.QuizPro
        PathProgFiles = Root
        PathAppData = Root
        PathAppDataSettings = Root & "\Settings"
        PathAppDataDatabases = Root & "\Databases"
        PathDocs = Root & "\Documents"
        PathQuizPro = Root & "\Quiz-Pro"
        For Each Folder As String In {PathAppDataSettings, PathAppDataDatabases, PathDocs, PathQuizPro}
            Directory.CreateDirectory(Folder)
        Next
        SettingsLocalInit()
        SettingsLocal(0, EnumSettingsLocal.VersionCheckFlag).Bool = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub

    <Fact>
    Public Sub SettingsStartWritesDefaultsAndKeepsChanges()
        SettingsStart()
        For Each File As String In {SettingsGlobalFile, SettingsColorsFile, SettingsFontsFile}
            Assert.True(IO.File.Exists(File), File)
        Next
        Dim Text As String = IO.File.ReadAllText(SettingsGlobalFile)
        Assert.Contains("AutoVoice=True" & vbCrLf, Text)
        Assert.Contains("Ding=Ding.wav" & vbCrLf, Text)
        IO.File.WriteAllText(SettingsGlobalFile, Text.Replace("AutoVoice=True", "AutoVoice=False"))
        SettingsStart()
        Assert.False(SettingsGlobal(0, Settings1k.AutoVoice).Bool)
        Assert.Equal(Drawing.Color.Red.ToArgb, SettingsColors(0, EnumSettingsColors.Keyword1).Color.ToArgb)
    End Sub

    ''' <summary>
    ''' The code reads some slots by number and indexes colours by keyword level; every slot needs
    ''' a key, and every font slot a font, for the files and the RTF font table.
    ''' </summary>
    <Fact>
    Public Sub SlotsReadByNumberHoldTheirSettings()
        SettingsStart()
        Assert.Equal("Division", SettingsGlobal(0, 0).Key)
        Assert.Equal("AutoVoice", SettingsGlobal(0, 22).Key)
        Assert.Equal("AutoVoicex", SettingsGlobal(0, 23).Key)
        Assert.Equal("9", SettingsGlobal(0, 9).Key)
        Assert.Equal("Printed", SettingsFonts(0, 5).Key)
        Assert.NotNull(SettingsFonts(0, 3).Font)
        Assert.Equal({"Text", "Keyword1", "Keyword2", "Keyword3"}, Enumerable.Range(0, 4).Select(Function(I) SettingsColors(0, I).Key))
    End Sub

    <Fact>
    Public Sub ModInfoAndCommonStartShareOneValue()
        Assert.Equal("2025fall", ModInfo.SeasonAndSub)
        ModInfo.Orgcodex = EnumOrgcodex.NAZ
        Assert.Equal(EnumOrgcodex.NAZ, ModCommon.OrgCodex)
        Assert.Equal("2025fall_NAZ~", FtpStartsWithSeasonAndOrgcode())
        Assert.Same(FtpDrivers, ModInfo.Drivers)
    End Sub

    <Fact>
    Public Sub FrmMdiHasAToolMenuAndTheStatusBar()
        Using Mdi As New FrmMdi
            Assert.True(Mdi.IsMdiContainer)
            Assert.Equal({"Study", "Practice", "Compete", "Test", "Blitz"},
                         Mdi.MnuQuiz.DropDownItems.OfType(Of ToolStripMenuItem).Select(Function(Item) Item.Text.Replace("&", "")))
            Mdi.Show()
            UpdateMessage(True, "Ready")
            Assert.Equal("Ready", Mdi.TsslMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PracticeMenuOpensFrmStartForPractice()
        Dim Tool As EnumQuizProTool = -1
        Dim Title As String = String.Empty
        SettingsStart()
        Using Mdi As New FrmMdi, Tick As New Timer With {.Interval = 50}
            AddHandler Tick.Tick, Sub()
                                      Dim Start As FrmStart = Application.OpenForms.OfType(Of FrmStart).FirstOrDefault
                                      If Start IsNot Nothing AndAlso Start.Visible Then
                                          Tool = Start.PublicTool
                                          Title = Start.PublicTitle
                                          Start.DialogResult = DialogResult.Cancel
                                      End If
                                  End Sub
            Mdi.Show()
            Tick.Start()
            Mdi.MnuPractice.PerformClick()
            Assert.Equal(EnumQuizProTool.Practice, Tool)
            Assert.Equal("Practice", Title)
            Assert.Empty(Mdi.MdiChildren)
        End Using
    End Sub

End Class
