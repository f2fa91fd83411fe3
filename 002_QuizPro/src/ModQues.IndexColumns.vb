' Fills the question index list view. A set of column-name constants identifies the columns, and
' QuesIndexData writes one row by matching each column's Name against those constants. Row values
' come from the question data (Qd), the index settings (Qi) and the organization code in
' ModInfo.Orgcodex. Each column gets display text and an optional image key. The "SortX" columns
' get fixed-width text keys, so rows order correctly when compared as strings. The item must
' already belong to a ListView, because the columns and Item.Index are read from it.
Option Explicit On
Option Infer Off

Partial Module ModQues
   ''' <summary>
   ''' These strings are compared against ColumnHeader.Name in QuesIndexData, so a column only gets
   ''' data if its Name equals one of these values exactly; each "SortX" name pairs with a display
   ''' column and carries a zero-padded key for string sorting.
   ''' </summary>
   Public Const ColNameQuesParts = "Parts"
   Public Const ColNameQuesPartsSortX = "PartsSortX"
   Public Const ColNameQuesTubo = "Tubo"
   Public Const ColNameQuesTuboSortX = "TuboSortX"
   Public Const ColNameQuesKindSortX = "KindSortX"
   Public Const ColNameQuesCategorySortX = "CategorySortX"
   Public Const ColNameQuesCategoryDescrip = "CategoryDescrip"
   Public Const ColNameQuesStatus = "Status"
   Public Const ColNameQuesDateTimeCreated = "DateTimeCreated"
   Public Const ColNameQuesDateTimeModified = "DateTimeModified"
   Public Const ColNameQuesRef = "Ref"
   Public Const ColNameQuesRefSortX = "RefSortX"
   Public Const ColNameQuesRefLow = "RefLow"
   Public Const ColNameQuesRefLowSortX = "RefLowSortX"
   Public Const ColNameQuesRefHigh = "RefHigh"
   Public Const ColNameQuesRefHighSortX = "RefHighSortX"
   Public Const ColNameQuesBlockx = "Blockx"
   Public Const ColNameQuesBreakdownxs = "Breakdownxs"
   Public Const ColNameQuesReview = "Review"
   Public Const ColNameQuesBatchKey = "BatchKey"
   Public Const ColNameQuesTournKey = "TournKey"
   Public Const ColNameQuesSet = "Set"
   Public Const ColNameQuesSetSortX = "SetSortX"
   Public Const ColNameQuesNbr = "Nbr"
   Public Const ColNameQuesNbrSortX = "NbrSortX"
   Public Const ColNameQuesUsedCount = "UsedCount"
   Public Const ColNameQuesHeader = "Header"
   Public Const ColNameQuesAnswer = "Answer"
   Public Const ColNameQuesAuthor = "Author"

   ' some important text
   Public Const QuesTwoPartTagBbx = "Two-Part"

#Region "Format Question Index Columns"

   '**************************************************************************************************
   '  Routine:  QuesIndexData
   '      Given a Question Index ListviewItem and the column name it derives the correct data from
   '     the Question Data
   '
   '  In:   Item        the listviewitem
   '         Qd          the Question Data from which to get the specific data
   '         Qi          the Question Index data structure
   '         SetFlag     flag indicating whether question sets are used
   '
   '  Out:  Item      a newly generated listviewitem
   '
   '**************************************************************************************************
   ''' <summary>
   ''' Generates a Question Index ListView row for the given listviewitem based upon the Questiondata and column name.
   ''' </summary>
   ''' <param name="Item"></param>
   ''' <param name="Qd"></param>
   ''' <param name="Qi"></param>
   ''' <param name="SetFlag"></param>
   Public Sub QuesIndexData(ByRef Item As ListViewItem, ByVal Qd As StructQuesQd, ByVal Qi As StructQuesQi, ByVal SetFlag As Boolean)
      Dim DataText As String = ""
      Dim ImageKey As String = ""
      Dim Breakdownx As Integer = 0
      Dim Tubo As EnumQuesTubo = QuesQdTubo(Qd)
      ' Shared set/number key used by several sort columns, e.g. Setx 3 and Nbr 12 give
      ' "003-0012".
      Dim SetNbrSortx As String = Qd.Setx.ToString("000") + "-" + Qd.Nbr.ToString("0000")
      Dim BBX_ As String = ""

      ' The "BBX_" prefix is only used for BBX and GRHB, and only inside the Rating and Difficulty
      ' image keys, so those organizations can get their own image sets.
      Select Case ModInfo.Orgcodex
         Case EnumOrgcodex.BBX, EnumOrgcodex.GRHB
            BBX_ = "BBX_"
         Case Else
            ' do nothing
      End Select

      ' One pass per column of the owning ListView; each column's text and image are written at
      ' the end of its pass, whether or not a case matched.
      For Each Column As ColumnHeader In Item.ListView.Columns
         ' Reset on every column so a column whose name matches no case gets empty text and no
         ' image rather than the previous column's values.
         DataText = ""
         ImageKey = ""
         Select Case Column.Name
            Case ColNameQuesAuthor
               DataText = Qd.Author
            ' Key width depends on the organization: three digits for BBX, GRHB and JBQ, four
            ' otherwise, so Key 7 shows "007" or "0007".
            Case Is = "Key"
               Select Case ModInfo.Orgcodex
                  Case EnumOrgcodex.BBX, EnumOrgcodex.GRHB
                     DataText = Qd.Key.ToString("000")
                  Case EnumOrgcodex.JBQ
                     DataText = Qd.Key.ToString("000")
                  Case EnumOrgcodex.BQF
                     DataText = Qd.Key.ToString("0000")
                  Case Else
                     DataText = Qd.Key.ToString("0000")
               End Select
            Case Is = "Guid"
               DataText = Qd.Guid.ToString()
            Case Is = "GuidUsedCount"
               DataText = Qd.GuidUsedCount.ToString()

            Case Is = ColNameQuesDateTimeCreated
               ' Invariant culture and a fixed year-first pattern with seven fractional digits
               ' make the text sort chronologically as a plain string.
               DataText = Qd.DateTimeCreated.ToString("yyyy/MM/dd HH:mm:ss.fffffff", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Case Is = ColNameQuesDateTimeModified
               DataText = Qd.DateTimeModified.ToString("yyyy/MM/dd HH:mm:ss.fffffff", System.Globalization.DateTimeFormatInfo.InvariantInfo)

            Case Is = ColNameQuesError
               ' The image key is the column name followed by the error level, so each level maps
               ' to its own image.
               ImageKey = ColNameQuesError + CStr(Qd.ErrorLevel)
               DataText = CStr(Qd.ErrorLevel)
            Case Is = ColNameQuesStatus
               DataText = CStr(Qd.Status)
               ImageKey = ColNameQuesStatus + Qd.Status.ToString()

            Case Is = ColNameQuesBatchKey
               ' A batch key of zero or less leaves the cell blank instead of showing "0".
               If Qd.BatchKey > 0 Then DataText = Qd.BatchKey.ToString()
            Case Is = ColNameQuesTournKey
               If Qd.TournKey > 0 Then DataText = Qd.TournKey.ToString()

            Case Is = ColNameQuesSet
               ' A set of zero or less leaves the cell blank.
               If Qd.Setx > 0 Then DataText = Qd.Setx.ToString()
            Case Is = ColNameQuesSetSortX, ColNameQuesNbrSortX
               ' Appends the two-digit Tubo value, e.g. set 3, number 12, Tubo 1 gives
               ' "003-0012-01".
               DataText = SetNbrSortx + "-" + Val(Tubo).ToString("00")
            Case Is = ColNameQuesNbr
               DataText = QuesNbrDisplay(Qi, Qd, Item.Index, SetFlag, False)

            Case Is = ColNameQuesKindSortX, ColNameQuesCategorySortX
               ' Kind, category and low reference in fixed width, e.g. Kind 2, Category 5, RefxLow
               ' 123 gives "02-05-0123".
               DataText = Qd.Kind.ToString("00") + "-" + Qd.Category.ToString("00") + "-" + Qd.RefxLow.ToString("0000")

            Case Is = ColNameSellistListid
               ' Tubo is shown as an absolute value, then the list id is added, then the
               ' set/number key. For example, Tubo 1, Listid 4, set 3, number 12 gives
               ' "01.04-003-0012".
               DataText = Math.Abs(CInt(Tubo)).ToString("00") + "."
               If Tubo = EnumQuesTubo.Bonus Then
                  ' For a Bonus row with no list id, or whose list id maps to no positive
                  ' category, no middle part is added, so the text has nothing between the dot and
                  ' the dash.
                  If Qd.Listid <> 0 Then
                     ' when Bonus, category = sellist.listid
                     Dim BBX_BonusCategory As EnumQuesCategoryBBX = QuesCategoryFromListid(Qd.Listid)
                     If BBX_BonusCategory > 0 Then
                        ImageKey = QuesImageCategory(Qd.Kind, BBX_BonusCategory)
                        DataText = DataText + Val(BBX_BonusCategory).ToString("00")
                     End If
                  End If
               Else
                  ImageKey = ListidImageKey(Qd.Listid)
                  DataText = DataText + Val(Qd.Listid).ToString("00")
               End If
               DataText = DataText + "-" + SetNbrSortx

            Case Is = "ListidSortX"
               ' The raw list id is assigned without padding.
               DataText = Qd.Listid

            Case Is = "Listid2"
               ' Only Bonus rows show a second category; every other Tubo leaves this column
               ' blank.
               If Tubo = EnumQuesTubo.Bonus Then
                  If Qd.Listid2 <> 0 Then
                     ' when Bonus, category2 = sellist2.listid
                     Dim BBX_BonusCategory As EnumQuesCategoryBBX = QuesCategoryFromListid(Qd.Listid2)
                     If BBX_BonusCategory > 0 Then
                        ImageKey = QuesImageCategory(Qd.Kind, BBX_BonusCategory)
                        DataText = DataText + Val(BBX_BonusCategory).ToString("00")
                     End If
                  End If
               End If

            Case Is = "Listid2SortX"
               DataText = Qd.Listid2

            Case Is = ColNameQuesParts
               ' save to index so can display quickly
               If Qd.Question.Contains(QuesTwoPartTagBbx) Then
                  ImageKey = QuesImageParts(EnumQuesParts.TwoPart)
                  DataText = "2"
               End If

            Case Is = ColNameQuesPartsSortX
               ' A two-part question sorts first ("0"), then tossups ("1"), then the rest ("2").
               If (Qd.Question.Contains(QuesTwoPartTagBbx)) Then
                  DataText = "0"
               ElseIf Tubo = EnumQuesTubo.Tossup Then
                  DataText = "1"
               Else
                  DataText = "2"
               End If

            ' The text is the absolute Tubo value, while the image is chosen from the Tubo itself.
            Case Is = ColNameQuesTubo
               ImageKey = QuesImageTubo(Tubo, False)
               DataText = Math.Abs(CInt(Tubo)).ToString("0")

            Case Is = ColNameQuesTuboSortX
               ' Tubo first, then the set/number key, e.g. Tubo 1, set 3, number 12 gives
               ' "1-003-0012".
               DataText = Math.Abs(CInt(Tubo)).ToString("0") + "-" + SetNbrSortx

            Case Is = ColNameQuesPoints
               ' For BBX and GRHB, points are shown only on Bonus rows; every other organization
               ' shows them on all rows.
               Dim ShowPoints As Boolean = False
               Select Case ModInfo.Orgcodex
                  Case EnumOrgcodex.BBX, EnumOrgcodex.GRHB
                     If Tubo = EnumQuesTubo.Bonus Then
                        ShowPoints = True
                     End If
                  Case Else
                     ShowPoints = True
               End Select
               If ShowPoints Then
                  ImageKey = QuesImagePoints(Qd.Points)
                  DataText = CStr(Qd.Points)
               End If

            Case Is = "Kind"
               ImageKey = QuesImageKind(Qd.Kind)
               ' The text is built as a sort key (Tubo, kind, then set/number), e.g.
               ' "01.02-003-0012", while the image carries the visible kind.
               DataText = Math.Abs(CInt(Tubo)).ToString("00") + "." + Qd.Kind.ToString("00") + "-" + SetNbrSortx

            Case Is = ColNameQuesCategory
               ImageKey = QuesImageCategory(Qd.Kind, Qd.Category)
               ' The category is padded and followed by the set/number key, so rows in one
               ' category keep set/number order.
               DataText = Qd.Category.ToString("00") + "-" + SetNbrSortx

            Case Is = ColNameQuesCategoryDescrip
               ' Other organizations always get the category title.
               Select Case ModInfo.Orgcodex
                  Case EnumOrgcodex.CMA
                     ' CMA shows a category title only for the Interrogative and Multiple Answer kinds.
                     Select Case Qd.Kind
                        Case EnumQuesKindCMA.I_Interrogative, EnumQuesKindCMA.M_Multiple_Answer
                           DataText = QuesCategoryTitle(ModInfo.Orgcodex, 0, Qd.Category, False, False)
                     End Select
                  Case Else
                     DataText = QuesCategoryTitle(ModInfo.Orgcodex, 0, Qd.Category, False, False)
               End Select

            ' These columns are named after enum members, and each shows an image only when the
            ' matching flag on the question is set. FM_M is set when the question has more than
            ' one part.
            Case Is = EnumQuesModd.AG_Statement.ToString, EnumQuesModd.AG_Scripture.ToString, EnumQuesModd.AG_Application.ToString, EnumQuesModd.AG_Complete.ToString,
                     EnumQuesModd.AG_ChapterAnalysis.ToString, EnumQuesModd.UPCI_CrossReference.ToString, EnumQuesModd.FM_M.ToString,
                     EnumQuesModd.FM_S.ToString
               ' check modded column values
               Select Case Column.Name
                  Case EnumQuesModd.AG_Statement.ToString
                     If Qd.ModdCheck(EnumQuesModd.AG_Statement) Then ImageKey = QuesImageModd(EnumQuesModd.AG_Statement)
                  Case EnumQuesModd.AG_Scripture.ToString
                     If Qd.ModdCheck(EnumQuesModd.AG_Scripture) Then ImageKey = QuesImageModd(EnumQuesModd.AG_Scripture)
                  Case EnumQuesModd.AG_Application.ToString
                     If Qd.ModdCheck(EnumQuesModd.AG_Application) Then ImageKey = QuesImageModd(EnumQuesModd.AG_Application)
                  Case EnumQuesModd.AG_Complete.ToString
                     If Qd.ModdCheck(EnumQuesModd.AG_Complete) Then ImageKey = QuesImageModd(EnumQuesModd.AG_Complete)
                  Case EnumQuesModd.AG_ChapterAnalysis.ToString
                     If Qd.ModdCheck(EnumQuesModd.AG_ChapterAnalysis) Then ImageKey = QuesImageModd(EnumQuesModd.AG_ChapterAnalysis)
                  Case EnumQuesModd.FM_M.ToString
                     If Qd.XPartsQ > 1 Then ImageKey = QuesImageModd(EnumQuesModd.FM_M)
                  Case EnumQuesModd.FM_S.ToString
                     If Qd.ModdFM_S Then ImageKey = QuesImageModd(EnumQuesModd.FM_S)
                  Case EnumQuesModd.UPCI_CrossReference.ToString
                     If Qd.ModdUPCI_CrossReference Then ImageKey = QuesImageModd(EnumQuesModd.UPCI_CrossReference)
               End Select
               ' Flagged rows get text "1", so flagged and unflagged rows sort apart. Unflagged
               ' rows get the "Blank" image key instead of none.
               If (ImageKey <> "") Then
                  DataText = "1"
               Else
                  ImageKey = "Blank"
               End If

            Case Is = ColNameQuesRefLow
               DataText = RefxFormat(Qd.RefxLow, 0, EnumRefStyle.Mini)

            Case Is = ColNameQuesRefLowSortX
               ' A question with no low reference gets "9999-9999", so it sorts after any
               ' four-digit reference pair.
               If (Qd.RefxLow = 0) Then
                  DataText = "9999-9999"
               Else
                  DataText = Qd.RefxLow.ToString("0000") + "-" + Qd.RefxHigh.ToString("0000")
               End If

            Case Is = ColNameQuesRefHigh
               DataText = RefxFormat(Qd.RefxHigh, 0, EnumRefStyle.Mini)

            Case Is = ColNameQuesRefHighSortX
               If (Qd.RefxHigh = 0) Then
                  DataText = "9999-9999"
               Else
                  ' The high reference comes first here, so this column orders rows by their upper
                  ' bound and then by their lower bound.
                  DataText = Qd.RefxHigh.ToString("0000") + "-" + Qd.RefxLow.ToString("0000")
               End If

            Case Is = ColNameQuesRef
               Select Case ModInfo.Orgcodex
                  Case EnumOrgcodex.BBX, EnumOrgcodex.GRHB, EnumOrgcodex.FM
                     DataText = RefxFormat(Qd.RefxLow, Qd.RefxHigh, EnumRefStyle.Mini)
                  Case EnumOrgcodex.JBQ
                     ' JBQ shows the question key with a "#" prefix instead of a reference.
                     DataText = "#" + Qd.Key.ToString
                  Case Else
                     ' Other organizations show a reference only when a high reference exists.
                     If (Qd.RefxHigh > 0) Then
                        DataText = RefxFormat(Qd.RefxLow, Qd.RefxHigh, EnumRefStyle.Mini)
                     End If
               End Select

            Case Is = ColNameQuesRefSortX
               ' The check here is on RefxHigh, unlike the low-reference sort column, which checks
               ' RefxLow.
               If (Qd.RefxHigh = 0) Then
                  DataText = "9999-9999"
               Else
                  DataText = Qd.RefxLow.ToString("0000") + "-" + Qd.RefxHigh.ToString("0000")
               End If

            Case Is = ColNameQuesBlockx
               ' A stored block number wins when positive. Otherwise blocks are derived from each
               ' reference found in the question text, de-duplicated, sorted and joined, so
               ' references in blocks 3, 1 and 3 give "1,3".
               If (Qd.Blockx > 0) Then
                  DataText = Qd.Blockx.ToString()
               Else
                  Dim BlockxList As New List(Of Integer)
                  Dim RefxsList As List(Of Integer) = QuesRefxsGet(Qd.Question)
                  If RefxsList.Count > 0 Then
                     For Each Refx As Integer In RefxsList
                        Dim Blockx As Integer = BlockxFromRefx(Refx)
                        If Not BlockxList.Contains(Blockx) Then BlockxList.Add(Blockx)
                     Next
                     BlockxList.Sort()
                     For Each Blockx As Integer In BlockxList
                        StringAddDelim(DataText, ",") : DataText += Blockx.ToString()
                     Next
                  End If
               End If

            Case Is = ColNameQuesReview
               ' This column only sets an image; its text stays empty.
               If (QuesReview(Qi.Range, Qd.RefxLow)) Then
                  ImageKey = ColNameQuesReview
               End If

            Case Is = ColNameQuesBreakdownxs
               Dim BreakdownList As New List(Of Integer)
               ' Breakdown indices are collected from the low verse, and from the high verse when
               ' it differs. Either verse may have none.
               If TextData.Verses(Qd.RefxLow)._Breakdownxs IsNot Nothing Then BreakdownList.AddRange(TextData.Verses(Qd.RefxLow)._Breakdownxs)
               If Qd.RefxLow <> Qd.RefxHigh Then
                  If TextData.Verses(Qd.RefxHigh)._Breakdownxs IsNot Nothing Then BreakdownList.AddRange(TextData.Verses(Qd.RefxHigh)._Breakdownxs)
               End If
               ' Sorting puts duplicate indices next to each other. Comparing each index with the
               ' previous one then writes each description only once.
               BreakdownList.Sort()
               For Each BreakdownxItem As Integer In BreakdownList
                  ' Breakdowns that have no references are skipped. Each description written is
                  ' followed by a space.
                  If (TextData.Breakdowns(BreakdownxItem).Refxs.Count > 0) Then
                     If BreakdownxItem <> Breakdownx Then
                        DataText += TextData.Breakdowns(BreakdownxItem).Description + " "
                        Breakdownx = BreakdownxItem
                     End If
                  End If
               Next

            Case Is = ColNameQuesHeader
               ' A missing header is treated as empty, and tildes are removed.
               DataText = If(Qd.Header, "").Replace("~", "")

            Case Is = ColNameQuesQues
               Dim Ques As String
               ' Jeopardy segments show the header in the question column instead of the question
               ' text.
               If (Qi.Segs = EnumQuesSegs.Jeopardy) Then
                  Ques = If(Qd.Header, "")
               Else
                  Ques = Qd.Question
               End If
               ' Text containing this marker character is first passed through RtzFormatStrip.
               If Ques.Contains("├") Then
                  Ques = RtzFormatStrip(Ques)
               End If

               Select Case ModInfo.Orgcodex
                  Case EnumOrgcodex.BBX, EnumOrgcodex.GRHB
                     ' For BBX and GRHB, the text is passed through Truncate with vbLf.
                     Ques = Truncate(Ques, vbLf, "")
                  Case EnumOrgcodex.JBQ
                     ' For JBQ, slashes and the literal "QUOTATION QUESTION. " prefix are removed.
                     Ques = Ques.Replace("/", "")
                     Ques = Ques.Replace("QUOTATION QUESTION. ", "")
                  Case Else
                     ' leave as is
               End Select

               DataText = Ques

            Case Is = ColNameQuesAnswer
               DataText = Qd.Answer

            Case Is = ColNameQuesLevel
               DataText = Qd.Level.ToString()
            Case Is = ColNameQuesRating
               ' The image key joins the column name, the optional "BBX_" prefix and the value, so
               ' Rating 3 under BBX uses ColNameQuesRating + "BBX_3".
               ImageKey = ColNameQuesRating + BBX_ + Qd.Rating.ToString
               DataText = Qd.Rating.ToString
            Case Is = ColNameQuesDifficulty
               ' The Difficulty column shows the question's Speed value and uses the same prefix
               ' scheme for its image key.
               ImageKey = ColNameQuesDifficulty + BBX_ + Qd.Speed.ToString
               DataText = Qd.Speed.ToString
            Case Is = ColNameQuesUsedCount
               ' Padded to three digits so counts up to 999 sort correctly as text.
               DataText = Qd.UsedCount.ToString("000")
         End Select

         ' Writes this column's text and image into the subitem at the column's index; a column
         ' that matched nothing is still written, with empty values.
         LsvSubitem(Item, Column.Index, DataText, ImageKey)
      Next

      ' Saved so that can later use item.tag to retrieve the qd
      Item.Tag = Qd.Key.ToString()

   End Sub

#End Region

End Module
