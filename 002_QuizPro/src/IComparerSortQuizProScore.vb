''' <summary>
''' Orders StructQuizProScore values for any sort that takes an IComparer, using the key chain
''' picked by the EnumSortOrder given at construction. Compare casts both arguments, tries that
''' order's keys in turn and returns the first difference.
''' </summary>
Friend Class IComparerSortQuizProScore : Implements IComparer
    ''' <summary>
    ''' Set only by the constructor, so each instance keeps one sort order.
    ''' </summary>
    Private SortOrder As EnumSortOrder
    Sub New(ByVal InSortOrder As EnumSortOrder)
        SortOrder = InSortOrder
    End Sub

    Private Function Compare(
ByVal InX As Object, ByVal InY As Object) As Integer _
        Implements IComparer.Compare

        Dim X As StructQuizProScore = CType(InX, StructQuizProScore)
        Dim Y As StructQuizProScore = CType(InY, StructQuizProScore)

        ' Starts at 0, so records equal on every key, or a SortOrder with no Case below, compare
        ' as equal.
        Dim lResult As Integer
        Select Case SortOrder
            Case EnumSortOrder.QuizProScoreByWho
                ' The first differing key decides: with the same CompetitionId but Orgcode 2
                ' against 5, the result is negative and later keys are skipped.
                If X.CompetitionId <> Y.CompetitionId Then
                    lResult = X.CompetitionId.CompareTo(Y.CompetitionId)
                ElseIf X.Orgcode <> Y.Orgcode Then
                    lResult = X.Orgcode.CompareTo(Y.Orgcode)
                ElseIf X.Person <> Y.Person Then
                    lResult = X.Person.CompareTo(Y.Person)
                ElseIf X.Who <> Y.Who Then
                    lResult = X.Who.CompareTo(Y.Who)
                ElseIf X.ScoreCalc <> Y.ScoreCalc Then
                    lResult = X.ScoreCalc.CompareTo(Y.ScoreCalc)
                End If

            Case EnumSortOrder.QuizProScoreByHigh
                If X.CompetitionId <> Y.CompetitionId Then
                    lResult = X.CompetitionId.CompareTo(Y.CompetitionId)
                ElseIf X.ScoreCalc <> Y.ScoreCalc Then
                    lResult = X.ScoreCalc.CompareTo(Y.ScoreCalc)
                End If
        End Select

        Return lResult
    End Function
End Class
