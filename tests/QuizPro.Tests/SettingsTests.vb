''' <summary>
''' Start-up settings, the season and org names, and the main window, behind the key check (QpEnv).
''' </summary>
Public Class SettingsTests

    Public Sub New()
        QpEnv.Init()
        SettingsLocal(0, EnumSettingsLocal.VersionCheckFlag).Bool = False
    End Sub

    <Fact>
    Public Sub SettingsStartWritesDefaultsAndKeepsChanges()
        SettingsStart()
        Dim Text As String = IO.File.ReadAllText(SettingsGlobalFile)
        Assert.Contains("AutoVoice=True" & vbCrLf, Text)
        Assert.Contains("Ding=Ding.wav" & vbCrLf, Text)
        IO.File.WriteAllText(SettingsGlobalFile, Text.Replace("AutoVoice=True", "AutoVoice=False"))
        SettingsStart()
        Dim Voice As Boolean = SettingsGlobal(0, EnumSettingsGlobal.AutoVoice).Bool
        IO.File.WriteAllText(SettingsGlobalFile, Text)
        SettingsStart()
        Assert.False(Voice)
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

    ''' <summary>
    ''' The start (QpEnv.Init, as My.Application runs it) writes the settings files; FrmMdi then
    ''' opens with its tool menu.
    ''' </summary>
    <Fact>
    Public Sub StartWritesSettingsFillsRangesAndOpensFrmMdi()
        For Each File As String In {SettingsExceptionFile, SettingsQuesFile, SettingsLocalFile, SettingsGlobalFile, SettingsColorsFile, SettingsFontsFile}
            Assert.True(IO.File.Exists(File), File)
        Next
        Using Mdi As New FrmMdi
            Mdi.Show()
            Assert.True(Mdi.IsMdiContainer)
            Assert.Equal({"Study", "Practice", "Compete", "Test", "Blitz"},
                         Mdi.MnuQuiz.DropDownItems.OfType(Of ToolStripMenuItem).Select(Function(Item) Item.Text.Replace("&", "")))
        End Using
    End Sub

End Class
