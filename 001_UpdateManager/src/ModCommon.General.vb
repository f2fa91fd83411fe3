' Shared helpers for the ModCommon module: a region-code lookup, timed waits, command-line and
' query-string parsing, "~"-delimited tag lists, clipboard writes with retries, a sanitised
' computer name, log-file writing and purging, user-role resolution and HTML attribute strings.
' Most helpers are self-contained, but several read or set module-level state declared elsewhere:
' PathCurrent, OrgCodex, UserIs, AdminMode, SuperAdminMode and DevelopmentMode. DevelopmentMode
' changes two things: LogFileWrite writes nothing, and UserIsWho gives an unrecognised code the
' Belvabex role.
Imports ChilkatDotNet2
Imports System.Globalization
Imports System.IO
Imports System.Net.Mail

Partial Module ModCommon

   ''' <summary>
   ''' UserIsWho compares against this exact code, and a match gives the Talsalio role.
   ''' </summary>
   Public Const UserCodeWELLEREL As String = "WELLEREL"

   Public Enum EnumInternetPage
      Shop
      Support
   End Enum

   Public Enum EnumMessage
      None
      Working
      Saving
      Printing
      Proofing
      Searching
      Displaying
      Downloading
      Uploading
      Selecting
      Resetting
      Sorting
      Filtering
      Loading
      Validating
      Syncing
   End Enum

   Public Enum EnumExt
      None
      datadb
      qx
      ques
      qdata
      qpro
      qwriter
      qshare
      qofficial
      qindex
      qproofer
      qused
      twriter
      tused
      cardsdb
      scoremaster
      scorepro
      index
      undo
      manifest
      exe
      txt
      rtf
      wav
      bmp
      png
      chm
      csv
      xls
      xlsx
      dic
   End Enum

   Public Enum EnumAlign
      Left
      Right
      Center
      Bullet
      Enumeration
      Indent
      Column
   End Enum

   Public Enum EnumCase
      None
      Lower
      Upper
      Sentence
      FirstLetterCapIgnoreRest
      Proper
   End Enum

   Public Enum EnumDivision
      None
      AG_TBQ
      AG_XP5
      PH_Masters
      PH_BibleBowl
      PH_Junior
      UPCJR_Junior
      UPCJR_Beginner
      UPCSR_Experienced
      UPCSR_Intermediate
      UPCSR_M90
      FM_Alpha
      FM_Omega
      CMA
      CMA_CMD
      CMA_WCD
      JbqTwelve
      JbqTwelveX
      JbqTwenty
      JbqTwentyX
   End Enum

   ''' <summary>
   ''' The match is exact and case-sensitive, so "tx" or " TX" falls to "NONE". Canadian provinces
   ''' and "IT" share the same lookup as US states.
   ''' </summary>
   Public Function State(Code As String) As String
      Select Case Code
         Case "AL" : Return "Alabama"
         Case "AK" : Return "Alaska"
         Case "AZ" : Return "Arizona"
         Case "AR" : Return "Arkansas"
         Case "CA" : Return "California"
         Case "CO" : Return "Colorado"
         Case "CT" : Return "Connecticut"
         Case "DE" : Return "Delaware"
         Case "DC" : Return "District of Columbia"
         Case "FL" : Return "Florida"
         Case "GA" : Return "Georgia"
         Case "HI" : Return "Hawaii"
         Case "ID" : Return "Idaho"
         Case "IL" : Return "Illinois"
         Case "IN" : Return "Indiana"
         Case "IA" : Return "Iowa"
         Case "KS" : Return "Kansas"
         Case "KY" : Return "Kentucky"
         Case "LA" : Return "Louisiana"
         Case "ME" : Return "Maine"
         Case "MD" : Return "Maryland"
         Case "MA" : Return "Massachusetts"
         Case "MI" : Return "Michigan"
         Case "MN" : Return "Minnesota"
         Case "MS" : Return "Mississippi"
         Case "MO" : Return "Missouri"
         Case "MT" : Return "Montana"
         Case "NE" : Return "Nebraska"
         Case "NV" : Return "Nevada"
         Case "NH" : Return "New Hampshire"
         Case "NJ" : Return "New Jersey"
         Case "NM" : Return "New Mexico"
         Case "NY" : Return "New York"
         Case "NC" : Return "North Carolina"
         Case "ND" : Return "North Dakota"
         Case "OH" : Return "Ohio"
         Case "OK" : Return "Oklahoma"
         Case "OR" : Return "Oregon"
         Case "PA" : Return "Pennsylvania"
         Case "RI" : Return "Rhode Island"
         Case "SC" : Return "South Carolina"
         Case "SD" : Return "South Dakota"
         Case "TN" : Return "Tennessee"
         Case "TX" : Return "Texas"
         Case "UT" : Return "Utah"
         Case "VT" : Return "Vermont"
         Case "VA" : Return "Virginia"
         Case "WA" : Return "Washington"
         Case "WV" : Return "West Virginia"
         Case "WI" : Return "Wisconsin"
         Case "WY" : Return "Wyoming"

         Case "AB" : Return "Alberta"
         Case "BC" : Return "British Columbia"
         Case "MB" : Return "Manitoba"
         Case "NB" : Return "New Brunswick"
         Case "NL" : Return "Newfoundland"
         Case "NS" : Return "Nova Scotia"
         Case "NT" : Return "Northwest Territories"
         Case "NU" : Return "Nunavut"
         Case "ON" : Return "Ontario"
         Case "PE" : Return "Prince Edward Island"
         Case "QC" : Return "Quebec"
         Case "SK" : Return "Saskatchewan"
         Case "YT" : Return "Yukon"

         Case "IT" : Return "International"

         Case Else
            Return "NONE"
      End Select

   End Function

   Public Sub Wait(Seconds As Single, DoDoevents As Boolean)
      ' Interval is in 10 ms ticks, and the loop runs from 0 to Interval inclusive, so it does
      ' Interval + 1 sleeps. For example, 1.5 seconds gives 150 and 151 sleeps, about 1.51 s plus
      ' DoEvents time.
      Dim Interval As Integer = CInt(Seconds * 100.0F)
      ' Zero seconds still gives one 10 ms sleep. A negative value makes Interval negative, so the
      ' loop body never runs. DoEvents lets the UI keep painting during the wait.
      For Ix As Integer = 0 To Interval
         System.Threading.Thread.Sleep(10)
         If DoDoevents Then Application.DoEvents()
      Next
   End Sub

   ''' <summary>
   ''' Returns the raw command-line arguments with every double quote removed, or an empty string
   ''' when there are none. When asked, it also sets PathCurrent to the directory part of that text
   ''' through FileGetDirectory.
   ''' </summary>
   Public Function Commandline(Makecurrentdirectory As Boolean) As String
      Commandline = String.Empty
      If Command() <> "" Then
         Commandline = Command.Replace("""", "")
         If Makecurrentdirectory = True Then
            PathCurrent = FileGetDirectory(Commandline)
         End If
      End If
   End Function

   ''' <summary>
   ''' Arg 0 gives the word for a competitor, which depends on OrgCodex, and Arg 1 gives "Adult".
   ''' Any other value returns an empty string.
   ''' </summary>
   Public Function PersonDescrip(Arg As Integer) As String
      PersonDescrip = String.Empty
      Select Case Arg
         Case 0
            Select Case OrgCodex
               Case EnumOrgcodex.upcsr, EnumOrgcodex.upcjr
                  PersonDescrip = "Player"
               Case Else
                  PersonDescrip = "Quizzer"
            End Select
         Case 1
            PersonDescrip = "Adult"
      End Select
   End Function

   'If the given querystring has a = sign after the targ, then return the stuff after. If not return an empty string.
   Public Function QuerystringValue(Arg As String, Targ As String) As String
      QuerystringValue = String.Empty
      ' Splitting on both "?" and "&" makes the path before "?" one more piece. For "page?a=1&b=2"
      ' the pieces are "page", "a=1" and "b=2", and Targ "b" yields "2".
      Dim Pivot() As String = Arg.Split({"?", "&"}, StringSplitOptions.RemoveEmptyEntries)
      For Each Line As String In Pivot
         If Line.Length >= Targ.Length Then
            ' This is a prefix match, so Targ "id" also matches "idx=5". The loop stops at the
            ' first matching piece even if it has no "=". For example, Targ "p" against the pieces
            ' above matches "page" and returns an empty string.
            If Line.Substring(0, Targ.Length) = Targ Then
               Dim Index As Integer = Line.IndexOf("=")
               If Index >= 0 Then QuerystringValue = Line.Substring(Index + 1)
               Exit For
            End If
         End If
      Next
   End Function

   ''' <summary>
   ''' ColorTranslator.ToWin32 drops the alpha channel. Two colours therefore count as equal when
   ''' their red, green and blue match, whether one is a named colour or both differ only in alpha.
   ''' </summary>
   Public Function ColorCompare(Color1 As Color, Color2 As Color) As Boolean
      Dim Win32_Color1 As Integer = ColorTranslator.ToWin32(Color1)
      Dim Win32_Color2 As Integer = ColorTranslator.ToWin32(Color2)
      If Win32_Color1 = Win32_Color2 Then
         ColorCompare = True
      End If
   End Function

   ''' <summary>
   ''' Despite the name, returns the element count, not the upper bound: an array of 3 gives 3.
   ''' Anything else is read through a late-bound Count, and 0 is returned when the object is
   ''' Nothing or has no usable Count.
   ''' </summary>
   Public Function ArrayMax(Obj As Object) As Integer
      If Obj IsNot Nothing Then
         If IsArray(Obj) Then
            ArrayMax = Obj.Length
         Else
            Try
               ArrayMax = Obj.Count
            Catch ex As Exception
            End Try
         End If
      End If
   End Function

   ''' <summary>
   ''' return array-sublist of those lines that tagstart = target and assign integer index of the first found line
   ''' </summary>
   ''' <param name="Lines"></param>
   ''' <param name="TargetStartsWithTag"></param>
   ''' <param name="RemoveTag"></param>
   ''' <param name="Ix">will be set to array index of first found tag (input as filter)</param>
   ''' <returns></returns>
   Public Function ArrayFilter(Lines() As String, TargetStartsWithTag As String, RemoveTag As Boolean, ByRef Ix As Integer) As List(Of String)
      ArrayFilter = New List(Of String)
      Ix = -1
      Dim LineNumber As Integer
      For Each Line As String In Lines
         ' An empty tag keeps every line unchanged, and Ix becomes 0 when Lines has any entries.
         If TargetStartsWithTag = "" Or Line.StartsWith(TargetStartsWithTag) Then
            If TargetStartsWithTag <> "" Then Line = Line.Substring(TargetStartsWithTag.Length)
            ' With a non-empty tag, the leading copy is always stripped, and RemoveTag also
            ' removes later copies. For Lines {"#a","b","#c#d"} and tag "#", the result is
            ' {"a","cd"} with RemoveTag, or {"a","c#d"} without it, and Ix is 0 either way.
            If RemoveTag And TargetStartsWithTag <> "" Then Line = Line.Replace(TargetStartsWithTag, "")
            ArrayFilter.Add(Line)
            If Ix = -1 Then Ix = LineNumber
         End If
         LineNumber += 1
      Next
   End Function


   ''' <summary>
   ''' Each source index is picked through RandomGetUsed, and the same Used array is passed to every
   ''' call. The result has the same length as Arg, and a Nothing input returns Nothing.
   ''' </summary>
   Public Function ArrayRandomize(Arg() As Integer) As Integer()
      Dim Result() As Integer = Nothing
      If Arg IsNot Nothing Then
         ReDim Result(Arg.GetUpperBound(0))
         Dim Used(Arg.GetUpperBound(0)) As Boolean
         For Ix As Integer = 0 To Arg.Length - 1
            Dim IxWhich As Integer = RandomGetUsed(0, Arg.Length - 1, Used, -1)
            Result(Ix) = Arg(IxWhich)
         Next
      End If
      ArrayRandomize = Result
   End Function

   ''' <summary>
   ''' Arg is a "~"-separated list: "a~b~c" with Index 1 gives "b". An index past the end, or an
   ''' empty Arg, gives an empty string.
   ''' </summary>
   Public Function TagItemDataFromIndex(Arg As String, Index As Integer) As String
      TagItemDataFromIndex = String.Empty
      If Arg <> "" Then
         Dim Pivot() As String = Arg.Split("~")
         If Index <= Pivot.Length - 1 Then TagItemDataFromIndex = Pivot(Index)
      End If
   End Function

   ''' <summary>
   ''' Inverse of TagItemDataFromIndex. It returns the position of the first exact, case-sensitive
   ''' match, so "a~b~c" with "c" gives 2. It returns -1 when nothing matches or Arg is empty.
   ''' </summary>
   Public Function TagIndexFromItemData(Arg As String, ItemData As String) As Integer
      TagIndexFromItemData = -1
      If Arg <> "" Then
         Dim Pivot() As String = Arg.Split("~")
         For Ix As Integer = 0 To Pivot.Length - 1
            If Pivot(Ix) = ItemData Then
               TagIndexFromItemData = Ix
               Exit For
            End If
         Next
      End If
   End Function

   Public Sub PdfSetName(Arg As String)
      Dim PrintToFile As Boolean = False
   End Sub

   Public Sub ClipboardSetText(Arg As String, Optional TextDataFormatTemp As System.Windows.Forms.TextDataFormat = Windows.Forms.TextDataFormat.Text)
      Dim Tries As Integer
      ' Each clipboard step gets at most 10 tries with no delay between
      ' them, only DoEvents. After the last failure it gives up without raising an error.
      While Tries < 10
         Try
            Clipboard.Clear()
         Catch ex As Exception
            Application.DoEvents()
            Tries += 1
            Continue While
         End Try
         Exit While
      End While
      ' The clear runs first in every case, so an empty Arg leaves the clipboard empty.
      If Arg <> "" Then
         Tries = 0
         While Tries < 10
            Try
               Clipboard.SetText(Arg, TextDataFormatTemp)
            Catch ex As Exception
               Application.DoEvents()
               Tries += 1
               Continue While
            End Try
            Exit While
         End While
      End If
   End Sub

   ''' <summary>
   ''' Takes the part of the machine name before any "\" or "/", then keeps only characters that
   ''' pass IsAlpha or IsNumeric, dropping hyphens, spaces and other punctuation.
   ''' </summary>
   Public Function ComputerNameGet() As String
      ComputerNameGet = String.Empty
      Dim Pivot() As String
      ' The identity's first part names the account's domain, which is the computer only for a
      ' local account, so the name is the computer's own.
      Dim Name As String = Environment.MachineName
      Name = Name.Replace("\", "~")
      Name = Name.Replace("/", "~")
      Pivot = Name.Split("~")
      ComputerNameGet = Pivot(0)
      Dim Dest As String = String.Empty
      For Ix As Integer = 0 To ComputerNameGet.Length - 1
         Dim Character As String = ComputerNameGet.Substring(Ix, 1)
         If IsAlpha(Character, "") Or IsNumeric(Character) Then Dest &= Character
      Next
      ComputerNameGet = Dest
   End Function

   Public Sub LogFilePurge()
      Dim DI As New IO.DirectoryInfo(PathAppDataLogs)
      ' The pattern matches only files whose names start with the UpdateManager program id
      ' followed by a space; other files in the logs folder are never touched.
      For Each FI As FileInfo In DI.GetFiles(EnumProgId.UpdateManager.ToString & " *")
         Dim DaysOld As Integer = CInt(DateAndTime.DateDiff(DateInterval.Day, FI.LastWriteTime, DateTime.Now))
         ' A file goes only when DaysOld is 8 or more, so a log exactly 7 days old is kept.
         If DaysOld > 7 Then FI.Delete()
      Next
   End Sub

   Public Sub LogFileWrite(Arg As String)
      If Not DevelopmentMode Then
         ' The invariant culture keeps the timestamp format fixed regardless of the machine's
         ' regional settings. Each call adds one tab-separated line ending in CR LF.
         Dim timestamp As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
         FileWriteAllText(FileLog, timestamp & vbTab & Arg & Chr(13) & Chr(10), True)
      End If
   End Sub

   Public Sub UserIsWho(ValCode As String)
      ' Exact user codes are checked first. Only after they fail does the "QWRITER-" prefix get a
      ' chance, and that prefix wins over DevelopmentMode, which in turn gives an unknown code the
      ' Belvabex role.
      Select Case ValCode
         Case UserCodeOBNETEC
            UserIs = EnumUserIs.Belvabex
         Case UserCodeWELLEREL
            UserIs = EnumUserIs.Talsalio
         Case UserCodeBRALATO, UserCodeLANTAVIK
            UserIs = EnumUserIs.MomOrDad
         Case Else
            Select Case True
               Case ValCode.StartsWith("QWRITER-")
                  UserIs = EnumUserIs.OfficialWriter
               Case DevelopmentMode
                  UserIs = EnumUserIs.Belvabex
               Case Else
                  UserIs = EnumUserIs.OrdinaryPerson
            End Select
      End Select

      ' Only the three listed roles change the admin flags. For any other role, AdminMode and
      ' SuperAdminMode keep whatever values they already held. SuperAdminMode is assigned only
      ' when AdminMode ends up True, so otherwise it is left unchanged as well.
      Select Case UserIs
         Case EnumUserIs.Belvabex, EnumUserIs.Talsalio, EnumUserIs.MomOrDad
            If UseOrgForModes Then
               AdminMode = AdminModeFromOrg   'makes admin invisible while doing configuration collections
            Else
               AdminMode = True
            End If
            If AdminMode Then
               SuperAdminMode = (UserIs = EnumUserIs.Belvabex Or UserIs = EnumUserIs.MomOrDad)
            End If
      End Select
   End Sub

   ''' <summary>
   ''' Args holds name/value pairs, so its length must be even; an odd count throws on the missing
   ''' value. {"color","red","width","5px"} gives "color:red; width:5px;".
   ''' </summary>
   Public Function HtmlStyle(Args() As String) As String
      HtmlStyle = String.Empty
      For Ix As Integer = 0 To Args.Length - 1 Step 2
         If Ix <> 0 Then HtmlStyle &= " "
         HtmlStyle = HtmlStyle & Args(Ix) & ":" & Args(Ix + 1) & ";"   'spaces not thought to be necessary between tag pairs
      Next
   End Function

   ''' <summary>
   ''' Args holds attribute name/value pairs, and each value is wrapped through Quotes.
   ''' HtmlTag("img", {"src","a.png"}) gives "&lt;img src=" followed by Quotes("a.png") and "&gt;".
   ''' Empty Args gives "&lt;img &gt;", and an odd count throws.
   ''' </summary>
   Public Function HtmlTag(Tag As String, Args() As String) As String
      HtmlTag = "<" & Tag & " "   'space required after beginning tag name before first pair
      For Ix As Integer = 0 To Args.Length - 1 Step 2
         If Ix <> 0 Then HtmlTag &= " "   'style seems to be an exception in that no space was required before it here, but not tested beyond that
         HtmlTag = HtmlTag & Args(Ix) & "=" & Quotes(Args(Ix + 1))   'space not thought to be necessary between tag pairs
      Next
      HtmlTag = HtmlTag & ">"
   End Function

End Module
