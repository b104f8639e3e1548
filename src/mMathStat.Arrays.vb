Imports PGT.mSort2
Imports PGT.XuSortRank

Partial Module mMathStat

    ''' <summary>
    ''' Row-major: element (i,J) comes from index i*NumCol + J, so with NumCol = 3, (1,2) reads
    ''' index 5. On a size mismatch, only a message is shown and OutMat is left unchanged. OutMat
    ''' must already be NumRow by NumCol.
    ''' </summary>
    Public Sub Array2Mat(ByRef InArray() As Double, ArraySize As Integer, NumRow As Integer, NumCol As Integer, ByRef OutMat(,) As Double)
        '**
        'Purpose: Generate a matrix from an array
        'Goal: Assume the fast moving direction of elements is column number and row number changes after column number is full
        'Arguments:
        'InArray: array storing components of matrix
        'ArraySize: size of array
        'NumRow: number of rows
        'NumCol: number of columns
        '-----------------------------------------------------------------------------------------------------------
        Dim i As int32
        Dim J As int32

        'first make sure they are compatible
        If ArraySize <> NumRow * NumCol Then
            MsgBox("Sub: Array2Mat for reading an array into a matrix." & CRCR & "The array has " & CStr(ArraySize) & " elements," &
                   " which is not equal to the product of input number of rows (" & NumRow & ") and columns (" & NumCol & ") for the matrix.")
        Else
            For i = 0 To NumRow - 1      'row >> slow moving direction
                For J = 0 To NumCol - 1        'col >> fast moving direction
                    OutMat(i, J) = InArray(i * NumCol + J)
                Next J
            Next i
        End If

    End Sub

    Public Sub CheckDimension(ByRef ArrayName As Object, ArrayCount As Integer, NumRemain As Integer, ArraySizeIncre As Integer)
        '**
        'Purpose: Check if an array has enough boxes.
        '         Redim an array if it is not enough.
        'Input: Arrayname >> name of array (e.g. ByRef IDArray as Object)
        '								where object type is used.
        '       ArrayCount >> current number of elements in the array.
        '       NumRemain >> number of elements to be further added.
        '         
        'Date: 11/8/97
        'More: As it is frequently used in a loop, particularly for storing values in different
        '      groups, extra loops for increasing array size are not applied. A number is required
        '      to specify by how many elements the arraysize will be redimed.
        '      Accordingly, in declaring array, only 1 element is allocated to an array unless
        '      otherwise specified.
        '**
        If ArrayCount + NumRemain > UBound(ArrayName) Then '(change in 12/4/97) 
            ReDim Preserve ArrayName(ArrayCount + ArraySizeIncre)
        End If

    End Sub

    Public Sub QuickSort(ByRef List As Object, Min As Long, Max As Long)
        '**
        'Date: 3/17/97
        'Purpose: To sort a 1-dimensional array, including both string and integer array,
        '         "Quicksort" and "selectionsort" algorithms are applied.
        'Arguments: list = an array to be sorted (e.g. IDArray())
        '           min = the lower bound (often = LBound(list)) of the list. Usually = 0 or 1
        '           max = the upper bound (often = upper(list)) of the list
        '           Conditionals are trivial in quicksort, because if this function is called
        '           with min and max equal, or reversed, they'll just return.
        'See also: Quicksort and SelectionSort
        '**
        Dim THRESH_VALUE As Long
        Dim PivotVal As Object
        Dim Left As Long
        Dim Right As Long
        Dim RandPivot As Long

        ' Recursion ends here. A range with Max < Min, such as the empty halves passed below, goes
        ' to SelectionSort, whose loop then runs zero times.
        If ((Max - Min) < THRESH_VALUE) Then
            SelectionSort(List, Min, Max)
        Else
            ' Starting with a random midpoint helps ensure against cases that cause
            ' bad performance (e.g. nearly sorted lists), without the expense of an
            ' inline median-of-three calculation.

            RandPivot = CLng(Int((Max - Min + 1) * Rnd + Min))

            ' Rnd lies in [0,1), so RandPivot falls in Min..Max. List(Min) moves into the pivot
            ' slot, which leaves Min as the hole that the partition fills alternately from the
            ' right and the left.
            PivotVal = List(RandPivot)

            List(RandPivot) = List(Min)

            Left = Min
            Right = Max

            Do
                ' Values equal to the pivot stay on the right side.
                Do While List(Right) >= PivotVal
                    Right = Right - 1
                    If Right <= Left Then Exit Do
                Loop

                If Right <= Left Then
                    List(Left) = PivotVal
                    Exit Do
                End If

                List(Left) = List(Right)
                Left = Left + 1
                Do While List(Left) < PivotVal
                    Left = Left + 1
                    If Left >= Right Then Exit Do
                Loop

                If Left >= Right Then
                    ' Left must end as the pivot's final index, because both recursive calls
                    ' exclude it.
                    Left = Right
                    List(Right) = PivotVal
                    Exit Do
                End If

                List(Right) = List(Left)
            Loop

            QuickSort(List, Min, Left - 1)
            QuickSort(List, Left + 1, Max)
        End If

    End Sub
    Public Sub SelectionSort(ByRef List As Object, Min As Long, Max As Long)
        '**
        'Date: 3/17/97
        'purpose: Look at QuickSort for description of the arguments.
        'See also: Quicksort and SelectionSort
        '**
        Dim I As Long
        Dim J As Long
        Dim MinIndex As Long
        Dim MinVal As Object

        For I = Min To Max - 1
            MinVal = List(I)
            MinIndex = I
            For J = I + 1 To Max
                If List(J) < MinVal Then
                    MinVal = List(J)
                    MinIndex = J
                End If
            Next J
            ' List(I) is saved to MinIndex before being overwritten. When MinIndex = I, this is a
            ' no-op.
            List(MinIndex) = List(I)
            List(I) = MinVal
        Next I

    End Sub
    ''' <summary>
    ''' Sorts the caller's array in place. For N = 4, indices 1 and 2 are averaged. For N = 5, index
    ''' 2 is returned. Any N below 2 returns NumArray(0) unsorted.
    ''' </summary>
    Public Function Median(ByRef NumArray() As Double, N As Integer) As Object
        '**
        'purpose: To find median of a series of number
        'Arguments: numarray = an array of original numbers. Array index starts from 0.
        '					 n = number of values on numbers. In median, N should be an odd number if 2n - 1, for even numbers,
        '										median = average value of numbers from n item and n-1 item.
        'Return : median 
        '**
        'First, sort data in ascending order
        If N < 2 Then
            Median = NumArray(0)  'for N = 1, median = NumArray(0)
            Exit Function
        End If

        QuickSortA(NumArray, 0, N - 1)

        If N Mod 2 = 0 Then 'even 
            Median = (NumArray(N \ 2) + NumArray(N \ 2 - 1)) / 2
        Else
            Median = NumArray(N \ 2)
        End If
    End Function


    ''' <summary>
    ''' Takes only the entries below the diagonal, row by row. MatSize 4 gives 6 values:
    ''' (1,0),(2,0),(2,1),(3,0),(3,1),(3,2). col must hold MatSize*(MatSize-1)/2 items.
    ''' </summary>
    Public Sub LowerMat2Col(ByRef LowerMat As Object, MatSize As Integer, ByRef col As Object)
        '**
        'purpose: Change a given lower triangle matrix into a new column (vector)
        'Condition: The matrix must be symmetric about the diagonal
        '**
        Dim N As Integer
        Dim Col1 As Integer
        Dim row As Integer

        N = 0
        For row = 1 To MatSize - 1
            For Col1 = 0 To row - 1     ' row and Call in a lower matrix
                col(N) = LowerMat(row, Col1)
                N = N + 1
            Next Col1
        Next row

    End Sub
    Public Sub SqMat2Col(ByRef SqMat As Object, MatSize As Integer, ByRef col As Object, ByRef Count As Integer)
        '**
        'purpose: Change a symmetric matrix into a new column (vector)
        'output: Count = number of items to be used when return back to square matrix form
        '**
        Dim row As Integer
        Dim Col1 As Integer

        Count = 0
        For row = 0 To MatSize - 1
            For Col1 = 0 To MatSize - 1     ' row and col in a square matrix
                col(Count) = SqMat(row, Col1)
                Count = Count + 1
            Next Col1
        Next row

    End Sub
    ''' <summary>
    ''' Count must be m(m-1)/2 for the size to come out whole. For example, Count = 6 gives sqrt(49)
    ''' = 7, then (7-1)/2 = 3, so MatSize = 4.
    ''' </summary>
    Public Sub Col2LowerMat(ByRef col As Object, Count As Integer, ByRef LowerMat As Object, ByRef MatSize As Object)
        '**
        'purpose: Change a column (vector) back into a lower triangle matrix
        '**
        Dim I As Integer
        Dim J As Integer
        Dim N As Integer

        'Col has c elements, the calculation of the number of rows assume a square matrix
        MatSize = 1 + (-1 + System.Math.Sqrt(1 + 8 * Count)) / 2  'a little conversion 8/15/96
        N = 0
        For I = 1 To MatSize - 1
            For J = 0 To I - 1
                LowerMat(I, J) = col(N)
                N = N + 1
            Next J
        Next I

    End Sub
    ''' <summary>
    ''' Searches only indices 0..ArraySize-1 and stops at the first match.
    ''' </summary>
    Public Function IsValInArray(ByRef SearchVal As Object, ByRef Array1 As Object, ByRef ArraySize As Integer) As Boolean
        'purpose: Find if a specific number or character is in an array
        Dim N As int32
        Dim I As int32

        IsValInArray = False
        N = UBound(Array1)     'max index value (zero based), e.g., if the arraysize = 3, then max index = 2
        For I = 0 To ArraySize - 1
            If SearchVal = Array1(I) Then
                IsValInArray = True
                Exit For
            End If
        Next I
    End Function
    ''' <summary>
    ''' Divides by NumCase, not NumCase - 1.
    ''' </summary>
    Public Function Covar(ByRef XArray As Object, ByRef YArray As Object, ByRef NumCase As Integer) As Object
        '**
        'purpose: to calculate covariance between two arrays
        '**
        Covar = CrossProduct(XArray, YArray, NumCase) / NumCase
    End Function
    ''' <summary>
    ''' NewArray is not resized here, so it must already hold Count1 + Count2 items.
    ''' </summary>
    Public Sub CatStrArray(ByRef TopArray() As String, ByRef Count1 As Integer, ByRef BottomArray() As String,
                           ByRef Count2 As Integer, ByRef NewArray() As String)
        '**
        'purpose: Concatenate two arrays of continuless array with same type, a new array with original values
        'Argument: 
        'TopArray -->           1st array
        'count1 -->             No. of cases in 1st array
        'bottomarray -->        2nd array
        'count2 -->             No. of items in 2nd array
        'newarray -->           Returned new array with content of two arrays
        '** 
        Dim I As Integer
        Dim N As Integer

        N = 0
        For I = 0 To Count1 - 1
            NewArray(N) = TopArray(I)
            N = N + 1
        Next I
        For I = 0 To Count2 - 1
            NewArray(N) = BottomArray(I)
            N = N + 1
        Next I

    End Sub
    ''' <summary>
    ''' Grows TopArray to exactly Count1 + Count2 elements and keeps the first Count1. For example,
    ''' Count1 = 3 and Count2 = 2 puts BottomArray(0..1) into indices 3..4. When Count2 &lt;= 0,
    ''' nothing changes.
    ''' </summary>
    Public Sub AttachStrArray(ByRef TopArray As Object, ByRef Count1 As Integer, ByRef BottomArray As Object, ByRef Count2 As Integer)
        '**
        'Purpose: Add the bottom array to the top array to form a new array of string
        'Condition: count2 must be >= 1
        'Argument: 
        'TopArray -->           1st array
        'count1 -->             No. of cases in 1st array
        'bottomarray -->        2nd array
        'count2 -->             No. of items in 2nd array
        '** 
        Dim I As Integer
        Dim TotalCount As Integer

        If Count2 > 0 Then
            TotalCount = Count1 + Count2      'be careful the last index of a array, newarray(totalcount) means we have totalcount+1 items (equal to topcount + bottomcount + 1)
            ReDim Preserve TopArray(TotalCount - 1)
            For I = Count1 To TotalCount - 1
                TopArray(I) = BottomArray(I - Count1)
            Next I
            Count1 = TotalCount
        End If

    End Sub
    Public Sub CatNumArray(ByRef TopArray As Object, ByRef Count1 As Integer, ByRef BottomArray As Object,
                           ByRef Count2 As Integer, ByRef NewArray As Object)
        '**
        'purpose: Concatenate two arrays , a new array with original values
        'Argument: 
        'TopArray -->   1st array
        'count1 -->     No. of cases in 1st array
        'bottomarray -->        2nd array
        'count2 -->     No. of items in 2nd array
        'newarray -->   Returned new array with content of two arrays
        '** 
        Dim I As Integer
        Dim N As Integer

        N = 0
        For I = 0 To Count1 - 1
            NewArray(N) = TopArray(I)
            N = N + 1
        Next I
        For I = 0 To Count2 - 1
            NewArray(N) = BottomArray(I)
            N = N + 1
        Next I

    End Sub
    Public Sub AttachNumArray(ByRef TopArray As Object, ByRef Count1 As Integer, ByRef BottomArray As Object, ByRef Count2 As Integer)
        '**
        'Purpose: Add the bottom array to the top array to form a new array
        'Condition: count2 must be >= 1
        'Argument: 
        'TopArray -->           1st array
        'count1 -->             No. of cases in 1st array
        'bottomarray -->        2nd array
        'count2 -->             No. of items in 2nd array
        '** 
        Dim I As Integer
        Dim TotalCount As Integer

        If Count2 > 0 Then
            TotalCount = Count1 + Count2      'be careful the last index of a array, newarray(totalcount) means we have totalcount+1 items (equal to topcount + bottomcount + 1)
            ReDim Preserve TopArray(TotalCount - 1)
            For I = Count1 To TotalCount - 1
                TopArray(I) = BottomArray(I - Count1)
            Next I
            Count1 = TotalCount
        End If

    End Sub
    ''' <summary>
    ''' SortedID must be ascending. Each window starts at an item and takes the following items
    ''' whose value is at most start + WinSize - 1. The size J of that window is counted in
    ''' FreqArray(J). For example, 1,2,2,5 with WinSize 2 gives windows of 3 and 1, so NumGroup = 4.
    ''' </summary>
    Public Sub Sort2Freq(ByRef SortedID As Object, ByRef Count As Integer, ByRef WinSize As Short,
                         ByRef FreqArray As Object, ByRef NumGroup As Integer)
        '**
        'Purpose: Change sorted Item array into frequency array to find max frequency for JenksND onedimgrouping 
        '         Also, instead of finding max for sorting in 1-dim grouping, it also finds min
        '         in two dimension grouping
        'Arguments: SortedID() -- original sorted array containing actual value
        '											count -- size of list needed to be searched
        '											FreqArray -- array storing frequency for each item
        '											WinSize -- current window size
        'Revision: 11/16/97
        'Bug: use equal sign in one of the coniddition within DO loop --> DO UNTIL i > count - WinSize OR sortedID(I) = sortedID(I + WinSize - 1)
        '     ,however, the condition i > count - WinSize can make misjudgement for some case!!!! Use <= window size.
        '     So such a problem should be considered everytime when CDO is applied for searching sorted ID and frequency.
        '**
        Dim I As Short
        Dim J As Short
        Dim StartVal As Integer

        NumGroup = 0
        Dim WinSpan As Short = WinSize - 1
        ' FreqArray is only added to, so it must start at zero and hold at least Count + 1 slots
        ' before the trim below.
        For I = 0 To Count - 1
            J = 0
            StartVal = SortedID(I)
            ' OrElse stops the test before SortedID(Count) would be read past the end.
            Do
                J = J + 1
                I = I + 1
            Loop Until I > Count - 1 OrElse StartVal < SortedID(I) - WinSpan
            If J > NumGroup Then
                NumGroup = J           'always change num of group to max difference
            End If
            FreqArray(J) = FreqArray(J) + 1
            ' This steps back one because Next adds one, so the next window starts at the first
            ' item outside this one.
            I = I - 1
        Next I
        ' This trims FreqArray to indices 0..largest window size.
        ReDim Preserve FreqArray(NumGroup)
        NumGroup = NumGroup + 1  'base 0

    End Sub
    Public Function Sum(ByRef NumArray() As Double, ByRef NumCase As Integer) As Double
        '**
        'purpose: To find sum of an array
        '**
        Dim i As int32

        If NumCase = 0 Then
            Sum = 0
        Else
            Sum = 0
            For i = 0 To NumCase - 1
                Sum = Sum + NumArray(i)
            Next i
        End If

    End Function
    ''' <summary>
    ''' Integers are added into a Double, so the total does not overflow Integer.
    ''' </summary>
    Public Function SumInt(ByRef NumArray() As Integer, ByRef NumCase As Integer) As Double
        '**
        'purpose: To find sum of an array
        '**
        Dim i As int32

        If NumCase = 0 Then
            SumInt = 0
        Else
            SumInt = 0
            For i = 0 To NumCase - 1
                SumInt = SumInt + NumArray(i)
            Next i
        End If

    End Function
    Public Function SS(ByRef NumArray As Object, ByRef NumCase As Integer) As Object
        '**
        'Purpose: Find sum of Square of variable
        'Argument: NumArray as Array of Integer --> Number array to be operated on
        '          NumCase as Integer --> Number of cases in the NumArray() to be operated on
        '**
        Dim I As Short

        If NumCase < 1 Then
            SS = 0
        Else
            SS = 0
            For I = 0 To NumCase - 1
                SS = SS + NumArray(I) ^ 2
            Next I
        End If

    End Function
    ''' <summary>
    ''' Uses sum(x^2) - (sum x)^2 / n. For 1,2,3 that is 14 - 36/3 = 2. NumCase = 0 gives 0/0, which
    ''' is NaN.
    ''' </summary>
    Public Function SumSqDev(ByRef NumArray As Object, ByRef NumCase As Integer) As Object
        '**
        'Purpose: Find Sum of Square Deviation of data
        '**
        Dim I As int32
        Dim Sum1 As Double
        Dim Sum2 As Double

        For I = 0 To NumCase - 1
            Sum1 = Sum1 + NumArray(I) ^ 2
            Sum2 = Sum2 + NumArray(I)
        Next I
        SumSqDev = Sum1 - Sum2 ^ 2 / NumCase

    End Function
    ''' <summary>
    ''' Counts how often each ID occurs, into FullID(ID). MinOrder1 is the next ID expected. For
    ''' example, IDs 1,1,3 give FullID(1)=2, FullID(2)=0 and FullID(3)=1. FullID must reach the
    ''' largest ID.
    ''' </summary>
    Public Sub GetFullID(ByRef ID As Object, ByRef Count As Integer, ByRef FullID() As Integer)
        '**
        'purpose: to get full ID for 1 to max ID, change order for spatially concentrated class
        '**
        Dim MinOrder1 As Integer
        Dim I As Integer
        Dim J As Integer

        MinOrder1 = 1
        For I = 0 To Count - 1
            If MinOrder1 = ID(I) Then
                FullID(ID(I)) = FullID(ID(I)) + 1
                MinOrder1 = ID(I) + 1
            ElseIf MinOrder1 > ID(I) Then
                FullID(ID(I)) = FullID(ID(I)) + 1
            Else
                ' A jump past MinOrder1 zeroes the skipped IDs and also the slot of ID(I), so that
                ' slot then counts from 1.
                For J = MinOrder1 To ID(I)
                    FullID(J) = 0   'abandon grid
                Next J
                FullID(ID(I)) = FullID(ID(I)) + 1
                MinOrder1 = ID(I) + 1
            End If
        Next I

    End Sub
    ''' <summary>
    ''' Sums VecA in non-overlapping blocks of WinSize and counts each block sum in Freq. For Count
    ''' = 10 and WinSize = 3, blocks start at 0, 3 and 6, and item 9 is never summed. Sums index
    ''' Freq, so they must be non-negative and within its bounds.
    ''' </summary>
    Public Sub GetGroupSum(ByRef VecA() As Integer, ByRef Count As Integer, ByRef WinSize As Short,
                           ByRef Freq() As Integer, ByRef NumGroup As Integer)
        '**
        'purpose: To get grouped count, count is stored into freq array for each count group
        '         and no.of cases is no.of group
        'Argument: 
        'VecA() -->           Array storing original case value
        'count -->            NomOfCase
        'WinSize -->          Window Size to be grouped
        'freq() -->           Frequency array containing no. of cases for each case value
        'numgroup -->         No. of cases for each group
        '**
        Dim MaxVal As Integer
        Dim J As Integer
        Dim I As Integer
        Dim MaxSum As Integer
        Dim TempSum As Integer

        MaxVal = Count - WinSize
        For J = 0 To MaxVal Step WinSize
            TempSum = 0
            For I = J To J + WinSize - 1
                TempSum = TempSum + VecA(I)
            Next I
            If TempSum > MaxSum Then
                MaxSum = TempSum
            End If
            Freq(TempSum) = Freq(TempSum) + 1
        Next J
        ' MaxSum starts at 0, so with no blocks NumGroup is 1.
        NumGroup = MaxSum + 1

    End Sub
    ''' <summary>
    ''' Sorts InArray in place, then counts each distinct value. For example, 3,1,3,3 gives IDs 1,3,
    ''' Freq 1,3, Prop 0.25,0.75 and NumItem2 = 2.
    ''' </summary>
    Public Sub GetGroupSum2(ByRef InArray As Object, NumItem1 As Object, ByRef dynOutIDArray As Object,
                            ByRef dynOutFreq As Object, ByRef dynOutProp As Object, ByRef NumItem2 As Object)
        '**
        'Purpose to get frequency of each sorted id in idarray and add frequency values to the freq array
        'purpose: Summarise the number of boxes for each sorted case value and calculate the proportion
        '**
        Dim I As Integer

        ReDim dynOutFreq(NumItem1 - 1)
        ReDim dynOutIDArray(NumItem1 - 1)

        '*duplicate to get frequencies for each unique id
        QuickSort(InArray, 0, NumItem1 - 1)

        dynOutIDArray(0) = InArray(0)
        dynOutFreq(0) = 1
        ' Inside the loop NumItem2 is the last used index, not a count, until the increment at the
        ' end.
        NumItem2 = 0     'cover the initial value
        For I = 1 To NumItem1 - 1
            If InArray(I) = dynOutIDArray(NumItem2) Then
                dynOutFreq(NumItem2) = dynOutFreq(NumItem2) + 1   'increase by 1 to get freq for that type of item
            Else
                NumItem2 = NumItem2 + 1                      'a new sortedID (change 12/10/97)
                dynOutIDArray(NumItem2) = InArray(I)			   'insert a sortedID
                dynOutFreq(NumItem2) = dynOutFreq(NumItem2) + 1  'increase by 1 to get freq for that type of item
            End If
        Next I
        ReDim dynOutProp(NumItem2)
        For I = 0 To NumItem2    'cover the initial value
            dynOutProp(I) = dynOutFreq(I) / NumItem1    'find proportion for each type of sortid
        Next I

        '*redimension the array to correct sizes
        ReDim Preserve dynOutFreq(NumItem2)
        ReDim Preserve dynOutIDArray(NumItem2)
        NumItem2 = NumItem2 + 1                          'increase by 1 to form number of group (0-based counting) (change 12/10/97)

    End Sub
    Public Function SeriesAdd(MinVal As Integer, MaxVal As Integer) As Integer
        '**
        'purpose: To return the summation of a consecutive series of number: 1+2+3+4 a result = 10
        '**
        Dim N As Integer

        N = MaxVal - MinVal + 1         'number of consecutive number in a series
        ' (MinVal + MaxVal) * N is always even, so the division is exact. For 3..6: 9 * 4 / 2 =
        ' 18.
        SeriesAdd = (MinVal + MaxVal) * N / 2

    End Function
    Public Function SeriesSum2PowerI(N As Integer) As Object
        '**
        'purpose: To return the summation of a consecutive series of number: 2^0+2^1+2^2+...+2^n
        '**
        SeriesSum2PowerI = 2 ^ (N + 1) - 1
    End Function
    ''' <summary>
    ''' A = 1 gives 0/0. For A = 3 and N = 2: (27 - 1) / 2 = 13 = 1 + 3 + 9.
    ''' </summary>
    Public Function SeriesSumAPowerI(A As Double, N As Integer) As Object
        '**
        'purpose: To return the summation of a consecutive series of number: A^0+A^1+A^2+...+A^N
        '**
        SeriesSumAPowerI = (A ^ (N + 1) - 1) / (A - 1)   'Note A>1
    End Function
    ''' <summary>
    ''' Ranks an ascending-sorted array in place, 1-based, giving tied values their average rank.
    ''' For example, 10,20,20,30 becomes 1,2.5,2.5,4, and SF = 2^3 - 2 = 6. SF sums t^3 - t over
    ''' every tie group of size t, which is the usual tie-correction term.
    ''' </summary>
    Public Sub Ranking(ByRef InArray As Object, ArraySize As Integer, ByRef SF As Double, Optional ByRef Threshold As Double = 0.000001)
        '**
        'purpose: Reorder values in an array for statistical analysis such as rank correlation and rank variance
        'Arguments:
        'InArray: colum that will reorder
        'SF: strong factor depending on tiles
        'ArraySize: number of cell in inarray
        '**
        Dim i As Integer			   'identify sub array for equal items
        Dim J As Integer
        Dim TiedCount As Integer      'no. of equal items
        Dim FirstItem As Integer	   'first order of same value
        Dim AvgOrder As Double		   'average order

        TiedCount = 1
        FirstItem = 1
        SF = 0.0#
        For i = 1 To ArraySize - 1
            ' Only the difference is tested, so a descending step also counts as a tie. The input
            ' must therefore be ascending. InArray(i-1) is compared here before it is overwritten
            ' below, because each write only reaches indices that are no longer compared.
            If InArray(i) - InArray(i - 1) < Threshold Then
                TiedCount = TiedCount + 1
            Else
                If TiedCount > 1 Then
                    AvgOrder = SeriesAdd(FirstItem, i) / TiedCount
                    For J = FirstItem - 1 To i - 1
                        InArray(J) = AvgOrder
                    Next J
                    SF = SF + TiedCount ^ 3 - TiedCount
                Else
                    InArray(i - 1) = FirstItem     'good sense (change 1/20/98)
                End If
                FirstItem = i + 1
                TiedCount = 1
            End If
        Next i

        '*duplicate for end of orders
        If TiedCount > 1 Then
            ' After the For loop, i equals ArraySize, so the last run covers the final element.
            ' With ArraySize = 1 the loop never runs, and element 0 becomes rank 1.
            AvgOrder = SeriesAdd(FirstItem, i) / TiedCount
            For J = FirstItem - 1 To i - 1
                InArray(J) = AvgOrder
            Next J
            SF = SF + TiedCount ^ 3 - TiedCount
        Else
            InArray(i - 1) = FirstItem          'good sense (change 1/20/98)
        End If

    End Sub
    ''' <summary>
    ''' Like Ranking, but each value stands for Freq(i) cases, so a group takes as many consecutive
    ''' ranks as its summed Freq. For example, values 5,7 with Freq 2,1 get ranks 1.5 and 3.
    ''' </summary>
    Public Sub RankingGroup(ByRef InArray As Object, ArraySize As Object,
                            ByRef OrderInd() As Integer, ByRef Freq() As Integer, Optional ByRef Threshold As Double = 0.000001)
        '**
        'purpose: Reorder values in an array for statistical analysis such as rank correlation and rank variance
        'Arguments:
        'InArray: colum that will be reordered
        'OrderInd: array storing case id after sorting
        '**
        Dim i As Integer			   'identify sub array for equal items
        Dim J As Integer
        Dim TiedCount As Integer      'no. of equal items
        Dim FirstItem As Double		   'first order of same value
        Dim AvgOrder As Double		   'average order
        Dim SecondItem As Double
        Dim N As Integer

        ' The ranking loop below assumes InArray is ascending after this call.
        QuickSort3ArrayA(InArray, OrderInd, Freq, 0, ArraySize - 1)
        FirstItem = 1
        N = 0
        TiedCount = Freq(0)
        For i = 1 To ArraySize - 1
            If InArray(i) - InArray(i - 1) < Threshold Then
                TiedCount = TiedCount + Freq(i)
            Else
                SecondItem = FirstItem + TiedCount - 1
                AvgOrder = SeriesAdd(FirstItem, SecondItem) / TiedCount
                For J = N To i - 1
                    InArray(J) = AvgOrder
                Next J
                FirstItem = SecondItem + 1
                N = i
                TiedCount = Freq(i)
            End If
        Next i

        SecondItem = FirstItem + TiedCount - 1
        AvgOrder = SeriesAdd(FirstItem, SecondItem) / TiedCount
        For J = N To i - 1
            InArray(J) = AvgOrder
        Next J

        ' The ranks are written by sorted position, so this second call reorders them by OrderInd.
        QuickSort3ArrayA(OrderInd, InArray, Freq, 0, ArraySize - 1)

    End Sub

End Module
