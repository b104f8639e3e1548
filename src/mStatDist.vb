Module mStatDist
    Public Function FArea(ByVal DF1 As Double, ByVal DF2 As Double, ByVal F As Double) As Double
        Throw New NotImplementedException("SKELETON")
    End Function
    Public Function ChiSqd(ByVal DF As Double, ByVal x As Double) As Double
        Throw New NotImplementedException("SKELETON")
    End Function
    Public Function LnGamma(ByVal x As Double) As Double
        Throw New NotImplementedException("SKELETON")
    End Function
    Public Sub SNKTestVar(ByRef varArray() As Double, ByRef DFArray() As Integer, ByVal ArraySize As Integer, ByRef sOut As String)
        Throw New NotImplementedException("SKELETON")
    End Sub
End Module
