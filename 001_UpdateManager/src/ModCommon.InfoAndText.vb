Partial Module ModCommon

    ''' <summary>
    ''' Answer lines inside one question field are separated by this character. It is a single
    ''' character because callers split on it with String.Split.
    ''' </summary>
    Public Const QuesLineFeedDelimiter As String = CharParagraph

    ''' <summary>
    ''' The season and organization under the names QuizPro reads. Each member reads and writes the
    ''' global that CommonStart sets, so both names always give one value.
    ''' </summary>
    Public Class ModInfo
        Public Shared Property Orgcodex As EnumOrgcodex
            Get
                Return ModCommon.OrgCodex
            End Get
            Set(Value As EnumOrgcodex)
                ModCommon.OrgCodex = Value
            End Set
        End Property
        Public Shared Property Season As Integer
            Get
                Return ModCommon.Season
            End Get
            Set(Value As Integer)
                ModCommon.Season = Value
            End Set
        End Property
        Public Shared Property SeasonSub As String
            Get
                Return ModCommon.SeasonSub
            End Get
            Set(Value As String)
                ModCommon.SeasonSub = Value
            End Set
        End Property
        ''' <summary>
        ''' Season 2025 and SeasonSub "fall" give "2025fall", the folder name used on the server.
        ''' </summary>
        Public Shared ReadOnly Property SeasonAndSub As String
            Get
                Return ModCommon.Season.ToString & ModCommon.SeasonSub
            End Get
        End Property
        ''' <summary>
        ''' The division names CommonStart collects for the organization.
        ''' </summary>
        Public Shared ReadOnly Property Drivers As List(Of String)
            Get
                Return ModFtp2.FtpDrivers
            End Get
        End Property
        ''' <summary>
        ''' The question database that counts are taken from; set by whoever opens it.
        ''' </summary>
        Public Shared ExeDataBasex As String = String.Empty
    End Class

#Region "Strings"
    Public Function StringPlural(Count As Integer, Singular As String, Plural As String) As String
        If Count = 1 Then Return Singular
        Return Plural
    End Function

    ''' <summary>
    ''' Sentence gives "Give two answers" from "give TWO answers"; FirstLetterCapIgnoreRest leaves
    ''' the rest as written.
    ''' </summary>
    Public Function StringCase(Arg As String, CaseType As EnumCase) As String
        If Arg = "" Then Return Arg
        Select Case CaseType
            Case EnumCase.Lower : Return Arg.ToLower
            Case EnumCase.Upper : Return Arg.ToUpper
            Case EnumCase.Sentence : Return Arg.Substring(0, 1).ToUpper & Arg.Substring(1).ToLower
            Case EnumCase.FirstLetterCapIgnoreRest : Return Arg.Substring(0, 1).ToUpper & Arg.Substring(1)
            Case EnumCase.Proper : Return StrConv(Arg, VbStrConv.ProperCase)
        End Select
        Return Arg
    End Function

    ''' <summary>
    ''' The word that ends before Posi, spaces skipped: "THREE-PART" with Posi at the hyphen gives
    ''' "THREE".
    ''' </summary>
    Public Function StringWordBefore(Arg As String, Posi As Integer) As String
        Dim Text As String = Arg.Substring(0, Math.Max(0, Math.Min(Posi, Arg.Length))).TrimEnd
        Return Text.Substring(Text.LastIndexOf(" ") + 1)
    End Function

    ''' <summary>
    ''' Every text between StartTag and the next EndTag, in order; an unclosed StartTag ends the
    ''' search.
    ''' </summary>
    Public Function StringGetSub(Arg As String, StartTag As String, EndTag As String) As List(Of String)
        Dim Result As New List(Of String)
        Dim Posi As Integer = Arg.IndexOf(StartTag)
        Do While Posi >= 0
            Dim Beg As Integer = Posi + StartTag.Length
            Dim Fin As Integer = Arg.IndexOf(EndTag, Beg)
            If Fin < 0 Then Exit Do
            Result.Add(Arg.Substring(Beg, Fin - Beg))
            Posi = Arg.IndexOf(StartTag, Fin + EndTag.Length)
        Loop
        Return Result
    End Function

    ''' <summary>
    ''' Value when Arg holds text, otherwise an empty string.
    ''' </summary>
    Public Function IfNotNull(Arg As String, Value As String) As String
        If Arg <> "" Then Return Value
        Return String.Empty
    End Function

    ''' <summary>
    ''' True when Arg has letters and none of them is lower case.
    ''' </summary>
    Public Function IsUppercase(Arg As String) As Boolean
        Return Arg = Arg.ToUpper And Arg <> Arg.ToLower
    End Function

    Public Function Brackets(Arg As String) As String
        Return "(" & Arg & ")"
    End Function

    ''' <summary>
    ''' Drops every character that is not a letter or digit from both ends.
    ''' </summary>
    Public Function StringStripLeadingAndTrailingPunctuation(Arg As String) As String
        Dim Beg As Integer = 0
        Dim Fin As Integer = Arg.Length - 1
        Do While Beg <= Fin AndAlso Not Char.IsLetterOrDigit(Arg(Beg)) : Beg += 1 : Loop
        Do While Fin >= Beg AndAlso Not Char.IsLetterOrDigit(Arg(Fin)) : Fin -= 1 : Loop
        Return Arg.Substring(Beg, Fin - Beg + 1)
    End Function

    ''' <summary>
    ''' Position of the earliest of Words in Arg at or after StartOffset, or -1. StartOffset then
    ''' moves past the match, so repeated calls find each in turn. WholeWord needs a word edge on
    ''' both sides: a character of Delim, or, with Delim empty, anything but a letter or digit.
    ''' </summary>
    Public Function IndexOfWords(ByRef StartOffset As Integer, Arg As String, Words() As String, Delim As String, WholeWord As Boolean, CaseSensitive As Boolean) As Integer
        Dim Best As Integer = -1
        Dim BestLength As Integer
        Dim Comparison As StringComparison = If(CaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        For Each Word As String In Words
            If Word = "" Then Continue For
            Dim Posi As Integer = Arg.IndexOf(Word, StartOffset, Comparison)
            Do While Posi >= 0 AndAlso WholeWord AndAlso Not (IndexOfWordsEdge(Arg, Posi - 1, Delim) AndAlso IndexOfWordsEdge(Arg, Posi + Word.Length, Delim))
                Posi = Arg.IndexOf(Word, Posi + 1, Comparison)
            Loop
            If Posi >= 0 AndAlso (Best = -1 OrElse Posi < Best) Then
                Best = Posi
                BestLength = Word.Length
            End If
        Next
        If Best >= 0 Then StartOffset = Best + BestLength
        Return Best
    End Function

    Private Function IndexOfWordsEdge(Arg As String, Posi As Integer, Delim As String) As Boolean
        If Posi < 0 OrElse Posi >= Arg.Length Then Return True
        If Delim <> "" Then Return Delim.IndexOf(Arg(Posi)) >= 0
        Return Not Char.IsLetterOrDigit(Arg(Posi))
    End Function

    ''' <summary>
    ''' Reads a number written in English words, e.g. "Two Hundred Thirty-Four" gives 234. With
    ''' DigitsToo, digits such as "12" are read as well. Text that is not a number gives Fallback
    ''' (0 when Nothing).
    ''' </summary>
    Public Function EnglishTextToValue(Arg As String, DigitsToo As Boolean, Fallback As Object) As Long
        Dim Units() As String = {"ZERO", "ONE", "TWO", "THREE", "FOUR", "FIVE", "SIX", "SEVEN", "EIGHT", "NINE", "TEN",
                                 "ELEVEN", "TWELVE", "THIRTEEN", "FOURTEEN", "FIFTEEN", "SIXTEEN", "SEVENTEEN", "EIGHTEEN", "NINETEEN"}
        Dim Tens() As String = {"", "", "TWENTY", "THIRTY", "FORTY", "FIFTY", "SIXTY", "SEVENTY", "EIGHTY", "NINETY"}
        Dim Scales() As String = {"THOUSAND", "MILLION", "BILLION", "TRILLION"}
        Dim Text As String = Arg.Trim.ToUpper
        If DigitsToo AndAlso Text <> "" AndAlso IsNumeric(Text) Then Return CLng(Val(Text))
        Dim Total, Group As Long
        Dim Found As Boolean
        For Each Word As String In Text.Split(New Char() {" "c, "-"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
            Select Case True
                Case Array.IndexOf(Units, Word) >= 0 : Group += Array.IndexOf(Units, Word)
                Case Array.IndexOf(Tens, Word) >= 2 : Group += Array.IndexOf(Tens, Word) * 10
                Case Word = "HUNDRED" : Group = If(Group = 0, 1, Group) * 100
                Case Array.IndexOf(Scales, Word) >= 0
                    Total += If(Group = 0, 1, Group) * CLng(1000 ^ (Array.IndexOf(Scales, Word) + 1))
                    Group = 0
                Case Word = "AND" : Continue For
                Case Else : Return CLng(Val(Fallback))
            End Select
            Found = True
        Next
        If Not Found Then Return CLng(Val(Fallback))
        Return Total + Group
    End Function
#End Region

#Region "Parse"
    ''' <summary>
    ''' Splits Arg, from Start, into words from index 1 up; element 0 stays empty. A word is letters
    ''' and digits, any characters of Extra, and ' - + _ between two of them ("don't", "two-part").
    ''' The text between two words up to its first white space is the first word's Aft, the rest
    ''' the second word's Bef, so Bef &amp; Word &amp; Aft of every element gives Arg back.
    ''' UpperCase returns the words in capitals.
    ''' </summary>
    Public Function ParseGeneric(Arg As String, Start As Integer, UpperCase As Boolean, Extra As String) As StructParse()
        Dim Result As New List(Of StructParse) From {New StructParse}
        Dim Gap As String = String.Empty
        Dim Posi As Integer = Start
        Do While Posi <= Arg.Length
            If Posi < Arg.Length AndAlso Not ParseGenericIsWordChar(Arg, Posi, Extra) Then
                Gap &= Arg(Posi)
                Posi += 1
                Continue Do
            End If
            Dim Cut As Integer = 0
            If Result.Count > 1 Then
                ' After the last word the whole rest is its Aft.
                Cut = Gap.Length
                For I As Integer = 0 To Gap.Length - 1
                    If Posi < Arg.Length AndAlso Char.IsWhiteSpace(Gap(I)) Then Cut = I : Exit For
                Next
                Dim Prev As StructParse = Result(Result.Count - 1)
                Prev.Aft = Gap.Substring(0, Cut)
                Prev.Full = Prev.Bef & Prev.Word & Prev.Aft
                Result(Result.Count - 1) = Prev
            End If
            If Posi = Arg.Length Then Exit Do
            Dim Parse As New StructParse
            Parse.Bef = Gap.Substring(Cut)
            Parse.Posi = Posi
            Parse.PosiRaw = Posi
            Do While Posi < Arg.Length AndAlso ParseGenericIsWordChar(Arg, Posi, Extra)
                Posi += 1
            Loop
            Parse.Word = Arg.Substring(Parse.Posi, Posi - Parse.Posi)
            If UpperCase Then Parse.Word = Parse.Word.ToUpper
            Parse.Aft = String.Empty
            Parse.Full = Parse.Bef & Parse.Word
            Result.Add(Parse)
            Gap = String.Empty
        Loop
        Return Result.ToArray
    End Function

    Private Function ParseGenericIsWordChar(Arg As String, Posi As Integer, Extra As String) As Boolean
        Dim C As Char = Arg(Posi)
        If Char.IsLetterOrDigit(C) OrElse (Extra <> "" AndAlso Extra.IndexOf(C) >= 0) Then Return True
        Return "'-+_".IndexOf(C) >= 0 AndAlso Posi > 0 AndAlso Posi < Arg.Length - 1 AndAlso
               Char.IsLetterOrDigit(Arg(Posi - 1)) AndAlso Char.IsLetterOrDigit(Arg(Posi + 1))
    End Function

    ''' <summary>
    ''' Joins elements FromX to ToX back into text; -1 means the first or the last element.
    ''' SkipFirstBef and SkipLastAft leave out the text before the first and after the last word.
    ''' </summary>
    Public Function ParsesJoin(Parses() As StructParse, FromX As Integer, ToX As Integer, SkipFirstBef As Boolean, SkipLastAft As Boolean) As String
        Dim Result As String = String.Empty
        If FromX < 0 Then FromX = 1
        If ToX < 0 Then ToX = Parses.GetUpperBound(0)
        For I As Integer = FromX To ToX
            If Not (SkipFirstBef And I = FromX) Then Result &= Parses(I).Bef
            Result &= Parses(I).Word
            If Not (SkipLastAft And I = ToX) Then Result &= Parses(I).Aft
        Next
        Return Result
    End Function
#End Region

#Region "Organization"
    ''' <summary>
    ''' A dark colour per organization, for cells written in white.
    ''' </summary>
    Public Function OrgcodexColor(Orgcodex As EnumOrgcodex) As Color
        Dim Colors() As Color = {Color.SteelBlue, Color.SeaGreen, Color.Firebrick, Color.DarkOrange, Color.MediumPurple,
                                 Color.Teal, Color.SaddleBrown, Color.SlateGray, Color.OliveDrab, Color.DarkCyan}
        Return Colors(Math.Abs(CInt(Orgcodex)) Mod Colors.Length)
    End Function

    ''' <summary>
    ''' The organization's word for a thing: Bible Bowl (BBT, BBB) plays rounds where others play
    ''' sets, and BQT/BQBH cover blocks where others cover months.
    ''' </summary>
    Public Function OrgcodexVerbiage(Verbiage As EnumVerbiage) As String
        Dim Rounds As Boolean = (OrgCodex = EnumOrgcodex.BBT Or OrgCodex = EnumOrgcodex.BBB)
        Select Case Verbiage
            Case EnumVerbiage.MemoryVerse : Return "Memory Verse"
            Case EnumVerbiage.BlockMonth : Return If(OrgCodex = EnumOrgcodex.BQT Or OrgCodex = EnumOrgcodex.BQBH, "Block", "Month")
            Case EnumVerbiage.RoundSetQuiz : Return If(Rounds, "Round", "Set")
            Case EnumVerbiage.RoundSetQuizAbbrev : Return If(Rounds, "Rd", "Set")
            Case EnumVerbiage.RoundSetQuizPlural : Return If(Rounds, "Rounds", "Sets")
        End Select
        Return String.Empty
    End Function
#End Region

#Region "Files, sound and drawing"
    ''' <summary>
    ''' Opens the file with the program the system gives its type; a failure is reported.
    ''' </summary>
    Public Sub ProcessStart(File As IO.FileInfo)
        Try
            Process.Start(File.FullName)
        Catch ex As Exception
            MessageBox.Show("Unable to open " & File.FullName & ":" & vbNewLine & ex.Message, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Plays a sound file; a name without a folder is taken from the program's sound folder. A
    ''' blank name plays nothing, and a missing or unplayable file is reported only with ShowErrors.
    ''' </summary>
    Public Sub SoundPlay(File As String, Mode As AudioPlayMode, ShowErrors As Boolean)
        If File = "" Then Exit Sub
        If Not IO.Path.IsPathRooted(File) Then File = PathProgFilesCommonInstallFilesSound & "\" & File
        Try
            My.Computer.Audio.Play(File, Mode)
        Catch ex As Exception
            If ShowErrors Then MessageBox.Show("Unable to play " & File & ":" & vbNewLine & ex.Message, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Width of Text in Font, measured as MeasureTextWidth does, without a control to draw on.
    ''' </summary>
    Public Function MeasureWidth(Text As String, Font As Font) As Single
        Using Bmp As New Bitmap(1, 1), G As Graphics = Graphics.FromImage(Bmp)
            Return MeasureTextWidth(G, Text, Font)
        End Using
    End Function

    ''' <summary>
    ''' Graphics for drawing on Bmp. A Bmp of Nothing is first made Width by Height; a BackColor
    ''' other than Nothing clears it, while Nothing keeps what is drawn already.
    ''' </summary>
    Public Function GraphicsInit(Width As Integer, Height As Integer, BackColor As Color, ByRef Bmp As Bitmap) As Graphics
        If Bmp Is Nothing Then Bmp = New Bitmap(Width, Height)
        Dim G As Graphics = Graphics.FromImage(Bmp)
        If BackColor <> Color.Empty Then G.Clear(BackColor)
        Return G
    End Function
#End Region

End Module
