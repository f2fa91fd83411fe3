Public Class RtzTests

    <Fact> Public Sub MarkupToPlainText()
        ' Tags go, the data's »\…« form included; a move to a column becomes a tab.
        Assert.Equal("A. Answer word", QuizPro.ModRtz.RtzFormatStrip("├\b1┤A.├\b0┤ ├Li40┤Answer »\ul1«word»\ul0«"))
        Assert.Equal("1." & vbTab & "Who?" & vbLf & "A." & vbTab & "He", QuizPro.ModRtz.RtzToPlain("├ZTab0┤1.├Li20┤Who?" & vbLf & "├Halfline┤A.├ZTab40┤├\b1┤He├\b0┤"))
    End Sub

    <Fact> Public Sub MarkupToRtf()
        Dim Rtf As String = QuizPro.ModRtz.RtzToRtf("├\b1┤Q├\b0┤├Li40┤├\ul1┤x├\ul0┤" & vbLf & "├Halfline┤{by A}—\tab ")
        Assert.Equal("\b1 Q\b0 \fi-600\li600\tab \ul1 x\ul0 \par {\fs12\par}\{by A\}\u8212?\tab ", Rtf)
        ' A font tag sets font, size in half points, bold, italic and underline; the half line follows its size.
        Assert.Equal("\f2\fs20\b1\i0\ul0 {\fs10\par}", QuizPro.ModRtz.RtzToRtf(QuizPro.ModRtz.RtzFontx(2, 10, -1, 0, 0) & "├Halfline┤"))
    End Sub

    <Fact> Public Sub ParseWrapsAtWidthAndIndents()
        Using Bmp As New Drawing.Bitmap(400, 400), g As Drawing.Graphics = Drawing.Graphics.FromImage(Bmp)
            QuizPro.ModRtz.PrintStart(False, QuizPro.ModPrint.EnumPaperSize.Letter, New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 10), 1, 0, 0, False)
            Dim Top As Single = QuizPro.ModRtz.PrintY
            Dim Text As String = "A.├Li30┤one two three four five six seven eight nine ten eleven twelve"
            Dim Lines() As String = QuizPro.ModRtz.RtzParse(g, True, Text, 150, 0, 0, False, False)
            Assert.True(Lines.Length > 2)
            Assert.Equal(Text, String.Join(" ", Lines))
            Assert.Equal(Top, QuizPro.ModRtz.PrintY)
            ' Drawn with Advance, PrintY ends below the last line, and the lines after the first start at the indent.
            QuizPro.ModRtz.RtzParse(g, True, Text, 150, 0, 0, True, True)
            Assert.InRange(QuizPro.ModRtz.PrintY - Top, Lines.Length * 10, Lines.Length * 25)
            Dim Inked As Boolean
            For X As Integer = 0 To 5 + 29
                Inked = Inked Or Bmp.GetPixel(X, CInt(QuizPro.ModRtz.PrintY) - 8).A > 0
            Next
            Assert.False(Inked)
        End Using
    End Sub

    ''' <summary>
    ''' As QuesPic lays out a numbered question in the layouts of other organisations (NAZ, and EFC
    ''' for BBT): the header line carries the number once.
    ''' </summary>
    <Fact> Public Sub NumberedHeaderLineCarriesTheNumberOnce()
        QpEnv.Init()
        Dim Qd As New QuizPro.ModQues.StructQuesQd With {.Question = "Who went to the orchard?", .Answer = ""}
        Dim FormatSettings As New QuizPro.ModQues.StructQuesFormatSettings With {.Tabs = {0, 20, 40, 60, 80, 100}, .Width = 400}
        Dim Org As QuizPro.ModCommon.EnumOrgcodex = QuizPro.ModCommon.OrgCodex
        Try
            For Each Layout As QuizPro.ModCommon.EnumOrgcodex In {QuizPro.ModCommon.EnumOrgcodex.NAZ, QuizPro.ModCommon.EnumOrgcodex.BBT}
                QuizPro.ModCommon.OrgCodex = Layout
                Dim Header As String = QuizPro.ModQues.QuesFormat(QuizPro.ModRtz.EnumMarkupScheme.Rtz, Nothing, Nothing, Qd, "7.", FormatSettings).Split(CChar(vbLf))(0)
                Assert.Equal(1, Header.Split({"7."}, StringSplitOptions.None).Length - 1)
                Assert.EndsWith("├ZTab20┤7.├Li40┤" & QuizPro.ModRtz.RtzColorx(QuizPro.ModSettings.EnumSettingsColors.Used0, False) & Qd.Question, Header)
            Next
        Finally
            QuizPro.ModCommon.OrgCodex = Org
        End Try
    End Sub

    ''' <summary>
    ''' A BBT chapter ID card in competition format (two card columns): each of its three answers
    ''' gets a row.
    ''' </summary>
    <Fact> Public Sub ChapterIdCardKeepsEveryAnswer()
        QpEnv.Init()
        Dim Qd As New QuizPro.ModQues.StructQuesQd With {.Kind = QuizPro.ModQues.EnumQuesKindBBX.ID, .Category = QuizPro.ModQues.EnumQuesType.ChapterId,
            .RefxLow = 1, .RefxHigh = 1, .Question = "Name the chapter:" & vbLf & "-- Seeds" & vbLf & "-- Rain" & vbLf & "-- Harvest", .Answer = ""}
        Dim FormatSettings As New QuizPro.ModQues.StructQuesFormatSettings With {.CompetitionFormat = True, .Tabs = {0, 20, 40, 60, 80, 100}, .Width = 400}
        Dim Org As QuizPro.ModCommon.EnumOrgcodex = QuizPro.ModCommon.OrgCodex
        Try
            QuizPro.ModCommon.OrgCodex = QuizPro.ModCommon.EnumOrgcodex.BBT
            Dim Map As QuizPro.ModQues.StructQuesMap = QuizPro.ModQues.QuesMap(Qd)
            Dim Lines() As String = QuizPro.ModQues.QuesAnsverses(Nothing, QuizPro.ModRtz.EnumMarkupScheme.Rtz, FormatSettings, Qd, Map, True, False, False, "", "").Split(CChar(vbLf))
            Assert.Equal(4, Lines.Length)
            Assert.EndsWith("Name the chapter:", Lines(0))
            For Each Answer As String In {"Seeds", "Rain", "Harvest"}
                Assert.Single(Lines, Function(Line) Line.Contains("├\b1┤" & Answer & "├\b0┤"))
            Next
        Finally
            QuizPro.ModCommon.OrgCodex = Org
        End Try
    End Sub

    ''' <summary>
    ''' A question without header (as QuesQdsFromSqs makes for Rapid Fire) in the PH layout.
    ''' </summary>
    <Fact> Public Sub QuestionWithoutHeaderInPhLayout()
        QpEnv.Init()
        Dim Qd As New QuizPro.ModQues.StructQuesQd With {.Question = "Who went to the orchard?"}
        Dim FormatSettings As New QuizPro.ModQues.StructQuesFormatSettings With {.Tabs = {0, 20, 40, 60, 80, 100}, .Width = 400}
        Dim Org As QuizPro.ModCommon.EnumOrgcodex = QuizPro.ModCommon.OrgCodex
        Try
            QuizPro.ModCommon.OrgCodex = QuizPro.ModCommon.EnumOrgcodex.PH
            Assert.Contains("┤Who went to the orchard?", QuizPro.ModQues.QuesFormat(QuizPro.ModRtz.EnumMarkupScheme.Rtz, Nothing, Nothing, Qd, "", FormatSettings))
        Finally
            QuizPro.ModCommon.OrgCodex = Org
        End Try
    End Sub

End Class
