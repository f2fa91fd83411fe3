' Builds the markup string for one quiz question, with one function for each question style, for
' either the RTF scheme (control words such as \fi, \li and \tab) or the Rtz scheme (├…┤ tags).
' Each function writes color, bold, indent and tab directives, then the number, header and
' question, then the answer block. Indents come from FormatSettings.Tabs, using indices 1 to 4.
' Several styles pass the answer list to QuesMap and QuesAnsverses. The functions read the
' module-level values QuesJeopardyBonusMax and ForceBreakdownMode, and QuesFormat_CMA_Club is
' public so that other callers can add the club suffix.
Imports System.Data.SQLite
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Module ModQues

#Region "Format"
    '**********************************************
    ' Purpose: Formats the question section of an
    '          RTF string buffer
    '**********************************************
    Private Function QuesFormat_JBQ(
      ByVal MarkupScheme As ModRtz.EnumMarkupScheme,
      ByVal Qd As StructQuesQd,
      ByVal QuesNbr As String,
      ByVal FormatSettings As StructQuesFormatSettings) As String

        Dim Buffer As String
        Dim Questionx As String
        Dim i As Integer

        ' Questionx starts as the raw question. A slash in it marks the jump point, and the
        ' branches below either highlight the slash or strip it.
        Questionx = Qd.Question

        '******************
        ' Hilite underline
        '******************

        If FormatSettings.PreJumpUnderline Then

            ' The text before the first slash gets a thick highlight bar and bold. If there is no
            ' slash (-1), or the slash is the first character (0), nothing is highlighted and the
            ' slash stays in place, because the Else branch is not reached. Example: "Who/ built
            ' it" gives i=3, so "Who" is barred and bold and "/ built it" follows.
            i = Qd.Question.IndexOf("/")
            If i > 0 Then
                Questionx = ModRtz.RtzBarHighONx(
                  ModRtz.EnumBarStyle.Thick,
                  ModRtz.RtzColorGet(ModSettings.EnumSettingsColors.HeadingHilite, FormatSettings.ColorFlag),
                  False) & "├\b1┤" & Qd.Question.Substring(0, i) & "├BarHighOFF┤├\b0┤" & Qd.Question.Substring(i)
                ' This runs over the whole assembled string, so every slash in Questionx, not only
                ' the first, becomes a bold red slash followed by a switch back to black.
                Questionx = Questionx.Replace("/", ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Red, FormatSettings.ColorFlag) & "├\b1┤/├\b0┤" & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Black, FormatSettings.ColorFlag))
            End If

        Else

            ' With underline off, slashes are dropped, so "Who/ built it" prints as "Who built
            ' it".
            Questionx = Questionx.Replace("/", "")

        End If

        '*************
        ' Ques number
        '*************

        Buffer = "├\b1┤" & QuesNbr
        ' RTF indents are in twips, so the tab value is multiplied by 15. The negative first-line
        ' indent equal to the left indent makes a hanging paragraph: with Tabs(2)=40 this gives
        ' \fi-600\li600, so the number sits at the margin and the text wraps at 600.
        If MarkupScheme = ModRtz.EnumMarkupScheme.Rtf Then
            Dim FirstIndent As Integer = (FormatSettings.Tabs(2) * -15)
            Dim Indent As Integer = FormatSettings.Tabs(2) * 15
            Buffer &= "\fi" & FirstIndent.ToString & "\li" & Indent.ToString() & "\tab "
        Else
            ' Rtz takes the raw tab value in an Li tag and does no scaling.
            Buffer &= "├Li" & FormatSettings.Tabs(2).ToString() & "┤"
        End If

        '********
        ' Header
        '********
        Buffer &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag)
        ' Points is stored zero-based, so the header shows (Points+1) times QuesJeopardyBonusMax.
        ' For example, Points=2 with a bonus maximum of 10 prints "30 points. ".
        Buffer &= (Qd.Points + 1) * QuesJeopardyBonusMax & " points. "

        '----------
        ' Question
        '----------

        Buffer &= "├\b0┤"

        ' The line feed ends the question, and the Halfline tag adds half a line of space before
        ' the answers.
        Buffer &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Questionx & vbLf & "├Halfline┤"

        '---------
        ' Ansverse
        '---------

        If Qd.Answer <> "" Then

            ' QuesMapAnswerJb supplies the edited answer text, whose separate lines are split by
            ' QuesLineFeedDelimiter.
            Dim AnswerMap As StructQuesMapAnswerJBQ = QuesMapAnswerJb(Qd, FormatSettings.ShowAlternate, FormatSettings.ShowId)
            Dim Answer As String = AnswerMap.AnswerEdited

            Select Case MarkupScheme

                Case ModRtz.EnumMarkupScheme.Rtf

                    ' Each delimited line becomes an RTF paragraph with a hanging indent at
                    ' Tabs(3). The first line carries the "A:" label, and later lines get an extra
                    ' tab so that they align under it. Buffer already holds the number and
                    ' question here, so its test always passes and SameLineAns alone decides
                    ' whether a line feed comes first.
                    Dim Lines() As String = Answer.Split(ModCommon.QuesLineFeedDelimiter)
                    For i = 0 To Lines.Length - 1
                        If Buffer <> "" Then
                            If FormatSettings.SameLineAns = False Then Buffer &= vbLf
                        End If
                        Dim FirstIndent As Integer = (FormatSettings.Tabs(3) * -15)
                        Dim Indent As Integer = FormatSettings.Tabs(3) * 15
                        Dim LineLeader As String = String.Empty
                        If i = 0 Then
                            Buffer &= "\tab A:"
                        Else
                            LineLeader = "\tab "
                        End If
                        Buffer &= "\fi" & FirstIndent.ToString & "\li" & Indent.ToString() & "\tab " & LineLeader & Lines(i)
                    Next

                Case ModRtz.EnumMarkupScheme.Rtz

                    Dim TabsHangingIfUsed As String = String.Empty
                    Dim TabLineLeader, TabLineAfterFirst As String

                    ' The two-column layout is tried only when columns are enabled, the answer has
                    ' more than one line, and IDs are hidden.
                    Dim TwoColumnFlow As Boolean = (FormatSettings.UseColumns AndAlso (Answer.Contains(ModCommon.QuesLineFeedDelimiter) And FormatSettings.ShowId = False)) And MarkupScheme <> ModRtz.EnumMarkupScheme.Rtf

                    If TwoColumnFlow Then
                        Dim TwoColumnFlowPossible As Boolean = True
                        ' Each column is as wide as the gap between Tabs(3) and Tabs(4). Any line,
                        ' measured in the print font, that is wider than 110% of that gap cancels
                        ' the two-column layout. With Tabs(3)=60 and Tabs(4)=260, lines up to 220
                        ' wide still fit.
                        Dim LineWidthMax As Integer = FormatSettings.Tabs(4) - FormatSettings.Tabs(3)
                        Dim AnsverseLines As String() = Answer.Split(ModCommon.QuesLineFeedDelimiter)
                        For Each AnsverseLine As String In AnsverseLines
                            Dim Width As Integer = ModCommon.MeasureWidth(AnsverseLine, ModRtz.PrintFont)
                            If Width > LineWidthMax * 1.1 Then
                                TwoColumnFlowPossible = False
                            End If
                        Next
                        If TwoColumnFlowPossible Then
                            Dim RowCount As Integer = Int((AnsverseLines.Length / 2) + 0.9)
                            For i = 0 To RowCount - 1
                                ModCommon.StringAddDelim(TabsHangingIfUsed, vbLf)
                                ' The X tags place each cell at an absolute tab position: the left
                                ' column at Tabs(3) and the right column at Tabs(4).
                                TabsHangingIfUsed &= "├X" & FormatSettings.Tabs(3).ToString & "┤" & AnsverseLines(i)
                                ' This check leaves the right cell empty on the last row when the
                                ' line count is odd.
                                If i + RowCount < AnsverseLines.Length Then
                                    TabsHangingIfUsed &= "├X" & FormatSettings.Tabs(4).ToString & "┤" & AnsverseLines(i + RowCount)
                                End If
                            Next
                        End If
                    End If

                    ' If the layout was not used or did not fit, Answer keeps its original
                    ' delimited lines.
                    If TabsHangingIfUsed <> "" Then
                        Answer = TabsHangingIfUsed
                    End If

                    TabLineLeader = "├ZTab" & FormatSettings.Tabs(2).ToString & "┤"
                    TabLineAfterFirst = "├Li" & FormatSettings.Tabs(3).ToString & "┤"

                    ' Each remaining delimiter becomes a line break followed by an indent at
                    ' Tabs(3), so continuation lines align under the answer text rather than under
                    ' the "A." label.
                    Answer = ModCommon.StringReplaceAll(Answer, ModCommon.QuesLineFeedDelimiter, vbLf & TabLineAfterFirst)

                    ' The "A." label is tabbed to the number column at Tabs(2), and the answer
                    ' itself starts at Tabs(3).
                    Buffer &= TabLineLeader & "├\b1┤A.├\b0┤" & TabLineAfterFirst & Answer

            End Select

        End If

        Return Buffer

    End Function

    Private Function QuesFormat_PH(
      ByVal MarkupScheme As ModRtz.EnumMarkupScheme,
      ByVal Qd As StructQuesQd,
      ByVal QuesNbr As String,
      ByVal FormatSettings As StructQuesFormatSettings) As String

        ' The header line is made from the number, an optional category title, "For " and the
        ' header, for example "3. HISTORY category. For 5 points".
        Dim Forx As String = "For "

        ' Without a number, the "For " lead-in is dropped as well.
        If QuesNbr = String.Empty Then
            Forx = String.Empty
        End If
        Dim CategoryTitle As String = String.Empty
        If FormatSettings.ShowCategory Then
            ' A positive category id is looked up and upper-cased. Otherwise the stored category
            ' name is used as it is.
            If Qd.Category > 0 Then
                CategoryTitle = QuesCategoryTitle(ModCommon.ModInfo.Orgcodex, 0, Qd.Category, False, False).ToUpper
            Else
                CategoryTitle = Qd.CategoryName
            End If
            CategoryTitle &= " category. "
        End If

        ' The If operator turns a Nothing header into an empty string before the tildes are
        ' removed.
        Qd.Header = If(Qd.Header, "").Replace("~", "")

        Dim HeaderLine As String = QuesNbr & CategoryTitle & Forx & Qd.Header

        ' Trim removes the leading or trailing spaces left when the number, category or header is
        ' empty.
        Dim Buffer As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & "├\b1┤" & HeaderLine.Trim & "├\b0┤" & vbLf
        Select Case MarkupScheme
            Case ModRtz.EnumMarkupScheme.Rtf
                ' RTF uses a twip hanging indent at Tabs(1), so the "Question:" label hangs and
                ' the text follows after a tab. Rtz gets the same effect with an Li tag.
                Dim FirstIndent As Integer = (FormatSettings.Tabs(1) * -15)
                Dim Indent As Integer = FormatSettings.Tabs(1) * 15
                Buffer &= "\fi" & FirstIndent.ToString() & "\li" & Indent.ToString()
                Buffer &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & "├\b1┤Question:├\b0┤\tab " & Qd.Question & vbLf
            Case ModRtz.EnumMarkupScheme.Rtz
                Buffer &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & "├\b1┤Question:├\b0┤" & "├Li" & FormatSettings.Tabs(1).ToString() & "┤" & Qd.Question & vbLf
        End Select

        ' The answer list is built by QuesAnsverses, with no Graphics passed.
        Dim QuesMapd As StructQuesMap = QuesMap(Qd)
        Buffer &= QuesAnsverses(Nothing, MarkupScheme, FormatSettings, Qd, QuesMapd, True, False, False, "", "")

        Return Buffer

    End Function

    Private Function QuesFormat_UPCI(
      ByVal MarkupScheme As ModRtz.EnumMarkupScheme,
      ByVal g As Graphics,
      ByVal Qd As StructQuesQd,
      ByVal Qi As StructQuesQi,
      ByVal QuesNbr As String,
      ByVal FormatSettings As StructQuesFormatSettings) As String

        ' With BoldAll set, these markers wrap the answer in both schemes, and also the question
        ' in Rtz.
        Dim BoldBegin As String = String.Empty
        Dim BoldEnd As String = String.Empty

        If FormatSettings.BoldAll Then
            BoldBegin = "├\b1┤"
            BoldEnd = "├\b0┤"
        End If

        Dim SetTitle As String = String.Empty

        ' When SetQuesPer is 0, the set number is shown as an "n/" prefix before the number, but
        ' only for a positive Setx. The header also gets a points prefix, so Points=1 gives "(2 ×
        ' QuesJeopardyBonusMax)P ".
        If Qi.SetQuesPer = 0 Then
            If Qd.Setx > 0 Then
                SetTitle = Qd.Setx.ToString & "/"
            End If
            Qd.Header = (Qd.Points + 1) * QuesJeopardyBonusMax & "P " & Qd.Header
        End If

        Dim AnswersFormatted As String = String.Empty

        ' Only these three kinds get a formatted answer list. For other kinds, the answer comes
        ' from Qd.Answer alone.
        Select Case Qd.Kind

            Case EnumQues.AACS,
             EnumQues.FMQ,
             EnumQues.PH

                Dim QuesMapd As StructQuesMap = QuesMap(Qd)

                AnswersFormatted = QuesAnsverses(g, MarkupScheme, FormatSettings, Qd, QuesMapd, True, False, False, "", "")

                ' The list goes on its own line and is passed through RefNonBreak. An empty result
                ' adds nothing.
                If AnswersFormatted <> "" Then
                    AnswersFormatted = vbLf & AnswersFormatted
                    AnswersFormatted = ModSt.RefNonBreak(AnswersFormatted)
                End If

        End Select

        Dim Buffer As String = ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, FormatSettings.FontSize.ToString, -1, 0, 0)

        Select Case MarkupScheme
            Case ModRtz.EnumMarkupScheme.Rtf

                ' Unlike the other styles, this RTF branch scales the tabs by the font size rather
                ' than by 15.
                Dim TabPoints As Integer = FormatSettings.Tabs(2) * FormatSettings.FontSize

                ' \pard resets the paragraph. A hanging indent and a tab stop at the same position
                ' let the set title and number hang while the question starts at the tab.
                Buffer &= "\pard" & "\fi" & "-" & TabPoints.ToString & "\li" & TabPoints.ToString & "\tx" & TabPoints.ToString & " " & ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, FormatSettings.FontSize.ToString, -1, 0, 0) & SetTitle & QuesNbr & "\tab " & ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, FormatSettings.FontSize.ToString, -1, 0, 0)

                ' TrimStart removes the space left when the header is empty.
                Buffer &= (Qd.Header & " " & Qd.Question).TrimStart & vbNewLine

                If FormatSettings.SkipLineBetweenQuesAns Then Buffer &= "├Halfline┤"

                Dim Indent As Integer = FormatSettings.Tabs(3) * FormatSettings.FontSize
                ' The answer paragraph is indented to Tabs(3), with the first line pulled back to
                ' Tabs(2) so that "ANS." lines up with the question text. With Tabs(2)=3,
                ' Tabs(3)=6 and FontSize=10, this gives \li60 and \fi-30, so the first line starts
                ' at 30.
                Dim FirstIndent As Integer = Indent - (FormatSettings.Tabs(2) * FormatSettings.FontSize)

                Buffer &= "\pard" & "\fi" & "-" & FirstIndent.ToString & "\li" & Indent.ToString & "\tx" & Indent.ToString & " " & BoldBegin & "ANS." & "\tab " & Qd.Answer & BoldEnd & AnswersFormatted

            Case ModRtz.EnumMarkupScheme.Rtz

                ' The tabs are copied element by element, so the shifts below change only this
                ' local array and not FormatSettings.Tabs.
                Dim TabsQues(FormatSettings.Tabs.GetUpperBound(0)) As Integer
                FormatSettings.Tabs.CopyTo(TabsQues, 0)

                ' Without a number, the number column is closed by shifting both the question and
                ' answer indents left by Tabs(1).
                If QuesNbr = "" Then
                    TabsQues(2) -= FormatSettings.Tabs(1)
                    TabsQues(3) -= FormatSettings.Tabs(1)
                Else
                    ' The number is right-justified within a width of Tabs(1), using a small
                    ' scratch Graphics that is disposed straight after.
                    Dim writex As New PictureBox
                    Dim bm As Bitmap = Nothing
                    Dim g2 As Graphics
                    g2 = ModCommon.GraphicsInit(20, 20, Color.White, bm)
                    Buffer &= ModRtz.RtzJustify(g2, HorizontalAlignment.Right, QuesNbr, 0, FormatSettings.Tabs(1), "")
                    g2.Dispose()
                    bm.Dispose()
                    writex.Dispose()
                End If

                Buffer &= "├Li" & TabsQues(2).ToString & "┤"

                If Qd.Header <> "" Then
                    Buffer &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & Qd.Header & " "
                End If

                Buffer &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag)
                Buffer &= "├\b0┤"

                Buffer &= BoldBegin & Qd.Question & BoldEnd & vbNewLine

                If FormatSettings.SkipLineBetweenQuesAns Then Buffer &= "├Halfline┤"

                Dim Answerx As String = Qd.Answer

                ' In breakdown mode, each reference found in the answer gets its verse locator and
                ' section id appended. Replacement runs from the last reference to the first, so
                ' the stored Posi offsets of earlier references stay valid while later text grows.
                If ForceBreakdownMode Then
                    Dim Refxs() As ModSt.StructRef = ModSt.RefGet(Qd.Answer, False, False, False)
                    If Not Refxs Is Nothing Then
                        For i As Integer = Refxs.Length - 1 To 0 Step -1
                            Dim Replacement As String = Refxs(i).Ref & " (" & ModSt.TextData.Verses(Refxs(i).RefxHigh)._Locator.ToString & "-" & ModSt.TextData.Verses(Refxs(i).RefxHigh)._SectionId & ")"
                            Answerx = ModCommon.MidEquals(Answerx, Refxs(i).Posi, Refxs(i).Ref.Length, Replacement)
                        Next
                    Else
                        ' When no reference is found in the answer, the locator of the question's
                        ' own RefxLow verse is appended instead.
                        Answerx &= " (" & ModSt.TextData.Verses(Qd.RefxLow)._Locator.ToString & "-" & ModSt.TextData.Verses(Qd.RefxLow)._SectionId & ")"
                    End If
                End If

                ' The "ANS." label is tabbed to the adjusted Tabs(2), and the answer wraps at the
                ' adjusted Tabs(3).
                Buffer &= "├ZTab" & TabsQues(2).ToString & "┤" & BoldBegin & "ANS." & "├Li" & TabsQues(3).ToString & "┤" & Answerx & BoldEnd

                Buffer &= AnswersFormatted

        End Select

        ' The author label is taken from Filenames, indexed by the question's XDbx. It stays
        ' "Unknown Author" when there is no list or the index is past its end. The text is written
        ' at 0.8 of the font size, then the full size is restored.
        If FormatSettings.ShowAuthor Then
            Dim AuthorAbbr As String = "Unknown Author"
            If Not FormatSettings.Filenames Is Nothing Then
                If Qd.XDbx < FormatSettings.Filenames.Count Then
                    AuthorAbbr = FormatSettings.Filenames(Qd.XDbx)
                End If
            End If
            Buffer &= vbLf & ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, FormatSettings.FontSize * 0.8, 0, -1, 0) & "{by " & AuthorAbbr & "}" & ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, FormatSettings.FontSize, 0, 0, 0)
        End If

        Return Buffer

    End Function

    '**********************************************
    ' Purpose: Formats the answer section of an
    '          RTF string buffer
    '**********************************************
    Private Function QuesFormat_AACS(
      ByVal MarkupScheme As ModRtz.EnumMarkupScheme,
      ByVal Qd As StructQuesQd,
      ByVal QuesNbr As String,
      ByVal FormatSettings As StructQuesFormatSettings) As String

        ' The Tabs reference is kept here and put back after QuesAnsverses has run.
        Dim TabsSave As Integer() = FormatSettings.Tabs

        '***********************
        ' Add header and number
        '***********************

        Dim Buffer As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & "├\b1┤" & QuesKindToCode(Qd.Kind) & "├\b0┤"

        ' The header is a bold code from QuesKindToCode. RTF then hangs the trimmed number at
        ' Tabs(2) in twips, and Rtz tabs the number to Tabs(1) and indents the question to
        ' Tabs(2).
        Select Case MarkupScheme
            Case ModRtz.EnumMarkupScheme.Rtf

                '----
                ' RTF
                '----

                Dim FirstIndent As Integer = (FormatSettings.Tabs(2) * -15)
                Dim Indent As Integer = FormatSettings.Tabs(2) * 15

                Buffer &= "\fi" & FirstIndent.ToString() & "\li" & Indent.ToString() & "\tab "

                If QuesNbr <> "" Then Buffer &= QuesNbr.Trim

                Buffer &= "\tab " & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question & vbLf

            Case ModRtz.EnumMarkupScheme.Rtz

                '-----
                ' TAGS
                '-----

                Buffer &= "├ZTab" & FormatSettings.Tabs(1).ToString & "┤" & QuesNbr
                Buffer &= "├Li" & FormatSettings.Tabs(2).ToString & "┤" & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question & vbLf

        End Select

        '#######################################
        ' Add all answers
        '#######################################

        Dim QuesMapd As StructQuesMap = QuesMap(Qd)

        ' The Graphics argument is Nothing, and the answer list is built from QuesMap.
        Buffer &= QuesAnsverses(Nothing, MarkupScheme, FormatSettings, Qd, QuesMapd, True, False, False, "", "")

        FormatSettings.Tabs = TabsSave

        Return Buffer

    End Function

    '**********************************************
    ' Purpose: Formats the answer section of an
    '          RTF string buffer
    '**********************************************
    Private Function QuesFormat_FM(
      ByVal MarkupScheme As ModRtz.EnumMarkupScheme,
      ByVal Qd As StructQuesQd,
      ByVal QuesNbr As String,
      ByVal FormatSettings As StructQuesFormatSettings) As String

        '*****************
        ' Add header and number
        '*****************
        Dim Buffer As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag)
        ' An optional header is shown bold in parentheses before the question, and the question is
        ' indented to Tabs(1). No line feed follows the question, so any break before the answers
        ' must come from the QuesAnsverses output.
        If QuesNbr <> "" Then Buffer &= QuesNbr
        Dim Descriptor As String = String.Empty
        If Qd.Header <> "" Then Descriptor = "├\b1┤" & "(" & Qd.Header & ") " & "├\b0┤"

        Buffer &= "├Li" & FormatSettings.Tabs(1).ToString() & "┤" & Descriptor & Qd.Question

        '***************
        ' Add all answers
        '***************

        If Qd.Answer <> "" Then

            ' The answer list is built only when Qd.Answer is non-empty.
            Dim QuesMapd As StructQuesMap = QuesMap(Qd)

            Buffer &= QuesAnsverses(Nothing, MarkupScheme, FormatSettings, Qd, QuesMapd, True, False, False, "", "")

        End If

        Return Buffer

    End Function

    '**********************************************
    ' Purpose: Formats the answer section of an
    '          RTF string buffer
    '**********************************************
    Private Function QuesFormat_BQF(
      ByVal MarkupScheme As ModRtz.EnumMarkupScheme,
      ByVal Qd As StructQuesQd,
      ByVal QuesNbr As String,
      ByVal FormatSettings As StructQuesFormatSettings) As String

        '*********************************************
        ' Delete delimited string leaving just answser
        '*********************************************

        Qd.Answer = ModCommon.BracketsDelete("[]", Qd.Answer, "", 0, -1, False).Trim

        '*****************
        ' Make answer part of question
        '*****************
        If FormatSettings.SameLineHQA Then
            ' When SameLineHQA is set, the answer is joined to the question after two spaces and
            ' cleared, which skips the answer block below.
            Qd.Question &= "  " & Qd.Answer
            Qd.Answer = ""
        End If

        '*****************
        ' Add header and number
        '*****************

        Dim QuesPixels As Integer

        ' QuesPixels is Tabs(1) only when there is no number, and 0 otherwise, so every indent
        ' below moves left by the width of the number column. With Tabs(1)=30, Tabs(2)=60 and no
        ' number, the question sits at 0 and the answer at 30.
        If QuesNbr = String.Empty Then
            QuesPixels = FormatSettings.Tabs(1)
        End If

        Dim Buffer As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag)

        If QuesNbr <> "" Then Buffer &= QuesNbr

        Buffer &= "├Li" & (FormatSettings.Tabs(1) - QuesPixels).ToString & "┤"

        ' The full reference of RefxLow, followed by a comma, comes before the question text.
        Buffer &= ModSt.RefxFormat(Qd.RefxLow, 0, ModSt.EnumRefStyle.Full) & ", "

        Buffer &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag)

        Buffer &= Qd.Question

        '**********
        ' Answerse
        '**********

        If Qd.Answer <> "" Then
            Buffer &= vbLf
            If FormatSettings.SkipLineBetweenQuesAns Then Buffer &= "├Halfline┤"
            Buffer &= "├ZTab" & (FormatSettings.Tabs(1) - QuesPixels).ToString & "┤" & "A."
            ' Line feeds are removed, so the answer stays in one indented paragraph.
            Buffer &= "├Li" & (FormatSettings.Tabs(2) - QuesPixels).ToString & "┤" & Qd.Answer.Replace(vbLf, "")
        End If

        '********
        ' Verses
        '********

        If FormatSettings.ShowVerse Then
            ' ShowVerse adds a bulleted line with the verse text of RefxLow at 0.8 of the font
            ' size.
            Buffer &= vbLf & "├Li" & (FormatSettings.Tabs(1) - QuesPixels).ToString & "┤" & ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize * 0.8, 0, 0, 0)
            Buffer &= "• " & ModSt.TextData.Verses(Qd.RefxLow).Text
        End If

        ' DividerBetweenQues adds a half-line gap after the question.
        If FormatSettings.DividerBetweenQues Then Buffer &= "├Halfline┤"

        Return Buffer

    End Function

    ''' <summary>
    ''' The layout is the same as QuesFormat_BQF: bracket removal, the optional same-line answer,
    ''' reference-prefixed question, "A." answer, optional verse and divider.
    ''' </summary>
    Private Function QuesFormat_MLQ(
      ByVal MarkupScheme As ModRtz.EnumMarkupScheme,
      ByVal Qd As StructQuesQd,
      ByVal QuesNbr As String,
      ByVal FormatSettings As StructQuesFormatSettings) As String

        '*********************************************
        ' Delete delimited string leaving just answser
        '*********************************************

        Qd.Answer = ModCommon.BracketsDelete("[]", Qd.Answer, "", 0, -1, False).Trim

        '*****************
        ' Make answer part of question
        '*****************
        If FormatSettings.SameLineHQA Then
            Qd.Question &= "  " & Qd.Answer
            Qd.Answer = ""
        End If

        '*****************
        ' Add header and number
        '*****************

        Dim QuesPixels As Integer

        ' When there is no number, the indents move left by the width of the number column
        ' (Tabs(1)).
        If QuesNbr = String.Empty Then
            QuesPixels = FormatSettings.Tabs(1)
        End If

        Dim Buffer As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag)

        If QuesNbr <> "" Then Buffer &= QuesNbr

        Buffer &= "├Li" & (FormatSettings.Tabs(1) - QuesPixels).ToString & "┤"

        Buffer &= ModSt.RefxFormat(Qd.RefxLow, 0, ModSt.EnumRefStyle.Full) & ", "

        Buffer &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag)

        Buffer &= Qd.Question

        '**********
        ' Answerse
        '**********

        If Qd.Answer <> "" Then
            Buffer &= vbLf
            If FormatSettings.SkipLineBetweenQuesAns Then Buffer &= "├Halfline┤"
            Buffer &= "├ZTab" & (FormatSettings.Tabs(1) - QuesPixels).ToString & "┤" & "A."
            Buffer &= "├Li" & (FormatSettings.Tabs(2) - QuesPixels).ToString & "┤" & Qd.Answer.Replace(vbLf, "")
        End If

        '********
        ' Verses
        '********

        If FormatSettings.ShowVerse Then
            ' The verse line is added at reduced size, at the question indent.
            Buffer &= vbLf & "├Li" & (FormatSettings.Tabs(1) - QuesPixels).ToString & "┤" & ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize * 0.8, 0, 0, 0)
            Buffer &= "• " & ModSt.TextData.Verses(Qd.RefxLow).Text
        End If

        If FormatSettings.DividerBetweenQues Then Buffer &= "├Halfline┤"

        Return Buffer

    End Function

    Private Function QuesFormat_CMA(
      ByVal MarkupScheme As ModRtz.EnumMarkupScheme,
      ByVal Qd As StructQuesQd,
      ByVal QuesNbr As String,
      ByVal FormatSettings As StructQuesFormatSettings) As String

        ' The Tabs reference is saved and restored after QuesAnsverses, as in QuesFormat_AACS.
        Dim TabsSave As Integer() = FormatSettings.Tabs

        Dim Qdx As New StructQuesQd
        Qdx = Qd

        ' The single reference handed to HiliteFormat is RefxLow, so the keywords are bolded
        ' against that verse only.
        Dim RefxsOfInterest(0) As Integer
        RefxsOfInterest(0) = Qd.RefxLow

        Dim HiliteMode As New ModSt.StructHiliteMode
        HiliteMode.Scheme = MarkupScheme
        HiliteMode.Mode = ModRtz.EnumHiliteMode.KeywordsVerse
        HiliteMode.Style = ModRtz.EnumHiliteStyle.Bold
        HiliteMode.Refxs = RefxsOfInterest

        Dim Locator As String = String.Empty
        Dim i As Integer
        ' A question opening with "According to" (in any case) is split at its first comma. The
        ' lead-in is kept out of highlighting, and only the rest is highlighted. Example:
        ' "According to Acts 2, who spoke?" gives the locator "According to Acts 2," and the
        ' question "who spoke?".
        If Qdx.Question.ToUpper.StartsWith("ACCORDING TO") Then
            i = Qdx.Question.IndexOf(",")
            If i >= 0 Then
                Locator = Qdx.Question.Substring(0, i + 1).Trim
                Qdx.Question = Qdx.Question.Substring(i + 1).Trim
            End If

        End If

        ' When Locator is empty, (" ").TrimStart leaves "", so no stray leading space is added.
        Dim QuestionPrefix As String = (Locator & " ").TrimStart

        Qdx.Question = QuestionPrefix & ModSt.HiliteFormat(Qdx.Question, HiliteMode, Nothing, False, Nothing, 0, -1, -1, "")

        ' The club suffix is added after highlighting, so it is never bolded.
        Qdx.Question = QuesFormat_CMA_Club(Qdx)

        '*****************
        ' Add header and number
        '*****************
        Dim Buffer As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & "├\b1┤" & Qdx.Header & "├\b0┤"

        Select Case MarkupScheme
            Case ModRtz.EnumMarkupScheme.Rtf
                Dim FirstIndent As Integer = (FormatSettings.Tabs(2) * -15)
                Dim Indent As Integer = FormatSettings.Tabs(2) * 15
                Buffer &= "\fi" & FirstIndent.ToString() & "\li" & Indent.ToString() & "\tab "
                Buffer &= QuesNbr.Trim
                Buffer &= "\tab " & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qdx.Question & vbLf
            Case ModRtz.EnumMarkupScheme.Rtz
                ' In Rtz, the number is right-justified at Tabs(1) in a box 8 narrower than the
                ' column up to Tabs(2).
                Dim PictureWidth As Integer = FormatSettings.Tabs(2) - FormatSettings.Tabs(1) - 8
                Dim bm As Bitmap = Nothing
                Dim g As Graphics
                g = ModCommon.GraphicsInit(PictureWidth, PictureWidth, Color.White, bm)
                Buffer &= ModRtz.RtzJustify(g, HorizontalAlignment.Right, QuesNbr, FormatSettings.Tabs(1), PictureWidth, "")
                g.Dispose()
                bm.Dispose()
                Buffer &= "├Li" & FormatSettings.Tabs(2).ToString & "┤" & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qdx.Question & vbLf
        End Select

        '---------
        ' Ansverse
        '---------

        If Qdx.Answer <> "" Then

            ' The answer is highlighted the same way as the question before mapping. The bracketed
            ' mini reference range comes from the unmodified Qd.
            Qdx.Answer = ModSt.HiliteFormat(Qdx.Answer, HiliteMode, Nothing, False, Nothing, 0, -1, -1, "")

            Dim QuesMapd As StructQuesMap = QuesMap(Qdx)

            Buffer &= QuesAnsverses(Nothing, MarkupScheme, FormatSettings, Qdx, QuesMapd, True, True, False, "", "") & " " & ModCommon.Brackets(ModSt.RefxFormat(Qd.RefxLow, Qd.RefxHigh, ModSt.EnumRefStyle.Mini))

        End If

        FormatSettings.Tabs = TabsSave

        Return Buffer

    End Function

    ''' <summary>
    ''' Returns the trimmed question, with " (Club 150)" or " (Club 300)" added according to the
    ''' _Memory value of RefxLow's verse. A positive _Memory that matches neither case still adds "
    ''' ()".
    ''' </summary>
    Public Function QuesFormat_CMA_Club(ByVal Qd As StructQuesQd) As String

        Dim ReplaceText As String

        '****
        ' CMA
        '****

        ReplaceText = Qd.Question.Trim

        If ModSt.TextData.Verses(Qd.RefxLow)._Memory > 0 Then

            Dim ClubName As String = String.Empty

            Select Case ModSt.TextData.Verses(Qd.RefxLow)._Memory

                Case ModSt.EnumRangeFilter.Memory
                    ClubName = "Club 150"

                Case ModSt.EnumRangeFilter.Club300
                    ClubName = "Club 300"
            End Select

            ReplaceText &= " (" & ClubName & ")"
        End If

        Return ReplaceText

    End Function

    ''' <summary>
    ''' The layout is the same as QuesFormat_BQF, except that there is a colored header instead of a
    ''' reference prefix, and a mini reference range follows the answer.
    ''' </summary>
    Private Function QuesFormat_MC(
          ByVal MarkupScheme As ModRtz.EnumMarkupScheme,
          ByVal Qd As StructQuesQd,
          ByVal QuesNbr As String,
          ByVal FormatSettings As StructQuesFormatSettings) As String

        '*****************
        ' Make answer part of question
        '*****************
        If FormatSettings.SameLineHQA Then
            Qd.Question &= "  " & Qd.Answer
            Qd.Answer = ""
        End If

        '*****************
        ' Add header and number
        '*****************

        Dim QuesPixels As Integer

        If QuesNbr = String.Empty Then
            QuesPixels = FormatSettings.Tabs(1)
        End If

        ' The buffer starts in black, and the header and question later switch to their own
        ' colors.
        Dim Buffer As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Black, FormatSettings.ColorFlag)

        If QuesNbr <> "" Then Buffer &= QuesNbr

        Buffer &= "├Li" & (FormatSettings.Tabs(1) - QuesPixels).ToString & "┤"

        Dim HeaderAndQuestion As String = String.Empty

        If Qd.Header <> "" Then HeaderAndQuestion = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & Qd.Header & " "

        HeaderAndQuestion &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question

        Buffer &= HeaderAndQuestion

        '**********
        ' Answerse
        '**********

        If Qd.Answer <> "" Then

            ' Brackets are removed only here, after the SameLineHQA merge, so an answer merged
            ' into the question keeps its bracketed text.
            Qd.Answer = ModCommon.BracketsDelete("[]", Qd.Answer, "", 0, -1, False).Trim

            Buffer &= vbLf
            If FormatSettings.SkipLineBetweenQuesAns Then Buffer &= "├Halfline┤"
            Buffer &= "├ZTab" & (FormatSettings.Tabs(1) - QuesPixels).ToString & "┤" & "A."
            ' The answer ends with the mini reference range from RefxLow to RefxHigh.
            Buffer &= "├Li" & (FormatSettings.Tabs(2) - QuesPixels).ToString & "┤" & Qd.Answer.Replace(vbLf, "") & " " & ModSt.RefxFormat(Qd.RefxLow, Qd.RefxHigh, ModSt.EnumRefStyle.Mini)

        End If

        Return Buffer

    End Function

#End Region


End Module
