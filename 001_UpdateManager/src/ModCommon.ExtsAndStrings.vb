Partial Module ModCommon

    ''' <summary>
    ''' The running program, set by its start before CommonStart. Orgcodes is the slash list of the
    ''' codes the program serves.
    ''' </summary>
    Public Class ProgInfo
        Public Shared Id As EnumProgId
        Public Shared Orgcodes As String = String.Empty
    End Class

    Public ReadOnly Property ProgId As EnumProgId
        Get
            Return ProgInfo.Id
        End Get
    End Property

    ''' <summary>
    ''' The file last written, for error reports.
    ''' </summary>
    Public ExceptionFileLast As String = String.Empty

    Public Enum EnumSettingsId
        Main = 0
    End Enum

    Public Function ExtWithDot(Ext As EnumExt) As String
        Return "." & Ext.ToString
    End Function

    ''' <summary>
    ''' A group header or file dialog description, e.g. "TXT Files"; None gives "Other Files".
    ''' </summary>
    Public Function ExtDescrip(Ext As EnumExt) As String
        Return If(Ext = EnumExt.None, "Other", Ext.ToString.ToUpper) & " Files"
    End Function

    ''' <summary>
    ''' The last extension of the name that is an EnumExt, ignoring case, so a remote version
    ''' number after it is passed over: "Questions AG.ques.12" gives ques. None when there is none.
    ''' </summary>
    Public Function ExtFromFile(File As String) As EnumExt
        Dim Parts() As String = IO.Path.GetFileName(File).Split("."c)
        For Ix As Integer = Parts.Length - 1 To 1 Step -1
            For Each Ext As EnumExt In [Enum].GetValues(GetType(EnumExt))
                If Ext <> EnumExt.None AndAlso String.Equals(Ext.ToString, Parts(Ix), StringComparison.OrdinalIgnoreCase) Then Return Ext
            Next
        Next
        Return EnumExt.None
    End Function

    Public Function ExtGet(FileName As String) As EnumExt
        Return ExtFromFile(FileName)
    End Function

    ''' <summary>
    ''' The text before the first Delim; Remainder gets the text after it. Without Delim the whole
    ''' text comes back and Remainder is empty.
    ''' </summary>
    Public Function Truncate(Arg As String, Delim As String, Optional ByRef Remainder As String = "") As String
        Dim Ix As Integer = Arg.IndexOf(Delim)
        If Ix < 0 Then
            Remainder = String.Empty
            Return Arg
        End If
        Remainder = Arg.Substring(Ix + Delim.Length)
        Return Arg.Substring(0, Ix)
    End Function

    ''' <summary>
    ''' Replaces until no match is left, so "   " with "  " to " " gives " ".
    ''' </summary>
    Public Function StringReplaceAll(Arg As String, Find As String, Replacement As String) As String
        Do While Arg.Contains(Find)
            Arg = Arg.Replace(Find, Replacement)
        Loop
        Return Arg
    End Function

    Public Function IndexOfCount(Arg As String, Target As String) As Integer
        Return (Arg.Length - Arg.Replace(Target, "").Length) \ Target.Length
    End Function

    ''' <summary>
    ''' The first index at or after Start where any of Targets is found, or -1.
    ''' </summary>
    Public Function IndexOfAny(Arg As String, Targets As String(), Start As Integer) As Integer
        Dim Retval As Integer = -1
        For Each Target As String In Targets
            Dim Ix As Integer = Arg.IndexOf(Target, Start)
            If Ix >= 0 AndAlso (Retval = -1 OrElse Ix < Retval) Then Retval = Ix
        Next
        Return Retval
    End Function

    ''' <summary>
    ''' True when every character is a letter or one of Extra.
    ''' </summary>
    Public Function IsAlpha(Arg As String, Extra As String) As Boolean
        Return Arg <> "" AndAlso Arg.All(Function(C) Char.IsLetter(C) OrElse Extra.Contains(C))
    End Function

    ''' <summary>
    ''' True when the current org is one of Orgcodexes.
    ''' </summary>
    Public Function OrgcodexIn(ParamArray Orgcodexes() As EnumOrgcodex) As Boolean
        Return Orgcodexes.Contains(OrgCodex)
    End Function

    ''' <summary>
    ''' The org code, e.g. "BQF"; Full adds the name of its quiz, "BQF Bible Quiz".
    ''' </summary>
    Public Function OrgcodexName(Orgcodex As EnumOrgcodex, Full As Boolean) As String
        Return Orgcodex.ToString & If(Full, " " & BibleBowlQuiz(Orgcodex), "")
    End Function

    ''' <summary>
    ''' The org of a code such as "AG", matched as written; -1 when no org has that code.
    ''' </summary>
    Public Function OrgcodeOrgcodex(Orgcode As String) As EnumOrgcodex
        For Each Orgcodex As EnumOrgcodex In [Enum].GetValues(GetType(EnumOrgcodex))
            If Orgcodex.ToString = Orgcode Then Return Orgcodex
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Appends Delim only when Text already holds something.
    ''' </summary>
    Public Sub StringAddDelim(ByRef Text As String, Delim As String)
        If Text <> "" Then Text &= Delim
    End Sub

    Public Function StringCreate(Arg As String, Count As Integer) As String
        Return String.Concat(Enumerable.Repeat(Arg, Count))
    End Function

    ''' <summary>
    ''' Replaces Length characters from the 0-based Start with Replacement.
    ''' </summary>
    Public Function MidEquals(Arg As String, Start As Integer, Length As Integer, Replacement As String) As String
        Return Arg.Substring(0, Start) & Replacement & Arg.Substring(Start + Length)
    End Function

    ''' <summary>
    ''' Removes up to Count (-1 = all) bracketed parts, brackets included, found from Start;
    ''' Brackets holds the opening and closing character, e.g. "[]". Deleted gets the removed
    ''' parts. No caller sets KeepBrackets.
    ''' </summary>
    Public Function BracketsDelete(Brackets As String, Arg As String, Optional ByRef Deleted As String = "", Optional Start As Integer = 0, Optional Count As Integer = -1, Optional KeepBrackets As Boolean = False) As String
        Deleted = String.Empty
        Arg = If(Arg, String.Empty)
        Do While Count <> 0
            Dim IxOpen As Integer = Arg.IndexOf(Brackets(0), Start)
            If IxOpen < 0 Then Exit Do
            Dim IxClose As Integer = Arg.IndexOf(Brackets(1), IxOpen + 1)
            If IxClose < 0 Then Exit Do
            Deleted &= Arg.Substring(IxOpen, IxClose - IxOpen + 1)
            Arg = MidEquals(Arg, IxOpen, IxClose - IxOpen + 1, "")
            Start = IxOpen
            Count -= 1
        Loop
        Return Arg
    End Function

    Public Function Quotes(Arg As String) As String
        Return CharQuote & Arg & CharQuote
    End Function

    ''' <summary>
    ''' True when a process of that name (an exe name without ".exe") is running.
    ''' </summary>
    Public Function FileIsRunning(ProgName As String) As Boolean
        Return Process.GetProcessesByName(ProgName).Length > 0
    End Function

    Public Sub TempFilesDelete()
        FileDeleteAllWithPattern(PathAppDataTemp, "*")
    End Sub

End Module
