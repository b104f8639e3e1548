Module mStatDescriptive
    Public Sub GetMultMean(ByRef InMat(,) As Double, ByRef OutMean() As Double, ByVal NumVar As Integer, ByVal NumCase As Integer, Optional ByVal bVarInCol As Boolean = True)
        Throw New NotImplementedException("SKELETON")
    End Sub
End Module
