' Holds the program-wide constants and shared globals, and the startup routine that fills those
' globals in. CommonStart works out the run mode from the install folder, then the season, org
' code and theme, then every working folder, which it creates. It also starts the log file and
' records the running build in a shared versions file. The other members are small text helpers
' and a random code generator, and several of them read globals that only CommonStart sets.
' CommonStart must therefore run first: DriversGet needs PathProgFiles and OrgCodex, and
' StringSmartQuotePurge needs the smart-quote fields.
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports ChilkatDotNet2

Partial Module ModCommon

    ''' <summary>
    ''' User codes that other code can compare against to pick out particular users.
    ''' </summary>
    Public Const UserCodeOBNETEC As String = "OBNETEC"
    Public Const UserCodeJGORMAN As String = "JGORMAN"
    Public Const UserCodeBRALATO As String = "BRALATO"
    Public Const UserCodeLANTAVIK As String = "LANTAVIK"
    Public Const PrinterPDF As String = "PrimoPDF"
    ''' <summary>
    ''' Connection settings for three FTP servers. Each server has a host, a user name, a password
    ''' and a path prefix, and the code uses the matching four values together.
    ''' </summary>
    Public Const ConnectTo_BrideRexComFtp_Hostname As String = "ftp.vendor-one.example"
    Public Const ConnectTo_BrideRexComFtp_Username As String = "YOUR_FTP_USERNAME"
    Public Const ConnectTo_BrideRexComFtp_Password As String = "YOUR_FTP_PASSWORD"
    Public Const ConnectTo_BrideRexComFtp_Prefix As String = "/client"
    Public Const ConnectTo_BrideRexNetFtp_Hostname As String = "ftp.vendor-two.example"
    Public Const ConnectTo_BrideRexNetFtp_Username As String = "YOUR_FTP_USERNAME"
    Public Const ConnectTo_BrideRexNetFtp_Password As String = "YOUR_FTP_PASSWORD"
    Public Const ConnectTo_BrideRexNetFtp_Prefix As String = "/ftp"
    Public Const ConnectTo_AlteViaOrgFtp_Hostname As String = "www.league-one.example"
    Public Const ConnectTo_AlteViaOrgFtp_Username As String = "YOUR_FTP_USERNAME"
    Public Const ConnectTo_AlteViaOrgFtp_Password As String = "YOUR_FTP_PASSWORD"
    Public Const ConnectTo_AlteViaOrgFtp_Prefix As String = "/ftp"
    ''' <summary>
    ''' Notice lines that control what text is printed as the copying notice; DuplicationProhibited
    ''' is the start of both DuplicateBrideRex and DuplicationProprietary.
    ''' </summary>
    Public Const DuplicationCmaQuestionWriters As String = "©BrideRex. FOR QUESTION WRITER USE ONLY. Please do not duplicate or distribute."
    Public Const DuplicationProhibited As String = "Please do not copy or scan. Thank you for your cooperation and integrity!"
    Public Const DuplicateBrideRex As String = "©BrideRex - Please do not copy or scan. Thank you for your cooperation and integrity!"
    Public Const DuplicationProprietary As String = "Please do not copy or scan. Thank you for your cooperation and integrity!. Proprietary content. Must be surrendered upon request."
    Public Const DuplicationPermitted As String = "Duplication is permitted within a single group only"
    Public Const Duplication5Users As String = "Duplication is permitted for up to 5 users within a single group only, subject to the terms of the license."
    ''' <summary>
    ''' Left empty until CommonStart sets it to the Tahoma constant.
    ''' </summary>
    Public FontnameDefault As String
    Public Const FontnameWingdings As String = "Wingdings"
    Public Const FontnameWingdings2 As String = "Wingdings 2"
    Public Const FontnameWingdings3 As String = "Wingdings 3"
    Public Const CopyrightPritevio As String = "©AlteVia"
    Public Const CopyrightPrinolor As String = "©PrileNor"
    Public Const CopyrightSelririx As String = "©BrideRex"
    Public Const CopyrightGph As String = "©Gospel Publishing House"
    Public Const FONTNAME_ARIAL As String = "Arial"
    Public Const FONTNAME_ARIALBLACK As String = "Arial Black"
    Public Const FONTNAME_BOOKANTIQUA As String = "Book Antiqua"
    Public Const FONTNAME_CALIBRI As String = "Calibri"
    Public Const FONTNAME_MSSANSSERIF As String = "Microsoft Sans Serif"
    Public Const FONTNAME_SEGOESCRIPT As String = "Segoe Script"
    Public Const FONTNAME_TAHOMA As String = "Tahoma"
    Public Const FONTNAME_TIMESNEWROMAN As String = "Times New Roman"
    Public Const FONTNAME_COURIER As String = "Courier New"
    Public Const FONTNAME_BLACKCHANCERY As String = "BlackChancery"
    ''' <summary>
    ''' Literal HTML tags, kept here so rich text is built from the same spellings everywhere.
    ''' </summary>
    Public Const HtmlBr As String = "<br>"
    Public Const HtmlBoldON As String = "<b>"
    Public Const HtmlBoldOFF As String = "</b>"
    Public Const HtmlItalicON As String = "<i>"
    Public Const HtmlItalicOFF As String = "</i>"
    Public Const HtmlUnderlineON As String = "<u>"
    Public Const HtmlUnderlineOFF As String = "</u>"
    Public Const HtmlBlockON As String = "<Blockquote>"
    Public Const HtmlBlockOFF As String = "</Blockquote>"
    ''' <summary>
    ''' CharSpaceNonbreaking and CharNonbreaking hold the same character, so either one matches text
    ''' written with the other.
    ''' </summary>
    Public Const CharSpaceNonbreaking As String = ChrW(&HA0)
    Public Const CharSpaceThin As String = ChrW(&H2009)
    Public Const CharSpaceHair As String = ChrW(&H200A)
    Public Const CharQuote As String = """"
    Public Const CharSingleSmartQuoteLeft As String = "‘"
    Public Const CharSingleSmartQuoteRight As String = "’"
    ''' <summary>
    ''' CharUndoDelim and CharJeopardySplitter are the same character, and CharBullet and
    ''' CharOtherThanRight are both "}", so code that scans for one of a pair also finds the other.
    ''' </summary>
    Public Const CharUndoDelim As String = "▓"
    Public Const CharParagraph As String = "¶"
    Public Const CharCopyright As String = "©"
    Public Const CharRegistered As String = "®"
    Public Const CharReplaceWithImage As String = "¤"
    Public Const CharRtzDelim As String = "∞"
    Public Const CharNonbreaking As String = ChrW(&HA0)
    Public Const CharDot As String = "•"
    Public Const CharBullet As String = "}"
    Public Const CharEllipsis As String = "…"
    Public Const CharEndnoteMarkBeg As String = "╔"
    Public Const CharEndnoteMarkEnd As String = "╗"
    Public Const CharOtherThanLeft As String = "{"
    Public Const CharOtherThanRight As String = "}"
    Public Const CharJeopardySplitter As String = "▓"
    Public Const CharBonusSplitter As String = "₿"
    Public Const RtzEnd As String = "┤"
    Public Const CharJump As String = "/"
    Public Const CharJumpNotValid As String = "ǁ"
    Public Const CharLetterSeparator As String = "·"
    Public Const DashTwo As String = "--"
    Public Const DashBig As String = "—"
    Public Const DashMed As String = "–"
    Public Const FileElipsesBase As String = "...\"
    ''' <summary>
    ''' A text value in date-literal form, not a Date; callers have to convert it before comparing
    ''' it with dates.
    ''' </summary>
    Public Const DateBlank As String = "#1/1/1900#"
    ''' <summary>
    ''' Fixed widths for index grid columns, grouped by the kind of content each column shows.
    ''' </summary>
    Public Const IndexColWidthCheckbox As Integer = 20
    Public Const IndexColWidthOrgImage As Integer = 32
    Public Const IndexColWidthImage As Integer = 16
    Public Const IndexColWidthImageMid As Integer = 10
    Public Const IndexColWidthImageSlim As Integer = 8
    Public Const IndexColWidthTextNum1 As Integer = 15
    Public Const IndexColWidthTextNum2 As Integer = 25
    Public Const IndexColWidthTextNum3 As Integer = 30
    Public Const IndexColWidthTextNum4 As Integer = 45
    Public Const IndexColWidthTextNum5 As Integer = 50
    Public Const IndexColWidthCategory As Integer = 115
    Public Const IndexColWidthRef As Integer = 65
    Public Const IndexColWidthRefRange As Integer = 110
    ''' <summary>
    ''' Grid column keys. Most of them match the constant's name, but ColNameMyPhrasesEntry is
    ''' "Word/Phrase" and ColNameChaptersSortx is "ColChaptersSortx", so look a key up by its
    ''' constant rather than retyping the text.
    ''' </summary>
    Public Const ColNameTotal As String = "Total"
    Public Const ColNameBackcolor As String = "Backcolor"
    Public Const ColNameCheckbox As String = "Checkbox"
    Public Const ColNameKey As String = "Key"
    Public Const ColNameGuid As String = "Guid"
    Public Const ColNameGuidUsedCount As String = "GuidUsedCount"
    Public Const ColNameCategory As String = "Category"
    Public Const ColNameSeason As String = "Season"
    Public Const ColNameOrgcodex As String = "Orgcodex"
    Public Const ColNameOrgcode As String = "Orgcode"
    Public Const ColNameTheme As String = "Theme"
    Public Const ColNameSort As String = "Sort"
    Public Const ColNameElement As String = "Element"
    Public Const ColNameWordxKey As String = "WordxKey"
    Public Const ColNameOrder As String = "Order"
    Public Const ColNameLocationType As String = "LocationType"
    Public Const ColNameLocation As String = "Location"
    Public Const ColNameEntry As String = "Entry"
    Public Const ColNameLock As String = "Lock"
    Public Const ColNameImage As String = "Image"
    Public Const ColNameImageSortX As String = "ImageSortX"
    Public Const ColNameFilename As String = "Filename"
    Public Const ColNameFile As String = "File"
    Public Const ColNameRange As String = "Range"
    Public Const ColNameQuesMax As String = "QuesMax"
    Public Const ColNameSetsWithQues As String = "SetsWithQues"
    Public Const ColNameCopyright As String = "Copyright"
    Public Const ColNameError As String = "Error"
    Public Const ColNameMessage As String = "Message"
    Public Const ColNameFileLocalFilename As String = "FileLocalFilename"
    Public Const ColNameFileRemoteFilename As String = "FileRemoteFilename"
    Public Const ColNameFileRemotePath As String = "FileRemotePath"
    Public Const ColNameFileRemoteDateTime As String = "FileRemoteDateTime"
    Public Const ColNameAuthor As String = "Author"
    Public Const ColNameQues As String = "Ques"
    Public Const ColNameSize As String = "Size"
    Public Const ColNameVersionRemote As String = "VersionRemote"
    Public Const ColNameVersionRemoteNbr As String = "VersionRemoteNbr"
    Public Const ColNameVersionLocal As String = "VersionLocal"
    Public Const ColNameBreakdownTitle As String = "BreakdownTitle"
    Public Const ColNameBreakdownCode As String = "BreakdownCode"
    Public Const ColNameBreakdownWords As String = "BreakdownWords"
    Public Const ColNameBreakdownVerses As String = "BreakdownVerses"
    Public Const ColNameBreakdownMemorys As String = "BreakdownMemory"
    Public Const ColNameBreakdownNationals As String = "BreakdownNationals"
    Public Const ColNameBreakdownMultis As String = "BreakdownMulti"
    Public Const ColNameBreakdownTotal As String = "BreakdownTotal"
    Public Const ColNameBreakdownKeywordVerses As String = "BreakdownKeywordVerses"
    Public Const ColNameBreakdownKeywords1 As String = "BreakdownKeywords1"
    Public Const ColNameBreakdownKeywords2 As String = "BreakdownKeywords2"
    Public Const ColNameChapterName As String = "ChapterName"
    Public Const ColNameChapterSortX As String = "ChapterSortX"
    Public Const ColNameChapterWords As String = "ChapterWords"
    Public Const ColNameChapterVerseMax As String = "ChapterVerseMax"
    Public Const ColNameChapterMemory As String = "ChapterMemory"
    Public Const ColNameChapterSecondary As String = "ChapterSecondary"
    Public Const ColNameChapterRefxLowHigh As String = "ChapterRefxLowHigh"
    Public Const ColNameMyPhrasesEntry As String = "Word/Phrase"
    Public Const ColNameMyPhrasesOccurs As String = "Occurs"
    Public Const ColNameMyKeywordsEntry As String = "MyKeywordsEntry"
    Public Const ColNameMyKeywordsRef1 As String = "MyKeywordsRef1"
    Public Const ColNameMyKeywordsRef2 As String = "MyKeywordsRef2"
    Public Const ColNameMyKeywordsWordxKey As String = "MyKeywordsWordxKey"
    Public Const ColNameChapters As String = "Chapters"
    Public Const ColNameChaptersSortx As String = "ColChaptersSortx"
    Public Const ColNameDescription As String = "Description"
    Public Const ColNameMax As String = "Max"
    Public Const ColNameDone As String = "Done"
    Public Const ColNameReason As String = "Reason"
    Public Const PathProjectsData As String = "C:\Users\Belvabex\Documents\GARVIRIO Projects\Data"
    Public Const PathProjectsDataBibles As String = "C:\Users\Belvabex\Documents\GARVIRIO Projects\Data\Bibles"
    ''' <summary>
    ''' Folder and file paths filled in by CommonStart; they stay Nothing until it has run.
    ''' </summary>
    Public PathProgFiles As String
    Public PathProgFilesCommonHelp As String
    Public PathProgFilesCommonInstallFiles As String
    Public PathProgFilesCommonInstallFilesSound As String
    Public PathProgFilesCommonSpashBackground As String
    Public PathBracketDrivers As String
    Public PathAppData As String
    Public PathAppDataDatabases As String
    Public PathAppDataDownloads As String
    Public PathAppDataManifests As String
    Public PathAppDataSettings As String
    Public PathAppDataBackups As String
    Public PathAppDataUndo As String
    Public PathAppDataTemp As String
    Public PathAppDataLogs As String
    Public PathDocs As String
    Public StatsFolder As String
    Public PathCurrent As String
    Public FileVersions As String
    Public FileLog As String
    ''' <summary>
    ''' Mode flags shared by the whole program. CommonStart sets DebugMode, DevelopmentMode and
    ''' DemoMode from the install path.
    ''' </summary>
    Public UseOrgForModes As Boolean
    Public AdminModeFromOrg As Boolean
    Public DevelopmentMode As Boolean
    Public DebugMode As Boolean
    Public AdminMode As Boolean
    Public SuperAdminMode As Boolean
    Public DemoMode As Boolean
    Public UserIs As EnumUserIs
    Public ProgressCanceled As Boolean
    Public DemoChapterMax As Integer
    ''' <summary>
    ''' Status bar controls that forms hand over to this module so shared code can show messages and
    ''' progress.
    ''' </summary>
    Public StatusBarSplitButtonCheck As ToolStripSplitButton
    Public StatusBarLabelMessage As ToolStripLabel
    Public StatusBarProgressBar As ToolStripProgressBar
    Public StatusBarLabelProgress As ToolStripLabel

    ''' <summary>
    ''' In development mode this is the letter, without colon, of a ready drive with the matching
    ''' volume label; the last such drive wins, and it stays empty otherwise.
    ''' </summary>
    Public NetworkHardDrive As String = String.Empty
    Public DateTimeNull As Date = "#1/1/0001 12:00:00 AM#"
    Public TimeNull As String = "Mon 12:00 AM"
    Public TopOfPageY As Single = -10
    ''' <summary>
    ''' Empty until CommonStart fills them with Chr(147) and Chr(148); anything that uses them
    ''' before then works with empty strings.
    ''' </summary>
    Public CharSmartQuoteLeft As String = ""
    Public CharSmartQuoteRight As String = ""
    Public GuidNull As New Guid("00000000-0000-0000-0000-000000000000")

    Public ComputerId As String = String.Empty

    Public ProgVersion As String = String.Empty
    Public Season As Integer
    Public SeasonSub As String = String.Empty
    Public OrgCodex As EnumOrgcodex
    Public OrgCodexFamily As EnumOrgcodex
    Public Theme As String = String.Empty
    Public SystemProgramFilesDirectory As String = String.Empty

    ''' <summary>
    ''' One print document created when the module loads and shared by every caller.
    ''' </summary>
    Public PdocGlobal As PrintDocument = New PrintDocument()
    Public AnnouncementsShowing As Boolean

    ''' <summary>
    ''' Proprietary turns on the yearly expiry check. A nonzero OptionalSeason supplies the season,
    ''' sub-season, org code and theme directly, which skips both the org dialog and org detection
    ''' from the folder name. The steps run in order because each one needs the earlier results: the
    ''' mode flags, then season and org, then programName, then paths, demo mode, folders, logging
    ''' and the version record.
    ''' </summary>
    Public Sub CommonStart(ByVal Proprietary As Boolean, Optional ByVal OptionalSeason As Integer = 0, Optional ByVal OptionalSeasonSub As String = "", Optional ByVal OptionalOrgcode As String = "", Optional ByVal OptionalTheme As String = "")

        Dim Brelease As Boolean = False

        ' The lower-cased base directory is tested, so any capitalisation of the projects folder
        ' name turns on DebugMode.
        DebugMode = AppDomain.CurrentDomain.BaseDirectory.ToLower.Contains("garvirio projects")

        ' The backslashes make this match only a whole folder named development somewhere in the
        ' path.
        DevelopmentMode = AppDomain.CurrentDomain.BaseDirectory.ToLower.Contains("\development\")

        If DevelopmentMode Then
            Dim drives = IO.DriveInfo.GetDrives()
            If drives IsNot Nothing Then
                For Each drive In drives
                    If drive.IsReady Then
                        ' Volume labels are compared in upper case, so the label matches in any
                        ' case.
                        If drive.VolumeLabel.ToUpper = "MY BOOK" Then
                            NetworkHardDrive = drive.Name.Substring(0, 1)
                        End If
                    End If
                Next
            End If
        End If

        FontnameDefault = FONTNAME_TAHOMA
        If Proprietary Then
            ' is this program expired?
            Dim DateExpired As Date = "#08/01/" & (Val(My.Application.Info.Version.Major) + 1).ToString & "#"
            If Date.Now > DateExpired Then
                MessageBox.Show("This proprietary software has expired.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            End If
        End If

        ' Set here, not at declaration; VB's Chr maps these codes through the current ANSI code
        ' page.
        CharSmartQuoteLeft = Chr(147)
        CharSmartQuoteRight = Chr(148)

        ' A 64-bit Windows has a separate x86 Program Files folder; when it is absent, the plain
        ' folder is used.
        Dim directoryInfo = New IO.DirectoryInfo("C:\Program Files (x86)")
        If directoryInfo.Exists() Then
            SystemProgramFilesDirectory = directoryInfo.FullName
        Else
            SystemProgramFilesDirectory = "C:\Program Files"
        End If

        If OptionalSeason <> 0 Then
            Season = OptionalSeason
            SeasonSub = OptionalSeasonSub
            OrgCodex = OrgcodeOrgcodex(OptionalOrgcode)
            Theme = OptionalTheme
        Else
            ' Precedence makes this (Not DevelopmentMode) Or DebugMode, so a development run
            ' outside the debug path keeps Season at zero. Only minor version 1 sets a sub-season
            ' ("fall"); minors 0, 2 and 3 leave it empty.
            If Not DevelopmentMode Or DebugMode Then
                Season = My.Application.Info.Version.Major
                Select Case My.Application.Info.Version.Minor
                    Case 0
                    Case 1
                        SeasonSub = "fall"
                    Case 2
                    Case 3
                End Select
            End If
        End If
        ' The install folder, whose name carries season, org and theme in released builds.
        Dim di As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)

        ' This reads as DevelopmentMode Or DebugMode. Such runs without a season argument show the
        ' org dialog modally instead of parsing the folder name.
        If True = DevelopmentMode Or DebugMode Then
            If OptionalSeason = 0 Then
                Dim frmOrgDialog As FrmOrg = FrmOrg
                frmOrgDialog.ShowDialog()
                frmOrgDialog.Dispose()
                frmOrgDialog = Nothing
            End If
        Else
            ' -1 marks the org as not yet found, so the fallback below can tell whether the
            ' folder-name scan matched.
            OrgCodex = -1
            Dim OrgValues As IEnumerator = System.Enum.GetValues(GetType(EnumOrgcodex)).GetEnumerator
            While OrgValues.MoveNext
                Dim OrgCodexValue As EnumOrgcodex = OrgValues.Current
                ' The folder name must start with season, sub-season, org and a trailing space.
                ' For example, "25fall AG Spring" matches AG with season 25 and sub-season "fall",
                ' but a bare "25fall AG" does not, because it has no space after the code.
                If di.Name.StartsWith(Season.ToString & SeasonSub & " " & OrgCodexValue.ToString & " ") Then
                    OrgCodex = OrgCodexValue
                    Exit While
                End If
            End While
            If OrgCodex = -1 Then
                ' Fallback: only the first "St *.datadb" file is used. The second space-separated
                ' word of its edited name is cut at the first underscore, so "AG_x" gives org
                ' "AG". The name must contain a space, or aName(1) is out of range.
                Dim filist1 As System.IO.FileInfo() = di.GetFiles("St *.datadb")
                For Each fi1 As System.IO.FileInfo In filist1
                    Dim aName = FileNameEdit(fi1.Name, True).Split(" "c)
                    Dim orgcodexText As String = aName(1)
                    Dim aOrgcodex = orgcodexText.Split("_"c)
                    Dim orgcode As String = aOrgcodex(0)
                    OrgCodex = OrgcodeOrgcodex(orgcode)
                    Exit For
                Next
            End If
            ' The theme is whatever follows the season and org prefixes; "25fall AG Spring" leaves
            ' "Spring". If a prefix does not match, it stays in place.
            Theme = di.Name
            Theme = StringRemoveStartsWith(Theme, Season.ToString & SeasonSub & " ")
            Theme = StringRemoveStartsWith(Theme, OrgCodex.ToString & " ")
        End If

        ' The theme part trims away when the theme is empty: season 25, no sub-season, org AG
        ' gives "25 AG", and theme "Spring" gives "25 AG Spring".
        Dim programName As String = (Season.ToString & SeasonSub & " " & OrgCodex.ToString & (" " & Theme).TrimEnd)
        ' Build 137 of season 25 fall gives "25fall.137".
        ProgVersion = Season.ToString & SeasonSub & "." & My.Application.Info.Version.Build.ToString

        Select Case ProgId
            Case EnumProgId.ScoreMasterStats
            Case Else
                Select Case OrgCodex
                    ' AG and PH share one family, AG; every other org is its own family.
                    Case EnumOrgcodex.AG, EnumOrgcodex.PH
                        OrgCodexFamily = EnumOrgcodex.AG
                    Case Else
                        OrgCodexFamily = OrgCodex
                End Select
                ' This is a plain substring test on the slash-joined list, so a code is accepted
                ' whenever its text appears anywhere in it, including inside a longer code. An
                ' unsupported org ends the process here.
                If "/BBT/BBB/AG/PH/UPCJR/UPCSR/AACS/MACSA/OVBQ/FM/BQF/MLQ/CMA/NAZ/".Contains(OrgCodex.ToString) = False Then
                    MessageBox.Show("Org control file Not compatible With this program.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                End If
        End Select

        ' Each division of the org is added by name to FtpDrivers, so they are appended to
        ' whatever that list already holds.
        Dim Divisions As List(Of EnumDivision) = DivisionList(OrgCodex, False)
        For Each Division As EnumDivision In Divisions
            FtpDrivers.Add(Division.ToString)
        Next

        ' Brelease is False in this routine, so the first branch runs only in development mode.
        Dim BdevelopOrRelease As Boolean = DevelopmentMode Or Brelease
        Select Case BdevelopOrRelease
            Case True
                Dim InstallTo As String = String.Empty
                If DevelopmentMode Then
                    InstallTo = "C:\Users\Belvabex\Documents\GARVIRIO Projects\Development\" & programName
                Else
                    InstallTo = "C:\Users\Belvabex\Documents\GARVIRIO Projects\" & programName & "\Georg"
                End If
                PathProgFiles = InstallTo & "\Program Files"
                PathDocs = InstallTo & "\Documents"
                PathProgFilesCommonHelp = "C:\Users\Belvabex\Documents\GARVIRIO Projects\Data\Help"
                PathProgFilesCommonInstallFiles = "C:\Users\Belvabex\Documents\GARVIRIO Projects\Data\Install Files"
                PathProgFilesCommonInstallFilesSound = PathProgFilesCommonInstallFiles & "\Sound"
                PathProgFilesCommonSpashBackground = "C:\Users\Belvabex\Documents\GARVIRIO Projects\Graphics\SplashBackground " & Season.ToString & SeasonSub
                PathBracketDrivers = "C:\Users\Belvabex\Documents\GARVIRIO Projects\Data\Bracket Drivers"
            Case Else
                ' release mode
                If DebugMode Then
                    PathProgFiles = SystemProgramFilesDirectory & "\" & programName
                Else
                    ' A normal installed run renames programName to the actual install folder
                    ' name. That name then also sets the documents, app data and all-users folder
                    ' names below.
                    programName = di.Name
                    PathProgFiles = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c)
                End If
                PathProgFilesCommonHelp = PathProgFiles
                PathProgFilesCommonInstallFiles = PathProgFiles
                PathProgFilesCommonInstallFilesSound = PathProgFiles
                PathProgFilesCommonSpashBackground = PathProgFiles
                PathBracketDrivers = PathProgFiles
                PathDocs = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                PathDocs &= "\" & programName
        End Select
        StatsFolder = "\Score-MasterStats Data"

        ' make sure the security key number is good
        Select Case ProgId
            Case EnumProgId.Georg
            Case EnumProgId.QuestionIndex
            ' The range depends on the order of EnumProgId: every program from QuestionWriter
            ' through UpdateManager skips the key check.
            Case EnumProgId.QuestionWriter To EnumProgId.UpdateManager
            Case Else
                SecurityKeyCheck(ProgId)
        End Select

        Dim FileDemoDone As New System.IO.FileInfo(PathProgFiles & "\Text.datadb")
        ' Demo mode is on when the install path contains " demo" or a Text.datadb file sits in the
        ' program folder.
        DemoMode = PathProgFiles.ToLower.IndexOf(" demo") >= 0 Or FileDemoDone.Exists
        If DemoMode Then
            ' The suffix has to be added before the folder is created and PathCurrent is copied
            ' from it, so demo documents stay apart from full-version ones.
            PathDocs &= " DEMO"
            Select Case ProgId
                Case EnumProgId.UpdateManager
                Case EnumProgId.QuestionIndex
                Case Else
                    ' UpdateManager and QuestionIndex skip the chapter limit and the message, so
                    ' DemoChapterMax keeps its earlier value.
                    DemoChapterMax = 3
                    MessageBox.Show("This special demo version only contains " & DemoChapterMax.ToString & " chapters. The full version containing all chapters can be purchased at:" & vbCrLf & vbCrLf & InternetSite(EnumInternetPage.Shop), ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        End If
        My.Computer.FileSystem.CreateDirectory(PathDocs)
        PathCurrent = PathDocs

        ' Per-user app data lives under LocalApplicationData, in a folder named by programName.
        ' CreateDirectory does nothing if a folder already exists, so running this again is
        ' harmless.
        PathAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\BrideRex\" & programName
        My.Computer.FileSystem.CreateDirectory(PathAppData)
        PathAppDataBackups = PathAppData & "\Backups"
        My.Computer.FileSystem.CreateDirectory(PathAppDataBackups)
        PathAppDataDatabases = PathAppData & "\Databases"
        My.Computer.FileSystem.CreateDirectory(PathAppDataDatabases)
        PathAppDataDownloads = PathAppData & "\Downloads"
        My.Computer.FileSystem.CreateDirectory(PathAppDataDownloads)
        PathAppDataLogs = PathAppData & "\Logs"
        My.Computer.FileSystem.CreateDirectory(PathAppDataLogs)
        PathAppDataManifests = PathAppData & "\Manifests"
        My.Computer.FileSystem.CreateDirectory(PathAppDataManifests)
        PathAppDataSettings = PathAppData & "\Settings"
        My.Computer.FileSystem.CreateDirectory(PathAppDataSettings)
        PathAppDataTemp = PathAppData & "\TempFiles"
        My.Computer.FileSystem.CreateDirectory(PathAppDataTemp)
        PathAppDataUndo = PathAppData & "\Undo"
        My.Computer.FileSystem.CreateDirectory(PathAppDataUndo)

        ' Old logs are purged before the new log name is set, so the purge does not depend on the
        ' new file.
        LogFilePurge()
        ' The log name always carries the UpdateManager name, whatever ProgId is. The invariant,
        ' zero-padded time stamp makes the names sort in time order.
        FileLog = PathAppDataLogs & "\" & EnumProgId.UpdateManager.ToString & " " & Date.Now.ToString("yyyy-MM-dd HH-mm-ss", CultureInfo.InvariantCulture) & ExtWithDot(EnumExt.txt)
        LogFileWrite("Program started")

        ComputerId = ComputerNameGet()
        ' The all-users folder is shared by every account on the machine; development runs get a
        ' separate " DEVELOPMENT" folder.
        Dim folderAllUsers As String = "C:\ProgramData\BrideRex\" & programName
        If DevelopmentMode Then
            folderAllUsers &= " DEVELOPMENT"
        Else
            ' does not exist if user is limited
            Dim indexStart As Integer = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData.ToString.IndexOf("BrideRex")
            If indexStart >= 0 Then
                ' The path is cut just after the vendor folder name and programName is appended,
                ' so the folder does not include the product and version subfolders that the
                ' framework path adds.
                folderAllUsers = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData.ToString.Substring(0, indexStart + "BrideRex".Length) & "\" & programName
            End If
        End If
        My.Computer.FileSystem.CreateDirectory(folderAllUsers)
        FileVersions = folderAllUsers & "\Versions" & ExtWithDot(EnumExt.txt)

        ' make sure file was saved with the current version
        Dim FileVersionsCurrent As New System.IO.FileInfo(FileVersions)
        ' If Versions.txt is missing, the alternate file is used, whether or not that one exists
        ' yet.
        If Not FileVersionsCurrent.Exists Then
            FileVersions = folderAllUsers & "\VersionsAlternate" & ExtWithDot(EnumExt.txt)
        End If
        ' The build number saved for this executable is compared with the running build, and only
        ' a difference causes a write.
        Dim appVersionSaved As Integer = FileGetVersionFromSettings(My.Application.Info.AssemblyName & ExtWithDot(EnumExt.exe))
        If appVersionSaved <> My.Application.Info.Version.Build Then
            ' A single-cell settings array holding one integer entry: the executable's file name
            ' as the key and the current build as its value.
            Dim Settings(0, 0) As StructSettings
            With Settings(0, 0)
                .Key = My.Application.Info.AssemblyName & ExtWithDot(EnumExt.exe)
                .Type = EnumSettingsType.Int
                .Int = My.Application.Info.Version.Build
            End With
            ' Failures while saving are swallowed so startup still finishes; the write is simply
            ' tried again on the next start.
            Try
                SettingsSave(EnumSettingsId.Main, FileVersions, Settings)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns one entry per driver file in the program folder. SM and SY look for "St *.datadb"
    ''' and VB and OVBQ for "Org *.datadb", and any other org leaves the pattern empty. Each name
    ''' goes through Truncate, first at the space and then at the dot. The list follows GetFiles
    ''' order, which is not guaranteed to be sorted.
    ''' </summary>
    Public Function DriversGet() As List(Of String)
        Dim DriversList As New List(Of String)
        Dim Pattern As String = String.Empty
        Select Case OrgCodex
            Case EnumOrgcodex.SM, EnumOrgcodex.SY
                Pattern = "St *.datadb"
            Case EnumOrgcodex.VB, EnumOrgcodex.OVBQ
                Pattern = "Org *.datadb"
        End Select
        Dim DiDrivers As New System.IO.DirectoryInfo(PathProgFiles)
        Dim Filist As System.IO.FileInfo() = DiDrivers.GetFiles(Pattern)
        For Each Fibracketdriver As System.IO.FileInfo In Filist
            Dim Driver As String = String.Empty
            Truncate(Fibracketdriver.Name, " ", Driver)
            Driver = Truncate(Driver, ".", "")
            DriversList.Add(Driver)
        Next
        Return DriversList
    End Function

    ''' <summary>
    ''' Everything after the first four characters is the sub-season: "1234fall" gives "fall", and
    ''' an argument of four characters or fewer gives "".
    ''' </summary>
    Public Function SeasonSubFromSeason(Arg As String) As String
        Dim SeasonSub As String = String.Empty
        If Arg.Length > 4 Then
            SeasonSub = Arg.Substring(4)
        End If
        Return SeasonSub
    End Function

    ''' <summary>
    ''' Removes the prefix once, only when Arg starts with it: ("25 AG", "25 ") gives "AG". The
    ''' string StartsWith overload compares by the current culture.
    ''' </summary>
    Public Function StringRemoveStartsWith(ByVal Arg As String, ByVal StartsWith As String) As String
        Dim Text As String = Arg
        If Text.StartsWith(StartsWith) Then
            Text = Text.Substring(StartsWith.Length)
        End If
        Return Text
    End Function

    ''' <summary>
    ''' Stops at the first target found. An empty or Nothing Arg returns False, because VB treats
    ''' Nothing as equal to "". An empty target matches any non-empty Arg.
    ''' </summary>
    Public Function StringContainsAny(ByVal Arg As String, ByVal Targets As String()) As Boolean
        Dim Contained As Boolean
        If Arg <> "" Then
            For Each Target As String In Targets
                If Arg.Contains(Target) Then
                    Contained = True
                    Exit For
                End If
            Next
        End If
        Return Contained
    End Function

    ''' <summary>
    ''' Must run after CommonStart. Before that the double smart-quote fields are empty, and
    ''' String.Replace throws on an empty search string.
    ''' </summary>
    Public Function StringSmartQuotePurge(ByVal Arg As String) As String
        Dim Result As String = Arg
        Result = Result.Replace(CharSmartQuoteLeft, """")
        Result = Result.Replace(CharSmartQuoteRight, """")
        Result = Result.Replace(CharSingleSmartQuoteLeft, "'")
        Result = Result.Replace(CharSingleSmartQuoteRight, "'")
        Return Result
    End Function

    ''' <summary>
    ''' This adds Length - Arg.Length spaces, so "ab" padded to 5 comes back as 5 characters. An
    ''' Arg already as long as Length or longer is returned unchanged.
    ''' </summary>
    Public Function StringPad(ByVal Arg As String, ByVal Length As Integer) As String
        Dim Result As String = Arg
        For I As Integer = Arg.Length To Length - 1
            Result &= " "
        Next I
        Return Result
    End Function

    ''' <summary>
    ''' Each character is added after StringAddDelim has been given the text so far and the
    ''' separator, so where separators appear is decided inside StringAddDelim.
    ''' </summary>
    Public Function StringLetterDividers(ByVal Arg As String) As String
        Dim Text As String = String.Empty
        For Column As Integer = 0 To Arg.Length - 1
            StringAddDelim(Text, CharLetterSeparator)
            Text &= Arg.Substring(Column, 1)
        Next
        Return Text
    End Function

    ''' <summary>
    ''' A CR LF pair becomes two spaces, so the third step brings the doubled spaces down to single
    ''' ones.
    ''' </summary>
    Public Function StringPurgeCRLF(ByVal Arg As String) As String
        Dim Text As String = Arg
        Text = StringReplaceAll(Text, vbCr, " ")
        Text = StringReplaceAll(Text, vbLf, " ")
        Text = StringReplaceAll(Text, "  ", " ")
        Return Text
    End Function

    ' count number of words based on spaces
    Public Function StringWordCount(ByVal Arg As String) As Integer
        ' Empty or Nothing gives 0; otherwise the result is one more than the space count from
        ' IndexOfCount, so any doubled spaces add to the count.
        Dim Result As Integer
        If Arg <> "" Then
            Result = IndexOfCount(Arg, " ") + 1
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Keeps drawing StartsWith plus Length random letters until the code contains no blocked entry
    ''' and is not already in UsedCodes, then adds it to that list. With Length 3 and 24 letters
    ''' there are 13,824 possible codes. The loop has no other exit, so StartsWith must not itself
    ''' contain a blocked entry and the possible codes must not all be used up.
    ''' </summary>
    Public Function AlphaCode(Length As Integer, ByRef UsedCodes As List(Of String), StartsWith As String) As String
        Dim Code As String = String.Empty
        Dim NotAllowed As String() = {"FREE", "ADMIN", "ZZ",
                                      "FUK", "FUCK", "FUC", "FCK", "CUNT", "DICK", "COCK", "PISS", "SHIT", "ASS", "DAMN", "HELL", "PUS"
                                      }
        Do
            Code = StartsWith
            For I As Integer = 1 To Length
                Dim CodeChar As String = AlphaCodeGetChar()
                Code &= CodeChar
            Next I
            Dim NotAllowedFound As Boolean = False
            For Each Disallow As String In NotAllowed
                If Code.Contains(Disallow) Then
                    NotAllowedFound = True
                    Code = ""
                    Exit For
                End If
            Next
            If Not NotAllowedFound AndAlso UsedCodes.Contains(Code) = False Then
                UsedCodes.Add(Code)
                Exit Do
            Else
                Code = ""
            End If
        Loop
        Return Code
    End Function

    Private Function AlphaCodeGetChar() As String
        Dim CodeChar As String = String.Empty
        Do
            Dim CodeValue As Integer = 64 + RandomGet(1, 26)
            Select Case Chr(CodeValue).ToString
                Case "I", "O"
                Case Else
                    CodeChar = Chr(CodeValue).ToString
                    Exit Do
            End Select
        Loop
        Return CodeChar
    End Function

End Module
