' Fills ListViewEx selection lists that filter questions by category, level, rating, difficulty,
' block or memory range. Each procedure can first add a bold "ALL" row, then adds one row per
' value and stores that row's filter expression text in its Tag, so reading the checked rows' Tags
' yields the filter. ModInfo.Orgcodex decides which rows, images, titles and filter columns are
' used, and some procedures add no rows for some codes. Every procedure finishes by marking the
' list Initialized (the category list only when asked) and, with AllFlag, checking the item at
' index 0, which relies on the ALL row having been added first.
Partial Module ModQues

    ''' <summary>
    ''' These three names are prefixes for image keys built below, joined to a value or "All", so
    ''' level 1 uses the key "Level1" and the ALL row uses "LevelAll".
    ''' </summary>
    Public Const ColNameQuesLevel As String = "Level"
    Public Const ColNameQuesRating As String = "Rating"
    Public Const ColNameQuesDifficulty As String = "Difficulty"


    'Question ListView SelList procedures - Start 
#Region "Question ListView Selection List"

    Public Sub QuesSellistCategory(ByVal LsvEx As ListViewEx, _
                                   ByVal Kind As Integer, ByVal AllFlag As Boolean, ByVal ShowCategorys As Boolean, _
                                   ByVal IncludeNoneFlag As Boolean, ByVal InitializeMe As Boolean, _
                                   Optional ByVal ShowKindImageFlag As Boolean = False, Optional ByVal ShowCategoryImageFlag As Boolean = False, _
                                   Optional ByVal Categorys() As Integer = Nothing)

        Dim LsvItem As ListViewItem
        Dim CategoryList As List(Of Integer)

        ' With no categories passed in, the list is built here: the None category first when
        ' IncludeNoneFlag is set, then every category QuesCategoryList returns for this Kind.
        If Categorys Is Nothing Then
            CategoryList = New List(Of Integer)
            If IncludeNoneFlag Then
                CategoryList.Add(EnumQuesCategoryBBX.None)
            End If
            CategoryList.AddRange(QuesCategoryList(ModInfo.Orgcodex, Kind, True, Nothing))
            Categorys = CategoryList.ToArray()
        End If

        If AllFlag Then
            With LsvEx
                LsvItem = LsvItemAdd(LsvEx, False, "")
                With LsvItem
                    .Font = New Font(LsvItem.Font.Name, LsvItem.Font.Size, FontStyle.Bold)
                End With

                ' In the ALL row the Selectable and Sort columns are matched but left blank, so
                ' the row gets no "1" in the Selectable column and no sort key.
                For Each LsvCol As ColumnHeader In LsvEx.Columns
                    Select Case LsvCol.Name
                        Case ColNameSellistSelectable
                        Case "Sort"
                        Case "Index"
                            LsvSubitem(LsvItem, LsvCol.Name, "-1", -1)
                        Case ColNameSellistImage
                            If Kind <> EnumQuesKindPH.None Then
                                LsvSubitem(LsvItem, LsvCol.Name, "", QuesImageKind(Kind))
                            End If
                        Case ColNameSellistImage2
                            ' With ShowKindImageFlag, Image2 gets a blank image, and only for BBC
                            ' and BBX; otherwise it gets the kind image for every code.
                            If ShowKindImageFlag Then
                                Select Case ModInfo.Orgcodex
                                    Case EnumOrgcodex.BBC, EnumOrgcodex.BBX 'BBX uses the kind, images - identical
                                        LsvSubitem(LsvItem, LsvCol.Name, "", QuesImageBlank(Kind))
                                End Select
                            Else
                                LsvSubitem(LsvItem, LsvCol.Name, "", QuesImageKind(Kind))
                            End If
                        Case "Title" 'ColnameSellistTitle
                            ' BBC and BBX title the ALL row with the kind's title in upper case,
                            ' so it reads as "all of this kind"; other codes show "ALL".
                            Select Case ModInfo.Orgcodex
                                Case EnumOrgcodex.BBC, EnumOrgcodex.BBX
                                    LsvSubitem(LsvItem, LsvCol.Name, QuesKindTitle(Kind).ToUpper(), -1)
                                Case Else
                                    LsvSubitem(LsvItem, LsvCol.Name, "ALL", -1)
                            End Select
                    End Select
                Next

                ' The ALL row's filter is wide enough to match every row of the scope: the whole
                ' kind for BBC and BBX, and for the other codes every category from -1 or from 0
                ' upward.
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBC, EnumOrgcodex.BBX
                        LsvItem.Tag = "QuesKind=" & Kind.ToString()
                    Case EnumOrgcodex.PH
                        LsvItem.Tag = "QuesCategory>=-1" 'to get all categorys
                    Case Else
                        LsvItem.Tag = "QuesCategory>=0" 'to get all categorys
                End Select
            End With
        End If

        'list types for kind
        If ShowCategorys Then
            If Categorys IsNot Nothing Then
                For Each Category As Integer In Categorys
                    With LsvEx
                        LsvItem = LsvItemAdd(LsvEx, False, "")
                        With LsvItem
                            ' The item name joins kind and category, so kind 3 with category 7
                            ' becomes "Kind3_7".
                            .Name = "Kind" & Kind.ToString() & "_" & Category.ToString()
                            For Each LsvCol As ColumnHeader In LsvEx.Columns
                                Select Case LsvCol.Name
                                    Case ColNameSellistSelectable
                                        ' Category rows get "1" in the Selectable column, which
                                        ' the ALL row does not.
                                        .SubItems(LsvCol.Index).Text = "1"
                                    Case "Sort"
                                        ' The sort key pads kind and category to two digits, so
                                        ' kind 3 with category 7 sorts as "03-07"; values of 100
                                        ' or more get three digits and break the fixed width.
                                        .SubItems(LsvCol.Index).Text = Val(Kind).ToString("00") & "-" & Category.ToString("00")
                                    Case "Index"
                                        .SubItems(LsvCol.Index).Text = Category.ToString
                                    Case ColNameSellistImage
                                        Select Case ModInfo.Orgcodex
                                            Case EnumOrgcodex.BBC, EnumOrgcodex.BBX
                                                ' Select Case True picks the first flag that is
                                                ' True, so ShowKindImageFlag wins over
                                                ' ShowCategoryImageFlag; with both False the row
                                                ' gets a blank image.
                                                Dim ImageKind As Boolean = True
                                                Select Case ImageKind
                                                    Case ShowKindImageFlag
                                                        LsvSubitem(LsvItem, LsvCol.Index, "", QuesImageKind(Kind))
                                                    Case ShowCategoryImageFlag
                                                        LsvSubitem(LsvItem, LsvCol.Index, "", QuesImageCategory(Kind, Category))
                                                    Case Else
                                                        LsvSubitem(LsvItem, LsvCol.Index, "", QuesImageBlank(Kind))
                                                End Select
                                            Case EnumOrgcodex.CMA
                                                'QuesImageCategory() should add category id# already
                                            Case Else
                                                LsvSubitem(LsvItem, LsvCol.Index, "", QuesImageCategory(Kind, Category))
                                        End Select
                                    Case ColNameSellistImage2
                                        LsvSubitem(LsvItem, LsvCol.Index, "", QuesImageCategory(Kind, Category))
                                    Case "Title" 'ColNameSellistTitle
                                        .SubItems(LsvCol.Index).Text = QuesCategoryTitle(ModInfo.Orgcodex, Kind, Category, True, False)
                                    Case ColNameSellistRestricted
                                        ' Casino, Pondering and Brock category rows get "-1" in
                                        ' the Restricted column; rows of other kinds leave it
                                        ' empty.
                                        Select Case Kind
                                            Case EnumQuesKindBBC.Casino, EnumQuesKindBBC.Pondering, EnumQuesKindBBC.Brock
                                                LsvSubitem(LsvItem, LsvCol.Index, "-1", ColNameSellistRestricted)
                                        End Select
                                End Select
                            Next

                            Select Case ModInfo.Orgcodex
                                Case EnumOrgcodex.BBC, EnumOrgcodex.BBX
                                    ' For this branch, with no kind, the row filters on
                                    ' QuesListids, where list codes sit between "~" marks;
                                    ' category 0 matches only rows whose QuesListids is exactly
                                    ' "~", meaning no list.
                                    If OrgcodexIn({EnumOrgcodex.BBT, EnumOrgcodex.BBB}) And Kind = EnumQuesKindBBC.None Then
                                        If Category <> 0 Then
                                            Dim Listid As EnumListid = QuesCategoryListid(Kind, Category)
                                            LsvItem.Tag = "(QuesListids LIKE '%~" & ListidGetCode(Listid) & "~%')"
                                        Else
                                            LsvItem.Tag = "(QuesListids='~')"
                                        End If
                                    Else
                                        ' The usual BBC and BBX filter joins kind and category,
                                        ' e.g. kind 2 with category 5 gives "(QuesKind=2 AND
                                        ' QuesCategory=5)"; other codes filter on the category
                                        ' alone.
                                        LsvItem.Tag = "(QuesKind=" & Kind.ToString() & " AND QuesCategory=" & Category.ToString() & ")"
                                    End If
                                Case Else
                                    LsvItem.Tag = "QuesCategory=" & Category.ToString()
                            End Select
                        End With
                    End With
                Next
            End If
        End If

        ' Unlike the other procedures, which always set Initialized, this one sets it only on
        ' request, so a caller can add more rows first.
        If InitializeMe Then
            LsvEx.Initialized = True
        End If

        ' Nothing here checks that the list has an item; with AllFlag the ALL row was added above,
        ' so index 0 holds it only if the list was empty before the call.
        If AllFlag Then
            LsvEx.Items(0).Checked = True
        End If

    End Sub


    ''' <summary>
    ''' Fills the level list; only BBC and BBX get rows, so for other codes the list stays empty
    ''' apart from being marked Initialized.
    ''' </summary>
    Public Sub QuesSellistLevel(ByVal LsvEx As ListViewEx, _
                                ByVal AllFlag As Boolean)

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBC, EnumOrgcodex.BBX
                With LsvEx
                    Dim LsvItem As ListViewItem

                    If AllFlag Then
                        LsvItem = LsvItemAdd(LsvEx, False, "")
                        With LsvItem
                            .Font = New Font(LsvItem.Font.Name, LsvItem.Font.Size, FontStyle.Bold)
                            ' The ALL row matches any level from 0 upward and shows its text in
                            ' the image column with the "LevelAll" image, not in the title column.
                            .Tag = "QuesLevel>=0"
                        End With
                        LsvSubitem(LsvItem, "Index", "0", -1)
                        LsvSubitem(LsvItem, ColNameSellistImage, "ALL", ColNameQuesLevel & "All")
                    End If

                    ' Levels 0 to 2 give three rows, e.g. level 2 gets the title "2", the image
                    ' "Level2" and the filter "QuesLevel=2".
                    For i As Integer = 0 To 2
                        LsvItem = LsvItemAdd(LsvEx, False, "")
                        With LsvItem
                            For Each LsvCol As ColumnHeader In LsvEx.Columns
                                Select Case LsvCol.Name
                                    Case "Index"
                                        LsvSubitem(LsvItem, LsvCol.Index, i.ToString, -1)
                                    Case ColNameSellistImage
                                        LsvSubitem(LsvItem, LsvCol.Index, "", ColNameQuesLevel & i.ToString())
                                    Case "Title" 'ColNameSellistTitle
                                        .SubItems(LsvCol.Index).Text = i.ToString
                                End Select
                            Next
                            .Tag = "QuesLevel=" + i.ToString()
                        End With
                    Next
                End With
        End Select

        LsvEx.Initialized = True

        ' The Count check keeps the call from failing when no rows were added, as happens for
        ' codes other than BBC and BBX.
        If AllFlag And LsvEx.Items.Count > 0 Then
            LsvEx.Items(0).Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Fills the rating list for BBC, BBX, CMA, CMX and FM; other codes get an empty list that is
    ''' still marked Initialized.
    ''' </summary>
    Public Sub QuesSellistRating(ByVal LsvEx As ListViewEx, _
                             ByVal AllFlag As Boolean)

        ' BBC and BBX use their own rating images, picked by putting "BBX_" inside the image key.
        Dim BBX_ As String = String.Empty

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBC, EnumOrgcodex.BBX
                BBX_ = "BBX_"
        End Select

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBC, EnumOrgcodex.BBX, EnumOrgcodex.CMA, EnumOrgcodex.CMX, EnumOrgcodex.FM
                With LsvEx
                    Dim LsvItem As ListViewItem

                    If AllFlag Then
                        LsvItem = LsvItemAdd(LsvEx, False, "")
                        With LsvItem
                            .Font = New Font(LsvItem.Font.Name, LsvItem.Font.Size, FontStyle.Bold)
                            .Tag = "QuesRating>=0"
                        End With
                        LsvSubitem(LsvItem, "Index", "0", -1)
                        LsvSubitem(LsvItem, ColNameSellistImage, "ALL", ColNameQuesRating & "All")
                    End If

                    ' BBC and BBX have ratings 0 to 2 (three rows); the other listed codes have 0
                    ' to 3 (four rows).
                    Dim RatingMax As Integer
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.BBC, EnumOrgcodex.BBX
                            RatingMax = 2
                        Case Else
                            RatingMax = 3
                    End Select

                    For i As Integer = 0 To RatingMax
                        LsvItem = LsvItemAdd(LsvEx, False, "")
                        With LsvItem
                            For Each LsvCol As ColumnHeader In LsvEx.Columns
                                Select Case LsvCol.Name
                                    Case "Index"
                                        ' Subitems here are found by column name, not by column
                                        ' index as in the other lists, so the columns must carry
                                        ' these names.
                                        LsvSubitem(LsvItem, LsvCol.Name, i.ToString, -1)
                                    Case ColNameSellistImage
                                        ' The image key for rating 2 is "RatingBBX_2" under BBC or
                                        ' BBX and "Rating2" under the other codes.
                                        LsvSubitem(LsvItem, LsvCol.Name, "", ColNameQuesRating & BBX_ & i.ToString())
                                    Case "Title" 'ColNameSellistTitle
                                        .SubItems(LsvCol.Name).Text = "rating " & i.ToString
                                End Select
                            Next
                            .Tag = "QuesRating=" + i.ToString()
                        End With
                    Next
                End With
        End Select

        LsvEx.Initialized = True

        If AllFlag And LsvEx.Items.Count > 0 Then
            LsvEx.Items(0).Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Fills the difficulty list; only BBC and BBX get rows, so every image key made here has the
    ''' "BBX_" infix, e.g. "DifficultyBBX_1".
    ''' </summary>
    Public Sub QuesSellistDifficulty(ByVal LsvEx As ListViewEx, _
                                     ByVal AllFlag As Boolean)

        Dim BBX_ As String = String.Empty

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBC, EnumOrgcodex.BBX
                BBX_ = "BBX_"
        End Select

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBC, EnumOrgcodex.BBX
                With LsvEx
                    Dim LsvItem As ListViewItem

                    If AllFlag Then
                        LsvItem = LsvItemAdd(LsvEx, False, "")
                        With LsvItem
                            .Font = New Font(LsvItem.Font.Name, LsvItem.Font.Size, FontStyle.Bold)
                            ' Difficulty rows filter on the QuesSpeed column, with the ALL row
                            ' matching any value from 0 upward.
                            .Tag = "QuesSpeed>=0"
                        End With
                        LsvSubitem(LsvItem, "Index", "0", -1)
                        LsvSubitem(LsvItem, ColNameSellistImage, "ALL", ColNameQuesDifficulty & BBX_ & "All")
                    End If

                    For i As Integer = 0 To 2
                        LsvItem = LsvItemAdd(LsvEx, False, "")
                        With LsvItem
                            For Each LsvCol As ColumnHeader In LsvEx.Columns
                                Select Case LsvCol.Name
                                    Case "Index"
                                        LsvSubitem(LsvItem, LsvCol.Index, i.ToString, -1)
                                    Case ColNameSellistImage
                                        LsvSubitem(LsvItem, LsvCol.Index, "", ColNameQuesDifficulty & BBX_ & i.ToString())
                                    Case "Title" 'ColNameSellistTitle
                                        .SubItems(LsvCol.Index).Text = i.ToString
                                End Select
                            Next
                            .Tag = "QuesSpeed=" + i.ToString()
                        End With
                    Next
                End With
        End Select

        LsvEx.Initialized = True

        If AllFlag And LsvEx.Items.Count > 0 Then
            LsvEx.Items(0).Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Adds one row per entry in TextData.Blocks, in the order the collection gives them; with no
    ''' blocks only the optional ALL row appears.
    ''' </summary>
    Public Sub QuesSellistBlock(ByVal LsvEx As ListViewEx, ByVal AllFlag As Boolean)

        With LsvEx
            Dim LsvItem As ListViewItem

            If AllFlag Then
                LsvItem = LsvItemAdd(LsvEx, False, "")
                With LsvItem
                    .Font = New Font(LsvItem.Font.Name, LsvItem.Font.Size, FontStyle.Bold)
                End With
                LsvSubitem(LsvItem, "Index", "-1", -1)
                LsvSubitem(LsvItem, "Title", "ALL", -1)
                ' The ALL row matches any QuesPoints from 0 upward, while the block rows below
                ' filter on QuesRating.
                LsvItem.Tag = "QuesPoints>=0"
            End If

            For Each Block As StructBlock In TextData.Blocks
                LsvItem = LsvItemAdd(LsvEx, False, "")
                With LsvItem
                    For Each LsvCol As ColumnHeader In LsvEx.Columns
                        Select Case LsvCol.Name
                            Case "Index"
                                .SubItems(LsvCol.Index).Text = Block.Blockx
                            Case ColNameSellistImage
                                ' The image key is the organisation code's text followed by
                                ' "Block" and the block number, so each code needs its own block
                                ' images.
                                LsvSubitem(LsvItem, LsvCol.Index, "", ModInfo.Orgcodex.ToString() & "Block" & Block.Blockx.ToString())
                            Case "Title" 'ColNameSellistTitle
                                .SubItems(LsvCol.Index).Text = "Block" & Block.Blockx.ToString()
                        End Select
                    Next
                    ' Each block row filters on QuesRating equal to its block number, e.g. block 2
                    ' gives "QuesRating=2".
                    .Tag = "QuesRating=" + Block.Blockx.ToString()
                End With
            Next
        End With

        LsvEx.Initialized = True

        If AllFlag Then
            LsvEx.Items(0).Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Adds one row per memory range filter in the order given; RangeFilters must not be Nothing,
    ''' because the For Each over it would fail.
    ''' </summary>
    Public Sub QuesSellistMemory(ByVal LsvEx As ListViewEx,
                                 ByVal AllFlag As Boolean,
                                 ByVal RangeFilters As EnumRangeFilter())

        With LsvEx
            Dim LsvItem As ListViewItem
            ' Unlike the other lists, this ALL row gets no Tag, so it carries no filter
            ' expression.
            If AllFlag Then
                LsvItem = LsvItemAdd(LsvEx, False, "")
                With LsvItem
                    .Font = New Font(LsvItem.Font.Name, LsvItem.Font.Size, FontStyle.Bold)
                End With
                LsvSubitem(LsvItem, "Index", "-1", -1)
                LsvSubitem(LsvItem, "Title", "ALL", -1)
            End If

            For Each RangeFilter As EnumRangeFilter In RangeFilters
                LsvItem = LsvItemAdd(LsvEx, False, "")
                With LsvItem
                    For Each LsvCol As ColumnHeader In LsvEx.Columns
                        Select Case LsvCol.Name
                            Case ColNameSellistImage
                                ' The image comes from RangeFilterImageIndex with None as the
                                ' third argument, and the title comes from
                                ' RangeFilterSelectDescrip, both for the current code.
                                LsvSubitem(LsvItem, LsvCol.Index, "",
                                           RangeFilterImageIndex(ModInfo.Orgcodex, RangeFilter, EnumRangeFilter.None))
                            Case "Title" 'ColNameSellistTitle
                                .SubItems(LsvCol.Index).Text = RangeFilterSelectDescrip(ModInfo.Orgcodex, RangeFilter)
                            Case "Index"
                                .SubItems(LsvCol.Index).Text = RangeFilter
                        End Select
                    Next
                    ' Concatenating the enum gives its numeric value, so a range filter of value 3
                    ' gets the Tag "L3" and "3" in the Index column.
                    .Tag = "L" & RangeFilter
                End With
            Next
        End With

        LsvEx.Initialized = True

        If AllFlag Then
            LsvEx.Items(0).Checked = True
        End If

    End Sub

#End Region

End Module
