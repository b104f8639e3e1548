Imports System.Math
Partial Module XuSortRank


    ''' <summary>
    ''' Divides array into two subarrays by swapping elements so all elements
    ''' of the first subarray are smaller then the middle element and all elements
    ''' of the second subarray are bigger then the middle element. Middle element
    ''' is chosen from [LowerInd], the middle and [UpperInd]. The index of the middle element is returned
    ''' </summary>
    ''' <param name="LowerInd">The Lower index of the subarray being divided</param>
    ''' <param name="UpperInd">The Upper index of the subarray being divided</param>
    ''' <param name="Array1">An array which elements are compared to perform the division and swapped when the division</param>
    ''' <param name="Array2">An array which elements are just swapped when Array1 elements are swapped</param>
    ''' <param name="Array3">An array which element are just swapped when Array1 elements are swapped</param>
    ''' <param name="Array4">An array which element are just swapped when Array1 elements are swapped</param>
    ''' <param name="Array5">An array which element are just swapped when Array1 elements are swapped</param>
    ''' <returns>the index of the element in the divided arrays after swapped so they were in the right order</returns>
    Private Function Split4QSort5A(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByRef Array4 As Object, ByRef Array5 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer) As Integer
        ' LowerInd must not exceed UpperInd, because with First above Lst the outer loop never
        ' reaches First = Lst and does not end. Every array must accept all indexes from LowerInd
        ' to UpperInd. Equal indexes return LowerInd with nothing moved.
        Dim temp_swap2 As Object, temp_swap3 As Object, temp_swap4 As Object, temp_swap5 As Object
        Dim First As Integer, Lst As Integer, Mid As Integer
        Dim PivotVal As Object
        '***********************************************

        'Picks the pivot and places it in first element
        '***********************************************

        First = LowerInd
        Lst = UpperInd

        ' CInt rounds halves to even, so for an odd span the middle may fall on either neighbour.
        ' For example, 2 and 5 give 3.5, which rounds to 4, while 1 and 4 give 2.5, which rounds
        ' to 2. Either way Mid stays between First and Lst.
        Mid = CInt((First + Lst) / 2)
        Dim PivotInd As Integer
        ' Lst or Mid is taken only when Array1(First) is at least as large as both and the chosen
        ' key lies between the other two; in every other case the pivot stays at First. Both sides
        ' of And are always evaluated.
        If Array1(First) >= Array1(Lst) And Array1(Lst) >= Array1(Mid) Then
            PivotInd = Lst
        ElseIf Array1(First) >= Array1(Mid) And Array1(Mid) >= Array1(Lst) Then
            PivotInd = Mid
        Else
            PivotInd = First
        End If
        PivotVal = Array1(PivotInd)

        ' The pivot row is lifted out: its key goes to PivotVal, its companion values go to the
        ' temp variables, and the row at First is copied into its slot. From here on exactly one
        ' slot holds a stale copy, the hole, and it starts at First. When PivotInd equals First
        ' these copies change nothing.
        Array1(PivotInd) = Array1(First)
        temp_swap2 = Array2(PivotInd)
        Array2(PivotInd) = Array2(First)
        temp_swap3 = Array3(PivotInd)
        Array3(PivotInd) = Array3(First)
        temp_swap4 = Array4(PivotInd)
        Array4(PivotInd) = Array4(First)
        temp_swap5 = Array5(PivotInd)
        Array5(PivotInd) = Array5(First)

        '***********************************************
        'Splits the array in two subarrays

        Do Until First = Lst
            ' Keys equal to the pivot are skipped from both ends, so equal keys may end up on
            ' either side of it.
            Do While First < Lst And Array1(Lst) >= PivotVal
                Lst = Lst - 1
            Loop
            If First < Lst Then
                ' Fills the hole at First with a key below the pivot, and the hole moves to Lst.
                ' Every companion array must be copied in the same step, or rows fall out of line.
                Array1(First) = Array1(Lst)

                Array2(First) = Array2(Lst)
                Array3(First) = Array3(Lst)
                Array4(First) = Array4(Lst)
                Array5(First) = Array5(Lst)

                ' The slot just filled holds a settled key, so the scan from the left starts after
                ' it.
                First = First + 1
                Do While First < Lst And Array1(First) <= PivotVal
                    First = First + 1
                Loop
                If First < Lst Then
                    ' Fills the hole at Lst with a key above the pivot, and the hole moves back to
                    ' First.
                    Array1(Lst) = Array1(First)

                    Array2(Lst) = Array2(First)
                    Array3(Lst) = Array3(First)
                    Array4(Lst) = Array4(First)
                    Array5(Lst) = Array5(First)

                    ' The slot just filled is settled, so the next scan from the right starts
                    ' below it.
                    Lst = Lst - 1
                End If
            End If
        Loop


        '***********************************************

        Array1(First) = PivotVal
        ' The loop stops with First = Lst on the hole, so writing the saved pivot row here leaves
        ' keys at or below the pivot before First and keys at or above it after First. For
        ' example, keys 9, 1, 5, 3, 7 over 0 to 4 take pivot 7 from Lst and end as 3, 1, 5, 7, 9,
        ' with 3 returned.
        Array2(First) = temp_swap2

        Array3(First) = temp_swap3
        Array4(First) = temp_swap4
        Array5(First) = temp_swap5

        Return First
    End Function
    ''' <summary>
    ''' Divides array into two subarrays by swapping elements so all elements
    ''' of the first subarray are smaller then the middle element and all elements
    ''' of the second subarray are bigger then the middle element. Middle element
    ''' is chosen from [LowerInd], the middle and [UpperInd]. The index of the middle element is returned
    ''' </summary>
    ''' <param name="LowerInd">The Lower index of the subarray being divided</param>
    ''' <param name="UpperInd">The Upper index of the subarray being divided</param>
    ''' <param name="Array1">An array which elements are compared to perform the division and swapped when the division</param>
    ''' <param name="Array2">An array which elements are just swapped when Array1 elements are swapped</param>
    ''' <param name="Array3">An array which element are just swapped when Array1 elements are swapped</param>
    ''' <param name="Array4">An array which element are just swapped when Array1 elements are swapped</param>
    ''' <param name="Array5">An array which element are just swapped when Array1 elements are swapped</param>
    ''' <param name="Array6">An array which element are just swapped when Array1 elements are swapped</param>
    ''' <returns>the index of the element in the divided arrays after swapped so they were in the right order</returns>
    Private Function Split4QSort6A(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByRef Array4 As Object, ByRef Array5 As Object, ByRef Array6 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer) As Integer
        ' Same steps as Split4QSort5A, with a sixth companion array copied in every move and held
        ' in temp_swap6 while the pivot is out.
        Dim temp_swap2 As Object, temp_swap3 As Object, temp_swap4 As Object, temp_swap5 As Object
        Dim temp_swap6 As Object
        Dim First As Integer, Lst As Integer, Mid As Integer
        Dim PivotVal As Object
        '***********************************************

        'Picks the pivot and places it in first element
        '***********************************************

        First = LowerInd
        Lst = UpperInd

        Mid = CInt((First + Lst) / 2)
        Dim PivotInd As Integer
        If Array1(First) >= Array1(Lst) And Array1(Lst) >= Array1(Mid) Then
            PivotInd = Lst
        ElseIf Array1(First) >= Array1(Mid) And Array1(Mid) >= Array1(Lst) Then
            PivotInd = Mid
        Else
            PivotInd = First
        End If
        PivotVal = Array1(PivotInd)

        Array1(PivotInd) = Array1(First)
        temp_swap2 = Array2(PivotInd)
        Array2(PivotInd) = Array2(First)
        temp_swap3 = Array3(PivotInd)
        Array3(PivotInd) = Array3(First)
        temp_swap4 = Array4(PivotInd)
        Array4(PivotInd) = Array4(First)
        temp_swap5 = Array5(PivotInd)
        Array5(PivotInd) = Array5(First)
        temp_swap6 = Array6(PivotInd)
        Array6(PivotInd) = Array6(First)

        '***********************************************
        'Splits the array in two subarrays

        Do Until First = Lst
            Do While First < Lst And Array1(Lst) >= PivotVal
                Lst = Lst - 1
            Loop
            If First < Lst Then
                Array1(First) = Array1(Lst)

                Array2(First) = Array2(Lst)
                Array3(First) = Array3(Lst)
                Array4(First) = Array4(Lst)
                Array5(First) = Array5(Lst)
                Array6(First) = Array6(Lst)

                First = First + 1
                Do While First < Lst And Array1(First) <= PivotVal
                    First = First + 1
                Loop
                If First < Lst Then
                    Array1(Lst) = Array1(First)

                    Array2(Lst) = Array2(First)
                    Array3(Lst) = Array3(First)
                    Array4(Lst) = Array4(First)
                    Array5(Lst) = Array5(First)
                    Array6(Lst) = Array6(First)

                    Lst = Lst - 1
                End If
            End If
        Loop


        '***********************************************

        Array1(First) = PivotVal
        Array2(First) = temp_swap2

        Array3(First) = temp_swap3
        Array4(First) = temp_swap4
        Array5(First) = temp_swap5
        Array6(First) = temp_swap6

        Return First
    End Function
    ''' <summary>
    ''' Divides array into two subarrays by swapping elements so all elements
    ''' of the first subarray are bigger then the middle element and all elements
    ''' of the second subarray are smaller then the middle element. Middle element
    ''' is chosen from [LowerInd], the middle and [UpperInd]. The index of the middle element is returned
    ''' </summary>
    ''' <param name="LowerInd">The Lower index of the subarray being divided</param>
    ''' <param name="UpperInd">The Upper index of the subarray being divided</param>
    ''' <param name="Array1">An array which elements are compared to perform the division and swapped when the division</param>
    ''' <returns>the index of the element in the divided arrays after swapped so they were in the right order</returns>
    Private Function Split4QSortD(ByRef Array1 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer) As Integer
        ' Mirror of the ascending split with every comparison reversed: keys at or above the pivot
        ' end before it and keys at or below it after it, which gives descending order.
        Dim First As Integer, Lst As Integer, Mid As Integer
        Dim PivotVal As Object
        '***********************************************

        'Picks the pivot and places it in first element
        '***********************************************

        First = LowerInd
        Lst = UpperInd

        Mid = CInt((First + Lst) / 2)
        Dim PivotInd As Integer
        ' Reversed test: Lst or Mid is taken only when Array1(First) is no larger than both and
        ' the chosen key lies between the other two.
        If Array1(First) <= Array1(Lst) And Array1(Lst) <= Array1(Mid) Then
            PivotInd = Lst
        ElseIf Array1(First) <= Array1(Mid) And Array1(Mid) <= Array1(Lst) Then
            PivotInd = Mid
        Else
            PivotInd = First
        End If
        PivotVal = Array1(PivotInd)

        Array1(PivotInd) = Array1(First)

        '***********************************************
        'Splits the array in two subarrays

        Do Until First = Lst
            Do While First < Lst And Array1(Lst) <= PivotVal
                Lst = Lst - 1
            Loop
            If First < Lst Then
                Array1(First) = Array1(Lst)

                First = First + 1
                Do While First < Lst And Array1(First) >= PivotVal
                    First = First + 1
                Loop
                If First < Lst Then
                    Array1(Lst) = Array1(First)

                    Lst = Lst - 1
                End If
            End If
        Loop


        '***********************************************

        Array1(First) = PivotVal
        Split4QSortD = First
    End Function
    ''' <summary>
    ''' Divides array into two subarrays by swapping elements so all elements
    ''' of the first subarray are bigger then the middle element and all elements
    ''' of the second subarray are smaller then the middle element. Middle element
    ''' is chosen from [LowerInd], the middle and [UpperInd]. The index of the middle element is returned
    ''' </summary>
    ''' <param name="LowerInd">The Lower index of the subarray being divided</param>
    ''' <param name="UpperInd">The Upper index of the subarray being divided</param>
    ''' <param name="Array1">An array which elements are compared to perform the division and swapped when the division</param>
    ''' <param name="Array2">An array which elements are just swapped when Array1 elements are swapped</param>
    ''' <returns>the index of the element in the divided arrays after swapped so they were in the right order</returns>
    Private Function Split4QSort2D(ByRef Array1 As Object, ByRef Array2 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer) As Integer
        ' Descending split with one companion array. temp_swap2 holds the pivot's companion value
        ' until the hole is filled, so Array2 stays aligned with Array1.
        Dim temp_swap2 As Object
        Dim First As Integer, Lst As Integer, Mid As Integer
        Dim PivotVal As Object
        '***********************************************

        'Picks the pivot and places it in first element
        '***********************************************

        First = LowerInd
        Lst = UpperInd

        Mid = CInt((First + Lst) / 2)
        Dim PivotInd As Integer
        If Array1(First) <= Array1(Lst) And Array1(Lst) <= Array1(Mid) Then
            PivotInd = Lst
        ElseIf Array1(First) <= Array1(Mid) And Array1(Mid) <= Array1(Lst) Then
            PivotInd = Mid
        Else
            PivotInd = First
        End If
        PivotVal = Array1(PivotInd)

        Array1(PivotInd) = Array1(First)
        temp_swap2 = Array2(PivotInd)
        Array2(PivotInd) = Array2(First)

        '***********************************************
        'Splits the array in two subarrays

        Do Until First = Lst
            Do While First < Lst And Array1(Lst) <= PivotVal
                Lst = Lst - 1
            Loop
            If First < Lst Then
                Array1(First) = Array1(Lst)

                Array2(First) = Array2(Lst)

                First = First + 1
                Do While First < Lst And Array1(First) >= PivotVal
                    First = First + 1
                Loop
                If First < Lst Then
                    Array1(Lst) = Array1(First)

                    Array2(Lst) = Array2(First)

                    Lst = Lst - 1
                End If
            End If
        Loop


        '***********************************************

        Array1(First) = PivotVal
        Array2(First) = temp_swap2

        Split4QSort2D = First
    End Function
    ''' <summary>
    ''' Same steps as Split4QSort5A for Arrays(0), with the rows of the other arrays moved with it.
    ''' </summary>
    Private Function Split4QSortRows(ByVal LowerInd As Integer, ByVal UpperInd As Integer, ByVal ParamArray Arrays() As Object) As Integer
        Dim Array1 As Object = Arrays(0)
        Dim First As Integer = LowerInd, Lst As Integer = UpperInd
        Dim Mid As Integer = CInt((First + Lst) / 2)
        Dim PivotInd As Integer
        If Array1(First) >= Array1(Lst) And Array1(Lst) >= Array1(Mid) Then
            PivotInd = Lst
        ElseIf Array1(First) >= Array1(Mid) And Array1(Mid) >= Array1(Lst) Then
            PivotInd = Mid
        Else
            PivotInd = First
        End If
        Dim PivotRow(Arrays.Length - 1) As Object
        For k As Integer = 0 To Arrays.Length - 1
            PivotRow(k) = Arrays(k)(PivotInd)
        Next
        CopyRow(First, PivotInd, Arrays)
        Dim PivotVal As Object = PivotRow(0)

        Do Until First = Lst
            Do While First < Lst And Array1(Lst) >= PivotVal
                Lst = Lst - 1
            Loop
            If First < Lst Then
                CopyRow(Lst, First, Arrays)
                First = First + 1
                Do While First < Lst And Array1(First) <= PivotVal
                    First = First + 1
                Loop
                If First < Lst Then
                    CopyRow(First, Lst, Arrays)
                    Lst = Lst - 1
                End If
            End If
        Loop

        For k As Integer = 0 To Arrays.Length - 1
            Arrays(k)(First) = PivotRow(k)
        Next
        Return First
    End Function
    Private Sub CopyRow(ByVal FromInd As Integer, ByVal ToInd As Integer, ByVal Arrays() As Object)
        For Each InArray As Object In Arrays
            InArray(ToInd) = InArray(FromInd)
        Next
    End Sub
    ''' <summary>
    ''' Sorts Arrays(0) ascending from LowerInd to UpperInd, and moves the rows of the other arrays
    ''' with it. Equal keys keep no particular order.
    ''' </summary>
    Private Sub QuickSortRows(ByVal LowerInd As Integer, ByVal UpperInd As Integer, ByVal ParamArray Arrays() As Object)
        Dim MidInd As Integer
        ' The smaller part is sorted by recursion and the larger one by the loop, so the depth
        ' stays below log2 of the count even on sorted input.
        Do While LowerInd < UpperInd
            MidInd = Split4QSortRows(LowerInd, UpperInd, Arrays)
            If MidInd - LowerInd < UpperInd - MidInd Then
                QuickSortRows(LowerInd, MidInd - 1, Arrays)
                LowerInd = MidInd + 1
            Else
                QuickSortRows(MidInd + 1, UpperInd, Arrays)
                UpperInd = MidInd - 1
            End If
        Loop
    End Sub
    Public Sub QuickSort3ArrayA(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer)
        QuickSortRows(LowerInd, UpperInd, Array1, Array2, Array3)
    End Sub
    Public Sub QuickSort4ArrayA(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByRef Array4 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer)
        QuickSortRows(LowerInd, UpperInd, Array1, Array2, Array3, Array4)
    End Sub
    ''' <summary>
    ''' As QuickSortRows, with Split4QSort5A.
    ''' </summary>
    Public Sub QuickSort5ArrayA(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByRef Array4 As Object, ByRef Array5 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer)
        Dim MidInd As Integer
        Do While LowerInd < UpperInd
            MidInd = Split4QSort5A(Array1, Array2, Array3, Array4, Array5, LowerInd, UpperInd)
            If MidInd - LowerInd < UpperInd - MidInd Then
                QuickSort5ArrayA(Array1, Array2, Array3, Array4, Array5, LowerInd, MidInd - 1)
                LowerInd = MidInd + 1
            Else
                QuickSort5ArrayA(Array1, Array2, Array3, Array4, Array5, MidInd + 1, UpperInd)
                UpperInd = MidInd - 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' As QuickSortRows, with Split4QSort6A.
    ''' </summary>
    Public Sub QuickSort6ArrayA(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByRef Array4 As Object, ByRef Array5 As Object, ByRef Array6 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer)
        Dim MidInd As Integer
        Do While LowerInd < UpperInd
            MidInd = Split4QSort6A(Array1, Array2, Array3, Array4, Array5, Array6, LowerInd, UpperInd)
            If MidInd - LowerInd < UpperInd - MidInd Then
                QuickSort6ArrayA(Array1, Array2, Array3, Array4, Array5, Array6, LowerInd, MidInd - 1)
                LowerInd = MidInd + 1
            Else
                QuickSort6ArrayA(Array1, Array2, Array3, Array4, Array5, Array6, MidInd + 1, UpperInd)
                UpperInd = MidInd - 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Sorts Array1 ascending from LowerInd to UpperInd by bubble sort and moves the rows of the
    ''' other arrays with it. Only neighbours out of order are swapped, so equal keys keep their
    ''' order.
    ''' </summary>
    Private Sub BubbleSortRows(ByVal LowerInd As Integer, ByVal UpperInd As Integer, ByVal Array1 As Object, ByVal ParamArray Others() As Object)
        Dim i, j As Integer
        Dim bSwapped As Boolean
        For i = UpperInd To LowerInd + 1 Step -1
            bSwapped = False
            For j = LowerInd To i - 1
                If Array1(j) > Array1(j + 1) Then
                    SwapWithNext(Array1, j)
                    For Each Other As Object In Others
                        SwapWithNext(Other, j)
                    Next
                    bSwapped = True
                End If
            Next j
            If Not bSwapped Then Exit For
        Next i
    End Sub
    Private Sub SwapWithNext(ByVal InArray As Object, ByVal j As Integer)
        Dim temp_swap As Object = InArray(j)
        InArray(j) = InArray(j + 1)
        InArray(j + 1) = temp_swap
    End Sub
    Public Sub BubbleSort2ArrayA(ByRef Array1 As Object, ByRef Array2 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer)
        BubbleSortRows(LowerInd, UpperInd, Array1, Array2)
    End Sub
    Public Sub BubbleSort3ArrayA(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer)
        BubbleSortRows(LowerInd, UpperInd, Array1, Array2, Array3)
    End Sub
    Public Sub BubbleSort4ArrayA(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByRef Array4 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer)
        BubbleSortRows(LowerInd, UpperInd, Array1, Array2, Array3, Array4)
    End Sub
    Public Sub BubbleSort5ArrayA(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByRef Array4 As Object, ByRef Array5 As Object, ByVal LowerInd As Integer, ByVal UpperInd As Integer)
        BubbleSortRows(LowerInd, UpperInd, Array1, Array2, Array3, Array4, Array5)
    End Sub
End Module
