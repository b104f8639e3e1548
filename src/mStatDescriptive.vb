Module mStatDescriptive
    ''' <summary>
    ''' OutMean(i) becomes the mean of variable i over the NumCase cases. Variables are the
    ''' columns of InMat when bVarInCol, else its rows: {{1,2},{3,4},{5,6}} gives 3, 4 by columns
    ''' (NumVar 2, NumCase 3) and 1.5, 3.5, 5.5 by rows (NumVar 3, NumCase 2). OutMean must hold
    ''' NumVar items.
    ''' </summary>
    Public Sub GetMultMean(ByRef InMat(,) As Double, ByRef OutMean() As Double, ByVal NumVar As Long, ByVal NumCase As Long, Optional ByVal bVarInCol As Boolean = True)
        Dim i, k As Long
        Dim Sum As Double
        For i = 0 To NumVar - 1
            Sum = 0
            For k = 0 To NumCase - 1
                Sum += If(bVarInCol, InMat(k, i), InMat(i, k))
            Next k
            OutMean(i) = Sum / NumCase
        Next i
    End Sub
End Module
