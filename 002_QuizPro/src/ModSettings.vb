''' <summary>
''' Settings shared by every quiz: global options and sounds, colours, fonts, and the question
''' files, each kept in its own file in the settings folder. The slots keep fixed numbers (global
''' Division 0, AutoVoice 22 and AutoVoicex 23, font Printed 5); a slot no member names is kept
''' under its number.
''' </summary>
Module ModSettings

    Public Enum EnumSettingsGlobal
        Division
        WrongClick
        Ding
        OhGo
        TimesUp
        ShusshGo1
        ShusshGo2
        ShusshGo3
        GroupApplause
        AutoVoice = 22
        AutoVoicex
        AutoRate
    End Enum

    ''' <summary>
    ''' Text and Keyword1 to Keyword3 are 0 to 3, because a word's keyword level indexes the
    ''' colours directly.
    ''' </summary>
    Public Enum EnumSettingsColors
        Text
        Keyword1
        Keyword2
        Keyword3
        Quote
        VerseHeading
        QuesHeader
        Used0
        HeadingHilite
        Red
        Black
    End Enum

    Public Enum EnumSettingsFonts
        VerseView
        Questions
        Printed = 5
    End Enum

    Public Enum EnumSettingsQues
        FileOfficial
        FileSegs
    End Enum

    Public SettingsGlobal(0, EnumSettingsGlobal.AutoRate) As ModSettingsFile.StructSettings
    Public SettingsGlobalFile As String
    Public SettingsColors(0, EnumSettingsColors.Black) As ModSettingsFile.StructSettings
    Public SettingsColorsFile As String
    Public SettingsFonts(0, EnumSettingsFonts.Printed) As ModSettingsFile.StructSettings
    Public SettingsFontsFile As String
    Public SettingsQues(0, EnumSettingsQues.FileSegs) As ModSettingsFile.StructSettings
    Public SettingsQuesFile As String

    Public Sub SettingsQuesInit()
        SettingsQuesFile = PathAppDataSettings & "\Questions" & ExtWithDot(EnumExt.txt)
        ModSettingsFile.SettingsField(0, SettingsQues, EnumSettingsQues.FileOfficial, ModSettingsFile.EnumSettingsType.Str, "")
        ModSettingsFile.SettingsField(0, SettingsQues, EnumSettingsQues.FileSegs, ModSettingsFile.EnumSettingsType.Str, "")
    End Sub

    ''' <summary>
    ''' Sets the global, colour and font defaults and reads each file over them; a missing file is
    ''' written with the defaults.
    ''' </summary>
    Public Sub SettingsStart()
        SettingsGlobalFile = PathAppDataSettings & "\Global" & ExtWithDot(EnumExt.txt)
        SettingsSlots(SettingsGlobal, GetType(EnumSettingsGlobal), ModSettingsFile.EnumSettingsType.Str, "")
        For Each Sound As EnumSettingsGlobal In {EnumSettingsGlobal.WrongClick, EnumSettingsGlobal.Ding, EnumSettingsGlobal.OhGo, EnumSettingsGlobal.TimesUp,
                                         EnumSettingsGlobal.ShusshGo1, EnumSettingsGlobal.ShusshGo2, EnumSettingsGlobal.ShusshGo3, EnumSettingsGlobal.GroupApplause}
            ModSettingsFile.SettingsField(0, SettingsGlobal, Sound, ModSettingsFile.EnumSettingsType.Str, Sound.ToString & ExtWithDot(EnumExt.wav))
        Next
        ModSettingsFile.SettingsField(0, SettingsGlobal, EnumSettingsGlobal.AutoVoice, ModSettingsFile.EnumSettingsType.Bool, True)
        ModSettingsFile.SettingsField(0, SettingsGlobal, EnumSettingsGlobal.AutoVoicex, ModSettingsFile.EnumSettingsType.Int, 0)
        ModSettingsFile.SettingsField(0, SettingsGlobal, EnumSettingsGlobal.AutoRate, ModSettingsFile.EnumSettingsType.Int, 0)
        ModSettingsFile.SettingsRead(0, SettingsGlobalFile, SettingsGlobal)

        SettingsColorsFile = PathAppDataSettings & "\Colors" & ExtWithDot(EnumExt.txt)
        Dim Colors() As Color = {Color.Black, Color.Red, Color.Blue, Color.Green, Color.DarkGreen, Color.Navy,
                                 Color.DarkBlue, Color.Black, Color.Orange, Color.Red, Color.Black}
        For I As Integer = 0 To Colors.Length - 1
            ModSettingsFile.SettingsField(0, SettingsColors, CType(I, EnumSettingsColors), ModSettingsFile.EnumSettingsType.Color, Colors(I))
        Next
        ModSettingsFile.SettingsRead(0, SettingsColorsFile, SettingsColors)

        SettingsFontsFile = PathAppDataSettings & "\Fonts" & ExtWithDot(EnumExt.txt)
        SettingsSlots(SettingsFonts, GetType(EnumSettingsFonts), ModSettingsFile.EnumSettingsType.Font, New Font(FontnameDefault, 10))
        ModSettingsFile.SettingsField(0, SettingsFonts, EnumSettingsFonts.VerseView, ModSettingsFile.EnumSettingsType.Font, New Font(FONTNAME_ARIAL, 18))
        ModSettingsFile.SettingsField(0, SettingsFonts, EnumSettingsFonts.Questions, ModSettingsFile.EnumSettingsType.Font, New Font(FONTNAME_ARIAL, 14))
        ModSettingsFile.SettingsField(0, SettingsFonts, EnumSettingsFonts.Printed, ModSettingsFile.EnumSettingsType.Font, New Font(FONTNAME_TIMESNEWROMAN, 11))
        ModSettingsFile.SettingsRead(0, SettingsFontsFile, SettingsFonts)
    End Sub

    ''' <summary>
    ''' Gives every slot a key and a default: its member name, or its number where none is named.
    ''' </summary>
    Private Sub SettingsSlots(ByRef Settings(,) As ModSettingsFile.StructSettings, EnumType As Type, Type As ModSettingsFile.EnumSettingsType, Value As Object)
        For I As Integer = 0 To Settings.GetUpperBound(1)
            ModSettingsFile.SettingsField(0, Settings, CType([Enum].ToObject(EnumType, I), [Enum]), Type, Value)
        Next
    End Sub

End Module
