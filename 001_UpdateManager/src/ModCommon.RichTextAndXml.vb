' Selection helpers for RichTextBox, a program-file copier, and minimal line-based XML reading,
' writing and stripping. RtxChar and RtxSel set a selection by position, and RtxSelword and RtxPar
' build on them to grow a selection to a word or a paragraph. RtxSelword freezes redraw while it
' probes one character at a time. RtxLock keeps one saved selection in Static variables, so each
' lock must be followed by its unlock before the next lock. XmlRead expects each element on its
' own line and returns groups of tag/value pairs, XmlGet looks up a value in one group, and
' XmlFormat writes lines in that same shape.
Imports System.IO
Imports System.Reflection
Imports System.Math
Imports System.IO.Compression

Partial Module ModCommon
    Public Sub RtxChar(ByRef rtx As RichTextBox, Character As Long, ToCharacter As Long)
        'INPUT Character = Character to select, ToCharacter= Extend selection to this character, OUTPUT rtx = Selects the new text
        rtx.SelectionLength = 0
        rtx.SelectionStart = Character
        ' Both ends are included, so Character 3 and ToCharacter 5 select three characters; when
        ' ToCharacter is not past Character, the length set to zero above leaves only a caret.
        If ToCharacter > Character Then rtx.SelectionLength = ToCharacter - Character + 1
    End Sub
    ''' <summary>
    ''' A Selstart of -1 puts the caret at the end of the text, and a Sellength of -1 selects the
    ''' text's whole length; other negative values leave that property as it was.
    ''' </summary>
    Public Sub RtxSel(ByRef Rtx As RichTextBox, Selstart As Long, Sellength As Long)
        If Selstart = -1 Then
            Rtx.SelectionStart = Rtx.Text.Length
        ElseIf Selstart >= 0 Then
            Rtx.SelectionStart = Selstart
        End If
        If Sellength = -1 Then
            Rtx.SelectionLength = Rtx.Text.Length
        ElseIf Sellength >= 0 Then
            Rtx.SelectionLength = Sellength
        End If
    End Sub
    ''' <summary>
    ''' Grows the selection by probing one character at a time, first backwards to find the word's
    ''' start and then forwards to find its length.
    ''' </summary>
    Public Sub RtxSelword(ByRef Rtx As RichTextBox, AllowPunctFlag As Boolean)
        'output is Rtx.Selstart and Rtx.SelLength based on one word only, empty string if none
        'AllowPunct includes ' - + _
        Dim Oldstart As Long
        Dim OldLen As Long
        Dim StStart As Long
        Dim Ch As String
        Dim s As Long
        Dim w As Long
        Dim ww As Long
        If Rtx.Text = "" Then Exit Sub
        ' LockWindowUpdate stops the box from redrawing during the many temporary selections
        ' below; the call at the end releases it.
        LockWindowUpdate(Rtx.Handle.ToInt32)
        ' When a right single quote is selected and it is not the last character, the start moves
        ' back one, so the scan begins on the character before the apostrophe.
        If Rtx.SelectedText = "’" Then
            If Rtx.SelectionStart < (Rtx.Text.Length - 1) Then Rtx.SelectionStart -= 1
        End If
        Oldstart = Rtx.SelectionStart
        OldLen = Rtx.SelectionLength
        s = Rtx.SelectionStart
        StStart = Rtx.SelectionStart
        'first search backwards
        Do While Not s < 0
            ' Each pass selects from s through one past the starting point and tests the first
            ' character. Digits never stop the scan; tab, space and line feed do, and so does any
            ' non-letter outside "'-+_" when AllowPunctFlag is off.
            RtxChar(Rtx, s, StStart + 1)
            If Rtx.SelectedText = "" Then Exit Do
            Ch = Rtx.SelectedText.Substring(0, 1)
            If Not IsNumeric(Ch) And (Ch = vbTab Or Ch = " " Or Ch = vbLf Or (Not AllowPunctFlag And Not IsAlpha(Ch, "") And "'-+_".IndexOf(Ch) = -1)) Then
                Exit Do
            End If
            'at this point, check for -- (two dash)
            If Rtx.SelectedText.Length >= 2 Then
                ' A "--" ends the scan: with AllowPunctFlag the word then starts at the dashes,
                ' otherwise it starts just after them.
                If Rtx.SelectedText.Substring(0, 2) = "--" Then
                    If AllowPunctFlag Then
                        s = s - 1
                    Else
                        s += 1
                    End If
                    Exit Do
                End If
            End If
            s -= 1
        Loop
        'w=start of word;  ww=start of line
        RtxChar(Rtx, s + 1, StStart)
        ' The backward scan stopped at s, one before the word, so w is the word's start. ww starts
        ' so that ww + 1 reaches the end of the old selection: for "hello world" with the caret at
        ' 8, s is 5, w is 6 and ww is 1.
        w = Rtx.SelectionStart
        ww = OldLen + (Oldstart - w - 1)
        ' Each pass selects ww + 1 characters from w and tests the last one, and a stop leaves ww
        ' as the length without that character. Continuing the example, ww grows to 5 and "world"
        ' is selected.
        Do
            RtxSel(Rtx, w, ww + 1)
            If Rtx.SelectedText = String.Empty Or ww + 1 <> Rtx.SelectionLength Then Exit Do
            Ch = Rtx.SelectedText.Substring(Rtx.SelectedText.Length - 1)
            If Not IsNumeric(Ch) And (Ch = " " Or Ch = vbCr Or Ch = vbLf Or (Not AllowPunctFlag And Not IsAlpha(Ch, "") And "'-+_".IndexOf(Ch) = -1)) Then
                Exit Do
            End If
            'at this point, check for -- (two dash)
            If Rtx.SelectionLength >= 2 Then
                ' With AllowPunctFlag, a selection that is exactly "--" is kept whole; without it,
                ' ww is reduced so the final length excludes both trailing dashes.
                If AllowPunctFlag And Rtx.SelectedText = "--" Then
                    ww += 1
                    Exit Do
                ElseIf Not AllowPunctFlag And Rtx.SelectedText.Substring(Rtx.SelectedText.Length - 2) = "--" Then
                    ww -= 1
                    Exit Do
                End If
            End If
            ww += 1
        Loop While w + ww < Rtx.Text.Length
        ' Clamped so that a negative count never reaches RtxSel, where -1 has its own meaning.
        If ww < 0 Then ww = 0
        RtxSel(Rtx, w, ww)
        LockWindowUpdate(IntPtr.Zero)
    End Sub
    Public Sub RtxPar(ByVal Rtx As RichTextBox, ByVal Selstart As Integer)
        '-1=no length,   >=0 is SelStart of new length
        'at selstart, determine the previous newline+1 for the start of the paragraph
        '   and next newline for end of paragraph.  Any of these two can have no newline
        Dim ParStart As Integer, ParEnd As Integer, ParLen As Integer
        If Selstart < 0 Then Exit Sub
        ' InStrRev takes a 1-based start and returns a 1-based position, or 0 when there is no
        ' newline. For example, with "ab" LF "cd" LF "ef" and Selstart 4, it returns 3, ParStart
        ' becomes 4, the next LF is at 5, and RtxSel(3, 2) selects "cd".
        If Selstart > 0 Then ParStart = InStrRev(Rtx.Text, vbLf, Selstart) ' go back to first newline
        'start of paragraph has newline;  increment by 1 to select first character after carriage return;  0 = 1
        ParStart += 1
        ParEnd = -1
        ' IndexOf is called only when Selstart lies inside the text; with no following line feed,
        ' ParEnd becomes Length + 1 and the paragraph is taken to run to the end of the text.
        If Rtx.Text.Length >= Selstart + 1 Then ParEnd = Rtx.Text.IndexOf(CChar(vbLf), Selstart) ' seek to next newline
        If ParEnd = -1 Then ParEnd = Rtx.Text.Length + 1
        ParLen = ParEnd - ParStart
        ' A ParLen of zero or less, as at a line feed that directly follows another, only
        ' collapses the selection and leaves its start where it was.
        If ParLen > 0 Then
            RtxSel(Rtx, ParStart - 1, ParEnd - ParStart + 1)
        Else
            Rtx.SelectionLength = 0
        End If
    End Sub
    ''' <summary>
    ''' Returns the line-feed-separated line that holds Selstart. Each line counts its length plus
    ''' one for its line feed, so for "ab" LF "cd" a Selstart of 3 gives "cd"; a Selstart past the
    ''' end gives the last line.
    ''' </summary>
    Public Function RtxParText(ByVal Rtx As RichTextBox, ByVal Selstart As Integer) As String
        Dim mRet As String
        Dim Lines() As String
        Dim idx As Integer, CharCount As Integer
        mRet = String.Empty
        Lines = Rtx.Text.Split(vbLf)
        If Lines IsNot Nothing Then
            idx = -1
            For LineIdx As Integer = 0 To Lines.Length - 1
                idx += 1
                CharCount += Lines(LineIdx).Length + 1
                If CharCount > Selstart Then Exit For
            Next
            mRet = Lines(idx)
        End If
        Return mRet
    End Function
    Public Function RtxLine(ByVal Rtx As RichTextBox) As Integer
        Dim Currentlineindex As Integer
        Currentlineindex = Rtx.GetLineFromCharIndex(Rtx.SelectionStart)
        ' The line index is clamped to the last Lines entry when it goes past it; for an empty box
        ' that makes the result -1.
        If Currentlineindex > Rtx.Lines.GetUpperBound(0) Then Currentlineindex = Rtx.Lines.GetUpperBound(0)
        Return Currentlineindex
    End Function
    ''' <summary>
    ''' Clears the text, then RtxReset applies plain formatting to the now-empty box, so text typed
    ''' next uses it.
    ''' </summary>
    Public Sub RtxInit(ByRef Rtx As RichTextBox, ByVal FontTemp As Font, ByVal ColorTemp As Color)
        Rtx.Clear()
        RtxReset(Rtx, FontTemp, ColorTemp)
    End Sub
    ''' <summary>
    ''' Locked True freezes redraw and saves the selection; a later call with Locked False restores
    ''' the selection and releases redraw. The saved values are Static and shared by every box and
    ''' every call, so locks cannot nest, and an unlock restores whatever the last lock saved.
    ''' </summary>
    Public Sub RtxLock(ByVal Rtx As RichTextBox, Optional Locked As Boolean = False, Optional KeepSelstart As Boolean = True)
        Static LockMode As Integer
        Static LockSelStart As Integer
        Static LockSelLength As Integer
        If Locked Then
            LockWindowUpdate(Rtx.Handle.ToInt32)
            Select Case KeepSelstart
                Case False
                    LockSelStart = 0
                    LockSelLength = 0
                Case True
                    LockSelStart = Rtx.SelectionStart
                    LockSelLength = Rtx.SelectionLength
                    LockMode = -1
            End Select
            ' CInt(True) is -1 and CInt(False) is 0, so LockMode ends up -1 or 0. Either way the
            ' unlock restores the saved values, which are 0 when KeepSelstart was False.
            LockMode = CInt(KeepSelstart)
        Else
            Select Case LockMode
                Case -1, 0
                    Rtx.SelectionStart = LockSelStart
                    Rtx.SelectionLength = LockSelLength
                Case 1
                    If Rtx.SelectionLength = 0 Then Rtx.SelectionStart = 0
            End Select
            LockWindowUpdate(IntPtr.Zero)
        End If
    End Sub
    ''' <summary>
    ''' Resets the box font, plus the selection's font, protection, offset, indents, alignment and
    ''' colour, to plain, left-aligned black text, taking only the name and size from FontTemp.
    ''' </summary>
    Public Sub RtxReset(ByRef Rtx As RichTextBox, ByVal FontTemp As Font, ByVal ColorTemp As Color)
        With Rtx
            .Font = FontSet(FontTemp.Name, FontTemp.Size, False, False, False)
            .SelectionFont = FontSet(FontTemp.Name, FontTemp.Size, False, False, False)
            .SelectionProtected = False
            .SelectionCharOffset = 0
            .SelectionIndent = 0
            .SelectionHangingIndent = 0
            .SelectionRightIndent = 0
            .SelectionAlignment = HorizontalAlignment.Left
            .SelectionColor = Color.Black
        End With
    End Sub
    ''' <summary>
    ''' Copies one file from PathProgFiles into PathTo, using only the file-name part of File, when
    ''' the target is missing or older. Nothing happens if the source is missing, and each copy or
    ''' skip is written to the log.
    ''' </summary>
    Public Sub ProgramFilesCopyTo(PathTo As String, ByVal File As String)
        Dim InFsi As FileInfo, OutFsi As FileInfo
        File = FileGetName(File)
        InFsi = New FileInfo(PathProgFiles & "\" & File)
        OutFsi = New FileInfo(PathTo & "\" & File)
        If InFsi.DirectoryName = OutFsi.DirectoryName Then Return ' no need to copy same directory
        If InFsi.Exists Then
            If OutFsi.Exists Then
                ' The source counts as newer if either its creation time or its last write time is
                ' later, and the existing target is then overwritten.
                If InFsi.CreationTime > OutFsi.CreationTime Or InFsi.LastWriteTime > OutFsi.LastWriteTime Then
                    InFsi.CopyTo(OutFsi.FullName, True)
                    LogFileWrite("ProgFilesCopy updated: " & OutFsi.Name & " OLD: " & OutFsi.CreationTime & " NEW: " & InFsi.LastWriteTime)
                Else
                    LogFileWrite("ProgFilesCopy bypassed: " & OutFsi.Name)
                End If
            Else
                InFsi.CopyTo(OutFsi.FullName)
                LogFileWrite("ProgFilesCopy copied for first time: " & OutFsi.Name)
            End If
        End If
        Return
    End Sub
    ''' <summary>
    ''' Reads a file whose elements each sit on one line and returns groups of tag/value nodes.
    ''' </summary>
    Public Function XmlRead(ByVal File As String) As List(Of List(Of StructXmlNode))
        Dim mRet As New List(Of List(Of StructXmlNode))
        Dim Group As List(Of StructXmlNode)
        Dim Node As StructXmlNode
        Dim Lines As String()
        Lines = My.Computer.FileSystem.ReadAllText(File).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        If Lines Is Nothing Then Return mRet
        Group = New List(Of StructXmlNode)
        For Each Line As String In Lines
            Line = Line.Trim()
            ' Select Case True takes the first Case that matches, so header and Root lines are
            ' skipped before the "</" tests, and a closing-only line is caught before the broader
            ' Contains case.
            Select Case True
                ' Any other closing-only line ends the current group and adds it to the result.
                Case Line.StartsWith("<?"), Line = "<Root>", Line = "</Root>"
                    'expected head lines and the root's close
                Case Line.StartsWith("</")
                    'Expect only </Node>
                    mRet.Add(Group)
                ' A value line such as "<Name>abc</Name>" is cut to "<Name>abc" before "</".
                ' BracketsDelete's result becomes Value, and Node.Tag, as set by that call, has
                ' its brackets removed.
                Case Line.Contains("</")
                    Line = Line.Substring(0, Line.IndexOf("</"))
                    ' Resetting Node clears the fields left from the previous line.
                    Node = Nothing
                    Node.Value = BracketsDelete("<>", Line, Node.Tag, 0, -1, False)
                    Node.Tag = Node.Tag.Replace("<", "").Replace(">", "")
                    Group.Add(Node)
                ' Any other line, meaning an opening tag on its own, starts a fresh group for the
                ' nodes that follow.
                Case Else
                    Group = New List(Of StructXmlNode)
            End Select
        Next
        Return mRet
    End Function
    ''' <summary>
    ''' Returns the value of the first node whose tag equals Tag, or "" when none matches or the
    ''' list is empty.
    ''' </summary>
    Public Function XmlGet(ByVal Nodes As List(Of StructXmlNode), Tag As String) As String
        Dim mRet As String = String.Empty
        If Nodes.Count > 0 Then
            For Each Node As StructXmlNode In Nodes
                If Node.Tag = Tag Then
                    mRet = Node.Value
                    Exit For
                End If
            Next
        End If
        Return mRet
    End Function
    ''' <summary>
    ''' Indents by StringCreate(" ", Level * 3). When Data is given, the element is written whole,
    ''' e.g. Tag "A" with Data "x" gives "&lt;A&gt;x&lt;/A&gt;". When Data is empty, Start picks the
    ''' opening tag and otherwise the closing tag, so an empty value is never written on one line.
    ''' </summary>
    Public Function XmlFormat(Level As Integer, Start As Boolean, Tag As String, Data As String) As String
        'output = indent with <node>
        Dim tStart As String = "<" & Tag & ">"
        Dim tStop As String = "</" & Tag & ">"
        Dim mRet As String = StringCreate(" ", Level * 3)
        Select Case True
            Case Data <> ""
                mRet &= tStart & Data & tStop
            Case Start
                mRet &= tStart
            Case Else
                mRet &= tStop
        End Select
        Return mRet
    End Function
    ''' <summary>
    ''' "&lt;br /&gt;" becomes a space. Each pass then removes the first element from its "&lt;"
    ''' through its closing tag, content included, until no "&lt;" remains; for "a
    ''' &lt;b&gt;x&lt;/b&gt; c" the span "&lt;b&gt;x&lt;/b&gt;" is removed.
    ''' </summary>
    Public Function XmlRemove(Arg As String) As String
        Dim idxStart As Integer, idxStop As Integer
        Dim TagName As String
        Dim tStop As String
        Dim mRet As String = String.Empty
        Arg = StringReplaceAll(Arg, "<br />", " ")
        Do
            idxStart = Arg.IndexOf("<")
            If idxStart = -1 Then
                mRet = Arg
                Exit Do
            End If
            idxStop = IndexOfAny(Arg, {" ", ">"}, idxStart)
            TagName = Arg.Substring(idxStart + 1, idxStop - idxStart - 1)
            tStop = "</" & TagName & ">"
            ' For a stray closing tag the name starts with "/", which would give "<//b>"; the
            ' replace turns it into "</b>", so the search finds the tag itself and only that tag
            ' is removed.
            tStop = tStop.Replace("//", "/")
            idxStop = Arg.IndexOf(tStop, idxStart)
            If idxStop = -1 Then
                ' A self-closing or unmatched element has no closing tag: only its own tag goes.
                idxStop = Arg.IndexOf(">", idxStart) + 1 - tStop.Length
            End If
            idxStop += tStop.Length
            Arg = MidEquals(Arg, idxStart, idxStop - idxStart, "")
        Loop
        Return mRet
    End Function
End Module
