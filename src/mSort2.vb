''' <summary>
''' Sorts of a single array.
''' </summary>
Module mSort2
    ''' <summary>
    ''' Sorts InArray ascending from LowerInd to UpperInd in place, by quicksort on the middle
    ''' element.
    ''' </summary>
    Public Sub QuickSortA(ByRef InArray As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer)
        Dim First, Lst As Integer
        Dim PivotVal, temp_swap As Object
        Do While LowerInd < UpperInd
            First = LowerInd
            Lst = UpperInd
            PivotVal = InArray((LowerInd + UpperInd) \ 2)
            Do While First <= Lst
                Do While InArray(First) < PivotVal
                    First = First + 1
                Loop
                Do While InArray(Lst) > PivotVal
                    Lst = Lst - 1
                Loop
                If First <= Lst Then
                    temp_swap = InArray(First)
                    InArray(First) = InArray(Lst)
                    InArray(Lst) = temp_swap
                    First = First + 1
                    Lst = Lst - 1
                End If
            Loop
            ' The smaller part is sorted by recursion and the larger one by the loop.
            If Lst - LowerInd < UpperInd - First Then
                QuickSortA(InArray, LowerInd, Lst)
                LowerInd = First
            Else
                QuickSortA(InArray, First, UpperInd)
                UpperInd = Lst
            End If
        Loop
    End Sub
End Module
