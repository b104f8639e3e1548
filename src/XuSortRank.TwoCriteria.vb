Partial Module XuSortRank
    ''' <summary>
    ''' Sorts the three parallel arrays by Array1, then orders each run of equal Array1 values by
    ''' Array2, keeping Array3 rows aligned with them. Only indices 0 to N-1 are used. The arrays
    ''' are late bound, so their elements must support &lt;&gt; and whatever comparison the called
    ''' sorts make.
    ''' </summary>
    Public Sub Sort3Array2Criteria(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, N As Integer)
        Dim i, k1, k2, Nk As Integer
        Dim TempArrayA, TempArray2 As Object

        'Primary sort.
        QuickSort3ArrayA(Array1, Array2, Array3, 0, N - 1)

        'Secondary sort, if necessary.
        k1 = 0
        For i = 1 To N - 1 'i is the beginning of this potential set.
            ' After the primary sort, equal keys sit together. k1 marks the first index of the
            ' current run, and a change of key at i closes the run k1 to i-1. Equality is exact,
            ' so keys that differ only slightly start separate runs.
            If Array1(i) <> Array1(k1) Then
                ' A run of one element is already in order and is skipped.
                If i - k1 > 1 Then
                    'We have a set needing secondary sort.

                    'Place values in this subset into Temp arrays.
                    Nk = i - k1 - 1
                    ' Nk is an upper bound, so the temp arrays hold i - k1 elements. For k1 = 3
                    ' and i = 6 the run is indices 3 to 5 and Nk = 2.
                    ReDim TempArrayA(Nk)
                    ReDim TempArray2(Nk)
                    ' Array1 is not copied because every value in the run is the same.
                    For k2 = 0 To Nk
                        TempArrayA(k2) = Array2(k1 + k2)
                        TempArray2(k2) = Array3(k1 + k2)
                    Next k2
                    'Call secnodary sort.
                    BubbleSort2ArrayA(TempArrayA, TempArray2, 0, Nk)

                    'Re-store results.
                    For k2 = 0 To Nk
                        Array2(k1 + k2) = TempArrayA(k2)
                        Array3(k1 + k2) = TempArray2(k2)
                    Next k2
                End If
                'Set new sublist start.
                k1 = i
            End If
        Next i
        'Now, see if the last sublist needs a secondary sort.
        If i - k1 > 1 Then
            'We have a set needing secondary sort.

            'Place values in this subset into Temp arrays.
            Nk = i - k1 - 1
            ' When the loop finishes, i equals N. This closes the final run k1 to N-1, which no
            ' later change of key could end. With N of 1 or less the loop body never runs, i stays
            ' 1 and no secondary sort happens.
            ReDim TempArrayA(Nk)
            ReDim TempArray2(Nk)
            For k2 = 0 To Nk
                TempArrayA(k2) = Array2(k1 + k2)
                TempArray2(k2) = Array3(k1 + k2)
            Next k2
            'Call secnodary sort.
            BubbleSort2ArrayA(TempArrayA, TempArray2, 0, Nk)

            'Re-store results.
            For k2 = 0 To Nk
                Array2(k1 + k2) = TempArrayA(k2)
                Array3(k1 + k2) = TempArray2(k2)
            Next k2
        End If
    End Sub
    ''' <summary>
    ''' Works as Sort3Array2Criteria does, with Array3 and Array4 both carried along with Array2 in
    ''' the secondary sort.
    ''' </summary>
    Public Sub Sort4Array2Criteria(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByRef Array4 As Object, N As Integer)
        Dim i, k1, k2, Nk As Integer
        Dim TempArrayA, TempArray2, TempArray3 As Object

        'Primary sort.
        QuickSort4ArrayA(Array1, Array2, Array3, Array4, 0, N - 1)

        'Secondary sort, if necessary.
        k1 = 0
        For i = 1 To N - 1 'i is the beginning of this potential set.
            If Array1(i) <> Array1(k1) Then
                If i - k1 > 1 Then
                    'We have a set needing secondary sort.

                    'Place values in this subset into Temp arrays.
                    Nk = i - k1 - 1
                    ReDim TempArrayA(Nk)
                    ReDim TempArray2(Nk)
                    ReDim TempArray3(Nk)
                    For k2 = 0 To Nk
                        TempArrayA(k2) = Array2(k1 + k2)
                        TempArray2(k2) = Array3(k1 + k2)
                        TempArray3(k2) = Array4(k1 + k2)
                    Next k2
                    'Call secnodary sort.
                    BubbleSort3ArrayA(TempArrayA, TempArray2, TempArray3, 0, Nk)

                    'Re-store results.
                    For k2 = 0 To Nk
                        Array2(k1 + k2) = TempArrayA(k2)
                        Array3(k1 + k2) = TempArray2(k2)
                        Array4(k1 + k2) = TempArray3(k2)
                    Next k2
                End If
                'Set new sublist start.
                k1 = i
            End If
        Next i
        'Now, see if the last sublist needs a secondary sort.
        If i - k1 > 1 Then
            'We have a set needing secondary sort.

            'Place values in this subset into Temp arrays.
            Nk = i - k1 - 1
            ReDim TempArrayA(Nk)
            ReDim TempArray2(Nk)
            ReDim TempArray3(Nk)
            For k2 = 0 To Nk
                TempArrayA(k2) = Array2(k1 + k2)
                TempArray2(k2) = Array3(k1 + k2)
                TempArray3(k2) = Array4(k1 + k2)
            Next k2
            'Call secnodary sort.
            BubbleSort3ArrayA(TempArrayA, TempArray2, TempArray3, 0, Nk)

            'Re-store results.
            For k2 = 0 To Nk
                Array2(k1 + k2) = TempArrayA(k2)
                Array3(k1 + k2) = TempArray2(k2)
                Array4(k1 + k2) = TempArray3(k2)
            Next k2
        End If
    End Sub
    ''' <summary>
    ''' Works as Sort3Array2Criteria does, with Array3 to Array5 carried along with Array2 in the
    ''' secondary sort.
    ''' </summary>
    Public Sub Sort5Array2Criteria(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByRef Array4 As Object, ByRef Array5 As Object, N As Integer)
        Dim i, k1, k2, Nk As Integer
        Dim TempArrayA, TempArray2, TempArray3, TempArray4 As Object

        'Primary sort.
        QuickSort5ArrayA(Array1, Array2, Array3, Array4, Array5, 0, N - 1)

        'Secondary sort, if necessary.
        k1 = 0
        For i = 1 To N - 1 'i is the beginning of this potential set.
            If Array1(i) <> Array1(k1) Then
                If i - k1 > 1 Then
                    'We have a set needing secondary sort.

                    'Place values in this subset into Temp arrays.
                    Nk = i - k1 - 1
                    ReDim TempArrayA(Nk)
                    ReDim TempArray2(Nk)
                    ReDim TempArray3(Nk)
                    ReDim TempArray4(Nk)
                    For k2 = 0 To Nk
                        TempArrayA(k2) = Array2(k1 + k2)
                        TempArray2(k2) = Array3(k1 + k2)
                        TempArray3(k2) = Array4(k1 + k2)
                        TempArray4(k2) = Array5(k1 + k2)
                    Next k2
                    'Call secnodary sort.
                    BubbleSort4ArrayA(TempArrayA, TempArray2, TempArray3, TempArray4, 0, Nk)

                    'Re-store results.
                    For k2 = 0 To Nk
                        Array2(k1 + k2) = TempArrayA(k2)
                        Array3(k1 + k2) = TempArray2(k2)
                        Array4(k1 + k2) = TempArray3(k2)
                        Array5(k1 + k2) = TempArray4(k2)
                    Next k2
                End If
                'Set new sublist start.
                k1 = i
            End If
        Next i
        'Now, see if the last sublist needs a secondary sort.
        If i - k1 > 1 Then
            'We have a set needing secondary sort.

            'Place values in this subset into Temp arrays.
            Nk = i - k1 - 1
            ReDim TempArrayA(Nk)
            ReDim TempArray2(Nk)
            ReDim TempArray3(Nk)
            ReDim TempArray4(Nk)
            For k2 = 0 To Nk
                TempArrayA(k2) = Array2(k1 + k2)
                TempArray2(k2) = Array3(k1 + k2)
                TempArray3(k2) = Array4(k1 + k2)
                TempArray4(k2) = Array5(k1 + k2)
            Next k2
            'Call secnodary sort.
            BubbleSort4ArrayA(TempArrayA, TempArray2, TempArray3, TempArray4, 0, Nk)

            'Re-store results.
            For k2 = 0 To Nk
                Array2(k1 + k2) = TempArrayA(k2)
                Array3(k1 + k2) = TempArray2(k2)
                Array4(k1 + k2) = TempArray3(k2)
                Array5(k1 + k2) = TempArray4(k2)
            Next k2
        End If
    End Sub
    ''' <summary>
    ''' Works as Sort3Array2Criteria does, with Array3 to Array6 carried along with Array2 in the
    ''' secondary sort.
    ''' </summary>
    Public Sub Sort6Array2Criteria(ByRef Array1 As Object, ByRef Array2 As Object, ByRef Array3 As Object, ByRef Array4 As Object, ByRef Array5 As Object, ByRef Array6 As Object, N As Integer)
        Dim i, k1, k2, Nk As Integer
        Dim TempArrayA, TempArray2, TempArray3, TempArray4, TempArray5 As Object

        'Primary sort.
        QuickSort6ArrayA(Array1, Array2, Array3, Array4, Array5, Array6, 0, N - 1)

        'Secondary sort, if necessary.
        k1 = 0
        For i = 1 To N - 1 'i is the beginning of this potential set.
            If Array1(i) <> Array1(k1) Then
                If i - k1 > 1 Then
                    'We have a set needing secondary sort.

                    'Place values in this subset into Temp arrays.
                    Nk = i - k1 - 1
                    ReDim TempArrayA(Nk)
                    ReDim TempArray2(Nk)
                    ReDim TempArray3(Nk)
                    ReDim TempArray4(Nk)
                    ReDim TempArray5(Nk)
                    For k2 = 0 To Nk
                        TempArrayA(k2) = Array2(k1 + k2)
                        TempArray2(k2) = Array3(k1 + k2)
                        TempArray3(k2) = Array4(k1 + k2)
                        TempArray4(k2) = Array5(k1 + k2)
                        TempArray5(k2) = Array6(k1 + k2)
                    Next k2
                    'Call secnodary sort.
                    BubbleSort5ArrayA(TempArrayA, TempArray2, TempArray3, TempArray4, TempArray5, 0, Nk)

                    'Re-store results.
                    For k2 = 0 To Nk
                        Array2(k1 + k2) = TempArrayA(k2)
                        Array3(k1 + k2) = TempArray2(k2)
                        Array4(k1 + k2) = TempArray3(k2)
                        Array5(k1 + k2) = TempArray4(k2)
                        Array6(k1 + k2) = TempArray5(k2)
                    Next k2
                End If
                'Set new sublist start.
                k1 = i
            End If
        Next i
        'Now, see if the last sublist needs a secondary sort.
        If i - k1 > 1 Then
            'We have a set needing secondary sort.

            'Place values in this subset into Temp arrays.
            Nk = i - k1 - 1
            ReDim TempArrayA(Nk)
            ReDim TempArray2(Nk)
            ReDim TempArray3(Nk)
            ReDim TempArray4(Nk)
            ReDim TempArray5(Nk)
            For k2 = 0 To Nk
                TempArrayA(k2) = Array2(k1 + k2)
                TempArray2(k2) = Array3(k1 + k2)
                TempArray3(k2) = Array4(k1 + k2)
                TempArray4(k2) = Array5(k1 + k2)
                TempArray5(k2) = Array6(k1 + k2)
            Next k2
            'Call secnodary sort.
            BubbleSort5ArrayA(TempArrayA, TempArray2, TempArray3, TempArray4, TempArray5, 0, Nk)

            'Re-store results.
            For k2 = 0 To Nk
                Array2(k1 + k2) = TempArrayA(k2)
                Array3(k1 + k2) = TempArray2(k2)
                Array4(k1 + k2) = TempArray3(k2)
                Array5(k1 + k2) = TempArray4(k2)
                Array6(k1 + k2) = TempArray5(k2)
            Next k2
        End If
    End Sub
    ''' <summary>
    ''' Merges the first N1 entries of Array1 with the first N2 entries of Array2. Each list must be
    ''' sorted ascending under the ordering that = and &lt; use here, which Option Compare sets. An
    ''' entry found in both lists is written once, but duplicates within one list are kept.
    ''' </summary>
    Public Function MergeTwoSortedStrArray(Array1() As String, N1 As Integer, Array2() As String, N2 As Integer) As String()
        Dim C1, C2, C3 As Integer
        C1 = 0 'Array1 index
        C2 = 0 'Array2 index
        C3 = 0 'Merged array index
        'Initially set number of records as in first array + no. of records in second array -1
        Dim MArray(N1 + N2 - 1) As String 'Declare return array of size MEarge-1
        While C1 < N1 And C2 < N2
            ' Advancing both indices on a match is what drops the second copy of a shared entry.
            If Array1(C1) = Array2(C2) Then
                MArray(C3) = Array1(C1)
                C1 = C1 + 1
                C2 = C2 + 1
            ElseIf Array1(C1) < Array2(C2) Then
                MArray(C3) = Array1(C1)
                C1 = C1 + 1
            Else
                MArray(C3) = Array2(C2)
                C2 = C2 + 1
            End If
            C3 = C3 + 1
        End While
        ' When the loop ends at least one list is exhausted, so only the other can still have
        ' entries, and they are copied in order.
        If C1 = N1 Then
            'Copy remaining array2 to array 3
            For i As Integer = C2 To N2 - 1
                MArray(C3) = Array2(i)
                C3 = C3 + 1
            Next i
        ElseIf C2 = N2 Then
            'Copy remaining array 1 to array 3
            For i As Integer = C1 To N1 - 1
                MArray(C3) = Array1(i)
                C3 = C3 + 1
            Next i
        End If
        ' Each shared entry left one slot unused at the end, so the array is cut to the C3 written.
        ReDim Preserve MArray(C3 - 1)
        Return MArray
    End Function
End Module
