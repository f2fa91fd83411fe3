' Builds the question-filter lists and supplies the titles, SQL fragments, image names and point
' values that go with them. Most results depend on the global ModCommon.ModInfo.Orgcodex, so they
' change if that setting changes between calls. QuesSellistMods fills a list with modifier rows
' whose Tag holds a SQL condition on QuesHeader. QuesSellistCounts and QuesSellistCount later run
' those Tag conditions as COUNT(*) queries against the Ques table. The QuesLsvTo* functions read
' checked rows back into integer arrays, which the QuesListToDescrip* functions turn into
' comma-separated titles where -1 means "All"; the point helpers map levels to scores and reassign
' levels by length or word count.
Option Explicit On
Option Strict Off
Option Infer Off

Partial Module ModQues

    ' Ques-----------------------------------------------
    ' Sellist--------------------------------------------
    Public Const ColNameQuesCategory As String = "Category"
    ''' <summary>
    ''' Name of the subitem that holds the modifier's integer enum value, because the "Index"
    ''' subitem of modifier rows is always -1.
    ''' </summary>
    Public Const ColNameSellistIndexAlternate As String = "IndexAlternate"
    ''' <summary>
    ''' Name of the column QuesSellistCounts fills with each row's share of a total, as a
    ''' percentage.
    ''' </summary>
    Public Const ColNameSellistPercent As String = "Percent"
    ''' <summary>
    ''' Score step per point level for the UPC, AACS and FM codes: level 0 gives 10 and level 2
    ''' gives 30, in QuesPointsValue and in the header rewrite of QuesPointsCalcAG_ByPercentage.
    ''' </summary>
    Public Const QuesJeopardyBonusMax As Integer = 10
    ''' <summary>
    ''' Adds one row per selected question modifier, plus optional "ALL", AG-only and UPC-only rows,
    ''' and gives each row a SQL condition in Tag for QuesSellistCounts to run.
    ''' </summary>
    Public Sub QuesSellistMods(ByRef LsvEx As ListViewEx, ByVal Modds() As EnumQuesModd, ByVal AllFlag As Boolean, ByVal AllowNonModds As Boolean)
        Dim TitleFlag As Boolean
        Dim LikePrefix As String
        Dim lvi As ListViewItem

        If AllFlag Then
            lvi = ModCommon.LsvItemAdd(LsvEx)
            lvi.Font = New Font(lvi.Font.Name, lvi.Font.Size, FontStyle.Bold)
            lvi.Tag = "QuesKey>0"
            ModListViewEx.LsvSubitem(lvi, "Title", "ALL")
        End If
        ' TitleFlag guards only the modifier rows; the ALL, AG and UPC rows write the Title
        ' subitem without this check.
        TitleFlag = True
        If LsvEx.Columns("Title") Is Nothing Then TitleFlag = False

        ' Modifier enum names start with the code name and an underscore, so Orgcodex AG gives
        ' "AG_", which matches AG_Statement. UPCJR and UPCSR both use "UPC", so
        ' UPCI_CrossReference matches either.
        LikePrefix = ModCommon.ModInfo.Orgcodex.ToString & "_"
        Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.UPCJR,
                 EnumOrgcodex.UPCSR
                LikePrefix = "UPC"
        End Select

        ' Rows are added in enum order, not in the order of Modds. An explicit Modds array selects
        ' members by value, and an empty array selects none; Nothing falls back to the prefix
        ' match.
        For Each Modd As EnumQuesModd In [Enum].GetValues(GetType(EnumQuesModd))
            Dim IncludeFlag As Boolean
            IncludeFlag = True
            If Modds IsNot Nothing Then

                ' Include certain defined MODDS.
                If Array.IndexOf(Modds, Modd) = -1 Then IncludeFlag = False
            Else

                ' Include MODDs that match the Orgcodex
                If (Not Modd.ToString.StartsWith(LikePrefix)) Then IncludeFlag = False

            End If
            If IncludeFlag Then
                lvi = ModCommon.LsvItemAdd(LsvEx)
                ' The row name is the enum member name, such as "AG_Statement".
                lvi.Name = Modd.ToString

                ' The image column gets the ImlQues key found for the modifier's image name, with
                ' empty text.
                ModListViewEx.LsvSubitem(lvi, ColNameSellistImage, "", ModCommon.ImageListGetKey(FrmBitmaps.ImlQues, QuesImageModd(Modd)))

                ' "Index" is -1 on modifier rows, so the QuesLsvTo* functions return -1 for them.
                ' The real enum value is kept in IndexAlternate.
                ModListViewEx.LsvSubitem(lvi, "Index", "-1")
                ModListViewEx.LsvSubitem(lvi, ColNameSellistIndexAlternate, CInt(Modd).ToString)
                If TitleFlag Then ModListViewEx.LsvSubitem(lvi, "Title", QuesModdDescrip(Modd))

                ' The condition matches QuesHeader against the marker text from QuesModdTag for
                ' this modifier.
                lvi.Tag = SqlLike("QuesHeader", QuesModdTag(Modd))
            End If
        Next

        ' ? doesn't work for BowTies.
        If AllowNonModds Then
            ' Only the AG code gets these two rows, which are not tied to any enum member and so
            ' have no Index subitem.
            Select Case ModCommon.ModInfo.Orgcodex
                Case EnumOrgcodex.AG
                    lvi = ModCommon.LsvItemAdd(LsvEx)
                    lvi.Name = "ConsecutiveVerses"
                    ModListViewEx.LsvSubitem(lvi, "Title", "Consecutive Verses")
                    ModListViewEx.LsvSubitem(lvi, ColNameSellistImage, "", ModCommon.ImageListGetKey(FrmBitmaps.ImlQues, "ModdAG_Consecutive"))
                    lvi.Tag = SqlLike("QuesHeader", "consecutive verses")

                    lvi = ModCommon.LsvItemAdd(LsvEx)
                    lvi.Name = "SingleMultiple"
                    ModListViewEx.LsvSubitem(lvi, "Title", "Single Q, Multiple A")
                    ModListViewEx.LsvSubitem(lvi, ColNameSellistImage, "", ModCommon.ImageListGetKey(FrmBitmaps.ImlQues, "ModdAG_SingleMultiple"))
                    ' Single Q, Multiple A selects headers that do not match "part%question" but
                    ' do match "part answer".
                    lvi.Tag = SqlNotLike("QuesHeader", "part%question") & " AND " & SqlLike("QuesHeader", "part answer")
            End Select
        End If

        ' UPC codes get a negated cross-reference row named "NotUPCI_CrossReference" whose
        ' condition excludes headers with the cross-reference marker.
        Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.UPCJR,
                 EnumOrgcodex.UPCSR
                lvi = ModCommon.LsvItemAdd(LsvEx)
                lvi.Name = "Not" & EnumQuesModd.UPCI_CrossReference.ToString
                ModListViewEx.LsvSubitem(lvi, "Title", "Not " & QuesModdDescrip(EnumQuesModd.UPCI_CrossReference))
                lvi.Tag = SqlNotLike("QuesHeader", QuesModdTag(EnumQuesModd.UPCI_CrossReference))
        End Select

        ' Initialized is set only after every row has been added.
        LsvEx.Initialized = True
        If AllFlag Then LsvEx.Items(0).Checked = True
    End Sub

    ''' <summary>
    ''' For each row with a non-empty Tag, ANDs the Tag condition with SqlIn, wraps it in a WHERE
    ''' clause, and adds up COUNT(*) from the Ques table in every file. The sum goes in Total and
    ''' the share goes in Percent; for example, 25 of Total 200 gives "12.50". Rows with an empty
    ''' Tag keep whatever values they already had.
    ''' </summary>
    Public Sub QuesSellistCounts(ByVal Files() As String,
                                 ByVal Lsv As ListView,
                                 ByVal Total As Integer,
                                 ByVal SqlIn As String)
        Dim Count As Integer
        ' MUST BE USED when there are multiple Files.

        For Each Item As ListViewItem In Lsv.Items
            Count = 0
            If Item.Tag <> "" Then
                ' The same WHERE clause is rebuilt for each file; only the file path changes
                ' between passes.
                For Index As Integer = 0 To Files.GetUpperBound(0)
                    Dim SqlTotal As String
                    SqlTotal = SqlAnd(SqlIn, CStr(Item.Tag))
                    SqlTotal = SqlWhere(SqlTotal)

                    Count += ModSql.SQLiteScalar(Files(Index),
                                          "SELECT COUNT(*) AS Total FROM Ques " & SqlTotal)
                Next
                ModListViewEx.LsvSubitem(Item, "Total", Count.ToString)
                ' The Percent column is skipped when Total is 0 or less, so there is no division
                ' by zero.
                If Total > 0 Then ModListViewEx.LsvSubitem(Item, ColNameSellistPercent, ((Count / Total) * 100).ToString("##0.00"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes rows named "Kind" &amp; Kind, or "Kind" &amp; Kind &amp; "_" &amp; Category when
    ''' Category &gt;= 0; for example, Kind 3 and Category 12 give "Kind3_12". With Category -1,
    ''' only the row named "Kind3" matches, not its category rows.
    ''' </summary>
    Public Sub QuesSellistRemove(ByVal Lsv As ListView,
                                 ByVal Kind As Integer,
                                 ByVal Category As Integer)
        Dim FindName As String
        FindName = "Kind" & Kind
        If Category >= 0 Then FindName = FindName & "_" & Category
        ' The loop runs backwards so that removing a row does not shift the indexes still to be
        ' visited.
        For Index As Integer = Lsv.Items.Count - 1 To 0 Step -1
            ' The length test is only a quick pre-filter; a row is removed only on an exact name
            ' match.
            If Lsv.Items(Index).Name.Length = FindName.Length Then
                If Lsv.Items(Index).Name = FindName Then
                    Lsv.Items.Remove(Lsv.Items(Index))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts one row's Tag condition alone against the main ExeDataBasex file, with no extra
    ''' filter and only one file.
    ''' </summary>
    Private Function QuesSellistCount(ByVal LsvItem As ListViewItem) As Integer
        Return ModSql.SQLiteScalar(ModCommon.ModInfo.ExeDataBasex, "SELECT COUNT(*) AS Total FROM Ques " & SqlWhere(CStr(LsvItem.Tag)))
    End Function

    ' Sellist - Section
#Region "Sellist-Section"
    ''' <summary>
    ''' Collects the "Index" subitem of each checked row in list order, growing the array by one per
    ''' checked row; non-numeric text gives 0 through Val. When no row is checked it returns
    ''' Nothing, not an empty array, so callers must test for Nothing before iterating. The next
    ''' three functions work the same way.
    ''' </summary>
    Public Function QuesLsvToKind(ByVal Lsv As ListView) As Integer()
        Dim Temp() As Integer = Nothing
        Dim Length As Integer

        For Each Item As ListViewItem In Lsv.Items
            If Item.Checked Then
                ReDim Preserve Temp(Length)
                Temp(Length) = CInt(Val(Item.SubItems("Index").Text))
                Length += 1
            End If
        Next

        Return Temp
    End Function
    Public Function QuesLsvToCategory(ByVal Lsv As ListView) As Integer()
        Dim Temp() As Integer = Nothing
        Dim Length As Integer

        For Each Item As ListViewItem In Lsv.Items
            If Item.Checked Then
                ReDim Preserve Temp(Length)
                Temp(Length) = CInt(Val(Item.SubItems("Index").Text))
                Length += 1
            End If
        Next

        Return Temp
    End Function
    Public Function QuesLsvToPoints(ByVal Lsv As ListView) As Integer()
        Dim Temp() As Integer = Nothing
        Dim Length As Integer

        For Each Item As ListViewItem In Lsv.Items
            If Item.Checked Then
                ReDim Preserve Temp(Length)
                Temp(Length) = CInt(Val(Item.SubItems("Index").Text))
                Length += 1
            End If
        Next

        Return Temp
    End Function
    Public Function QuesLsvToBlocks(ByVal Lsv As ListView) As Integer()
        Dim Temp() As Integer = Nothing
        Dim Length As Integer

        For Each Item As ListViewItem In Lsv.Items
            If Item.Checked Then
                ReDim Preserve Temp(Length)
                Temp(Length) = CInt(Val(Item.SubItems("Index").Text))
                Length += 1
            End If
        Next

        Return Temp
    End Function

    ''' <summary>
    ''' Reads the "Key" subitem of checked rows, sizing the array once from CheckedItems.Count
    ''' instead of growing it. It returns Nothing when no row is checked.
    ''' </summary>
    Public Function QuesLsvCheckedKeys(ByVal Lsv As ListView) As Integer()
        Dim Temp() As Integer = Nothing
        Dim Length As Integer

        If Lsv.CheckedItems.Count > 0 Then
            ReDim Temp(Lsv.CheckedItems.Count - 1)
            For Each LsvItem As ListViewItem In Lsv.CheckedItems
                Temp(Length) = CInt(Val(LsvItem.SubItems("Key").Text))
                Length += 1
            Next
        End If
        Return Temp
    End Function

    ''' <summary>
    ''' Joins kind titles with ", ", and any -1 replaces the whole result with "All". Under BBB, {1,
    ''' 3} gives "Jeopardy-style, Memory Verse", and {1, -1} gives "All". A Nothing array, as
    ''' returned by QuesLsvToKind when nothing is checked, cannot be iterated here.
    ''' </summary>
    Public Function QuesListToDescripKind(ByVal Kinds() As Integer) As String
        Dim Temp As String = String.Empty
        For Each Kind As Integer In Kinds
            If Kind = -1 Then ' Changed entire to just "All"
                Temp = "All"
                Exit For
            End If
            If Temp <> "" Then Temp &= ", "
            Temp &= QuesKindTitle(Kind)
        Next
        Return Temp
    End Function
    ''' <summary>
    ''' Works like QuesListToDescripKind, but each category title is asked for in singular form,
    ''' with the given Orgcodex, Kind and Formal flag.
    ''' </summary>
    Public Function QuesListToDescripCategory(ByVal Categorys() As Integer,
                                              ByVal Orgcodex As EnumOrgcodex,
                                              ByVal Kind As Integer,
                                              ByVal Formal As Boolean) As String

        Dim Temp As String = String.Empty
        For Each Cat As Integer In Categorys
            If Cat = -1 Then
                Temp = "All"
                Exit For
            End If
            If Temp <> "" Then Temp &= ", "
            Temp &= QuesCategoryTitle(Orgcodex, Kind, Cat, Formal, True)
        Next
        Return Temp
    End Function
    ''' <summary>
    ''' Under BBB, {0, 2} gives "20 points, 30 points", because QuesPointsValue maps level 0 to 20
    ''' and level 2 to 30.
    ''' </summary>
    Public Function QuesListToDescripPoints(ByVal Points() As Integer) As String
        Dim Temp As String = String.Empty
        For Each Point As Integer In Points
            If Point = -1 Then
                Temp = "All"
                Exit For
            End If
            If Temp <> "" Then Temp &= ", "
            Temp &= QuesPointsTitle(Point, True)
        Next
        Return Temp
    End Function
#End Region

    ' Sellist Titles--------------------------------------------------
#Region "Sellist-Titles"
    ''' <summary>
    ''' Only BBB and BBT tell Toss-up from Bonus; any other Tubo under those codes gives an empty
    ''' string. Every other code gives "All".
    ''' </summary>
    Public Function QuesTuboTitle(ByVal Tubo As EnumQuesTubo) As String
        Dim Title As String = String.Empty
        Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.BBB,
                 EnumOrgcodex.BBT

                Select Case Tubo
                    Case EnumQuesTubo.Tossup
                        Title = "Toss-up"
                    Case EnumQuesTubo.Bonus
                        Title = "Bonus"
                End Select
            Case Else

                Title = "All"
        End Select
        Return Title
    End Function

    ''' <summary>
    ''' Builds a parenthesised OR of QuesKind=n terms, one for each kind that QuesKinds returns for
    ''' the current code and Tubo. That result is cast to an EnumQuesKindBBX array whatever the code
    ''' is.
    ''' </summary>
    Public Function QuesTuboSql(ByVal Tubo As EnumQuesTubo) As String
        Dim Sql As String = String.Empty
        Dim QuesKindArray() As EnumQuesKindBBX

        QuesKindArray = CType(QuesKinds(ModCommon.ModInfo.Orgcodex, Tubo), EnumQuesKindBBX())
        For Each QuesKind As EnumQuesKindBBX In QuesKindArray
            Sql = SqlOr(Sql, "QuesKind=" & CInt(QuesKind))
        Next
        Return "(" & Sql & ")"
    End Function

    ''' <summary>
    ''' Maps a kind number to a display title for the current code; numbers not handled for that
    ''' code give an empty string.
    ''' </summary>
    Public Function QuesKindTitle(ByVal Kind As Integer) As String
        Dim Result As String = String.Empty
        Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.BBB,
                 EnumOrgcodex.BBT
                '        bbb          bbt
                '        all          all
                '        1-part       jeopardy-style jeopardy?
                '        context      context
                '        memverse     MemoryVerse
                '        cat          category
                '        conc         concordance
                '        chap
                '        theme
                Select Case Kind
                    ' Kind 4 reuses the ColNameQuesCategory text, "Category".
                    Case 0 : Result = "All"
                    Case 1 : Result = "Jeopardy-style"
                    Case 2 : Result = "Context"
                    Case 3 : Result = "Memory Verse"
                    Case 4 : Result = ColNameQuesCategory
                    Case 5 : Result = "Concordance"
                    Case 6 : Result = "Chapter ID"
                    Case 7 : Result = "Theme"
                End Select
            Case EnumOrgcodex.AG,
                 EnumOrgcodex.PH
                Select Case Kind
                    Case 0 : Result = "Basic"
                    Case 1 : Result = "Quotation"
                    Case 2 : Result = "Quotation Completion"
                    Case 3 : Result = "Essence"
                    Case 4 : Result = "Essence Completion"
                End Select
            Case EnumOrgcodex.UPCJR,
                 EnumOrgcodex.UPCSR
                Select Case Kind
                    Case 0 : Result = "Direct"
                    Case 1 : Result = "Quotation"
                    Case 2 : Result = "Quotation Completion"
                    Case 3 : Result = "2-Part"
                    Case 4 : Result = "3+Parts"
                    Case 5 : Result = "Locate this Verse"
                End Select

            Case EnumOrgcodex.AACS
                Dim KindAACS As EnumQuesKindAACS
                KindAACS = CType(Kind, EnumQuesKindAACS)
                Select Case Kind
                    Case EnumQuesKindAACS.K_Quote_Keyword : Result = "Quote (Keyword)"
                    Case EnumQuesKindAACS.Q_Quote_Reference : Result = "Quote (Reference)"
                    ' The general rule drops the first two characters of the enum name and turns
                    ' underscores into spaces, which fits one-letter prefixes such as "K_".
                    ' K_Quote_Keyword would become "Quote Keyword", so it is mapped to "Quote
                    ' (Keyword)" instead.
                    Case Else : Result = KindAACS.ToString.Substring(2).Replace("_", " ")
                End Select

            Case EnumOrgcodex.FM
                Dim KindFM As EnumQuesKindFM
                KindFM = CType(Kind, EnumQuesKindFM)

                Select Case Kind
                    Case EnumQuesKindFM.Q_Quote_Reference : Result = "Quote/Reference"
                    Case Else : Result = KindFM.ToString.Substring(2).Replace("_", " ")
                End Select

            Case EnumOrgcodex.BQF
                Dim KindBQF As EnumQuesKindBQF
                KindBQF = CType(Kind, EnumQuesKindBQF)

                Select Case KindBQF
                    Case EnumQuesKindBQF.O_Who : Result = "Who/Whom/Whose"
                    ' BQF names keep their underscores, because only the two-character prefix is
                    ' removed here.
                    Case Else : Result = KindBQF.ToString.Substring(2)
                End Select

            Case EnumOrgcodex.CMA
                Dim KindCMA As EnumQuesKindCMA
                KindCMA = CType(Kind, EnumQuesKindCMA)

                Result = KindCMA.ToString.Substring(2).Replace("_", " ")

            Case EnumOrgcodex.NAZ
                ' Category-Access-2013-New-Name does not exist.
                ' Category-Access-2015-Memory_Verse_1-6 does not exist.
                Dim KindNZ As EnumQuesKindNZ
                KindNZ = CType(Kind, EnumQuesKindNZ)

                Select Case Kind
                    Case EnumQuesKindNZ.V_Finish_Verse : Result = "Finish Verse"
                    Case EnumQuesKindNZ.X_Finish_Verse_Reference : Result = "Finish Verse/Ref."
                    ' BC_Book_Chapter has a two-letter prefix, so the two-character cut would
                    ' leave a leading underscore; it is mapped explicitly instead.
                    Case EnumQuesKindNZ.BC_Book_Chapter : Result = "Book/chapter"
                    Case Else : Result = KindNZ.ToString.Substring(2).Replace("_", " ")
                End Select
        End Select
        Return Result
    End Function
    ''' <summary>
    ''' Only BBT and BBB produce text; any other code returns an empty string. Category -1 falls
    ''' back to the kind title, and Singular picks 1 or 2 as the StringPlural count.
    ''' </summary>
    Public Function QuesCategoryTitle(ByVal Orgcodex As EnumOrgcodex, ByVal Kind As Integer, ByVal Category As Integer, ByVal Formal As Boolean, ByVal Singular As Boolean) As String
        Dim Temp As String = String.Empty
        Select Case Orgcodex
            Case EnumOrgcodex.BBT,
                 EnumOrgcodex.BBB

                If Category = -1 Then
                    Temp = QuesKindTitle(Kind)
                Else
                    Dim Plural As Integer

                    Plural = 2
                    If Singular Then Plural = 1

                    Select Case CType(Category, EnumQuesCategoryBBX)
                        Case EnumQuesCategoryBBX.None : Temp = "None"
                        Case EnumQuesCategoryBBX.OnceUsed : Temp = "Once Used " & ModCommon.StringPlural(Plural, "Word", "Words")
                        Case EnumQuesCategoryBBX.TwiceUsed : Temp = "Twice Used " & ModCommon.StringPlural(Plural, "Word", "Words")
                        ' Verse works out its singular or plural count from Not Singular instead
                        ' of the Plural variable.
                        Case EnumQuesCategoryBBX.Verse : Temp = ModCommon.StringPlural(CInt(Math.Abs(Val(Not Singular)) + 1), "Verse", "Verses")
                        Case EnumQuesCategoryBBX.AllWords : Temp = "All Of the words"
                        Case EnumQuesCategoryBBX.WordInChapters : Temp = "Word in Chapters"
                        Case EnumQuesCategoryBBX.PhraseInChapters : Temp = "Phrase in Chapters"
                        Case EnumQuesCategoryBBX.PutTogether : Temp = "Put Words Together"
                        Case EnumQuesCategoryBBX.PutTogetherCommonPhrase : Temp = "Common Phrase"
                        Case EnumQuesCategoryBBX.PutTogetherNonsensePhrase : Temp = "Nonsense Phrase"
                        ' The three members share one branch, which picks the text by the raw
                        ' numbers 20, 21 and 22, so it relies on those members having exactly
                        ' those values.
                        Case EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Contain
                            Select Case Category
                                Case 20
                                    If Singular Then
                                        Temp = "Begins With"
                                    Else : Temp = "Begin With"
                                    End If
                                Case 21
                                    If Singular Then
                                        Temp = "Ends With"
                                    Else : Temp = "End With"
                                    End If
                                Case 22
                                    If Singular Then
                                        Temp = "Contains"
                                    Else : Temp = "Contain"
                                    End If
                            End Select
                        ' Back-to-back, and the plural forms of People and Nationalities, take
                        ' their text from the list titles in ModSt.
                        Case EnumQuesCategoryBBX.BackToBack : Temp = ModSt.ListidTitle(EnumListid.BackToBacks, True)
                        Case EnumQuesCategoryBBX.People
                            If Singular Then
                                Temp = "person"
                            Else : Temp = ModSt.ListidTitle(EnumListid.ProperPeople, True)
                            End If
                        Case EnumQuesCategoryBBX.Nationalities
                            If Singular Then
                                Temp = "proper named group"
                            Else : Temp = ModSt.ListidTitle(EnumListid.ProperGroups, True)
                            End If
                        Case EnumQuesCategoryBBX.WordWithinWord
                            If Formal Then
                                Temp = "Word Within Word"
                            Else
                                If Singular Then
                                    Temp = "a word Within a word"
                                Else : Temp = "words within words"
                                End If
                            End If
                        Case EnumQuesCategoryBBX.WordsOneLetterDifferent : Temp = "Words That Differ By One Letter"
                        Case EnumQuesCategoryBBX.Acrostic : Temp = "Acrostic"
                        Case EnumQuesCategoryBBX.AcrosticFinal : Temp = "Acrostic Final Answer"
                        Case EnumQuesCategoryBBX.Abc : Temp = "A-B-C"
                        Case EnumQuesCategoryBBX.ChainLink : Temp = "Chain Link"
                        Case EnumQuesCategoryBBX.WordLadder : Temp = "Word Ladder"
                        Case EnumQuesCategoryBBX.BuildA : Temp = "Build A"
                        ' Any other category takes its title from the list that QuesCategoryListid
                        ' maps it to. The singular form is that title with its last character
                        ' removed.
                        Case Else
                            Dim Listid As EnumListid
                            Listid = QuesCategoryListid(CType(-1, EnumQuesKindBBX), CType(Category, EnumQuesCategoryBBX))

                            If Singular Then
                                Temp = ModSt.ListidTitle(Listid, True).Substring(0, ModSt.ListidTitle(Listid, True).Length - 1) ' Remove 's'
                            Else
                                Temp = ModSt.ListidTitle(Listid, True)
                            End If
                    End Select
                    ' Informal titles are lower-cased as a whole; for example, "Once Used Word"
                    ' becomes "once used word".
                    If Not Formal Then Temp = Temp.ToLower
                End If
        End Select
        Return Temp
    End Function

    ''' <summary>
    ''' Under BBB and BBT, levels 0, 1 and 2 give 20, 25 and 30. Under UPC, AACS and FM they give
    ''' 10, 20 and 30. Any other code gives 0.
    ''' </summary>
    Public Function QuesPointsValue(ByVal Points As Integer) As Integer
        Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.BBB,
                 EnumOrgcodex.BBT
                Return ((Points + 1) * 5) + 15
            Case EnumOrgcodex.UPCJR,
                 EnumOrgcodex.UPCSR,
                 EnumOrgcodex.AACS,
                 EnumOrgcodex.FM
                Return (Points + 1) * QuesJeopardyBonusMax
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Under BBB and BBT the amount is always included, so ShowAmount only trims. Under the other
    ''' listed codes, ShowAmount False gives " Points" with a leading space, and True gives "10
    ''' Points" for level 0. JeopardyText is never filled.
    ''' </summary>
    Public Function QuesPointsTitle(ByVal Points As Integer, ByVal ShowAmount As Boolean) As String
        Dim PointsText As String = String.Empty
        Dim ExtraText As String = String.Empty
        Dim JeopardyText As String = String.Empty
        Dim PointsAmount As String = ModQues.QuesPointsValue(Points).ToString
        Dim Temp As String

        Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.BBB,
                 EnumOrgcodex.BBT
                PointsText = PointsAmount & " points"
            Case EnumOrgcodex.UPCJR,
                 EnumOrgcodex.UPCSR,
                 EnumOrgcodex.AACS,
                 EnumOrgcodex.FM
                ExtraText = PointsAmount
                PointsText = " Points"
        End Select

        Temp = PointsText
        If ShowAmount Then
            Temp = (ExtraText & Temp & JeopardyText).Trim
        End If
        Return Temp
    End Function

    ''' <summary>
    ''' Returns the number of point levels. Codes other than those listed give 0.
    ''' </summary>
    Public Function QuesPointsLength(ByVal Orgcodex As EnumOrgcodex) As Integer
        Select Case Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                ' The level count is the number of enum members; UPC, AACS and FM all share the
                ' count from EnumQuesPointsAG.
                Return [Enum].GetValues(GetType(EnumQuesPointsBBX)).Length
            Case EnumOrgcodex.UPCJR,
                 EnumOrgcodex.UPCSR,
                 EnumOrgcodex.AACS,
                 EnumOrgcodex.FM
                Return [Enum].GetValues(GetType(EnumQuesPointsAG)).Length
        End Select
        Return 0
    End Function
    ' Sellist Titles---------------------------------------------------
#End Region

    ''' <summary>
    ''' Tallies Points into three slots, so every Points value must be 0, 1 or 2. It then shows one
    ''' line per EnumQuesPointsAG member with its count in a message box, using the member's value
    ''' as the slot index.
    ''' </summary>
    Public Sub QuesPointsCountAG(ByVal Qds() As StructQuesQd)
        Dim Counts(2) As Integer
        For Index As Integer = 0 To Qds.GetUpperBound(0)
            Counts(Qds(Index).Points) += 1
        Next
        Dim Temp As String = String.Empty
        For Each Point As EnumQuesPointsAG In [Enum].GetValues(GetType(EnumQuesPointsAG))
            Temp &= Point.ToString & ": " & Counts(Point) & ControlChars.NewLine
        Next
        MessageBox.Show(Temp)
    End Sub
    ''' <summary>
    ''' Sorts a copy of Qds by the Length order of IComparerSortQuesQd and assigns levels along that
    ''' order. With 100 items, items 0 to 39 get level 0, items 40 to 84 get level 1 and the rest
    ''' get level 2. Every returned item is flagged SaveMe, and Qds itself is left unsorted.
    ''' </summary>
    Public Function QuesPointsCalcAG_ByPercentage(ByVal Qds() As StructQuesQd) As StructQuesQd()
        Dim TempQds() As StructQuesQd = Nothing
        Dim QdsByLength(Qds.GetUpperBound(0)) As StructQuesQd
        Qds.CopyTo(QdsByLength, 0)

        Array.Sort(QdsByLength, New IComparerSortQuesQd(EnumSortOrder.Length))

        ReDim TempQds(QdsByLength.GetUpperBound(0))

        ' CInt rounds, so 5 items give 2 for 0.4 times 5 and also 2 for 0.45 times 5. A single
        ' item gives 0, which its count of 1 never equals, so everything stays at level 0.
        Dim VeryEasyMax As Integer = CInt(0.4 * QdsByLength.Length)
        Dim EasyMax As Integer = CInt(0.45 * QdsByLength.Length)
        Dim MediumMax As Integer = 9999
        Dim PointsMax() As Integer = {VeryEasyMax, EasyMax, MediumMax}
        Dim Counts(PointsMax.GetUpperBound(0)) As Integer
        Dim Points As Integer

        For Index As Integer = 0 To QdsByLength.Length - 1
            ' Rewrites the score text in the header. An item moved from level 1 to level 0 has "20
            ' points" replaced by "10 points", and only exact occurrences of that text change.
            Dim OldPointsAmount As String = ((QdsByLength(Index).Points + 1) * QuesJeopardyBonusMax).ToString & " points"
            Dim NewPointsAmount As String = ((Points + 1) * QuesJeopardyBonusMax).ToString & " points"
            TempQds(Index) = QdsByLength(Index)
            TempQds(Index).Points = Points
            TempQds(Index).Header = TempQds(Index).Header.Replace(OldPointsAmount, NewPointsAmount)
            TempQds(Index).SaveMe = True
            Counts(Points) += 1
            ' Once a level reaches its quota, the following items move to the next level; the
            ' Medium quota of 9999 keeps the rest at level 2.
            If Counts(Points) = PointsMax(Points) Then
                Points += 1 ' Change to next max
            End If
        Next

        ' Shows the resulting tally as a side effect before returning.
        QuesPointsCountAG(TempQds)

        Return TempQds
    End Function
    ''' <summary>
    ''' Counts the words left after BracketsDelete with "[]". AG gives level 0 for up to 9 words, 1
    ''' for 10 to 20 and 2 above that. PH uses 4 and 15 as the limits, and any other code falls
    ''' through to the Integer default of 0.
    ''' </summary>
    Public Function QuesPointsCalcAG_ByWords(ByVal Arg As String) As Integer
        Arg = ModCommon.BracketsDelete("[]", Arg)
        Dim Words As Integer = ModCommon.StringWordCount(Arg)
        Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.AG
                Select Case Words
                    Case Is <= 9 : Return 0 ' Very_Easy
                    Case Is <= 20 : Return 1 ' Easy
                    Case Else : Return 2 ' Medium
                End Select
            Case EnumOrgcodex.PH
                Select Case Words
                    Case Is <= 4 : Return 0 ' Very_Easy
                    Case Is <= 15 : Return 1 ' Easy
                    Case Else : Return 2 ' Medium
                End Select
        End Select
    End Function
    ' Points----------------------------------------------------------

    Public Function QuesModdTag(ByVal Modd As EnumQuesModd) As String
        ' Returns the marker text that QuesSellistMods matches against QuesHeader; modifiers not
        ' listed, such as the BBX ones, get an empty string.
        Select Case Modd
            Case EnumQuesModd.AG_Statement : Return "STATEMENT"
            Case EnumQuesModd.AG_Scripture : Return "SCRIPTURE TEXT"
            Case EnumQuesModd.AG_ChapterAnalysis : Return "CHAPTER ANALYSIS"
            Case EnumQuesModd.AG_Application : Return "APPLICATION"
            Case EnumQuesModd.AG_MultiQ : Return "-PART QUESTION"
            Case EnumQuesModd.AG_MultiA : Return "-PART ANSWER"
            Case EnumQuesModd.AG_Complete : Return "COMPLETE"
            Case EnumQuesModd.UPCI_CrossReference : Return "CROSS REFERENCE"
            Case EnumQuesModd.FM_M : Return "-PT"
            Case EnumQuesModd.FM_S : Return "STATEMENT"
        End Select
        Return String.Empty
    End Function

    ' Ques - Modifiers-----------------------------------------------
#Region "Ques-Modifiers"
    ''' <summary>
    ''' Display text for the Title column of modifier rows; members not listed get an empty string.
    ''' </summary>
    Public Function QuesModdDescrip(ByVal Modd As EnumQuesModd) As String
        Dim Descrip As String = String.Empty
        Select Case Modd
            Case EnumQuesModd.BBX_2Part : Descrip = "2 Part"
            Case EnumQuesModd.BBX_2Answer : Descrip = "2 Answer"
            Case EnumQuesModd.BBX_3Answer : Descrip = "3 Answer"
            Case EnumQuesModd.BBX_Quotation : Descrip = "Quotation"
            Case EnumQuesModd.AG_Statement : Descrip = "Statement"
            Case EnumQuesModd.AG_Scripture : Descrip = "Scripture Text"
            Case EnumQuesModd.AG_ChapterAnalysis : Descrip = "Chapter Analysis"
            Case EnumQuesModd.AG_Application : Descrip = "Application"
            Case EnumQuesModd.AG_MultiQ : Descrip = "Multi-Part Q"
            Case EnumQuesModd.AG_MultiA : Descrip = "Multi-Part A"
            Case EnumQuesModd.AG_Complete : Descrip = "Complete Answer"
            Case EnumQuesModd.UPCI_CrossReference : Descrip = "Cross Reference"
            Case EnumQuesModd.FM_M : Descrip = "Multiple"
            Case EnumQuesModd.FM_S : Descrip = "Statement/Question"
        End Select
        Return Descrip
    End Function

    ''' <summary>
    ''' The file name is "TuboBBX_", the member name and the dotted png extension. Blank puts
    ''' "_Blank" before every dot, so "TuboBBX_Bonus.png" becomes "TuboBBX_Bonus_Blank.png".
    ''' </summary>
    Public Function QuesImageTubo(ByVal Tubo As EnumQuesTubo, ByVal Blank As Boolean) As String
        Dim Temp As String
        Temp = "TuboBBX_" & Tubo.ToString & ModCommon.ExtWithDot(ModCommon.EnumExt.png)
        If Blank Then Temp = Temp.Replace(".", "_Blank.")
        Return Temp
    End Function
    ''' <summary>
    ''' The file name is "PartsBBX_", the member name and the dotted png extension, with no blank
    ''' variant.
    ''' </summary>
    Public Function QuesImageParts(ByVal Parts As EnumQuesParts) As String
        Return "PartsBBX_" & Parts.ToString & ModCommon.ExtWithDot(ModCommon.EnumExt.png)
    End Function
#End Region

End Module
