''' <summary>
''' Lists questions (PublicQds) one per row: set (with PublicShowSetInfo), number, reference,
''' question and answer. View, the only action, only shows them.
''' </summary>
Friend Class FrmQuesList
    Public PublicAction As ModQues.EnumQuesListAction
    Public PublicQds() As ModQues.StructQuesQd
    Public PublicShowSetInfo As Boolean

    Private Sub FrmQuesList_Load(sender As Object, e As EventArgs) Handles Me.Load
        FrmInit(Me, My.Resources.QuesList_16, Nothing, PanBar, {ButExClose})
        ' The Set column is added only when PublicShowSetInfo is true, and the same flag is passed
        ' to QuesIndexData for each row.
        If PublicShowSetInfo Then LsvColAdd(LsvExQues, ModQues.ColNameQuesSet, "Set", 40, HorizontalAlignment.Right, "", False)
        LsvColAdd(LsvExQues, ModQues.ColNameQuesNbr, "Nbr", 40, HorizontalAlignment.Right, "", False)
        LsvColAdd(LsvExQues, ModQues.ColNameQuesRef, "Ref", 80, HorizontalAlignment.Left, "", False)
        LsvColAdd(LsvExQues, ModQues.ColNameQuesQues, "Question", 400, HorizontalAlignment.Left, "", False)
        LsvColAdd(LsvExQues, ModQues.ColNameQuesAnswer, "Answer", 200, HorizontalAlignment.Left, "", False)
        ' A single Qi is created once and passed to QuesIndexData for every question.
        Dim Qi As New ModQues.StructQuesQi
        ' When PublicQds is Nothing, the list stays empty instead of failing.
        If PublicQds IsNot Nothing Then
            For Each Qd As ModQues.StructQuesQd In PublicQds
                Dim Item As ListViewItem = LsvItemAdd(LsvExQues)
                ModQues.QuesIndexData(Item, Qd, Qi, PublicShowSetInfo)
            Next
        End If
        ' Initialized is set only after all columns and rows have been added.
        LsvExQues.Initialized = True
    End Sub
End Class
