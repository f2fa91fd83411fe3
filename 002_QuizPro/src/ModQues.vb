' Builds the selection lists that filter questions, filling a ListViewEx with rows by list id, by
' toss-up/bonus type (tubo), by kind or by point value. Each row's Tag holds a SQL-style condition
' such as "QuesKind=5", so a checked row stands for a filter on the question data. A sub can first
' add a bold "All" row with a broad condition and then check item 0. Cells are filled by matching
' each ColumnHeader.Name against fixed names, so columns the list lacks are skipped and extra
' columns stay blank. QuesSellistTubo can nest point rows and kind rows under each tubo, and
' QuesSellistKind can nest category rows under each kind, all in the same list in the order added.
Partial Module ModQues
    ''' <summary>
    ''' Column header names matched in the fill loops below; a column whose Name is not one of these
    ''' or one of the literal names ("Index", "Sort", "Title") gets no value.
    ''' </summary>
    Public Const ColNameSellistSelectable As String = "Selectable"
    Public Const ColNameSellistListid As String = "Listid"
    Public Const ColNameSellistImage As String = "Image"
    Public Const ColNameSellistImage2 As String = "Image2"
    Public Const ColNameSellistRestricted As String = "Restricted"

    ''' <summary>
    ''' InListids, when given, is used instead of the list ids looked up for ModInfo.Orgcodex.
    ''' NoneFlag adds EnumListid.None ahead of the rest. AllFlag adds a bold "All" row whose Tag
    ''' "QuesListid&gt;=0" matches every list id.
    ''' </summary>
    Public Sub QuesSellistListid(ByRef LsvEx As ListViewEx, AllFlag As Boolean, NoneFlag As Boolean, InitializeMe As Boolean, InListids() As Integer)
        Dim LsiX As ListViewItem
        Dim Listids As New List(Of EnumListid)

        ' A non-Nothing but empty InListids gives no list id rows, only the optional None and All
        ' rows.
        If InListids IsNot Nothing Then
            Listids.AddRange(InListids)
        Else
            Listids.AddRange(ListidsForOrgcodex(ModInfo.Orgcodex, False, False, True, True, True, False, False, False))
        End If

        ' Inserting at index 0 puts None ahead of the other list ids, right after the All row when
        ' there is one.
        If NoneFlag Then Listids.Insert(0, EnumListid.None)

        If AllFlag Then
            LsiX = LsvItemAdd(LsvEx, False, "")
            LsiX.Font = New Font(LsiX.Font.Name, LsiX.Font.Size, FontStyle.Bold)
            LsvSubitem(LsiX, "Sort", "00-00", -1)
            LsvSubitem(LsiX, "Index", "-1", -1)
            LsvSubitem(LsiX, "Title", "All", -1)
            LsiX.Tag = "QuesListid>=0"
        End If
        For Each Listid In Listids
            LsiX = LsvItemAdd(LsvEx, False, "")
            ' Row names are the column constant plus the numeric id, e.g. list id 3 gives
            ' "Listid3", so a row can be found by name later.
            LsiX.Name = ColNameSellistListid & Listid
            For Each ColHeadX As ColumnHeader In LsvEx.Columns
                Select Case ColHeadX.Name
                    Case ColNameSellistSelectable
                        LsiX.SubItems.Item(ColHeadX.Index).Text = "0"
                    Case "Index"
                        LsiX.SubItems.Item(ColHeadX.Index).Text = Val(Listid).ToString
                    Case "Sort"
                        ' Val gives the id as a Double and "00" pads it to two digits, so id 7
                        ' sorts as "07-00" and id 12 as "12-00". Values of 100 or more get three
                        ' digits.
                        LsiX.SubItems.Item(ColHeadX.Index).Text = Val(Listid).ToString("00") & "-00"
                    Case ColNameSellistImage
                        LsvSubitem(LsiX, ColHeadX.Index, "", ListidImageKey(Listid))
                    Case "Title"
                        LsiX.SubItems.Item(ColHeadX.Index).Text = ListidDescrip(Listid, True)
                End Select
            Next
            ' Each row filters on one list id, e.g. id 3 gives "QuesListid=3".
            LsiX.Tag = "QuesListid=" & Val(Listid).ToString
        Next

        If InitializeMe Then LsvEx.Initialized = True
        ' Item 0 is the All row only when the list was empty before this call. Otherwise the first
        ' existing item is checked.
        If AllFlag Then LsvEx.Items.Item(0).Checked = True
    End Sub

    ''' <summary>
    ''' A Tubo of -1 lists every tubo from QuesTubos, and the All row then matches any kind. A
    ''' specific Tubo gives one row, and the All row uses that tubo's own SQL condition.
    ''' </summary>
    Public Sub QuesSellistTubo(ByRef LsvEx As ListViewEx, Tubo As EnumQuesTubo, AllFlag As Boolean, ExpandFlag As Boolean, ShowKindsFlag As Boolean, ShowPointsFlag As Boolean, InitializeMe As Boolean)
        Dim LsiX As ListViewItem
        Dim Tubos() As EnumQuesTubo

        If AllFlag Then
            LsiX = LsvItemAdd(LsvEx, False, "")
            With LsiX
                .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
                For Each ColHeadX As ColumnHeader In LsvEx.Columns
                    Select Case ColHeadX.Name
                        Case ColNameSellistSelectable
                            .SubItems.Item(ColHeadX.Index).Text = "0"
                        Case "Index"
                            .SubItems.Item(ColHeadX.Index).Text = "-1"
                        Case "Sort"
                            .SubItems.Item(ColHeadX.Index).Text = "00-00"
                        Case "Title"
                            .SubItems.Item(ColHeadX.Index).Text = "All"
                        Case ColNameSellistRestricted
                    End Select
                Next

                ' The All row's condition depends on whether one tubo or all of them were asked
                ' for.
                If Tubo = -1 Then
                    .Tag = "QuesKind>=0"
                Else
                    .Tag = QuesTuboSql(Tubo)
                End If
            End With
        End If

        Tubos = Nothing
        If Tubo = -1 Then
            ' With one tubo requested, the loop below runs once over a one-element array.
            Tubos = QuesTubos(False)
        Else
            Tubos = {Tubo}
        End If
        For Each TuboX In Tubos
            LsiX = LsvItemAdd(LsvEx, False, "")
            With LsiX
                .Name = "Kind" & TuboX
                ' Needed so the per-column images and text can carry their own style instead of
                ' the row's.
                .UseItemStyleForSubItems = False
                For Each ColHeadX As ColumnHeader In LsvEx.Columns
                    Select Case ColHeadX.Name
                        Case ColNameSellistSelectable
                            .SubItems.Item(ColHeadX.Index).Text = "0"
                        Case "Index"
                            .SubItems.Item(ColHeadX.Index).Text = TuboX
                        Case "Sort"
                            .SubItems.Item(ColHeadX.Index).Text = Val(TuboX).ToString("00") & "-00"
                        Case ColNameSellistImage
                            LsvSubitem(LsiX, ColHeadX.Index, "", QuesImageTubo(TuboX, False))
                        Case ColNameSellistImage2
                            LsvSubitem(LsiX, ColHeadX.Index, "", QuesImageTubo(TuboX, True))
                        Case "Title"
                            .SubItems.Item(ColHeadX.Index).Text = QuesTuboTitle(TuboX)
                        Case ColNameSellistRestricted
                    End Select
                Next

                ' Only toss-up and bonus rows get a header-text condition. Other tubo values leave
                ' Tag unset.
                Select Case TuboX
                    Case EnumQuesTubo.Tossup
                        .Tag = "QuesHeader LIKE '%TOSS-UP%'"
                    Case EnumQuesTubo.Bonus
                        .Tag = "QuesHeader LIKE '%BONUS%'"
                End Select
            End With
            ' Expanding adds child rows right after the tubo row: two part rows for toss-ups,
            ' optional point rows for bonuses, then optional kind rows for any tubo.
            If ExpandFlag Then
                Select Case TuboX
                    Case EnumQuesTubo.Tossup
                        ' The loop steps through the enum's numeric values from OnePart to TwoPart
                        ' inclusive. These child rows set only Index, the images and Title, and no
                        ' Name, Sort or Selectable.
                        For PartX As EnumQuesParts = EnumQuesParts.OnePart To EnumQuesParts.TwoPart
                            LsiX = LsvItemAdd(LsvEx, False, "")
                            With LsiX
                                For Each ColHeadX As ColumnHeader In LsvEx.Columns
                                    Select Case ColHeadX.Name
                                        Case "Index"
                                            .SubItems.Item(ColHeadX.Index).Text = PartX
                                        Case ColNameSellistImage
                                            LsvSubitem(LsiX, ColHeadX.Index, "", QuesImageTubo(EnumQuesTubo.Tossup, True))
                                        Case ColNameSellistImage2
                                            LsvSubitem(LsiX, ColHeadX.Index, "", QuesImageParts(PartX))
                                        Case "Title"
                                            .SubItems.Item(ColHeadX.Index).Text = PartX.ToString
                                    End Select
                                Next

                                ' One-part and two-part toss-ups are told apart by whether the
                                ' question text contains "TWO-PART".
                                Select Case PartX
                                    Case EnumQuesParts.OnePart
                                        .Tag = "QuesQuestion NOT LIKE '%TWO-PART%'"
                                    Case EnumQuesParts.TwoPart
                                        .Tag = "QuesQuestion LIKE '%TWO-PART%'"
                                End Select
                            End With
                        Next
                    Case EnumQuesTubo.Bonus
                        ' Points are added with no All row of their own and with Shift on, so the
                        ' bonus image comes first and the points image second.
                        If ShowPointsFlag Then QuesSellistPoints(LsvEx, False, False, True)
                End Select
                ' Kinds are nested with no All row, no categories and no initialization, and Kinds
                ' Nothing makes QuesSellistKind look them up for this tubo.
                If ShowKindsFlag Then QuesSellistKind(LsvEx, TuboX, False, False, False, Nothing, Nothing)
            End If
            ' When all tubos are listed without checkboxes, a blank row follows each tubo group as
            ' a visual separator.
            If Tubo = -1 And LsvEx.CheckBoxes = False Then LsvItemAdd(LsvEx, False, "")
        Next

        If InitializeMe Then LsvEx.Initialized = True
        ' This tests CheckBoxes rather than AllFlag. Without an All row, the first tubo row is the
        ' one checked.
        If LsvEx.CheckBoxes Then LsvEx.Items.Item(0).Checked = True
    End Sub

    ''' <summary>
    ''' Kinds defaults to the kinds of the current organization for this tubo. CategoryFlag shows
    ''' each kind as an uppercase bold header followed by its category rows, filtered by Categorys.
    ''' </summary>
    Public Sub QuesSellistKind(ByRef LsvEx As ListViewEx, Tubo As EnumQuesTubo, CategoryFlag As Boolean, AllFlag As Boolean,
                               InitializeMe As Boolean, Optional Kinds() As Integer = Nothing, Optional Categorys() As Integer = Nothing)
        Dim LsiX As ListViewItem

        If Kinds Is Nothing Then Kinds = QuesKinds(ModInfo.Orgcodex, Tubo)
        If AllFlag Then
            LsiX = LsvItemAdd(LsvEx, False, "")
            With LsiX
                .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
                LsvSubitem(LsiX, "Sort", "00-00", -1)
                LsvSubitem(LsiX, "Index", "-1", -1)
                ' The All row's title is the tubo title in capitals, e.g. the bonus title in upper
                ' case.
                LsvSubitem(LsiX, "Title", QuesTuboTitle(Tubo).ToUpper, -1)
                ' QuizBowl and Tournament restrict the All row to the tubo. Other organizations
                ' use a condition matching every kind.
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.QuizBowl, EnumOrgcodex.Tournament
                        .Tag = QuesTuboSql(Tubo)
                    Case Else
                        .Tag = "QuesKind>=0"
                End Select
            End With
        End If
        For Each Kind As Integer In Kinds
            LsiX = LsvItemAdd(LsvEx, False, "")
            With LsiX
                .Name = "Kind" & Kind
                For Each ColHeadX As ColumnHeader In LsvEx.Columns
                    Select Case ColHeadX.Name
                        Case ColNameSellistSelectable
                            .SubItems.Item(ColHeadX.Index).Text = "0"
                        Case "Index"
                            .SubItems.Item(ColHeadX.Index).Text = Kind.ToString
                        Case "Sort"
                            .SubItems.Item(ColHeadX.Index).Text = Val(Kind).ToString("00") & "-00"
                        Case ColNameSellistImage
                            LsvSubitem(LsiX, ColHeadX.Index, "", QuesImageKind(Kind))
                        Case ColNameSellistImage2
                            LsvSubitem(LsiX, ColHeadX.Index, "", QuesImageBlank(Kind))
                        Case "Title"
                            .SubItems.Item(ColHeadX.Index).Text = QuesKindTitle(Kind)
                            If CategoryFlag Then
                                ' The title is looked up again by column name to apply upper case
                                ' and a bold font to that cell only.
                                .SubItems.Item(ColHeadX.Name).Text = .SubItems.Item(ColHeadX.Name).Text.ToUpper
                                .SubItems.Item(ColHeadX.Name).Font = New Font(.SubItems.Item(ColHeadX.Name).Font.Name, .SubItems.Item(ColHeadX.Name).Font.Size, FontStyle.Bold)
                                ' A WinForms ListView ignores sub-item fonts while
                                ' UseItemStyleForSubItems is True, so the bold header font would
                                ' not show without this.
                                .UseItemStyleForSubItems = False
                            End If
                        Case ColNameSellistRestricted
                            Select Case Kind
                                ' Kind is compared against values from two different kind enums,
                                ' and a match marks the Restricted cell with "-1".
                                Case EnumQuesKindBBX.Toss, EnumQuesKindBBX.Bonus, EnumQuesKindAAC.Frq, EnumQuesKindAAC.Vig
                                    LsvSubitem(LsiX, ColHeadX.Index, "-1", ColNameSellistRestricted)
                            End Select
                    End Select
                Next

                ' Both branches give the same condition, e.g. kind 5 gives "QuesKind=5".
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.QuizBowl, EnumOrgcodex.Tournament
                        .Tag = "QuesKind=" & Kind.ToString
                    Case Else
                        .Tag = "QuesKind=" & Kind.ToString
                End Select
            End With
            ' Category rows for this kind are added right after it, so each header is followed by
            ' its own categories.
            If CategoryFlag Then QuesSellistCategory(LsvEx, Kind, False, True, False, False, False, False, Categorys)
        Next

        If InitializeMe Then LsvEx.Initialized = True
        If AllFlag Then LsvEx.Items.Item(0).Checked = True
    End Sub

    ''' <summary>
    ''' Rows are added only for QuizBowl, Tournament and the organization codes 11, 12, 21 and 22.
    ''' For any other code the list gets no rows, but it is still marked initialized.
    ''' </summary>
    Public Sub QuesSellistPoints(LsvEx As ListViewEx, Optional Abbreviate As Boolean = False,
                                 Optional AllFlag As Boolean = True, Optional Shift As Boolean = False)
        Dim LsiX As ListViewItem
        Dim BonusTubo As EnumQuesTubo

        ' BonusTubo is set only for QuizBowl and Tournament, the same cases that later use it in
        ' the SQL conditions.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.QuizBowl, EnumOrgcodex.Tournament
                BonusTubo = EnumQuesTubo.Bonus
        End Select
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.QuizBowl, EnumOrgcodex.Tournament, 11, 12, 21, 22
                Dim PointsLength As Integer
                If AllFlag Then
                    LsiX = LsvItemAdd(LsvEx, False, "")
                    With LsiX
                        .Font = New Font(LsiX.Font.Name, LsiX.Font.Size, FontStyle.Bold)
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.QuizBowl, EnumOrgcodex.Tournament
                                ' For QuizBowl and Tournament every points condition also requires
                                ' the bonus tubo, so toss-ups are never matched by point value.
                                .Tag = "(" & QuesTuboSql(BonusTubo) & " AND QuesPoints>=0)"
                            Case Else
                                .Tag = "QuesPoints>=0"
                        End Select
                    End With
                    LsvSubitem(LsiX, "Title", "ALL", -1)
                    LsvSubitem(LsiX, "Index", "-1", -1)
                End If
                ' One row per point index from 0 to PointsLength - 1. A length of 0 adds no point
                ' rows.
                PointsLength = QuesPointsLength(ModInfo.Orgcodex)
                For IndexX As Integer = 0 To PointsLength - 1
                    LsiX = LsvItemAdd(LsvEx, False, "")
                    With LsiX
                        For Each ColHeadX As ColumnHeader In LsvEx.Columns
                            Select Case ColHeadX.Name
                                Case "Index"
                                    .SubItems.Item(ColHeadX.Index).Text = IndexX.ToString
                                Case ColNameSellistImage
                                    ' Shift swaps which image column shows the points icon and
                                    ' which shows the bonus icon.
                                    If Shift Then
                                        LsvSubitem(LsiX, ColHeadX.Index, "", QuesImageTubo(EnumQuesTubo.Bonus, True))
                                    Else
                                        LsvSubitem(LsiX, ColHeadX.Index, "", QuesImagePoints(IndexX))
                                    End If
                                Case ColNameSellistImage2
                                    If Shift Then
                                        LsvSubitem(LsiX, ColHeadX.Index, "", QuesImagePoints(IndexX))
                                    Else
                                        LsvSubitem(LsiX, ColHeadX.Index, "", QuesImageTubo(EnumQuesTubo.Bonus, True))
                                    End If
                                Case "Title"
                                    .SubItems.Item(ColHeadX.Index).Text = QuesPointsTitle(IndexX, False)
                            End Select
                        Next

                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.QuizBowl, EnumOrgcodex.Tournament
                                ' For index 2 this gives "(" plus the bonus tubo's SQL plus " AND
                                ' QuesPoints=2)".
                                .Tag = "(" & QuesTuboSql(BonusTubo) & " AND QuesPoints=" & IndexX.ToString & ")"
                            Case Else
                                .Tag = "QuesPoints=" & IndexX.ToString
                        End Select
                    End With
                Next
        End Select

        ' Initialized is set every time, including when QuesSellistTubo nests this call and was
        ' itself given InitializeMe False.
        LsvEx.Initialized = True
        ' The count check keeps an empty list from failing, e.g. for an organization that gets no
        ' point rows.
        If AllFlag And LsvEx.Items.Count > 0 Then LsvEx.Items.Item(0).Checked = True
    End Sub
End Module
