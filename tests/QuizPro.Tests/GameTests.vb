''' <summary>
''' Study, Practice, Compete and Test from FrmMdi's menu through FrmStart to FrmGame, for each
''' target and style FrmStart offers BQF, behind the key check (QpEnv).
''' </summary>
Public Class GameTests
    Implements IDisposable

    Private ReadOnly Mdi As New FrmMdi
    Private Shared ReadOnly Plays As (Target As EnumQuizProTarget, Style As EnumQuizProStyle)() = {
        (EnumQuizProTarget.Questions, EnumQuizProStyle.Answer), (EnumQuizProTarget.Verses, EnumQuizProStyle.Completion),
        (EnumQuizProTarget.Verses, EnumQuizProStyle.FullCompletion), (EnumQuizProTarget.Verses, EnumQuizProStyle.Fitb),
        (EnumQuizProTarget.Verses, EnumQuizProStyle.Quote), (EnumQuizProTarget.Memorys, EnumQuizProStyle.Answer),
        (EnumQuizProTarget.StudyQuestions, EnumQuizProStyle.Answer)}

    Public Sub New()
        QpEnv.Init()
        SettingsLocal(0, EnumSettingsLocal.VersionCheckFlag).Bool = False
        Mdi.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Mdi.Dispose()
    End Sub

    <Fact>
    Public Sub StudyOpensEachTargetInFrmMdiAndQuizzesIt()
        For Each Play In Plays
            Using Game As FrmGame = Open(Mdi.MnuStudy, Play.Target, Play.Style)
                Assert.Same(Mdi, Game.MdiParent)
                Assert.NotEmpty(Game.LsvExIndex.Items)
                Game.ButQuiz.PerformClick()
                Quad(Game, "1").PerformClick()
                Assert.Equal("1", Game.LabRight.Text)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub PracticeScoresEachTargetUntilTimeIsUp()
        For Each Play In Plays
            Dim Shown As List(Of String) = Nothing
            Using Game As FrmGame = Open(Mdi.MnuPractice, Play.Target, Play.Style, Shown:=Shown)
                Assert.StartsWith("Practice - ", Game.Text)
                Assert.Equal({"Ready? Click OK to start time and begin!"}, Shown)
                Quad(Game, "1").PerformClick()
                Assert.Equal("1", Game.LabRight.Text)
                GetType(FrmGame).GetField("TimeStart", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Game, Date.Now.AddHours(-1))
                Shown = Drive(Sub() Pump(Function() Not Game.Visible))
                Assert.Equal(If(Play.Style = EnumQuizProStyle.Quote, "Maximum time has been exceeded.", "Practice session complete."), Shown.Single)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub CompeteOpensTheGameForTheProfile()
        SettingsLocal(0, EnumSettingsLocal.ProfileName).Str = "Tess Tester"
        SettingsLocal(0, EnumSettingsLocal.ProfileState).Str = "MI"
        For Each Play In Plays.Where(Function(P) P.Target <> EnumQuizProTarget.Memorys)
            Using Game As FrmGame = Open(Mdi.MnuCompete, Play.Target, Play.Style)
                Assert.Same(Mdi, Game.Owner)
                Assert.Equal("TESS TESTER (MI)", Game.PublicScore.Who)
                Assert.Equal("Har1", Game.PublicScore.RangeCode)
                Quad(Game, "1").PerformClick()
                Assert.Equal("1", Game.LabRight.Text)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TestCountsCorrectAndIncorrectItems()
        For Each Play In Plays
            Using Game As FrmGame = Open(Mdi.MnuTest, Play.Target, Play.Style)
                Dim Right As Integer = Array.IndexOf(Game.PublicMultipleChoices(0).Correct, -1)
                ' A passage's right choice is the first word the game hides of it in that style.
                If Game.PublicPassages IsNot Nothing Then Assert.Equal(Game.GameParse(1).Word.ToUpper, Game.PublicMultipleChoices(0).Answers(Right))
                Quad(Game, CStr(Right)).PerformClick()
                Dim Shown As List(Of String) = Drive(AddressOf Game.ButTestComplete.PerformClick)
                Assert.Equal("Correct: 1" & vbCrLf & "Incorrect: " & (Game.LsvExIndex.Items.Count - 1), Shown.Last)
            End Using
        Next
    End Sub

    ''' <summary>Practice offers four options; each lies inside the Options box.</summary>
    <Fact>
    Public Sub StartShowsEveryOption()
        Dim Shown As String() = Nothing
        Using Open(Mdi.MnuPractice, EnumQuizProTarget.Verses, EnumQuizProStyle.Completion,
                   Sub(Start) Shown = Start.FlwOptions.Controls.OfType(Of CheckBox).Where(Function(C) C.Visible AndAlso Start.GbxOptions.ClientRectangle.Contains(Start.GbxOptions.RectangleToClient(C.RectangleToScreen(C.ClientRectangle)))).Select(Function(C) C.Text).ToArray)
        End Using
        Assert.Equal({"Show predicted score", "Show 1 minute warning", "Repeat mode", "Suppress popups"}, Shown)
    End Sub

    ''' <summary>
    ''' Practice on the range's memory verses: +100 a right word, +10 the tenth right in a row,
    ''' -50 a wrong one and, at the end, +7 a right word for one wrong; on the next verse -25 a hint
    ''' (the four choices move on to the next word) and -10 a word left on a pass.
    ''' </summary>
    <Fact>
    Public Sub PracticeScoresRightWrongHintPassAndBonuses()
        Using Game As FrmGame = Open(Mdi.MnuPractice, EnumQuizProTarget.Memorys, EnumQuizProStyle.Answer)
            Dim Words As Integer = Game.LstWordBank.Items.Count
            For I As Integer = 1 To Words + 1
                Quad(Game, If(I = 11, "0", "1")).PerformClick()
            Next
            Dim Tenths As Integer = 10 * (1 + (Words - 10) \ 10) ' every tenth right in a row; the wrong 11th starts the count again
            Assert.Equal(Words * 107 + Tenths - 50, CInt(Game.LabScore.Text))
            Dim Word As String = Quad(Game, "1").Text
            Dim NextWords As Integer = Game.LstWordBank.Items.Count ' the next memory verse of the range
            Game.ButHint.PerformClick()
            Assert.NotEqual(Word, Quad(Game, "1").Text)
            Game.ButPass.PerformClick()
            Assert.Equal(Words * 107 + Tenths - 50 - 25 - 10 * (NextWords - 1), CInt(Game.LabScore.Text))
        End Using
    End Sub

    ''' <summary>
    ''' Quizmaster reads the question aloud through System.Speech, each spoken word filling in the
    ''' question; after its last word the word bank offers the answer's words.
    ''' </summary>
    <Fact>
    Public Sub QuizmasterReadsTheQuestionThenAsksTheAnswer()
        Using Game As FrmGame = Open(Mdi.MnuStudy, EnumQuizProTarget.Questions, EnumQuizProStyle.Quizmaster, Sub(Start) Start.RadAnswerStyleWordBank.Checked = True)
            Dim Qd As ModQues.StructQuesQd = Game.PublicQds(CInt(Game.LsvExIndex.Items(0).Tag))
            Wait(1, True) ' lets the speech of earlier games end, which would end this reading early
            Game.ButGo.PerformClick()
            Assert.True(Game.LstWordBank.Visible)
            Assert.Contains(" " & ParseText(Qd.Answer, True, 0, False, "")(1).Word.ToUpper, Game.LstWordBank.Items.Cast(Of Object).Select(Function(Item) Item.ToString))
        End Using
    End Sub

    ''' <summary>
    ''' After the last answer word Study's Quizmaster lays out the next question and waits for Go
    ''' (here each answer word is given by Hint).
    ''' </summary>
    <Fact>
    Public Sub QuizmasterWaitsForGoAfterEachQuestion()
        Using Game As FrmGame = Open(Mdi.MnuStudy, EnumQuizProTarget.Questions, EnumQuizProStyle.Quizmaster, Sub(Start) Start.RadAnswerStyleWordBank.Checked = True)
            Wait(1, True)
            Game.ButGo.PerformClick()
            For I As Integer = 1 To 50
                If Not Game.ButHint.Enabled Then Exit For
                Game.ButHint.PerformClick()
            Next
            Assert.True(Game.ButGo.Enabled)
            Assert.Equal(1, Game.LsvExIndex.SelectedIndices(0))
        End Using
    End Sub

    ''' <summary>
    ''' Only two questions are of the kind "When", and their answers give four words between them:
    ''' the word bank shows those four.
    ''' </summary>
    <Fact>
    Public Sub StudyOffersTheWordsThereAreWhenTheKindHasFewerThanFive()
        Using Game As FrmGame = Open(Mdi.MnuStudy, EnumQuizProTarget.Questions, EnumQuizProStyle.Answer,
                                     Sub(Start)
                                         Start.RadAnswerStyleWordBank.Checked = True
                                         For Each Item As ListViewItem In Start.LsvExQuesFilter0.Items
                                             Item.Checked = Item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Any(Function(S) S.Text = "When")
                                         Next
                                     End Sub)
            Assert.Equal({"IN", "SPRING", "SUMMER", "THE"}, Game.LstWordBank.Items.Cast(Of Object).Select(Function(Item) Item.ToString.Trim).OrderBy(Function(W) W).ToArray)
        End Using
    End Sub

    ''' <summary>
    ''' Repeat mode: when time is up, OK plays the session again, and its answers score as before.
    ''' </summary>
    <Fact>
    Public Sub PracticeRepeatedAfterTimeIsUpScoresAgain()
        Try
            Using Game As FrmGame = Open(Mdi.MnuPractice, EnumQuizProTarget.Memorys, EnumQuizProStyle.Answer,
                                         Sub(Start)
                                             Start.ChkRepeatMode.Checked = True
                                             Start.RadAnswerStyleWordBank.Checked = True
                                         End Sub)
                Dim Answer = Sub()
                                 Game.LstWordBank.SelectedIndex = Game.LstWordBank.FindStringExact(" " & Game.GameParse(1).Word.ToUpper)
                                 GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Game.LstWordBank, {EventArgs.Empty})
                             End Sub
                Answer()
                Assert.Equal("100", Game.LabScore.Text)
                GetType(FrmGame).GetField("TimeStart", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Game, Date.Now.AddHours(-1))
                Dim Shown As List(Of String) = Drive(Sub() Pump(Function() Game.LabScore.Text = "0"))
                Assert.Equal({"Your score was: 100." & vbCrLf & vbCrLf & "Click OK to repeat this practice session.", "Ready? Click OK to start time and begin!"}, Shown)
                Answer()
                Assert.Equal("100", Game.LabScore.Text)
            End Using
        Finally
            SettingsLocal(0, EnumSettingsLocal.RepeatModeFlag).Bool = False
        End Try
    End Sub

    ''' <summary>
    ''' Clicks Item of FrmMdi's menu, checks Target and Style in FrmStart, lets Choose change more,
    ''' clicks OK (and OK on the profile for Compete) and returns the game that opens.
    ''' </summary>
    Private Function Open(Item As ToolStripMenuItem, Target As EnumQuizProTarget, Style As EnumQuizProStyle, Optional Choose As Action(Of FrmStart) = Nothing, Optional ByRef Shown As List(Of String) = Nothing) As FrmGame
        Dim Clicked As New List(Of Form)
        Shown = Drive(AddressOf Item.PerformClick,
                      Sub(Frm)
                          If Clicked.Contains(Frm) Then Return
                          Dim Start = TryCast(Frm, FrmStart)
                          If Start IsNot Nothing Then
                              Start.LsvExTarget.Items.Cast(Of ListViewItem).First(Function(I) I.Tag = Target).Checked = True
                              Start.LsvExStyle.Items.Cast(Of ListViewItem).First(Function(I) I.Tag = Style).Checked = True
                              Choose?.Invoke(Start)
                              Clicked.Add(Start)
                              Start.BeginInvoke(New Action(AddressOf Start.ButExOk.PerformClick))
                          ElseIf TypeOf Frm Is FrmProfile Then
                              Clicked.Add(Frm)
                              Frm.BeginInvoke(New Action(AddressOf DirectCast(Frm, FrmProfile).ButExOk.PerformClick))
                          End If
                      End Sub)
        Return Application.OpenForms.OfType(Of FrmGame).Single
    End Function

    ''' <summary>The game's answer button with that tag: "1" right, "0" wrong, or a Test choice's number.</summary>
    Private Shared Function Quad(Game As FrmGame, Tag As String) As Button
        Return {Game.ButQuadWords0, Game.ButQuadWords1, Game.ButQuadWords2, Game.ButQuadWords3}.First(Function(B) B.Visible And B.Tag = Tag)
    End Function
End Class
