' Supports editing, proofing and printing of question databases held in SQLite files. Drag and
' drop in the set and index list views moves questions, then writes each row's list position back
' to QuesNbr. QuesDragDropSet reports its result through QuesDragDropSetxTo and QuesDragDropKey
' rather than a return value, and resets both at the start of every call. Output builds RTF
' fragments one question at a time in a hidden RichTextBox, then copies the result to the
' clipboard or saves it to a file. The parsing helpers check question and answer text for
' interrogatives, word counts, underlined spans and capitalised phrases.
Partial Module ModQues

    ''' <summary>
    ''' Length of the question prefix that QuesFindDups compares; a question of 75 characters or
    ''' fewer never takes part in a duplicate match.
    ''' </summary>
    Public Const QuesJeopardyBuzzOutLimit As Integer = 75
    ''' <summary>
    ''' Path read by QuesUpdateDatabase in the BQF case; it must be set before that call.
    ''' </summary>
    Public QuesFileOfficial As String
    ''' <summary>
    ''' Result of QuesDragDropSet: the index of the set item dropped on, or 0 when no drop was
    ''' recognised.
    ''' </summary>
    Public QuesDragDropSetxTo As Integer
    ''' <summary>
    ''' Key parsed from the dragged item's Tag by QuesDragDropSet; reset to 0 at the start of each
    ''' call.
    ''' </summary>
    Public QuesDragDropKey As Integer

#Region "Questions"


#Region "Structures"

#End Region

#Region "Database"

    ''' <summary>
    ''' Reorders questions inside one set and returns the dragged item's key, or 0 when Setx is 0 or
    ''' QuesDragDropInit rejects the drop. After the list view is rearranged, every row's QuesNbr is
    ''' rewritten from its position, so the database order follows the view.
    ''' </summary>
    Public Function QuesDragDropIndex(sender As Object, e As DragEventArgs, File As String, Qi As StructQuesQi, Setx As Integer, LsvIndex As ListViewEx) As Integer
        Dim draggedKey As Integer
        Dim dragItem, dropItem As ListViewItem
        Dim dragIndex, dropIndex As Integer
        If Setx = 0 Then
            MessageBox.Show("Cannot drag/drop within NO SET.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            dragItem = Nothing
            dropItem = Nothing
            If QuesDragDropInit(sender, e, dragItem, dropItem, dragIndex, dropIndex) Then
                ' The clone goes in at the drop item's index before the original is removed. For
                ' example, dragging row 5 onto row 2 inserts the clone at 2 and shifts the
                ' original to 6, and removing it leaves the dragged question at row 2.
                dropItem.ListView.Items.Insert(dropItem.Index, dragItem.Clone())
                ' The key is read before Remove, while dragItem is still valid.
                draggedKey = CInt(Val(dragItem.Tag))
                dragItem.Remove()
                For x As Integer = 0 To LsvIndex.Items.Count - 1
                    ' Positions are 1-based: the third row gets QuesNbr=3. The QuesKey comes from
                    ' the row's Tag, and one UPDATE is issued per row.
                    SQLiteCmd(File, "UPDATE Ques SET QuesNbr=" & (x + 1).ToString() & " WHERE QuesKey=" & CLng(Val(LsvIndex.Items(x).Tag)).ToString())
                Next
                ' Only BBT also renumbers the whole set through QuesSetRenumber.
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBT
                        QuesSetRenumber(File, Qi, Setx, Qi.SetQuesPer)
                End Select
            End If
        End If
        Return draggedKey
    End Function

    ''' <summary>
    ''' Moves the dragged question into the set item it was dropped on. The source set is the
    ''' checked item when the dropped-on list uses check boxes, otherwise the selected item, so the
    ''' set list must have one of these when the drop happens.
    ''' </summary>
    Public Sub QuesDragDropSet(sender As Object, e As DragEventArgs, File As String, Qi As StructQuesQi, LsvSet As ListViewEx, LsvIndex As ListViewEx)
        QuesDragDropSetxTo = 0
        QuesDragDropKey = 0
        Dim dragItem As ListViewItem = Nothing
        Dim dropItem As ListViewItem = Nothing
        Dim dragIndex, dropIndex As Integer
        If QuesDragDropInit(sender, e, dragItem, dropItem, dragIndex, dropIndex) Then
            Dim fromSet As Integer
            If dropItem.ListView.CheckBoxes Then
                fromSet = LsvSet.CheckedItems(0).Index
            Else
                fromSet = LsvSet.SelectedItems(0).Index
            End If
            Dim toSet As Integer = dropItem.Index
            ' Dropping onto the question's own set only beeps, but the two result fields are still
            ' filled in below.
            If Not fromSet = toSet Then
                QuesMove(File, Qi, LsvSet, LsvIndex, fromSet, toSet)
                dragItem.Remove()
            Else
                Beep()
            End If
            QuesDragDropSetxTo = toSet
            QuesDragDropKey = CInt(Val(dragItem.Tag))
        End If
    End Sub

    ''' <summary>
    ''' Only BQF shows the label, as a black-on-yellow notice aligned 3 pixels from the parent's
    ''' right edge, with the official file's Descrip stored in Tag. For example, a parent 600 wide
    ''' and a label 200 wide give Left = 397. Every other organisation hides the label.
    ''' </summary>
    Public Sub QuesUpdateDatabase(Lab As Label)
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BQF
                Dim officialQi As StructQuesQi = QuesFileToQi(QuesFileOfficial, False)
                Lab.Text = "Checking for newer questions..."
                Lab.Left = Lab.Parent.ClientSize.Width - Lab.Width - 3
                Lab.Tag = officialQi.Descrip
                Lab.Visible = True
                Lab.ForeColor = Color.Black
                Lab.BackColor = Color.Yellow
                Exit Sub
        End Select
        Lab.Visible = False
    End Sub

    ''' <summary>
    ''' Reparses every question in the file after a Yes/No prompt that defaults to No, then writes
    ''' them all back with one QuesQdSave call. Nothing happens if the file yields no records.
    ''' </summary>
    Public Sub QuesUpdateAll(File As String)
        If MessageBox.Show("Update all questions?", ProgTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Dim qds As StructQuesQd() = QuesFileToQd(File, "", EnumSortOrder.None, True)
            If qds IsNot Nothing Then
                UpdateCursor(True, Cursors.WaitCursor)
                UpdateMessage(True, CStr(1), False)
                For i As Integer = 0 To qds.Length - 1
                    UpdateProgress(True, i, qds.Length, "")
                    qds(i) = QuesParse(ModInfo.Orgcodex, qds(i))
                    With qds(i)
                        .Question = StringReplaceAll(.Question, "  ", " ")
                    End With
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.NYI, EnumOrgcodex.NYIX
                            ' NYI and NYIX take the reference range from the question text; all
                            ' others take it from the answer.
                            RefHighLow(Nothing, qds(i).Question, qds(i).RefxLow, qds(i).RefxHigh)
                        Case Else
                            RefHighLow(Nothing, qds(i).Answer, qds(i).RefxLow, qds(i).RefxHigh)
                    End Select
                    ' SaveMe is set on every record, so the single save call covers the whole
                    ' file.
                    qds(i).SaveMe = True
                Next
                UpdateProgress(True, 0, 0, "")
                UpdateMessage(True, CStr(2), False)
                QuesQdSave(File, qds, False, True)
                UpdateMessage(True, CStr(0), False)
                UpdateCursor(True, Cursors.Default)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges the questions from every file chosen in the dialog and lists those whose first 75
    ''' characters match another question's. The check compares each pair, so the time grows with
    ''' the square of the total count.
    ''' </summary>
    Public Sub QuesFindDups(Filter As String)
        Dim dlg As New OpenFileDialog
        With dlg
            .AutoUpgradeEnabled = False
            .Title = "Find Duplicates"
            .InitialDirectory = PathDocs
            .Filter = Filter
            .Multiselect = True
            If .ShowDialog() = DialogResult.OK Then
                UpdateCursor(True, Cursors.WaitCursor)
                Dim allQds As New List(Of StructQuesQd)
                Dim sorted As StructQuesQd()
                Dim dupIndexes As List(Of Integer)
                Dim dups As List(Of StructQuesQd)
                For Each fileName As String In .FileNames
                    Dim qds As StructQuesQd() = QuesFileToQd(fileName, "", EnumSortOrder.None, True)
                    If qds IsNot Nothing Then allQds.AddRange(qds)
                Next
                sorted = allQds.ToArray()
                ' Every pair is compared whatever the order, so the alphabetical sort only fixes
                ' the order in which duplicates appear in the result list.
                Array.Sort(sorted, New IComparerSortQuesQd(EnumSortOrder.Alpha))
                dupIndexes = New List(Of Integer)
                dups = New List(Of StructQuesQd)
                For j As Integer = 0 To sorted.Length - 2
                    For k As Integer = j + 1 To sorted.Length - 1
                        ' Only the earlier record of the pair must have a kind that maps to
                        ' Tossup; the later record's kind is not tested.
                        If j <> k AndAlso QuesKindTubo(sorted(j).Kind) = EnumQuesTubo.Tossup Then
                            ' Both questions must be longer than the limit, which also keeps the
                            ' Substring calls below in range.
                            If sorted(j).Question.Length > QuesJeopardyBuzzOutLimit And sorted(k).Question.Length > QuesJeopardyBuzzOutLimit Then
                                If sorted(j).Question.Substring(0, QuesJeopardyBuzzOutLimit) = sorted(k).Question.Substring(0, QuesJeopardyBuzzOutLimit) Then
                                    ' dupIndexes stops a record from being listed twice. For
                                    ' example, if A, B and C share a prefix, pair (A,B) adds A and
                                    ' B, pair (A,C) adds only C, and pair (B,C) adds nothing.
                                    If Not dupIndexes.Contains(j) Then dups.Add(sorted(j))
                                    dupIndexes.Add(j)
                                    If Not dupIndexes.Contains(k) Then dups.Add(sorted(k))
                                    dupIndexes.Add(k)
                                End If
                            End If
                        End If
                    Next
                Next
                UpdateCursor(True, Cursors.Default)
                ' The list form is shown modally in view mode and disposed once it is closed.
                With My.Forms.FrmQuesList
                    .PublicAction = EnumQuesListAction.View
                    .PublicQds = dups.ToArray()
                    .PublicShowSetInfo = True
                    .ShowDialog()
                    .Dispose()
                End With
            End If
            .Dispose()
        End With
    End Sub

    Public Function QuesFileExts() As EnumExt()
        Dim exts As New List(Of EnumExt)
        exts.AddRange(New EnumExt() {EnumExt.qwriter, EnumExt.qofficial, EnumExt.qproofer, EnumExt.qused, EnumExt.qshare, EnumExt.qpro, EnumExt.ques, EnumExt.qindex, EnumExt.qx, EnumExt.qdata})
        ' The datadb extension is offered only when the program id is Georg.
        If ProgInfo.Id = EnumProgId.Georg Then exts.Add(EnumExt.datadb)
        Return exts.ToArray()
    End Function

    Public Function QuesFileFilter() As String
        Return FileFilter(QuesFileExts(), "Ques Files")
    End Function

#End Region

#Region "Filtering"

    ''' <summary>
    ''' Returns True when a question's answers are short enough. Kinds 2 and 3 always pass. Other
    ''' kinds need a non-null answer map, and any kind that maps to neither Tossup nor Bonus fails.
    ''' </summary>
    Public Function QuesFilterByAnswerLength(Qd As StructQuesQd, TossupNumberOfAnswersLimit As Integer, TossupAnswerWordLimit As Integer, BonusAnswerWordLimit As Integer) As Boolean
        Dim answerCountOk, wordCountOk As Boolean
        Select Case Qd.Kind
            Case 2, 3
                answerCountOk = True
                wordCountOk = True
            Case Else
                Dim map As StructQuesMap = QuesMap(Qd)
                If map.Answers IsNot Nothing Then
                    Select Case QuesKindTubo(Qd.Kind)
                        Case EnumQuesTubo.Tossup
                            ' A tossup passes when its answer count is at most the limit; a bonus
                            ' passes with any count.
                            If Not map.Answers.Length > TossupNumberOfAnswersLimit Then answerCountOk = True
                        Case EnumQuesTubo.Bonus
                            answerCountOk = True
                    End Select
                End If
                If answerCountOk Then
                    Dim wordTotal As Integer = 0
                    Dim wordAverage As Single
                    For Each answer As StructQuesMap.StructMapAnswer In map.Answers
                        wordTotal += StringWordCount(answer.Edit)
                    Next
                    ' The / operator divides in floating point, so 5 words over 2 answers averages
                    ' 2.5. An empty answer array gives 0/0, which is NaN; every comparison with
                    ' NaN is false, so that question fails.
                    wordAverage = wordTotal / map.Answers.Length
                    Select Case QuesKindTubo(Qd.Kind)
                        Case EnumQuesTubo.Tossup
                            If wordAverage <= TossupAnswerWordLimit Then wordCountOk = True
                        Case EnumQuesTubo.Bonus
                            If wordAverage <= BonusAnswerWordLimit Then wordCountOk = True
                    End Select
                End If
        End Select
        Return answerCountOk And wordCountOk
    End Function

    ''' <summary>
    ''' Leaves any existing error level unchanged. Only a question at None is checked against the
    ''' restricted words for its RefxLow, and any hit in the upper-cased question raises it to High.
    ''' </summary>
    Public Function QuesRestrictedWordsCalcError(RestrictedWordsLists As String(), Qd As StructQuesQd) As Integer
        Dim result As Integer = Qd.ErrorLevel
        If Qd.ErrorLevel = EnumQuesErrorLevel.None Then
            Dim words As List(Of String) = OldVersionGetRestrictedWordsForRefx(RestrictedWordsLists, Qd.RefxLow)
            If words.Count > 0 Then
                Dim found As List(Of StructPhrase) = OldVersionRestrictedWordsCheck(words, Qd.Question.ToUpper())
                If found.Count > 0 Then result = EnumQuesErrorLevel.High
            End If
        End If
        Return result
    End Function

#End Region

#End Region

#Region "IComparer"

#End Region

#Region "Enumerations"


#End Region


#Region "Progress"

#End Region


#Region "Properties"

    ''' <summary>
    ''' Maps a question number to a points band from the global Division setting. Twelve divisions:
    ''' 1–6 give X10, 7–12 give X20, and any other number, including 0, gives X30. Twenty divisions:
    ''' 1–8, 9–17 and 18–20 give the three bands. Numbers outside 1–20, and all other divisions,
    ''' return the enum's default value.
    ''' </summary>
    Public Function QuesPointsFromNbr(Driver As String, Nbr As Integer) As EnumQuesPointsAG
        Dim points As EnumQuesPointsAG
        Select Case DivisionFromString(SettingsGlobal(0, EnumSettingsGlobal.Division).Str)
            Case EnumDivision.JbqTwelve, EnumDivision.JbqTwelveX
                Select Case Nbr
                    Case 1 To 6
                        points = EnumQuesPointsAG.X10
                    Case 7 To 12
                        points = EnumQuesPointsAG.X20
                    Case Else
                        points = EnumQuesPointsAG.X30
                End Select
            Case EnumDivision.JbqTwenty, EnumDivision.JbqTwentyX
                Select Case Nbr
                    Case 1 To 8
                        points = EnumQuesPointsAG.X10
                    Case 9 To 17
                        points = EnumQuesPointsAG.X20
                    Case 18 To 20
                        points = EnumQuesPointsAG.X30
                End Select
        End Select
        Return points
    End Function

#End Region

#Region "Output"

    ''' <summary>
    ''' Starts from FormatSettings.Parameters and changes it only for a real set (Setx &gt; 0) when
    ''' sets are shown. With ShowRangeOfSet, the text is replaced by the set's full reference range;
    ''' otherwise the set's own heading is appended.
    ''' </summary>
    Public Function QuesHeadingParameters(FormatSettings As StructQuesFormatSettings, Qds As StructQuesQd(), Setx As Integer, SetFlag As Boolean) As String
        Dim result As String = FormatSettings.Parameters
        Dim high, low As Integer
        If SetFlag And Setx > 0 Then
            If FormatSettings.ShowRangeOfSet Then
                For Each qd As StructQuesQd In Qds
                    If qd.Setx = Setx Then
                        ' A low of 0 means nothing has been seen yet. For example, RefxLow values
                        ' 120, 95 and 130 in one set give low = 95.
                        If qd.RefxLow < low Or low = 0 Then low = qd.RefxLow
                        If qd.RefxHigh > high Then high = qd.RefxHigh
                    End If
                Next
                result = RefxFormat(low, high, EnumRefStyle.Full)
            Else
                If FormatSettings.SetInfo IsNot Nothing AndAlso FormatSettings.SetInfo(Setx).Heading <> "" Then result &= FormatSettings.SetInfo(Setx).Heading
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Builds RTF in a hidden RichTextBox by inserting one complete RTF fragment per question, each
    ''' carrying the shared header, then sends the result to the clipboard or to a .rtf or .txt
    ''' file. The Graphics from the box's handle is used for tab measurement and for QuesFormat, and
    ''' is disposed with the box and the font.
    ''' </summary>
    Public Sub QuesOutputToText(Action As EnumQuesOutput, Qi As StructQuesQi, Qds As StructQuesQd(), SetFlag As Boolean, ShowNbr As Boolean, FormatSettings As StructQuesFormatSettings, FullFilename As String, ShowFile As Boolean)
        Dim indentFirst, indentLeft, setPrev, nbrCount, streamType As Integer
        Dim printFont As New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, SettingsFonts(0, EnumSettingsFonts.Printed).Font.Size)
        Dim rtb As New RichTextBox
        Dim gr As Graphics = Graphics.FromHwnd(rtb.Handle)
        ' The layout width is fixed at 800, whatever the caller passed.
        FormatSettings.Width = 800
        FormatSettings.Tabs = QuesFormatTabs(gr, printFont, 0, FormatSettings.Width)
        ' JBQ keeps both scales at 1; other organisations print headings 10% larger and parameters
        ' at 75%. For a 12 pt font that gives 13.2 pt headings and 9 pt parameters.
        Dim headingScale As Single = 1.0F
        Dim paramScale As Single = 1.0F
        Dim tabText, rtfHeader As String
        Dim pointsPrev As Integer
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.JBQ, EnumOrgcodex.JBQX
            Case Else
                headingScale = 1.1F
                paramScale = 0.75F
        End Select
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT
            Case EnumOrgcodex.AACS, EnumOrgcodex.BQF
                ' The factor 15 matches twips per pixel at 96 DPI, the unit RTF \fi, \li and \tx
                ' expect. A negative first-line indent equal to the left indent makes a hanging
                ' indent: Tabs(1) = 40 gives \fi-600\li600.
                indentFirst = FormatSettings.Tabs(1) * 15 * -1
                indentLeft = FormatSettings.Tabs(1) * 15
            Case EnumOrgcodex.FM
                indentFirst = FormatSettings.Tabs(2) * 15 * -1
                indentLeft = FormatSettings.Tabs(2) * 15
        End Select
        tabText = String.Empty
        ' BBT and organisations not listed above leave both indents at 0, so they get tab stops
        ' only.
        If indentFirst > 0 Or indentLeft > 0 Then tabText = "\fi" & indentFirst.ToString() & "\li" & indentLeft.ToString()
        For t As Integer = 1 To 3
            tabText = tabText & "\tx" & (FormatSettings.Tabs(t) * 15).ToString()
        Next
        tabText &= " "
        ' The header has no closing brace; each fragment closes it by appending "}" when it is
        ' inserted.
        rtfHeader = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033" & RtfFontTable(False) & RtfColorTable()
        rtfHeader &= tabText
        rtb.Rtf = rtfHeader
        pointsPrev = -1
        Dim points As Integer
        For Each qd As StructQuesQd In Qds
            Dim text As String = String.Empty
            If SetFlag Then
                ' setPrev starts at 0, so a heading is printed whenever Setx changes, with a blank
                ' line before every set after the first.
                If Not qd.Setx = setPrev Then
                    setPrev = qd.Setx
                    If qd.Setx > 1 Then text &= vbCrLf
                    text = text & RtzFontx(EnumSettingsFonts.Printed, printFont.Size * headingScale, -1, 0, 0) & FormatSettings.Heading & " — " & OrgcodexVerbiage(EnumVerbiage.RoundSetQuiz).ToUpper() & " " & qd.Setx.ToString() & vbCrLf
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.JBQ, EnumOrgcodex.JBQX
                        Case Else
                            text = text & RtzFontx(EnumSettingsFonts.Printed, printFont.Size * paramScale, 0, 0, 0) & QuesHeadingParameters(FormatSettings, Qds, qd.Setx, SetFlag) & vbCrLf
                    End Select
                End If
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.JBQ, EnumOrgcodex.JBQX
                        ' A points banner is printed each time the band changes. In a twelve
                        ' division, going from question 6 to 7 switches X10 to X20 and prints a
                        ' new banner. The banner value is (points + 1) × QuesJeopardyBonusMax.
                        points = QuesPointsFromNbr(FileDriver("", False), qd.Nbr)
                        If Not points = pointsPrev Then
                            text &= RtzFontx(EnumSettingsFonts.Printed, printFont.Size, 0, 0, 0)
                            text = text & "├\b1┤" & CStr((points + 1) * QuesJeopardyBonusMax) & " POINT QUESTIONS " & StringCreate("—", 20) & "├\b0┤" & vbCrLf & vbCrLf
                        End If
                        pointsPrev = points
                End Select
            Else
                ' Without sets, questions are numbered 1, 2, 3… in array order. Only the loop copy
                ' is changed, and it is used for the number text and formatting below.
                nbrCount += 1
                qd.Nbr = nbrCount
            End If
            Dim nbrText As String = String.Empty
            If ShowNbr Then nbrText = QuesNbrDisplay(Qi, qd, qd.Nbr, SetFlag, True)
            text &= RtzFontx(EnumSettingsFonts.Printed, printFont.Size, 0, 0, 0)
            text = text & QuesFormat(EnumMarkupScheme.Rtf, gr, Qi, qd, nbrText, FormatSettings) & vbLf
            If FormatSettings.DividerBetweenQues Then
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BQF
                        text = text & RtzFontx(EnumSettingsFonts.Printed, printFont.Size / 2.0F, 0, 0, 0) & vbLf & RtzFontx(EnumSettingsFonts.Printed, printFont.Size, 0, 0, 0)
                    Case Else
                        text &= vbLf
                End Select
            End If
            ' Fragments mark control words with ├ and ┤, as in ├\b1┤, and are converted to RTF
            ' here, once per question.
            text = RtzToRtf(text)
            ' Each insertion is a complete RTF document, so every question carries the font table,
            ' colour table and tab stops.
            rtb.SelectedRtf = rtfHeader & text & "}"
        Next
        rtb.SelectionStart = 0
        rtb.ScrollToCaret()
        Select Case Action
            Case EnumQuesOutput.Clipboard
                ClipboardSetText(rtb.Rtf, TextDataFormat.Rtf)
                MessageBox.Show("Copied to clipboard.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Case EnumQuesOutput.Rtf, EnumQuesOutput.Txt
                Dim ext As String = String.Empty
                Select Case Action
                    Case EnumQuesOutput.Rtf
                        streamType = RichTextBoxStreamType.RichText
                        ext = ExtWithDot(EnumExt.rtf)
                    Case EnumQuesOutput.Txt
                        streamType = RichTextBoxStreamType.PlainText
                        ext = ExtWithDot(EnumExt.txt)
                End Select
                ' With no name given, a timestamped name is built under PathDocs using dashes in
                ' place of colons. The extension is always appended, even to a caller's name.
                If FullFilename = "" Then FullFilename = PathDocs & "\Output on " & DateTime.Now.ToString("MM-dd-yyyy") & " at " & DateTime.Now.ToString("HH-mm-ss")
                FullFilename &= ext
                Dim outFile As New IO.FileInfo(FullFilename)
                outFile.Directory.Create()
                ' Any existing file is deleted before saving; FileInfo.Delete does not throw when
                ' the file is absent.
                outFile.Delete()
                rtb.SaveFile(outFile.FullName, streamType)
                If ShowFile Then ProcessStart(outFile)
        End Select
        gr.Dispose()
        rtb.Dispose()
        printFont.Dispose()
    End Sub

#End Region

#Region "Parse"

    ''' <summary>
    ''' Turns straight apostrophes into curly quotes: one after a space opens (‘) and one before a
    ''' space closes (’). The temporary trailing space lets a final apostrophe close. "s’" is then
    ''' restored to "s'" so plural possessives stay straight. For example, He said 'go' becomes He
    ''' said ‘go’. Trim also removes any leading whitespace.
    ''' </summary>
    Public Function QuesApostropheFix(Arg As String) As String
        If Arg <> "" AndAlso Arg.Contains("'") Then
            Arg &= " "
            Arg = Arg.Replace(" '", " ‘")
            Arg = Arg.Replace("' ", "’ ")
            Arg = Arg.Replace("s’", "s'")
            Arg = Arg.Replace("conscience’", "conscience'")
            Arg = Arg.Trim()
        End If
        Return Arg
    End Function

    Public Function QuesConvertUnderlines(Arg As String) As String
        Dim result As String = Arg
        Dim openCount As Integer = IndexOfCount(Arg, "├\ul1┤")
        Dim closeCount As Integer = IndexOfCount(Arg, "├\ul0┤")
        Select Case True
            ' If the open and close codes don't pair up, a message is shown and the text is
            ' returned unchanged; text with no underlines also comes back unchanged.
            Case Not openCount = closeCount
                MessageBox.Show("Underline code mismatch." & Arg, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case openCount > 0
                Dim lines As New List(Of String)
                Do
                    Arg = Arg.Trim()
                    Dim prefix As String = String.Empty
                    Dim startPos, endPos As Integer
                    Dim part As String
                    If Arg.StartsWith("[") Then
                        Dim closePos As Integer = Arg.IndexOf("]")
                        ' With "[" but no "]", closePos is -1, so the prefix is empty and Arg is
                        ' left unchanged.
                        prefix = Arg.Substring(0, closePos + 1)
                        Arg = Arg.Substring(closePos + 1).Trim()
                    End If
                    startPos = Arg.IndexOf("├\ul1┤")
                    If startPos = -1 Then Exit Do
                    endPos = Arg.IndexOf("├\ul0┤", startPos) + "├\ul0┤".Length
                    part = Arg.Substring(startPos, endPos - startPos)
                    part = RtzToPlain(part)
                    lines.Add(prefix & " " & part)
                    Arg = Arg.Substring(endPos)
                Loop
                result = Join(lines.ToArray(), vbCrLf)
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Returns True (an error) unless one of parsed words 1 to 5 is an upper-case interrogative.
    ''' The text is upper-cased before parsing, and index 0 is skipped, as in every parse loop in
    ''' this module.
    ''' </summary>
    Public Function QuesProofInterrogativeError(Arg As String) As Boolean
        Dim result As Boolean = True
        Dim parses As StructParse()
        parses = ParseText(Arg.ToUpper(), False, 0, False, "")
        For i As Integer = 1 To NotGreaterThan(parses.GetUpperBound(0), 5)
            If IsInterrogative(parses(i).Word) AndAlso IsUppercase(parses(i).Word) Then result = False
        Next
        Return result
    End Function

    ''' <summary>
    ''' Scans all parsed words without upper-casing them first, and stops at the first upper-case
    ''' interrogative.
    ''' </summary>
    Public Function QuesProofAllCapsInterrogativeFound(Arg As String) As Boolean
        Dim found As Boolean
        Dim parses As StructParse()
        parses = ParseGeneric(Arg, 0, False, "")
        For i As Integer = 1 To parses.GetUpperBound(0)
            If IsInterrogative(parses(i).Word) AndAlso IsUppercase(parses(i).Word) Then
                found = True
                Exit For
            End If
        Next
        Return found
    End Function

    ''' <summary>
    ''' Counts words over all answers together. The answers are invalid with more than 4 non-common
    ''' words, or more than 5 words in total; 3 non-common plus 3 common words gives 6, which is
    ''' invalid.
    ''' </summary>
    Public Function QuesProofWordCountInvalid(Map As StructQuesMap) As Boolean
        Dim otherCount, commonCount As Integer
        For i As Integer = 0 To Map.Answers.Length - 1
            Dim parses As StructParse()
            parses = ParseGeneric(Map.Answers(i).Edit, 0, False, "")
            For j As Integer = 1 To parses.GetUpperBound(0)
                If IsCommonWord(parses(j).Word) Then
                    commonCount += 1
                Else
                    otherCount += 1
                End If
            Next
        Next
        Return otherCount > 4 Or otherCount + commonCount > 5
    End Function

    ''' <summary>
    ''' The match ignores case; only "WHAT'S" with a straight apostrophe is accepted as a
    ''' contraction.
    ''' </summary>
    Public Function IsInterrogative(Arg As String) As Boolean
        Dim words As String() = {"WHICH", "WHO", "WHOSE", "WHOM", "WHAT", "WHAT'S", "WHEN", "WHY", "WHERE", "HOW"}
        Return Array.IndexOf(words, Arg.ToUpper()) >= 0
    End Function

#End Region

#Region "Phrases"

    ''' <summary>
    ''' After removing {} brackets and doubled spaces, the text is split into phrases at runs of
    ''' all-capital words. Those words must be longer than one letter, not numeric, and not LORD,
    ''' and they are dropped from the phrases. For example, "Who BUILT the ark" yields the phrases
    ''' "Who" and "the ark".
    ''' </summary>
    Public Function QuesPhrasesGet(Arg As String, RemoveLeadingAndTrailingPunctuation As Boolean) As List(Of String)
        Dim phrases As New List(Of String)
        Arg = BracketsDelete("{}", Arg, "", 0, -1, False)
        Arg = StringReplaceAll(Arg, "  ", " ")
        Dim keepWords As String()
        Dim inCaps As Boolean
        If Arg <> "" Then
            keepWords = New String() {"LORD"}
            Dim parses As StructParse() = ParseGeneric(Arg, 0, False, "")
            For s As Integer = 1 To parses.Length - 1
                If parses(s).Word <> "" Then
                    ' Val = 0 keeps numbers such as "12" as ordinary words, and the length test
                    ' keeps one-letter words such as "I" or "A".
                    If parses(s).Word.Length > 1 And (Val(parses(s).Word) = 0 And parses(s).Word = parses(s).Word.ToUpper() And Array.IndexOf(keepWords, parses(s).Word) = -1) Then
                        inCaps = True
                    Else
                        ' A new phrase starts at the first word and at the first ordinary word
                        ' after a capital run.
                        If s = 1 Or inCaps Then
                            phrases.Add("")
                            inCaps = False
                        End If
                        phrases(phrases.Count - 1) = phrases(phrases.Count - 1) & ParsesJoin(parses, s, s, False, False)
                    End If
                End If
            Next
            If RemoveLeadingAndTrailingPunctuation Then
                For p As Integer = 0 To phrases.Count - 1
                    phrases(p) = StringStripLeadingAndTrailingPunctuation(phrases(p))
                Next
            End If
        End If
        Return phrases
    End Function

#End Region


#Region "Password"

    ''' <summary>
    ''' Reads the control record, replaces only its password, and saves the record back.
    ''' </summary>
    Public Sub QuesPasswordChange(File As String, Password As String)
        Dim control As StructSqlControl = SQLiteDbControlRead(File)
        control.Password = Password
        SQLiteDbControlSave(File, control, False)
    End Sub

#End Region

#Region "All Possible Forms"

    ''' <summary>
    ''' Returns the word plus simple possessive and plural variants; a phrase containing a space
    ''' returns only itself. The S tests are case-sensitive, so the input is expected in upper case.
    ''' "KING" gives KING, KING'S and KINGS; "MOSES" gives MOSES, MOSES', MOSES'S and MOSE.
    ''' </summary>
    Public Function WordGetAllPossibleForms(Arg As String) As List(Of String)
        Dim forms As New List(Of String)
        forms.Add(Arg)
        If Not Arg.Contains(" ") Then
            If Arg.Contains("'") Then
                forms.Add(Truncate(Arg, "'", ""))
            Else
                If Arg.EndsWith("S") Then forms.Add(Arg & "'")
                forms.Add(Arg & "'S")
            End If
            If Arg.EndsWith("S") Then
                forms.Add(Arg.Remove(Arg.Length - 1))
            Else
                forms.Add(Arg & "S")
            End If
        End If
        Return forms
    End Function

#End Region

End Module
