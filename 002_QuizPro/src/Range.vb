''' <summary>
''' Chooses the range to play: a breakdown, chapters or custom verses, and a range filter. The
''' owner sets the Show*/Enable* flags and ed, then calls Initialize; ed follows the choices, and
''' setting Save to True (after Initialize) writes ed to the range settings.
''' </summary>
Friend Class Range
    ' Set before Initialize.
    Public ShowBreakdown As Boolean = True
    ''' <summary>
    ''' Initialize lists a breakdown by its kind: one with Chapterx &gt; 0 only when
    ''' ShowBreakdownChapters is set, otherwise one with Unitx &gt; 0 only when ShowBreakdownUnits
    ''' is set, and any other only when ShowBreakdownFromTo is set.
    ''' </summary>
    Public ShowBreakdownChapters As Boolean
    Public ShowBreakdownFromTo As Boolean
    Public ShowBreakdownUnits As Boolean
    Public ShowChapters As Boolean = True
    ''' <summary>
    ''' When False, checking a chapter unchecks the others, and RangeShow checks only the first
    ''' chapter of ed.
    ''' </summary>
    Public ShowChaptersMulti As Boolean
    Public ShowCustom As Boolean = True
    ''' <summary>
    ''' When True, the custom lists hold one entry per verse; when False, they hold one entry per
    ''' chapter that spans its RefxLow to RefxHigh.
    ''' </summary>
    Public ShowCustomVerses As Boolean
    ''' <summary>Adds each verse's locator to the custom verse lists.</summary>
    Public ShowLocator As Boolean
    ' Set by their owners for no effect in this control.
    Public ShowXP5 As Boolean
    Public AlternateFlag As Boolean
    Public RestrictFlag As Boolean
    ''' <summary>
    ''' Initialize applies these to each radio button and its lists only.
    ''' </summary>
    Public EnableBreakdown As Boolean = True
    Public EnableChapters As Boolean = True
    Public EnableCustom As Boolean = True

    ''' <summary>
    ''' Returned by ed; RangeUpdate replaces it from the controls after every change the user makes.
    ''' </summary>
    Private mEd As ModSt.StructRange
    Private mSave As Boolean
    Private mShowRangeFilter As Boolean = True
    Private mEnableRangeFilter As Boolean = True
    Private mRangeFilter As ModSt.EnumRangeFilter = ModSt.EnumRangeFilter.All
    ''' <summary>
    ''' Also a guard: it is False while lists are filled or set from code, so the event handlers
    ''' raised then do not run RangeUpdate and rewrite mEd midway.
    ''' </summary>
    Private mInitialized As Boolean
    ''' <summary>
    ''' Breakdownxs maps each CboBreakdown index to its index in TextData.Breakdowns, because hidden
    ''' breakdowns are skipped. CustomRefxs holds {RefxLow, RefxHigh} for each entry in both custom
    ''' lists, in list order. Filters maps each CbiFilter index.
    ''' </summary>
    Private Breakdownxs As New List(Of Integer)
    Private CustomRefxs As New List(Of Integer())
    Private Filters As New List(Of ModSt.EnumRangeFilter)

    ''' <summary>The edited range.</summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ed As ModSt.StructRange
        Get
            Return mEd
        End Get
        Set(value As ModSt.StructRange)
            mEd = value
            ' Redisplaying also rereads mEd from the controls, so a range they cannot show comes
            ' back changed.
            If mInitialized Then RangeShow()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Save As Boolean
        Get
            Return mSave
        End Get
        Set(value As Boolean)
            mSave = value
            ' Writing happens only at the moment True is set after Initialize. A True set before
            ' Initialize is kept in mSave but writes nothing.
            If value And mInitialized Then ModSt.RangeToSettings(ModSt.EnumSettingsRangeFileType.Main, mEd)
        End Set
    End Property

    Public Property ShowRangeFilter As Boolean
        Get
            Return mShowRangeFilter
        End Get
        Set(value As Boolean)
            mShowRangeFilter = value
            LnkLabFilter.Visible = value
            CbiFilter.Visible = value
        End Set
    End Property

    Public Property EnableRangeFilter As Boolean
        Get
            Return mEnableRangeFilter
        End Get
        Set(value As Boolean)
            mEnableRangeFilter = value
            LnkLabFilter.Enabled = value
            CbiFilter.Enabled = value
        End Set
    End Property

    Public Property RangeFilter As ModSt.EnumRangeFilter
        Get
            Return mRangeFilter
        End Get
        Set(value As ModSt.EnumRangeFilter)
            mRangeFilter = value
            ' A value that is not in Filters, as before Initialize fills it, is stored but leaves
            ' the selection alone. Initialize assigns it again once Filters is filled.
            If Filters.Contains(value) Then CbiFilter.SelectedIndex = Filters.IndexOf(value)
        End Set
    End Property

    ''' <summary>Fills the lists from TextData and shows ed.</summary>
    Public Sub Initialize()
        ' Keeps the events raised while the lists are refilled from reaching RangeUpdate.
        mInitialized = False
        CboBreakdown.Items.Clear() : Breakdownxs.Clear()
        For Breakdownx As Integer = 0 To ModSt.TextData.Breakdowns.GetUpperBound(0)
            With ModSt.TextData.Breakdowns(Breakdownx)
                If If(.Chapterx > 0, ShowBreakdownChapters, If(.Unitx > 0, ShowBreakdownUnits, ShowBreakdownFromTo)) Then
                    CboBreakdown.Items.Add(ModSt.BreakdownDescripEdit(.Description.Replace("||", "|")))
                    Breakdownxs.Add(Breakdownx)
                End If
            End With
        Next
        ClbChapters.Items.Clear()
        For Chapterx As Integer = 1 To ModSt.TextData.Chapters.GetUpperBound(0)
            ClbChapters.Items.Add(ModSt.TextData.Chapters(Chapterx).Full)
        Next
        CboCustomFrom.Items.Clear() : CboCustomTo.Items.Clear() : CustomRefxs.Clear()
        If ShowCustomVerses Then
            For Refx As Integer = 1 To ModSt.TextData.Verses.GetUpperBound(0)
                CustomAdd(Refx, Refx, ModSt.RefxFormat(Refx, 0, ModSt.EnumRefStyle.Maxi) & If(ShowLocator, ModSt.UpciLocatorGet(Refx, True), ""))
            Next
        Else
            For Chapterx As Integer = 1 To ModSt.TextData.Chapters.GetUpperBound(0)
                With ModSt.TextData.Chapters(Chapterx)
                    CustomAdd(.RefxLow, .RefxHigh, .Maxi)
                End With
            Next
        End If
        CbiFilter.Items.Clear()
        ' Filters is rebuilt for the current Orgcodex, and CbiFilter is filled in the same order,
        ' so their indexes match.
        Filters = ModSt.RangeFiltersForOrgcodex(ModInfo.Orgcodex)
        For Each Filter As ModSt.EnumRangeFilter In Filters
            CbiFilter.Items.Add(ModSt.RangeFilterSelectDescrip(ModInfo.Orgcodex, Filter))
        Next
        RangeFilter = mRangeFilter

        ' The breakdown choice stays hidden when no breakdown was listed, even if ShowBreakdown is
        ' set.
        RadBreakdown.Visible = ShowBreakdown And Breakdownxs.Count > 0
        CboBreakdown.Visible = ShowBreakdown And Breakdownxs.Count > 0
        RadChapters.Visible = ShowChapters
        ClbChapters.Visible = ShowChapters
        RadCustom.Visible = ShowCustom
        CboCustomFrom.Visible = ShowCustom
        CboCustomTo.Visible = ShowCustom
        ShowRangeFilter = mShowRangeFilter
        EnableRangeFilter = mEnableRangeFilter
        RadBreakdown.Enabled = EnableBreakdown : CboBreakdown.Enabled = EnableBreakdown
        RadChapters.Enabled = EnableChapters : ClbChapters.Enabled = EnableChapters
        RadCustom.Enabled = EnableCustom : CboCustomFrom.Enabled = EnableCustom : CboCustomTo.Enabled = EnableCustom

        RangeShow()
        mInitialized = True
    End Sub

    Private Sub CustomAdd(RefxLow As Integer, RefxHigh As Integer, Text As String)
        CboCustomFrom.Items.Add(Text)
        CboCustomTo.Items.Add(Text)
        CustomRefxs.Add({RefxLow, RefxHigh})
    End Sub

    ''' <summary>Shows ed in the controls; a range they cannot show becomes the first chapter.</summary>
    Private Sub RangeShow()
        ' The flag is saved and restored. From Initialize it stays False, and Initialize sets it
        ' afterwards; from the ed setter it returns to True.
        Dim Showing As Boolean = mInitialized
        mInitialized = False
        Dim Chapterxs As List(Of Integer) = ModSt.RangeChapterxs(mEd)
        ' The first true case wins. A breakdown is shown only if it was listed, and an Undefined
        ' range is shown as custom when it has a CustomRefxLow.
        Select Case True
            Case mEd.Type = ModSt.EnumRangeType.Breakdown AndAlso Breakdownxs.Contains(mEd.Breakdownx) AndAlso ShowBreakdown
                RadBreakdown.Checked = True
                CboBreakdown.SelectedIndex = Breakdownxs.IndexOf(mEd.Breakdownx)
            Case (mEd.Type = ModSt.EnumRangeType.Custom Or mEd.Type = ModSt.EnumRangeType.Undefined) AndAlso ShowCustom AndAlso mEd.CustomRefxLow > 0
                RadCustom.Checked = True
                ' From is the last entry starting at or before CustomRefxLow, and To is the first
                ' entry ending at or after CustomRefxHigh; a -1 becomes 0. For example, with
                ' entries 1–30 and 31–55, a low of 40 gives From 1 and a high of 20 gives To 0.
                CboCustomFrom.SelectedIndex = Math.Max(0, CustomRefxs.FindLastIndex(Function(R) R(0) <= mEd.CustomRefxLow))
                CboCustomTo.SelectedIndex = Math.Max(0, CustomRefxs.FindIndex(Function(R) R(1) >= mEd.CustomRefxHigh))
            Case Else
                RadChapters.Checked = True
                ' A range that is not Chapters, or that has no chapters, falls back to chapter 1.
                ' Chapterxs is never empty below, so Chapterxs(0) is valid.
                If Chapterxs.Count = 0 Or mEd.Type <> ModSt.EnumRangeType.Chapters Then Chapterxs = New List(Of Integer) From {1}
                For I As Integer = 0 To ClbChapters.Items.Count - 1
                    ClbChapters.SetItemChecked(I, Chapterxs.Contains(I + 1) And (ShowChaptersMulti Or I + 1 = Chapterxs(0)))
                Next
        End Select
        ' These defaults give every list a selection, so a later switch of radio button still
        ' yields a full range. To defaults to the last entry so the custom range reaches the end.
        If CboBreakdown.SelectedIndex < 0 And CboBreakdown.Items.Count > 0 Then CboBreakdown.SelectedIndex = 0
        If CboCustomFrom.SelectedIndex < 0 And CboCustomFrom.Items.Count > 0 Then CboCustomFrom.SelectedIndex = 0
        If CboCustomTo.SelectedIndex < 0 And CboCustomTo.Items.Count > 0 Then CboCustomTo.SelectedIndex = CboCustomTo.Items.Count - 1
        ' Set briefly so that RangeUpdate runs and mEd matches what the controls now show.
        mInitialized = True
        RangeUpdate(-1, False)
        mInitialized = Showing
    End Sub

    ''' <summary>
    ''' Reads ed from the controls. ItemCheck comes before the check changes, so the chapter being
    ''' changed (Index) is taken with its new state.
    ''' </summary>
    Private Sub RangeUpdate(Index As Integer, Checked As Boolean)
        If Not mInitialized Then Exit Sub
        Dim Result As New ModSt.StructRange
        Select Case True
            ' A radio button without a selection falls through to the next case, and finally to
            ' chapters.
            Case RadBreakdown.Checked And CboBreakdown.SelectedIndex >= 0
                Result.Type = ModSt.EnumRangeType.Breakdown
                Result.Breakdownx = Breakdownxs(CboBreakdown.SelectedIndex)
            Case RadCustom.Checked And CboCustomFrom.SelectedIndex >= 0 And CboCustomTo.SelectedIndex >= 0
                Result.Type = ModSt.EnumRangeType.Custom
                Result.CustomRefxLow = CustomRefxs(CboCustomFrom.SelectedIndex)(0)
                Result.CustomRefxHigh = CustomRefxs(CboCustomTo.SelectedIndex)(1)
                ' When the To entry ends before the From entry begins, the high becomes the end of
                ' the From entry. In the example above, a high of 30 below a low of 31 becomes 55.
                If Result.CustomRefxHigh < Result.CustomRefxLow Then Result.CustomRefxHigh = CustomRefxs(CboCustomFrom.SelectedIndex)(1)
            Case Else
                Result.Type = ModSt.EnumRangeType.Chapters
                Result.Chapters = String.Empty
                For I As Integer = 0 To ClbChapters.Items.Count - 1
                    ' Chapters 2 and 5 checked give "2~5~", with a trailing "~".
                    If If(I = Index, Checked, ClbChapters.GetItemChecked(I)) Then Result.Chapters &= (I + 1).ToString & "~"
                Next
        End Select
        mEd = Result
    End Sub

    Private Sub Choice_Changed(sender As Object, e As EventArgs) Handles RadBreakdown.CheckedChanged, RadChapters.CheckedChanged, RadCustom.CheckedChanged, CboBreakdown.SelectedIndexChanged, CboCustomFrom.SelectedIndexChanged, CboCustomTo.SelectedIndexChanged
        If mInitialized Then
            ' Checking the radio button raises CheckedChanged, which enters this handler again;
            ' both calls end in RangeUpdate.
            If sender Is CboBreakdown Then RadBreakdown.Checked = True
            If sender Is CboCustomFrom Or sender Is CboCustomTo Then RadCustom.Checked = True
        End If
        RangeUpdate(-1, False)
    End Sub

    ''' <summary>Without ShowChaptersMulti, checking a chapter unchecks the others.</summary>
    Private Sub ClbChapters_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ClbChapters.ItemCheck
        If Not mInitialized Then Exit Sub
        ' The flag is cleared so the ItemCheck events from unchecking the others exit early.
        If e.NewValue = CheckState.Checked And Not ShowChaptersMulti Then
            mInitialized = False
            For I As Integer = 0 To ClbChapters.Items.Count - 1
                If I <> e.Index Then ClbChapters.SetItemChecked(I, False)
            Next
            mInitialized = True
        End If
        ' When this changes the radio button, Choice_Changed reads the chapters before the check
        ' lands. The call below runs after it, so mEd ends with the new state.
        RadChapters.Checked = True
        RangeUpdate(e.Index, e.NewValue = CheckState.Checked)
    End Sub

    Private Sub CbiFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbiFilter.SelectedIndexChanged
        ' Only mRangeFilter changes, and mEd is left alone. A selection of -1, as after Clear,
        ' keeps the previous filter.
        If CbiFilter.SelectedIndex >= 0 Then mRangeFilter = Filters(CbiFilter.SelectedIndex)
    End Sub

End Class
