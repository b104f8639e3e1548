Module mRanking
    ''' <summary>
    ''' The 1-based rank of each X(i) among all of X, kept in X's own order; tied values share the
    ''' mean of the ranks they cover. Example: 10, 30, 20, 20 gives 1, 4, 2.5, 2.5. Ties are exact
    ''' equality, as a Dictionary key compares them.
    ''' </summary>
    Public Function RankingWithTiesUsingDict(ByVal X() As Double) As Double()
        ' First the count of each value, then, walking the values upward, each count is replaced
        ' by its mean rank: c values above Below values take ranks Below + 1 .. Below + c.
        Dim Rank As New Dictionary(Of Double, Double)
        For Each v As Double In X
            Rank(v) = If(Rank.ContainsKey(v), Rank(v), 0) + 1
        Next
        Dim Below As Double = 0
        For Each v As Double In Rank.Keys.OrderBy(Function(k) k).ToList()
            Dim c As Double = Rank(v)
            Rank(v) = Below + (c + 1) / 2
            Below += c
        Next
        Return X.Select(Function(v) Rank(v)).ToArray()
    End Function
End Module
