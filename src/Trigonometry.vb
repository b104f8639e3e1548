Module Trigonometry
    Public Function StableLogCosh(ByVal x As Double) As Double
        Throw New NotImplementedException("SKELETON")
    End Function
End Module
