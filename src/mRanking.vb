Module mRanking
    Public Function RankingWithTiesUsingDict(ByVal X() As Double) As Double()
        Throw New NotImplementedException("SKELETON")
    End Function
End Module
