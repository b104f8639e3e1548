''' <summary>
''' Sorts of a single array.
''' </summary>
Module mSort2
    ''' <summary>
    ''' Sorts InArray ascending from LowerInd to UpperInd in place, by mMathStat.QuickSort.
    ''' </summary>
    Public Sub QuickSortA(ByRef InArray As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer)
        mMathStat.QuickSort(InArray, LowerInd, UpperInd)
    End Sub
End Module
