Imports System.IO
Imports System.Net
Imports System.Net.Mail
Partial Module ModCommon

#Region "Divisions"
    ''' <summary>
    ''' Membership is tested against the global OrgCodexFamily, not the Orgcodex argument, which
    ''' only drives the "_ALL" exclusion and the FM early stop. Values come in the order GetValues
    ''' gives them, which is ascending by underlying value.
    ''' </summary>
    Public Function DivisionList(Orgcodex As EnumOrgcodex, IncludeAll As Boolean) As List(Of EnumDivision)
        DivisionList = New List(Of EnumDivision)
        For Each Division As EnumDivision In [Enum].GetValues(GetType(EnumDivision))
            ' UPCSR_M90 is passed over by this empty branch and never listed, whatever the
            ' organization.
            If Division = EnumDivision.UPCSR_M90 Then
            Else
                ' A value is kept when its name equals the family name or starts with it plus an
                ' underscore, so a family named UPCSR keeps UPCSR_Experienced but not UPCSRX.
                If Division.ToString = OrgCodexFamily.ToString Or Division.ToString.StartsWith(OrgCodexFamily.ToString & "_") Then
                    ' Names containing the argument's name plus "_ALL", such as "FM_ALL" for
                    ' Orgcodex FM, are left out unless IncludeAll is set; the Contains test is
                    ' case-sensitive.
                    If IncludeAll Or Not Division.ToString.Contains(Orgcodex.ToString & "_ALL") Then
                        DivisionList.Add(Division)
                    End If
                End If
                ' For FM the loop stops as soon as the list holds one division, so FM gets at most
                ' one entry.
                If Orgcodex = EnumOrgcodex.FM And DivisionList.Count = 1 Then Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Matching ignores case and accepts either the full enum name or the short name that follows
    ''' the current global OrgCodex prefix; with OrgCodex UPCSR, "experienced" returns
    ''' UPCSR_Experienced. An empty Arg or no match returns None.
    ''' </summary>
    Public Function DivisionFromString(Arg As String) As EnumDivision
        DivisionFromString = EnumDivision.None
        If Arg = "" Then Exit Function

        For Each Division As EnumDivision In [Enum].GetValues(GetType(EnumDivision))
            ' The first value in GetValues order that matches wins, so a short name shared by
            ' several values resolves to the lowest one.
            If Arg.ToUpper = Division.ToString.ToUpper Or OrgCodex.ToString.ToUpper & "_" & Arg.ToUpper = Division.ToString.ToUpper Then Return Division
        Next
    End Function

    Public Function DivisionSub(Division As EnumDivision) As String
        Dim Parts() As String

        DivisionSub = String.Empty

        ' Only the text between the first and second underscore is kept, so "A_B_C" gives "B", and
        ' a name without an underscore gives an empty string.
        Parts = Division.ToString.Split("_")
        If Parts.Length > 1 Then DivisionSub = Parts(1)
    End Function

    ''' <summary>
    ''' Only AG, UPCSR and UPCJR have a main division; every other organization gets None.
    ''' </summary>
    Public Function DivisionMain() As EnumDivision
        DivisionMain = EnumDivision.None

        Select Case OrgCodex
            Case EnumOrgcodex.AG
                DivisionMain = EnumDivision.AG_TBQ
            Case EnumOrgcodex.UPCSR
                DivisionMain = EnumDivision.UPCSR_Experienced
            Case EnumOrgcodex.UPCJR
                DivisionMain = EnumDivision.UPCJR_Junior
        End Select
    End Function

    ''' <summary>
    ''' EnumDivision to String.
    ''' </summary>
    ''' <param name="Division">The enum value for the division</param>
    ''' <param name="Base">True to return the division name without the org code prefix. False to return the description for the org code.</param>
    ''' <returns>String for the division</returns>
    Public Function DivisionDescrip(Division As EnumDivision, Base As Boolean, RollUp As Boolean) As String
        DivisionDescrip = String.Empty

        If Base Then
            ' Only the prefix of the current global OrgCodex is removed: with OrgCodex UPCSR,
            ' UPCSR_Experienced gives "Experienced", while a division of another organization
            ' keeps its full name.
            DivisionDescrip = Division.ToString.Replace(OrgCodex.ToString & "_", "")
        Else
            Select Case OrgCodex
                Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                    ' Roll-up maps just the four listed divisions to "Junior" or "Senior"; any
                    ' other division leaves the result empty.
                    If RollUp Then 'roll up = to rollup to the base class (Alpha, Beta General)
                        Select Case Division
                            Case EnumDivision.UPCJR_Junior, EnumDivision.UPCJR_Beginner
                                DivisionDescrip = "Junior"
                            Case EnumDivision.UPCSR_Intermediate, EnumDivision.UPCSR_Experienced
                                DivisionDescrip = "Senior"
                        End Select
                    Else
                        ' Everything after the first underscore is kept, so a name without an
                        ' underscore comes back whole because IndexOf gives -1 and the substring
                        ' starts at 0.
                        DivisionDescrip = Division.ToString.Substring(Division.ToString.IndexOf("_") + 1)
                        If DivisionDescrip = "" Then
                            DivisionDescrip = OrgCodex.ToString
                        End If
                    End If
                ' FM names only its Alpha and Omega divisions; other divisions and organizations
                ' without a case here return an empty string.
                Case EnumOrgcodex.FM
                    Select Case Division
                        Case EnumDivision.FM_Alpha
                            DivisionDescrip = "Free Methodist Alpha"
                        Case EnumDivision.FM_Omega
                            DivisionDescrip = "Free Methodist Omega"
                    End Select
                Case EnumOrgcodex.CMA
                    Select Case Division
                        Case EnumDivision.CMA
                            DivisionDescrip = "from BQ Leadership Team"
                        Case Else
                            ' The recursive call with Base True supplies the prefix-stripped
                            ' division name, so the result reads "from" followed by that name.
                            DivisionDescrip = "from " & DivisionDescrip(Division, True, False)
                    End Select
            End Select
        End If
    End Function
#End Region

#Region "Security"
    ''' <summary>
    ''' The key is the season's multiplier times the sum of the character codes of the season text,
    ''' the organization name and the program name. For instance, a text "AB" under multiplier 730
    ''' would give (65 + 66) * 730 = 95630.
    ''' </summary>
    Public Function SecurityKeyCalc(SeasonTemp As String, OrgCodexTemp As EnumOrgcodex, ProgidTemp As EnumProgId) As String
        Dim ArgSeason As Double
        Dim Multi As Integer
        Dim Temp As String
        Dim Total As Long

        ' Val reads the leading number of the text, so only that number selects the multiplier.
        ArgSeason = Val(SeasonTemp)
        Select Case ArgSeason
            Case 2010
                Multi = 361
            Case 2011
                Multi = 999
            Case 2012
                Multi = 111
            Case 2013
                Multi = 730
            Case 2014
                Multi = 920
            Case 2015
                Multi = 555
            Case 2016
                Multi = 123
            Case 2017
                Multi = 789
            Case 2018
                Multi = 692
            Case 2019
                Multi = 194
            Case 2020
                Multi = 278
            Case 2021
                Multi = 954
            Case 2022
                Multi = 398
            Case 2023
                Multi = 487
            Case 2024
                Multi = 189
            Case 2025
                Multi = 730
            Case 2098, 2099
                Multi = 999 'used for testing
            Case Else
                ' A season missing from the table shows this message, and End then stops the whole
                ' process at once.
                MessageBox.Show("Add new random security key.")
                End
        End Select

        ' SeasonTemp is used exactly as passed, so SecurityKeyCheck's integer Season is turned
        ' into its digits here.
        Temp = SeasonTemp & OrgCodexTemp.ToString & ProgidTemp.ToString
        Total = 0
        For Each ArgTemp In Temp
            Total += Asc(ArgTemp) * Multi
        Next
        SecurityKeyCalc = Total.ToString
    End Function

    Public Sub SecurityKeyCheck(Progid As EnumProgId)
        Dim Filepath As FileInfo
        Dim Template As String
        Dim SeasonTemp As String
        Dim Lista() As String

        SeasonTemp = String.Empty
        ' The key file sits in PathProgFiles, named by FileWithOrgcode from "SecurityKey" plus the
        ' program name, with a .txt extension.
        Filepath = New FileInfo(PathProgFiles & "\" & FileWithOrgcode("SecurityKey" & Progid.ToString) & ExtWithDot(EnumExt.txt))
        If Filepath.Exists() Then
            Template = SecurityKeyCalc(Season, OrgCodex, Progid)
            With My.Computer.FileSystem
                ' The file holds three fields split on Chr(126): season, organization code and
                ' key, in that order; empty fields are removed by the split.
                Lista = .ReadAllText(Filepath.FullName).Split(New String() {Chr(126)}, StringSplitOptions.RemoveEmptyEntries)
            End With
            ' The checks run in order season, organization, key, and only the first failure is
            ' reported.
            Select Case True
                ' The season field is compared as a number, so "2025" and "2025.0" both match
                ' season 2025.
                Case CDbl(Lista(0)) <> Season
                    SeasonTemp = "Invalid security key season."
                Case Lista(1) <> OrgCodex.ToString
                    SeasonTemp = "Invalid security key OrgCode."
                Case Lista(2) <> Template
                    SeasonTemp = "Invalid security key."
            End Select
        Else
            SeasonTemp = "Security key file not found:" & vbNewLine & vbNewLine & Filepath.FullName
        End If

        ' Any failure, including a missing file, shows the message and then ends the program.
        If SeasonTemp <> "" Then
            MessageBox.Show(SeasonTemp, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End If
    End Sub

#End Region

#Region "INI"
    ''' <summary>
    ''' Returns the lines of the section whose header line equals Tag, ignoring case, so Tag must
    ''' include its brackets, for example "[Settings]". A missing file, a missing tag or an empty
    ''' section gives Nothing.
    ''' </summary>
    Public Function IniRead(File As String, Tag As String) As String()
        Dim IniFile As FileInfo
        Dim Lines() As String
        Dim Index As Integer
        Dim Found As Boolean

        Dim Result() As String = Nothing

        IniFile = New FileInfo(File)
        If IniFile.Exists Then
            ' Blank lines are dropped by the split, so every line has a first character for the
            ' bracket test below.
            Lines = My.Computer.FileSystem.ReadAllText(File).Split(New String() {vbNewLine}, StringSplitOptions.RemoveEmptyEntries)

            For Each Line As String In Lines
                Select Case True
                    ' The header test comes before the bracket test, so the header line itself,
                    ' which also starts with "[", turns collection on rather than ending it.
                    Case Line.ToUpper = Tag.ToUpper
                        Found = True
                    Case Line.Substring(0, 1) = "["
                        If Found Then Exit For
                    Case Found
                        ' The array grows by one element per collected line; lines before the
                        ' header are ignored and the next "[" line ends the section.
                        ReDim Preserve Result(Index)
                        Result(Index) = Line
                        Index += 1
                End Select
            Next
        End If
        IniRead = Result
    End Function
#End Region

#Region "Status bar"
    ''' <summary>
    ''' The controls are kept in module fields that UpdateMessage and UpdateProgress write to later.
    ''' The split button is replaced only when one is given, while the other three are always
    ''' overwritten and must not be Nothing, because they are cleared just below.
    ''' </summary>
    Public Sub StatusBarInit(ByRef StatusBarSplitButtonCheckTemp As ToolStripSplitButton, ByRef StatusBarLabelMessageTemp As ToolStripLabel, ByRef StatusBarProgressBarTemp As ToolStripProgressBar, ByRef StatusBarLabelProgressTemp As ToolStripLabel)
        If StatusBarSplitButtonCheckTemp IsNot Nothing Then StatusBarSplitButtonCheck = StatusBarSplitButtonCheckTemp
        StatusBarLabelMessage = StatusBarLabelMessageTemp
        StatusBarProgressBar = StatusBarProgressBarTemp
        StatusBarLabelProgress = StatusBarLabelProgressTemp

        StatusBarLabelMessage.Text = ""
        StatusBarProgressBar.Visible = False
        StatusBarLabelProgress.Text = ""
    End Sub

    Public Function MessageText(Arg As String) As String
        Dim MessageId As EnumMessage
        MessageText = String.Empty

        ' Numeric text up to 1000 is taken as an EnumMessage id: None gives an empty string and
        ' any other id its enum name plus "...". Larger numbers and ordinary text are returned
        ' unchanged.
        If IsNumeric(Arg) AndAlso CDbl(Arg) <= 1000 Then
            MessageId = CInt(Val(Arg))
            Select Case MessageId
                Case EnumMessage.None
                Case Else
                    MessageText = MessageId.ToString & "..."
            End Select
        Else
            MessageText = Arg
        End If
    End Function

    ''' <summary>
    ''' Nothing happens until StatusBarInit has set the label. The cursor is saved first and put
    ''' back afterwards, so a DoEvents here cannot leave a different cursor showing.
    ''' </summary>
    Public Sub UpdateMessage(ShowFlag As Boolean, Message As String, Optional DoEventsFlag As Boolean = True)
        If ShowFlag AndAlso StatusBarLabelMessage IsNot Nothing Then
            Dim Current = Cursor.Current
            Message = MessageText(Message)
            ' The label is written and DoEvents run only when the text changes, so repeating the
            ' same message costs no repaint.
            If Message <> StatusBarLabelMessage.Text Then
                StatusBarLabelMessage.Text = Message
                StatusBarLabelMessage.Visible = True
                If DoEventsFlag Then Application.DoEvents()
            End If
            UpdateCursor(True, Current)
        End If
    End Sub

    Public Sub UpdateProgress(ShowFlag As Boolean, Current As Long, Optional Max As Long = 0, Optional Message As String = "")
        Dim Percent As Single

        If ShowFlag Then
            If StatusBarProgressBar IsNot Nothing Then
                If Current > 0 And Max > 0 Then
                    ' Current 30 of Max 120 gives 25; when either value is 0 the percentage stays
                    ' 0, and anything above 100 is capped below.
                    Percent = Current / Max * 100
                End If
                If Percent > 100 Then Percent = 100
                ' Percent is converted to the bar's integer Value on assignment.
                If Percent <> StatusBarProgressBar.Value Then StatusBarProgressBar.Value = Percent
                ' A Max of 0, the default, hides the bar; any other Max shows it.
                If Max = 0 Then
                    StatusBarProgressBar.Visible = False
                Else
                    StatusBarProgressBar.Visible = True
                End If
            End If

            If StatusBarLabelProgress IsNot Nothing Then
                ' A non-empty message replaces the label text, and a call with Current 0 and no
                ' message clears it; other calls leave the label alone.
                If (Message <> "" Or Current = 0) AndAlso Message <> StatusBarLabelProgress.Text Then
                    StatusBarLabelProgress.Text = Message
                    StatusBarLabelProgress.Visible = True
                End If

                If StatusBarProgressBar IsNot Nothing Or StatusBarLabelProgress IsNot Nothing Then
                    Dim CursorCurrent = Cursor.Current
                    ' DoEvents lets the bar and label repaint during long work, and the saved
                    ' cursor is restored afterwards.
                    Application.DoEvents()
                    UpdateCursor(True, CursorCurrent)
                End If
            End If
        End If
    End Sub

    Public Sub UpdateCursor(ShowFlag As Boolean, CursorCurrent As Cursor)
        ' The cursor is assigned only when it differs, which avoids needless cursor changes on
        ' every status update.
        If ShowFlag And Cursor.Current <> CursorCurrent Then Cursor.Current = CursorCurrent
    End Sub
#End Region

#Region "Text"
    ''' <summary>
    ''' Empty text returns 0. A single space is measured with the default format because the
    ''' typographic format does not count trailing spaces.
    ''' </summary>
    Public Function MeasureTextWidth(g As Graphics, Arg As String, FontTemp As Font) As Single
        Select Case Arg
            Case ""
            Case " "
                MeasureTextWidth = g.MeasureString(Arg, FontTemp).Width
            Case Else
                ' A trailing space is moved to the front, so "ab " is measured as " ab" and its
                ' width is still counted.
                If Arg.Substring(Arg.Length - 1) = " " Then Arg = " " & Arg.TrimEnd
                Dim ranges(0) As CharacterRange
                ranges(0) = New CharacterRange(0, Arg.Length)
                Dim sf As StringFormat = StringFormat.GenericTypographic
                sf.SetMeasurableCharacterRanges(ranges)
                ' The very large width limit keeps the text on one line, so only its unwrapped
                ' width is returned.
                MeasureTextWidth = g.MeasureString(Arg, FontTemp, 9999999, sf).Width
        End Select
    End Function

    Public Function MeasureTextHeight(ByRef g As System.Drawing.Graphics, Arg As String, FontTemp As Font) As Single
        Dim Textheight As Single
        Dim Textwidth As Single

        Textwidth = 0

        ' Width and height come from one MeasureText call; the width is discarded.
        MeasureText(g, Arg, FontTemp, Textwidth, Textheight)
        Return Textheight
    End Function

    Public Sub MeasureText(ByRef g As Graphics, Arg As String, TempFont As Font, ByRef Textwidth As Single, ByRef Textheight As Single)
        Dim Size As SizeF

        If Arg = " " Then
            Size = g.MeasureString(Arg, TempFont)
            Textwidth = Size.Width
        Else
            ' Text ending in a space is trimmed at both ends and given one leading space, so "  ab
            ' " is measured as " ab".
            If Arg.EndsWith(" ") Then Arg = " " & Arg.Trim
            Size = g.MeasureString(Arg, TempFont, Int32.MaxValue, StringFormat.GenericTypographic)
            Textwidth = Size.Width
        End If
        ' The 0.05 is added to every width, including that of a single space.
        Textwidth += 0.05
        Textheight = Size.Height
    End Sub

    Public Sub DrawStringShrink(g As Graphics, Arg As String, InFont As Font, InBrush As Brush, Rect As Rectangle, Sf As StringFormat, Gap As Single)
        Dim FontNew As Font
        Dim FontSize As Single
        Dim TextSize As SizeF

        FontSize = InFont.Size
        ' The size drops by 0.25 per try until the text fits inside Rect less Gap in both
        ' directions; a 12-point font that does not fit is tried again at 11.75, 11.5 and so on.
        Do
            FontNew = New Font(InFont.Name, FontSize, InFont.Style)
            TextSize = g.MeasureString(Arg, FontNew)
            If TextSize.Width <= Rect.Width - Gap And TextSize.Height <= Rect.Height - Gap Then Exit Do
            FontSize -= 0.25
        Loop

        ' The text is drawn with the last font tried, the first size that fits.
        g.DrawString(Arg, FontNew, InBrush, Rect, Sf)
    End Sub

    Public Function ProgTitle() As String
        Dim IncludeOrgCode = False

        ProgTitle = String.Empty

        Select Case True
            Case IncludeOrgCode And OrgcodexIn(EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR)
                ProgTitle = "Learn-Pro"
            ' The assembly title is preferred, with the assembly name used when the title is
            ' empty.
            Case My.Application.Info.Title <> ""
                ProgTitle = My.Application.Info.Title
            Case Else
                ProgTitle = My.Application.Info.AssemblyName
        End Select
    End Function

    ''' <summary>
    ''' The match is exact and case-sensitive against enum names; no match returns -1 cast to
    ''' EnumProgId.
    ''' </summary>
    Public Function ProgIdGet(Arg As String) As EnumProgId
        ProgIdGet = -1

        For Each Id As EnumProgId In [Enum].GetValues(GetType(EnumProgId))
            If Id.ToString = Arg Then Return Id
        Next
    End Function

#End Region

#Region "Format"
    ''' <summary>
    ''' Each known program maps to a fixed upper-case code, and any other id gives "NOTFOUND".
    ''' </summary>
    Public Function ProgIdToCode(ProgIdTemp As EnumProgId) As String
        ProgIdToCode = String.Empty

        Select Case ProgIdTemp
            Case EnumProgId.QuizPro
                ProgIdToCode = "QUIZPRO"
            Case EnumProgId.StudyPro
                ProgIdToCode = "STUDYPRO"
            Case EnumProgId.CoachPro
                ProgIdToCode = "COACHPRO"
            Case EnumProgId.QuestionPro
                ProgIdToCode = "QUESPRO"
            Case EnumProgId.QuestionWriter
                ProgIdToCode = "QUESWRITER"
            Case EnumProgId.ScoreMaster
                ProgIdToCode = "SCOREMASTER"
            Case EnumProgId.ReferencePro
                ProgIdToCode = "REFPRO"
            Case EnumProgId.PowerPlay
                ProgIdToCode = "POWERPLAY"
            Case Else
                ProgIdToCode = "NOTFOUND"
        End Select
    End Function
#End Region

#Region "Internet"
    Public Sub InfoResources()
        ' The prompt names the organization's wording from BibleBowlQuiz, and the page is the
        ' organization's shop.
        InternetBrowser(ProgTitle() & ": More Resources", BibleBowlQuiz(OrgCodex) & " Resources", EnumInternetPage.Shop)
    End Sub

    Public Sub InternetBrowser(Title As String, Prompt As String, InternetPage As EnumInternetPage)
        Dim Site As String
        Dim Bypass As Boolean

        UpdateCursor(True, Cursors.WaitCursor)
        Site = InternetSite(InternetPage)

        ' An empty Prompt opens the site at once; otherwise the site opens only when the user
        ' clicks OK, and Cancel skips it.
        Bypass = (Prompt = "")
        If Prompt <> "" Then
            Prompt &= vbLf & vbLf & "Click OK to launch browser and go to:"
            If MessageBox.Show(Prompt & vbLf & vbLf & "          " & Site, Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.OK Then Bypass = True
        End If
        If Bypass Then
            Try
                Process.Start(Site)
            Catch ex As Exception
                MessageBox.Show("Error launching browswer. This usually means that no default browswer was found. You will have to manually start a browser and navigate to:" & vbNewLine & vbNewLine & Site, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If

        ' The default cursor is restored whether or not the browser opened.
        UpdateCursor(True, Cursors.Default)
    End Sub

    Public Function InternetSite(InternetPage As EnumInternetPage) As String
        InternetSite = String.Empty

        ' Shop pages depend on the global OrgCodex, with other organizations getting a host built
        ' from their lower-case code; the Support page carries the code as a query value. Any
        ' other page gives an empty string.
        Select Case InternetPage
            Case EnumInternetPage.Shop
                Select Case OrgCodex
                    Case EnumOrgcodex.AG, EnumOrgcodex.CMA
                        InternetSite = "http://www.quizleague.example"
                    Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                        InternetSite = "http://www.teamsite.example"
                    Case Else
                        InternetSite = "https://" & OrgCodex.ToString.ToLower & ".storefront.example"
                End Select
            Case EnumInternetPage.Support
                InternetSite = "http://www.quizleague.example/Support.aspx?VSN=" & OrgCodex.ToString
        End Select
    End Function

    ''' <summary>
    ''' A single address is wrapped in a list and passed to the list overload, which does the
    ''' sending.
    ''' </summary>
    Public Function EmailSend(DisplayFromName As String, FromEmailAndReplyToEmail As String, AddressTo As String, Subject As String, Body As String, UseSubjectForMessage As Boolean, IsBodyHtml As Boolean, ShowMessage As Boolean) As Boolean
        Dim AddressTos As New List(Of String)

        AddressTos.Add(AddressTo)

        EmailSend = EmailSend(DisplayFromName, FromEmailAndReplyToEmail, AddressTos, Subject, Body, UseSubjectForMessage, IsBodyHtml, ShowMessage)
    End Function

    ''' <summary>
    ''' Returns True only once Send has finished; any exception leaves the result False. The
    ''' dialogs, when ShowMessage is set, are headed by the subject if UseSubjectForMessage is set,
    ''' otherwise by "Email".
    ''' </summary>
    Public Function EmailSend(DisplayFromName As String, FromEmailAndReplyToEmail As String, AddressTos As List(Of String), Subject As String, Body As String, UseSubjectForMessage As Boolean, IsBodyHtml As Boolean, ShowMessage As Boolean) As Boolean
        Dim Smtp As SmtpClient
        Dim Mail As MailMessage
        Dim Message As String

        Message = "Email"
        If UseSubjectForMessage Then Message = Subject

        UpdateCursor(True, Cursors.WaitCursor)

        Try
            Smtp = New SmtpClient
            With Smtp
                ' The SMTP user name and password come from the SmtpUser and SmtpPassword
                ' application settings.
                .Credentials = New System.Net.NetworkCredential(System.Configuration.ConfigurationManager.AppSettings("SmtpUser"), System.Configuration.ConfigurationManager.AppSettings("SmtpPassword"))
                ' Port 587 is used with EnableSsl set, so the connection is secured before
                ' credentials are sent.
                .Port = 587
                .Host = "sm04.internetmailserver.net"
                .EnableSsl = True
            End With

            Mail = New MailMessage
            With Mail
                .From = New MailAddress(FromEmailAndReplyToEmail, DisplayFromName, System.Text.Encoding.UTF8)
                For Each AddressTo In AddressTos
                    .To.Add(AddressTo)
                Next
                .Subject = Subject
                .Body = Body
                .IsBodyHtml = IsBodyHtml
                .Priority = MailPriority.High
                .DeliveryNotificationOptions = DeliveryNotificationOptions.OnFailure
                ' A Reply-To address is added only when a sender address is given.
                If FromEmailAndReplyToEmail <> "" Then .ReplyToList.Add(FromEmailAndReplyToEmail)
                Smtp.Send(Mail)
            End With
            EmailSend = True
            If ShowMessage Then MessageBox.Show(Message & vbNewLine & vbNewLine & "Sent successfully.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            If ShowMessage Then MessageBox.Show(Message & vbNewLine & vbNewLine & "NOT sent successfully:" & vbNewLine & "From: " & FromEmailAndReplyToEmail & vbNewLine & "To: " & Join(AddressTos.ToArray, vbNewLine) & vbNewLine & ex.ToString, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Mail and client are disposed whether sending succeeded or failed.
            If Mail IsNot Nothing Then Mail.Dispose()
            If Smtp IsNot Nothing Then Smtp.Dispose()
        End Try
        UpdateCursor(True, Cursors.Default)
    End Function

#End Region

#Region "Users"

    Public Function GetUserName() As String
        Dim Index As Integer
        Dim Result As Integer
        Dim UserName As String
        Dim Buffer As String

        ' The buffer is IndexColWidthTextNum5 spaces long, and the same length is passed as the
        ' size argument.
        Buffer = New String(Chr(32), IndexColWidthTextNum5)

        Index = IndexColWidthTextNum5
        Result = Dll.GetUserName(Buffer, Index)
        ' The name is the buffer text up to the first Chr(0).
        UserName = Buffer.Substring(0, Buffer.IndexOf(Chr(0)))

        Return UserName
    End Function

    Public Function UserValcodeGen(Seed As String) As String
        Dim Argument As String
        Dim Sum As Long
        Dim Integer1 As Integer

        UserValcodeGen = String.Empty

        ' The seed is upper-cased first, so "ab" and "AB" give the same code.
        Seed = Seed.ToUpper
        For Index = 0 To Seed.Length - 1
            Integer1 = Asc(Seed.Substring(Index, 1))
            ' Each character adds the square of its code: "AB" gives 65*65 + 66*66 = 8581.
            Sum += Integer1 * Integer1
        Next

        ' The "9999" prefix makes sure at least four digits exist; the last four are kept, so 8581
        ' gives "ZZ8581".
        Argument = "9999" & Sum.ToString
        UserValcodeGen = "ZZ" & Argument.Substring(Argument.Length - 4)
    End Function

#End Region

#Region "Resources"
    Public Function BibleBowlQuiz(OrgCodexTemp As EnumOrgcodex) As String
        BibleBowlQuiz = String.Empty

        ' AG and CMA use "Bible Bowl"; every other organization gets "Bible Quiz".
        Select Case OrgCodexTemp
            Case EnumOrgcodex.AG, EnumOrgcodex.CMA
                BibleBowlQuiz = "Bible Bowl"
            Case Else
                BibleBowlQuiz = "Bible Quiz"
        End Select
    End Function
#End Region

#Region "Graphics"
    Public Function BmpIcon(Img As Image) As Icon
        Dim Bmp As Bitmap
        Dim Handle As IntPtr

        Handle = Nothing
        ' The cast needs Img to be a Bitmap; any other Image type fails here.
        Bmp = CType(Img, Bitmap)
        Handle = Bmp.GetHicon()
        Return Icon.FromHandle(Handle)
    End Function

    Public Function FontSet(Fontname As String, Fontsize As Single, Bold As Boolean, Italic As Boolean, Underline As Boolean) As Font
        Dim Style As FontStyle

        Style = FontStyle.Regular
        ' Bold replaces Regular, and Italic and Underline are then added with Or, so all three can
        ' combine.
        If Bold Then Style = FontStyle.Bold
        If Italic Then Style = Style Or FontStyle.Italic
        If Underline Then Style = Style Or FontStyle.Underline
        Return New Font(Fontname, Fontsize, Style)
    End Function

    Public Function FontsizeGetAdjusted(g As Graphics, Font As Font, WidthMax As Single, HeightMax As Single, Padding As Single, Arg As String) As Single
        Dim FontNew As Font
        Dim Fontsize As Single
        Dim TextSize As SizeF

        Fontsize = Font.Size
        ' The size drops by 0.5 per try until the text is strictly smaller than both limits less
        ' Padding; only the size is returned, not the font.
        Do
            FontNew = New Font(Font.Name, Fontsize, Font.Style)
            TextSize = g.MeasureString(Arg, FontNew)
            If TextSize.Width < WidthMax - Padding And TextSize.Height < HeightMax - Padding Then Exit Do
            Fontsize -= 0.5
        Loop
        Return Fontsize
    End Function

    Public Function FontsizeRound(Fontsize As Single) As Single
        Dim Fraction As Single

        Fontsize = IntegerRoundUD(Fontsize, 1, True)

        ' The fraction left after the first rounding is snapped to a half or a whole point: 10.2
        ' gives 10, 10.45 gives 10.5 and 10.8 gives 11.
        Fraction = Fontsize - Math.Truncate(Fontsize)

        Select Case True
            Case Fraction <= 0.3F
                Fraction = 0
            Case Fraction <= 0.6F
                Fraction = 0.5
            Case Else
                Fraction = 1
        End Select

        Fontsize = Math.Truncate(Fontsize) + Fraction

        Return Fontsize
    End Function
#End Region

End Module
