''' <summary>
''' Handles Quiz Pro scores: it lists score files in a season folder on an FTP location, turns each
''' filename into a score record, and shows those records in a ListView. QuizProScoresGetRemoteFiles
''' runs every filename through QuizProScoreMapFromFilename, which uses the code converters to turn
''' text codes back into the Target, Style and PostSource enums, and then filters the records by
''' organisation, range code and target. QuizProScoresLsvCols must run before QuizProScoresLsvData,
''' because the data step fills subitems by matching the column names the first step creates from
''' the shared Colname constants. The target lists and the columns shown depend on the current
''' organisation in ModInfo and the program in ProgInfo.
''' </summary>
Module ModQuizPro

#Region "Variables"

  ''' <summary>
  ''' These names serve both as ListView column keys and as the Case labels in QuizProScoresLsvData,
  ''' so changing a value here changes which subitem gets filled; note the PostSource column is
  ''' keyed "Source".
  ''' </summary>
  Public Const ColnameQuizProScoresOrg As String = "Org"
  Public Const ColnameQuizProScoresOrgSortX As String = "OrgSortX"
  Public Const ColnameQuizProScoresRoute As String = "Route"
  Public Const ColnameQuizProScoresFilename As String = "Filename"
  Public Const ColnameQuizProScoresRank As String = "Rank"
  Public Const ColnameQuizProScoresTarget As String = "Target"
  Public Const ColnameQuizProScoresStyle As String = "Style"
  Public Const ColnameQuizProScoresScore As String = "Score"
  Public Const ColnameQuizProScoresWho As String = "Who"
  Public Const ColnameQuizProScoresOrgcode As String = "Orgcode"
  Public Const ColnameQuizProScoresWhen As String = "When"
  Public Const ColnameQuizProScoresSynched As String = "Synched"
  Public Const ColnameQuizProScoresPostSource As String = "Source"
  Public Const ColnameQuizProScoresCheck As String = "Check"

#End Region

  Public Structure StructQuizProRange
    Public Code As String
    Public Title As String
    Public HasData As Boolean
  End Structure

  Public Enum EnumQuizProAction
    Invalid
    Wrong
    Right
    Complete
  End Enum

  Public Enum EnumQuizProAnswerStyle
    QuadWords
    WordBank
  End Enum

  Public Enum EnumQuizProStatus
    Waiting
    Reading
    Halted
  End Enum

  ''' <summary>
  ''' The numeric values of these members appear in text: CompetitionId and the Target subitem
  ''' concatenate the enum itself, so Verses shows as "0", and reordering members changes those
  ''' strings.
  ''' </summary>
  Public Enum EnumQuizProTarget
    Verses
    Memorys
    StudyQuestions
    Questions
    Test
  End Enum

  Public Enum EnumQuizProTool
    Study
    Practice
    Compete
    Blitz
    MyScores
    InternetScores
    Test
    Bibliobee
  End Enum

  ''' <summary>
  ''' Quote is the one style whose score is shown as minutes and seconds and is not inverted in
  ''' ScoreCalc.
  ''' </summary>
  Public Enum EnumQuizProStyle
    Completion
    FullCompletion
    Fitb
    Quote
    QuoteRandom
    Answer
    Question
    Quizmaster
  End Enum

  ''' <summary>
  ''' The parser fills the fields up to Check from the filename, then derives Route, Filename,
  ''' CompetitionId and ScoreCalc; Synched is set by QuizProScoresGetRemoteFiles, and Rank and
  ''' Ignore are not set in this module.
  ''' </summary>
  Public Structure StructQuizProScore
    Public SeasonAndSub As String
    Public RangeCode As String
    Public Target As EnumQuizProTarget
    Public Style As EnumQuizProStyle
    Public Person As Integer
    Public Orgcode As String
    Public Who As String
    Public Score As Long
    Public QuizDateTime As Date
    Public PostSource As EnumQuizProPostSource
    Public Check As Integer

    Public Route As String
    Public Filename As String
    Public CompetitionId As String
    Public ScoreCalc As Integer
    Public Ignore As Boolean
    Public Synched As Boolean
    Public Rank As Integer

  End Structure

  ''' <summary>
  ''' QuizProCodeToPostSource matches filename text against these member names, so renaming a member
  ''' changes which files parse to it.
  ''' </summary>
  Public Enum EnumQuizProPostSource
    Unknown
    DeskWin
    Apple
    Android
  End Enum

#Region "FTP"

  ''' <summary>
  ''' Passing Nothing for TargetOrgcodexs, ValidTargets or ValidCodes turns that filter off, and a
  ''' first orgcodex whose name is "ZZ" also lets every organisation through. Each kept record gets
  ''' Synched = True and the folder as its Route; its SeasonAndSub comes from ModInfo, not from the
  ''' argument.
  ''' </summary>
  Public Function QuizProScoresGetRemoteFiles(ByVal SeasonAndSub As String, ByVal TargetOrgcodexs() As EnumOrgcodex, ByVal ValidTargets As List(Of EnumQuizProTarget), ByVal ValidCodes As List(Of String)) As List(Of StructQuizProScore)
    Dim sResult As New List(Of StructQuizProScore)
    Dim sFolder As String
    Dim iLocation As Integer = EnumFtpConnectTo.BrideRexCom
    Dim lsFiles As List(Of StructFtpFile)

    sFolder = "/Quiz-Pro/" & SeasonAndSub

    ' Lists the remote season folder, for example "/Quiz-Pro/" followed by the SeasonAndSub text,
    ' on the BrideRexCom connection.
    lsFiles = FtpDirFiles(iLocation, sFolder, "", False, False, False)
    For Each sFile As StructFtpFile In lsFiles
      Dim sMap As StructQuizProScore
      Dim iOrgcodex As EnumOrgcodex

      ' A filename that fails to parse still yields a record, with whatever fields were set before
      ' the failure, so it can reach the filters with an empty or default code.
      sMap = QuizProScoreMapFromFilename(sFolder, sFile.RemoteFilename)
      iOrgcodex = OrgcodeOrgcodex(sMap.Orgcode)

      If (TargetOrgcodexs Is Nothing OrElse TargetOrgcodexs(0).ToString = "ZZ") _
        OrElse Array.IndexOf(TargetOrgcodexs, iOrgcodex) >= 0 _
        Then
        If ValidCodes Is Nothing OrElse ValidCodes.Contains(sMap.RangeCode) Then
          If ValidTargets Is Nothing OrElse ValidTargets.Contains(sMap.Target) Then
            If ValidCodes Is Nothing OrElse ValidCodes.Contains(sMap.RangeCode) Then
              sMap.Synched = True
              sResult.Add(sMap)
            End If
          End If
        End If
      End If

    Next sFile

    Return sResult
  End Function

#End Region

#Region "Functions"

#Region "Filename"

  ''' <summary>
  ''' The filename is split on "~" into at least nine parts: org prefix, range code, "Target-Style"
  ''' codes, person, who, score, timestamp, post source and check. Fewer parts, or a style part
  ''' without "-", raise an exception that the Catch swallows, returning the record as filled so
  ''' far.
  ''' </summary>
  Public Function QuizProScoreMapFromFilename(ByVal Route As String, ByVal Filename As String) As StructQuizProScore
    Dim sResult As New StructQuizProScore
    Dim sOrgcode As String
    Dim sTemp As String = String.Empty
    Dim sParts() As String

    Try
      sParts = Filename.Split(New String() {"~"}, StringSplitOptions.None)
      ' Truncate is applied to the first part with "_", and the text it puts in sTemp is used as
      ' the orgcode.
      Truncate(sParts(0), "_", sTemp)
      sOrgcode = sTemp

      Dim sRangeCode As String = sParts(1)

      Dim sTargetCode As String
      Dim sStyleCode As String

      ' This part has the same "VS-QUOT" shape that QuizProTargetAndStyleToCode produces; unknown
      ' codes map to -1 in both converters.
      Dim sCodes() As String = sParts(2).Split("-"c)

      sTargetCode = sCodes(0)
      sStyleCode = sCodes(1)

      ' Val reads any leading number and gives 0 for text with none, so bad person, score or check
      ' parts do not throw.
      Dim iPerson As Integer = Val(sParts(3))
      Dim sWho As String = sParts(4)
      Dim iScore As Long = Val(sParts(5))

      Dim sWhen As String = sParts(6)
      Dim sSource As String = sParts(7)
      Dim iCheck As Integer = Val(sParts(8))

      With sResult
        .SeasonAndSub = ModInfo.SeasonAndSub
        .RangeCode = sRangeCode
        .Target = QuizProCodeToTarget(sTargetCode)
        .Style = QuizProCodeToStyle(sStyleCode)
        .Person = iPerson
        .Orgcode = sOrgcode
        .Who = sWho
        .Score = iScore
        ' The timestamp must have at least 14 characters: year in 0-3, month in 4-5, day in 6-7,
        ' then hours, minutes and seconds in two-digit pairs, read in that fixed order whatever the
        ' culture. A shorter string makes Substring throw and ends the parse here.
        .QuizDateTime = Date.ParseExact(sWhen.Substring(0, 14), "yyyyMMddHHmmss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        .PostSource = QuizProCodeToPostSource(sSource)
        .Check = iCheck

        ' For non-Quote styles the score is inverted, so a higher score gives a smaller value: 250
        ' gives 999749 and 300 gives 999700. Quote keeps the raw value, which QuizProScoreFormat
        ' shows as minutes and seconds.
        If .Style = EnumQuizProStyle.Quote Then .ScoreCalc = .Score Else .ScoreCalc = 999999 - .Score
        .Route = Route
        .Filename = Filename
        ' The enums are concatenated as their numbers, so range "R1" with Verses and Quote gives
        ' "R1~0-3".
        .CompetitionId = .RangeCode & "~" & .Target & "-" & .Style
      End With

    Catch ex As Exception

    End Try

    Return sResult
  End Function

  ''' <summary>
  ''' Any style without a case, including the -1 from an unknown code, returns an empty string.
  ''' </summary>
  Public Function QuizProStyleDescrip(ByVal Style As EnumQuizProStyle) As String
    Dim sResult As String = String.Empty

    Select Case Style
      Case EnumQuizProStyle.Fitb
        sResult = "Fill in the Blanks"

      Case EnumQuizProStyle.Completion
        sResult = "Completion"

      Case EnumQuizProStyle.FullCompletion
        sResult = "Full Completion"

      Case EnumQuizProStyle.Quote
        sResult = "Quote"

      Case EnumQuizProStyle.QuoteRandom
        sResult = "Quote Random"

      Case EnumQuizProStyle.Answer
        sResult = "Answer Completion"

      Case EnumQuizProStyle.Question
        sResult = "Question Completion"

      Case EnumQuizProStyle.Quizmaster
        sResult = "Quizmaster"

      Case Else

    End Select

    Return sResult
  End Function

  ''' <summary>
  ''' A target or style without a case keeps "ZZZ"; Memorys has no case, so Memorys with Quote gives
  ''' "ZZZ-QUOT".
  ''' </summary>
  Public Function QuizProTargetAndStyleToCode(ByVal Target As ModQuizPro.EnumQuizProTarget, ByVal Style As ModQuizPro.EnumQuizProStyle) As String
    Dim sResult As String
    Dim sTarget As String = "ZZZ"
    Dim sStyle As String = "ZZZ"

    Select Case Target
      Case ModQuizPro.EnumQuizProTarget.Verses
        sTarget = "VS"

      Case ModQuizPro.EnumQuizProTarget.StudyQuestions
        sTarget = "SQ"

      Case ModQuizPro.EnumQuizProTarget.Questions
        sTarget = "QU"

      Case ModQuizPro.EnumQuizProTarget.Test
        sTarget = "PT"

    End Select

    Select Case Style
      Case ModQuizPro.EnumQuizProStyle.Completion
        sStyle = "COMP"

      Case ModQuizPro.EnumQuizProStyle.FullCompletion
        sStyle = "FULL"

      Case ModQuizPro.EnumQuizProStyle.Fitb
        sStyle = "FITB"

      Case ModQuizPro.EnumQuizProStyle.Quote
        sStyle = "QUOT"

      Case ModQuizPro.EnumQuizProStyle.QuoteRandom
        sStyle = "QRND"

      Case ModQuizPro.EnumQuizProStyle.Answer
        sStyle = "ANSW"

      Case ModQuizPro.EnumQuizProStyle.Question
        sStyle = "QUES"

      Case ModQuizPro.EnumQuizProStyle.Quizmaster
        sStyle = "QUIZ"

      Case Else
    End Select

    sResult = sTarget & "-" & sStyle

    Return sResult
  End Function

  Public Function QuizProCodeToTarget(ByVal Arg As String) As EnumQuizProTarget
    ' -1 is not a named member, so callers get a value that matches no Target case when the code
    ' is unrecognised.
    Dim sResult As EnumQuizProTarget = -1

    Select Case Arg
      Case "VS"
        sResult = EnumQuizProTarget.Verses

      Case "SQ"
        sResult = EnumQuizProTarget.StudyQuestions

      Case "QU"
        sResult = EnumQuizProTarget.Questions

      Case "PT"
        sResult = EnumQuizProTarget.Test

    End Select

    Return sResult
  End Function

  Public Function QuizProCodeToStyle(ByVal Arg As String) As EnumQuizProStyle
    Dim sResult As EnumQuizProStyle = -1

    Select Case Arg
      Case "COMP"
        sResult = EnumQuizProStyle.Completion

      Case "FULL"
        sResult = EnumQuizProStyle.FullCompletion

      Case "FITB"
        sResult = EnumQuizProStyle.Fitb

      Case "QUOT"
        sResult = EnumQuizProStyle.Quote

      Case "QRND"
        sResult = EnumQuizProStyle.QuoteRandom

      Case "ANSW"
        sResult = EnumQuizProStyle.Answer

      Case "QUES"
        sResult = EnumQuizProStyle.Question

      Case "QUIZ"
        sResult = EnumQuizProStyle.Quizmaster

    End Select

    Return sResult
  End Function

  Public Function QuizProCodeToPostSource(ByVal Arg As String) As EnumQuizProPostSource
    Dim sResult As EnumQuizProPostSource = EnumQuizProPostSource.Unknown
    Dim iSource As EnumQuizProPostSource

    ' Compares the text with each member name in declaration order and stops at the first match;
    ' no match leaves Unknown.
    For Each iSource In [Enum].GetValues(GetType(EnumQuizProPostSource))
      If Arg = iSource.ToString Then
        sResult = iSource
        Exit For
      End If
    Next iSource

    Return sResult
  End Function

#End Region

#Region "Get"

  ''' <summary>
  ''' The order is fixed: Questions first for PH and BQF, Verses always, Memorys unless the
  ''' organisation is PH or the tool is Compete, then StudyQuestions for PH and BQF. For example,
  ''' BQF with Practice gives Questions, Verses, Memorys, StudyQuestions, and PH gives Questions,
  ''' Verses, StudyQuestions.
  ''' </summary>
  Public Function QuizProTargetsGet(ByVal Tool As EnumQuizProTool) As List(Of EnumQuizProTarget)
    Dim sResult As New List(Of EnumQuizProTarget)

    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.PH,
           EnumOrgcodex.BQF
        sResult.Add(EnumQuizProTarget.Questions)

    End Select

    sResult.Add(EnumQuizProTarget.Verses)

    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.PH
      Case Else
        If Tool <> EnumQuizProTool.Compete Then sResult.Add(EnumQuizProTarget.Memorys)
    End Select

    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.PH,
           EnumOrgcodex.BQF
        sResult.Add(EnumQuizProTarget.StudyQuestions)
    End Select

    Return sResult
  End Function

  ''' <summary>
  ''' Group only adds " Group" to StudyQuestions, and Test ignores Plural; other targets get an "s"
  ''' form through StringPlural with a count of 2.
  ''' </summary>
  Public Function QuizProTargetDescrip(ByVal Target As EnumQuizProTarget, ByVal Plural As Boolean, ByVal Group As Boolean) As String
    Dim sResult As String = String.Empty

    Select Case Target
      Case EnumQuizProTarget.Verses
        sResult = "Verse"

      Case EnumQuizProTarget.Memorys
        sResult = "Memory Verse"

      Case EnumQuizProTarget.StudyQuestions
        sResult = "Rapid Fire"
        If Group Then sResult &= " Group"

      Case EnumQuizProTarget.Questions
        sResult = "Question"

      Case EnumQuizProTarget.Test
        sResult = "Practice Test"
        Plural = False

      Case Else

    End Select

    If Plural Then sResult = StringPlural(2, sResult, sResult & "s")

    Return sResult
  End Function

#End Region

#Region "Quiz Pro Scores"

  ''' <summary>
  ''' Columns are cleared first, so calling this again rebuilds the layout. Admin gets a checkbox,
  ''' an Orgcodex column and zero-width Route, Filename and OrgSortX columns that carry data for
  ''' sorting and lookup; other programs get one blank leading column instead.
  ''' </summary>
  Public Sub QuizProScoresLsvCols(LsvEx As ListViewEx)
    LsvEx.SmallImageList = FrmBitmaps.Iml16x16
    LsvEx.Columns.Clear()

    If ProgInfo.Id = EnumProgId.Admin Then
      LsvColAdd(LsvEx, "Checkbox", "", IndexColWidthCheckbox, HorizontalAlignment.Left, -1, False)
      LsvColAdd(LsvEx, "Orgcodex", "", 40, HorizontalAlignment.Left, -1, True)
      LsvColAdd(LsvEx, ColnameQuizProScoresRoute, "", 0, HorizontalAlignment.Left, -1, True)
      LsvColAdd(LsvEx, ColnameQuizProScoresFilename, "", 0, HorizontalAlignment.Left, -1, True)
      LsvColAdd(LsvEx, ColnameQuizProScoresOrgSortX, "", 0, HorizontalAlignment.Left, -1, False)
    Else
      LsvColAdd(LsvEx, "", "", 0, HorizontalAlignment.Left, "", True)
    End If

    LsvColAdd(LsvEx, ColnameQuizProScoresTarget, "", 17, HorizontalAlignment.Left, "", True)
    LsvColAdd(LsvEx, ColnameQuizProScoresStyle, "", 17, HorizontalAlignment.Left, "", True)

    ' Only the QuizPro program shows Rank and the "From" orgcode column, with Score placed before
    ' Who; other programs show Who then Score.
    If ProgInfo.Id = EnumProgId.QuizPro Then
      LsvColAdd(LsvEx, ColnameQuizProScoresRank, ColnameQuizProScoresRank, 45, HorizontalAlignment.Right, "", False)
      LsvColAdd(LsvEx, ColnameQuizProScoresScore, ColnameQuizProScoresScore, 55, HorizontalAlignment.Right, "", False)
      LsvColAdd(LsvEx, ColnameQuizProScoresWho, ColnameQuizProScoresWho, 160, HorizontalAlignment.Left, "", True)
      LsvColAdd(LsvEx, ColnameQuizProScoresOrgcode, "From", 145, HorizontalAlignment.Left, "", False)
    Else
      LsvColAdd(LsvEx, ColnameQuizProScoresWho, ColnameQuizProScoresWho, 160, HorizontalAlignment.Left, "", True)
      LsvColAdd(LsvEx, ColnameQuizProScoresScore, ColnameQuizProScoresScore, 55, HorizontalAlignment.Right, "", False)
    End If

    LsvColAdd(LsvEx, ColnameQuizProScoresWhen, "Date/Time", 190, HorizontalAlignment.Left, "", False)
    LsvColAdd(LsvEx, ColnameQuizProScoresSynched, "", 17, HorizontalAlignment.Left, "", True)

    LsvColAdd(LsvEx, ColnameQuizProScoresPostSource, ColnameQuizProScoresPostSource, 60, HorizontalAlignment.Left, "", False)
    LsvColAdd(LsvEx, ColnameQuizProScoresCheck, ColnameQuizProScoresCheck, 50, HorizontalAlignment.Left, "", False)


  End Sub

  ''' <summary>
  ''' Each column is filled by its name, so the item must already hold a subitem keyed by every
  ''' column name. Only Target, Style, Who and a synched Synched column set an image key, which is
  ''' then applied through LsvSubitem together with the text.
  ''' </summary>
  Public Sub QuizProScoresLsvData(ByRef Lsv As ListView, ByRef Item As ListViewItem, ByVal Score As StructQuizProScore)
    Dim iOrgcodex As EnumOrgcodex = OrgcodeOrgcodex(Score.Orgcode)

    For Each cCol As ColumnHeader In Lsv.Columns
      Dim sImageKey As String = String.Empty

      Select Case cCol.Name

        Case "Orgcodex"
          Item.SubItems(cCol.Name).Text = "֎Orgcodex_" & iOrgcodex.ToString

        Case ColnameQuizProScoresRoute
          Item.SubItems(cCol.Name).Text = Score.Route

        Case ColnameQuizProScoresFilename
          Item.SubItems(cCol.Name).Text = Score.Filename

        Case ColnameQuizProScoresOrg
          Item.SubItems(cCol.Name).Text = Score.Orgcode
          Item.SubItems(cCol.Name).BackColor = OrgcodexColor(iOrgcodex)
          Item.SubItems(cCol.Name).ForeColor = Color.White

        Case ColnameQuizProScoresOrgSortX
          ' Zero-pads the orgcodex number, so 7 becomes "007" and text sorting follows the numeric
          ' order.
          Item.SubItems(cCol.Name).Text = Val(iOrgcodex).ToString("000")

        Case ColnameQuizProScoresTarget
          ' Assigning the enum shows its number, while the image key uses its name, such as
          ' "QuizProTargetVerses".
          Item.SubItems(cCol.Name).Text = Score.Target
          sImageKey = "QuizProTarget" & Score.Target.ToString

        Case ColnameQuizProScoresStyle
          Item.SubItems(cCol.Name).Text = Score.Style
          sImageKey = "QuizProStyle" & Score.Style.ToString

        Case ColnameQuizProScoresRank
          Item.SubItems(cCol.Name).Text = Score.Rank.ToString

        Case ColnameQuizProScoresScore
          Item.SubItems(cCol.Name).Text = ModQuizPro.QuizProScoreFormat(Score)

        Case ColnameQuizProScoresWho
          Item.SubItems(cCol.Name).Text = Score.Who
          sImageKey = "Person" & Score.Person.ToString

        Case ColnameQuizProScoresOrgcode
          Item.SubItems(cCol.Name).Text = Score.Orgcode

        Case ColnameQuizProScoresWhen
          ' The invariant culture gives English day and month names and a 12-hour clock with AM or
          ' PM.
          Item.SubItems(cCol.Name).Text = Score.QuizDateTime.ToString("ddd, MMM dd, yyyy 'at' hh:mm:ss tt", System.Globalization.DateTimeFormatInfo.InvariantInfo)

        Case ColnameQuizProScoresSynched
          ' Unsynched scores leave this subitem's text and image unchanged.
          If Score.Synched Then
            Item.SubItems(cCol.Name).Text = ColnameQuizProScoresSynched
            sImageKey = "FtpSynched"
          End If

        Case ColnameQuizProScoresPostSource
          Item.SubItems(cCol.Name).Text = Score.PostSource.ToString
          sImageKey = ""

        Case ColnameQuizProScoresCheck
          ' Pads to four digits, so 42 shows as "0042".
          Item.SubItems(cCol.Name).Text = Score.Check.ToString("0000")

        Case Else

      End Select

      If sImageKey <> "" Then
        LsvSubitem(Item, cCol.Index, Item.SubItems(cCol.Name).Text, sImageKey)
      End If
    Next cCol
  End Sub

  ''' <summary>
  ''' The Quote score is treated as seconds: 125 gives 2 minutes and 5 seconds, shown as "02:05".
  ''' Other styles show the plain number.
  ''' </summary>
  Private Function QuizProScoreFormat(ByVal Score As StructQuizProScore) As String
    Dim sResult As String = String.Empty
    Dim iMinutes As Integer
    Dim iSeconds As Integer

    If Score.Style = ModQuizPro.EnumQuizProStyle.Quote Then
      iMinutes = CInt(Int(Score.Score / 60))
      iSeconds = Score.Score - (iMinutes * 60)
      sResult = iMinutes.ToString("00") & ":" & iSeconds.ToString("00")
    Else
      sResult = Score.Score.ToString
    End If

    Return sResult
  End Function

#End Region

#End Region

End Module
