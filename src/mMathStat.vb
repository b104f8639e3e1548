' Descriptive and correlation statistics over Double arrays and two-dimensional matrices:
' extremes, Pearson correlations, cross products, covariance matrices, partial correlation,
' factorials and contingency-table frequencies. Many routines build one-pass sums of values,
' squares and products, then combine them with shortcut formulas such as SumXY - SumX * SumY / N.
' The matrix routines write only the strict lower triangle of their output (row index greater than
' column index), and the covariance routines also write the diagonal; callers must size output
' matrices beforehand. The WithMissing routines drop a row from a pair whenever either value
' equals MissingVal, so each pair can use a different count. GetCovMat relies on GetCPLM for
' centred cross products and means, and TransformXLDistMat relies on MaxValueDbl.
Imports System.Math
Imports MathNet.Numerics.Statistics
Partial Module mMathStat
    ''' <summary>
    ''' Returns the largest of the first N elements and, through Index, the position of its first
    ''' occurrence. Ties keep the earlier index because the test is strict. For 3, 7, 7 with N = 3
    ''' the result is 7 with Index 1. When N is 0 or less the loop is skipped and the result is
    ''' NumArray(0) with Index 0.
    ''' </summary>
    Public Function MaxValueDbl(ByRef NumArray() As Double, ByVal N As Integer, Optional ByRef Index As Integer = 0) As Double
        Dim MaxValue As Double
        Dim Ind As Integer
        Dim i As Integer

        ' Seeding with element 0 and leaving Ind at 0 means index 0 is reported whenever no later
        ' element beats it.
        MaxValue = NumArray(0)
        For i = 0 To N - 1
            If NumArray(i) > MaxValue Then
                MaxValue = NumArray(i)
                Ind = i
            End If
        Next i
        Index = Ind
        MaxValueDbl = MaxValue
    End Function
    ''' <summary>
    ''' Mirror of MaxValueDbl for the smallest value; for 4, 1, 1 with N = 3 the result is 1 with
    ''' Index 1.
    ''' </summary>
    Public Function MinValueDbl(ByRef NumArray() As Double, ByVal N As Integer, Optional ByRef Index As Integer = 0) As Double
        Dim MinValue As Double
        Dim Ind As Integer
        Dim i As Integer

        MinValue = NumArray(0)
        For i = 0 To N - 1
            If NumArray(i) < MinValue Then
                MinValue = NumArray(i)
                Ind = i
            End If
        Next i
        Index = Ind
        MinValueDbl = MinValue
    End Function
    ''' <summary>
    ''' Pearson correlation of the first N pairs, built from running sums rather than precomputed
    ''' means, so one pass over the data suffices.
    ''' </summary>
    Public Function Correl(ByRef NumArray1() As Double, ByRef NumArray2() As Double, ByVal N As Long) As Double
        Dim i As Integer
        Dim Numerator, Denom1, Denom2 As Double
        Dim SumX, SumY, Power21, Power22 As Double


        ' Fewer than two pairs cannot give a correlation; the message box answer is not examined
        ' and the function returns 0.
        If N < 2 Then
            MsgBox("Correl:" + vbCrLf + "The two input arrays each has fewer than 2 elements. Impossible to caculate correlation coeffient.", vbAbortRetryIgnore, "Error!")
            Correl = 0
        Else
            ' The one-pass forms give, for x = 1,2,3 and y = 2,4,6, a numerator of 28 - 6 * 12 / 3
            ' = 4 over Sqrt(2 * 8), which is 1.
            For i = 0 To N - 1
                SumX = SumX + NumArray1(i)
                SumY = SumY + NumArray2(i)
                Power21 = Power21 + NumArray1(i) ^ 2
                Power22 = Power22 + NumArray2(i) ^ 2
                Numerator = Numerator + NumArray1(i) * NumArray2(i)
            Next i
            Numerator = Numerator - SumX * SumY / N
            ' An exactly zero centred cross product returns 0 without forming the denominators. In
            ' exact arithmetic this also keeps a constant array, whose centred sums are all zero,
            ' from producing 0 / 0.
            If Numerator = 0 Then
                Correl = 0
            Else
                Denom1 = Power21 - SumX ^ 2 / N
                Denom2 = Power22 - SumY ^ 2 / N
                Correl = Numerator / Sqrt(Denom1 * Denom2)
            End If
        End If
    End Function
    ''' <summary>
    ''' Correlates the series with itself shifted by Lag: element i is paired with element i + Lag,
    ''' giving N - Lag pairs, and each overlapping segment uses its own sum and sum of squares. For
    ''' 1, 2, 3, 4 with Lag 1 the pairs are (1,2), (2,3), (3,4) and the result is 1.
    ''' </summary>
    Public Function AutoCorrel(ByRef NumArray() As Double, ByVal N As Long, ByVal Lag As Long) As Double
        Dim i As Integer
        Dim Numerator, Denom1, Denom2 As Double
        Dim SumX, SumY, Power21, Power22 As Double

        For i = 0 To N - Lag - 1
            SumX = SumX + NumArray(i)
            SumY = SumY + NumArray(i + Lag)
            Power21 = Power21 + NumArray(i) ^ 2
            Power22 = Power22 + NumArray(i + Lag) ^ 2
            Numerator = Numerator + NumArray(i) * NumArray(i + Lag)
        Next i
        ' N - Lag is the pair count; Lag must be below N for the loop to run and for this divisor
        ' to be positive.
        Numerator = Numerator - SumX * SumY / (N - Lag)
        If Numerator = 0 Then
            AutoCorrel = 0
        Else
            Denom1 = Power21 - SumX ^ 2 / (N - Lag)
            Denom2 = Power22 - SumY ^ 2 / (N - Lag)
            AutoCorrel = Numerator / Sqrt(Denom1 * Denom2)
        End If
    End Function
    ''' <summary>
    ''' Correlates one Y series with each of lNumX variables stored as rows of XMat (first index the
    ''' variable, second the case), returning a new array with one coefficient per row.
    ''' </summary>
    Public Function Correl1YtoNx(ByRef XMat(,) As Double, ByRef Y() As Double, ByVal lNumX As Long, ByVal N As Long) As Double()
        Dim Sum1Y As Double
        Dim sum2Y As Double
        Dim SumXY As Double
        Dim Xi As Double
        Dim XiSqr As Double
        Dim i As Integer, j As Integer
        Dim Numerator, Denom1, Denom2 As Double
        Dim CorrRet(lNumX - 1) As Double

        ' Sums for Y do not change between rows of XMat, so they are built once before the
        ' per-variable loop.
        For i = 0 To N - 1
            Sum1Y = Sum1Y + Y(i)
            sum2Y = sum2Y + Y(i) ^ 2
        Next i
        For i = 0 To lNumX - 1
            ' Per-row accumulators are reset here because they are reused across iterations of the
            ' outer loop.
            Xi = 0
            XiSqr = 0
            SumXY = 0

            For j = 0 To N - 1
                Xi = Xi + XMat(i, j)
                XiSqr = XiSqr + XMat(i, j) ^ 2
                SumXY = SumXY + XMat(i, j) * Y(j)
            Next j
            Numerator = SumXY - Xi * Sum1Y / N
            ' A zero centred cross product gives 0 for that row without computing the
            ' denominators.
            If Numerator = 0 Then
                CorrRet(i) = 0
            Else
                Denom1 = XiSqr - Xi ^ 2 / N
                Denom2 = sum2Y - Sum1Y ^ 2 / N
                CorrRet(i) = Numerator / Sqrt(Denom1 * Denom2)
            End If
        Next i
        Correl1YtoNx = CorrRet
    End Function
    Public Function Correl2(ByRef NumArray1() As Double, ByRef NumArray2() As Double, ByVal LowInd As Long, ByVal HighInd As Long, ByRef ReturnSumX As Double) As Double
        'This function was converted from Correl().  We no longer check if two arrays contains at least two numbers,
        'I am not sure if correlation can be calculated when there is only one number.
        'Correl2() is used to speed up the computation when FMaxMember() needs to calculate correlation coefs
        'repeatly for up to hundreds of times.  For factor analysis, the verification of NumArray1 and NumArray2
        'can be done outside of this function, such as within FMaxMember().
        'All statistics such as mean and power must be needed inside this function, since the calling procedure,
        'FMaxMember, cannot pass them to this functiion because they are for different arrays.  This group
        'statistics change when repeastedly call this function.
        'When calculating Tolerance in FMaxMember(), the sum of seleted array must be passed to FMaxMember,
        'so that Sum1XI does not need to be calculated over and over again.
        Dim Sum1X As Double
        Dim Sum1Y As Double
        Dim SumXY As Double
        Dim X1SQR As Double
        Dim X2SQR As Double
        Dim i As Long
        Dim Numerator, Denom1, Denom2 As Double
        Dim N As Long

        ' Both bounds are inclusive, and the same index range is read from both arrays.
        For i = LowInd To HighInd
            Sum1X = Sum1X + NumArray1(i)
            Sum1Y = Sum1Y + NumArray2(i)
            X1SQR = X1SQR + NumArray1(i) ^ 2
            X2SQR = X2SQR + NumArray2(i) ^ 2
            SumXY = SumXY + NumArray1(i) * NumArray2(i)
        Next i
        ' Pair count for the inclusive range; LowInd 2 and HighInd 5 give N = 4.
        N = HighInd - LowInd + 1
        Numerator = SumXY - Sum1X * Sum1Y / N
        If Numerator = 0 Then
            Correl2 = 0
        Else
            Denom1 = X1SQR - Sum1X ^ 2 / N
            Denom2 = X2SQR - Sum1Y ^ 2 / N
            Correl2 = Numerator / Sqrt(Denom1 * Denom2)
        End If
        ' The sum of NumArray1 over the range is handed back even when the correlation is 0.
        ReturnSumX = Sum1X
    End Function
    ''' <summary>
    ''' Pearson correlation for every pair of variables, written only into OutCorrMat(i, j) with i
    ''' greater than j; the diagonal and upper triangle keep whatever the caller had there. The
    ''' function returns True in every case.
    ''' </summary>
    Public Function GetCorrMat(ByRef InMat(,) As Double, ByRef OutCorrMat(,) As Double, ByVal NumCase As Long, ByVal NumVar As Long, Optional ByVal bVarInCol As Boolean = True) As Boolean
        'If bVarInCol = True (by default), variables are in columns and cases are in rows
        'If bVarInCol = False, variables are in rows and cases are in columns
        'NumCase count number of cases
        'NumVar is the number of variables

        Dim CP, SS1, SS2, SumX, SumY, SumX2, SumY2, Corr As Double
        Dim i, j As Long

        If bVarInCol Then
            For i = 1 To NumVar - 1
                For j = 0 To i - 1
                    CP = 0
                    SS1 = 0
                    SS2 = 0
                    SumX = 0
                    SumY = 0
                    ' Each pair rescans all cases, so the cost grows with NumVar squared times
                    ' NumCase.
                    For k = 0 To NumCase - 1
                        CP += InMat(k, i) * InMat(k, j)
                        SumX += InMat(k, i)
                        SumY += InMat(k, j)
                        SS1 += InMat(k, i) * InMat(k, i)
                        SS2 += InMat(k, j) * InMat(k, j)
                    Next k
                    ' Centred cross product divided by the square root of both centred sums of
                    ' squares; for cases 1, 2, 3 against 3, 2, 1 this is (10 - 36 / 3) / Sqrt(2 *
                    ' 2) = -1.
                    Corr = CP - SumX * SumY / NumCase
                    SumX2 = SS1 - SumX * SumX / NumCase
                    SumY2 = SS2 - SumY * SumY / NumCase
                    Corr /= Sqrt(SumX2 * SumY2)
                    OutCorrMat(i, j) = Corr
                Next j
            Next i
        Else
            ' Same computation with variables in rows and cases in columns, so the two indexes of
            ' InMat are swapped.
            For i = 1 To NumVar - 1
                For j = 0 To i - 1
                    CP = 0
                    SS1 = 0
                    SS2 = 0
                    SumX = 0
                    SumY = 0
                    For k = 0 To NumCase - 1
                        CP += InMat(i, k) * InMat(j, k)
                        SumX += InMat(i, k)
                        SumY += InMat(j, k)
                        SS1 += InMat(i, k) * InMat(i, k)
                        SS2 += InMat(j, k) * InMat(j, k)
                    Next k
                    Corr = CP - SumX * SumY / NumCase
                    SumX2 = SS1 - SumX * SumX / NumCase
                    SumY2 = SS2 - SumY * SumY / NumCase
                    Corr /= Sqrt(SumX2 * SumY2)
                    OutCorrMat(i, j) = Corr
                Next j
            Next i
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns the centred cross product, the sum of (x - mean x)(y - mean y) over N pairs, without
    ''' dividing by N; for 1, 2, 3 and 3, 2, 1 it is 10 - 6 * 6 / 3 = -2.
    ''' </summary>
    Public Function CrossProduct(ByRef NumArray1() As Double, ByRef NumArray2() As Double, ByVal N As Integer) As Double
        Dim i As Integer
        Dim SumXY As Double
        Dim SumX As Double
        Dim SumY As Double

        If N < 2 Then
            ' Answering Ignore returns 0 quietly; any other answer passes the message to
            ' mErrHandler.RaiseErr before returning 0.
            If MsgBox("CrossProduct:" + vbCrLf + "the two input arrays each has <2 elements. Impossible to caculate crossproduct.", vbAbortRetryIgnore, "Error!") = vbIgnore Then
                CrossProduct = 0
            Else
                mErrHandler.RaiseErr("CrossProduct", "The two input arrays each has <2 elements. Impossible to caculate crossproduct.")
                CrossProduct = 0
            End If
        Else
            For i = 0 To N - 1
                SumX = SumX + NumArray1(i)
                SumY = SumY + NumArray2(i)
                SumXY = SumXY + NumArray1(i) * NumArray2(i)
            Next i
            CrossProduct = SumXY - SumX * SumY / N
        End If
    End Function
    ''' <summary>
    ''' Pearson correlation of columns Col1 and Col2 using only rows where neither value equals
    ''' MissingVal; N counts those rows. For rows (1,2), (2,4), (3,6) plus one row holding
    ''' MissingVal, N is 3 and the result is 12 / (Sqrt(6) * Sqrt(24)) = 1.
    ''' </summary>
    Public Function CorrelWithMissing(ByRef DataMatVarInCol(,) As Double, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal Col1 As Integer, ByVal Col2 As Integer, ByVal MissingVal As Double) As Double
        Dim i As Integer
        Dim SumXY As Double
        Dim SumX As Double
        Dim SumY As Double
        Dim SumX2 As Double
        Dim SumY2 As Double
        Dim N As Integer
        Dim p1 As Double
        Dim p2 As Double
        Dim p3 As Double

        For i = 0 To NumRow - 1
            ' The comparison is exact equality, so a missing marker must be stored with exactly
            ' the value passed in.
            If DataMatVarInCol(i, Col1) <> MissingVal AndAlso DataMatVarInCol(i, Col2) <> MissingVal Then
                SumXY += DataMatVarInCol(i, Col1) * DataMatVarInCol(i, Col2)
                SumX += DataMatVarInCol(i, Col1)
                SumY += DataMatVarInCol(i, Col2)
                SumX2 += (DataMatVarInCol(i, Col1)) ^ 2
                SumY2 += (DataMatVarInCol(i, Col2)) ^ 2
                N += 1
            End If
        Next i
        ' The numerator and both square roots are each scaled by N, and these factors cancel in
        ' the ratio, giving the same value as the mean-centred form.
        p1 = N * SumXY - SumX * SumY
        p2 = Sqrt(N * SumX2 - SumX * SumX)
        p3 = Sqrt(N * SumY2 - SumY * SumY)
        CorrelWithMissing = p1 / (p2 * p3)
    End Function
    ''' <summary>
    ''' Fills the strict lower triangle of CorrMat with one CorrelWithMissing call per pair, so each
    ''' entry may rest on a different row count.
    ''' </summary>
    Public Sub GetCorrMatWithMissing(ByRef DataMat(,) As Double, ByRef CorrMat(,) As Double, ByVal NumRow As Long, ByVal NumCol As Long, ByVal MissingVal As Double)
        Dim i, j As Integer
        For i = 1 To NumCol - 1
            For j = 0 To i - 1
                CorrMat(i, j) = CorrelWithMissing(DataMat, NumRow, NumCol, i, j, MissingVal)
            Next j
        Next i
    End Sub
    ''' <summary>
    ''' For each pair of columns with i greater than j, computes with pairwise deletion the
    ''' correlation and the least-squares line predicting column j from column i. Intercept and
    ''' Slope are ByVal, but arrays are reference types, so the writes land in the caller's arrays.
    ''' For column i 1, 2, 3 and column j 2, 4, 6 the slope is 12 / 6 = 2 and the intercept is (12 -
    ''' 2 * 6) / 3 = 0.
    ''' </summary>
    Public Sub CorrelRegMatWithMissing(ByRef InMatCol(,) As Double, ByVal NumRow As Long, ByVal NumCol As Long, ByRef CorrMat(,) As Double, ByVal Intercept(,) As Double, ByVal Slope(,) As Double, ByVal MissingVal As Double)
        Dim i, j, k As Long
        Dim SumXY, Sum1X, Sum1Y, SumX2, SumY2 As Double
        Dim NX As Long
        Dim p1, p2, p3 As Double
        Dim bDegenerate As Boolean
        Dim u As Double

        For i = 1 To NumCol - 1
            For j = 0 To i - 1
                SumXY = 0
                Sum1X = 0
                Sum1Y = 0
                SumX2 = 0
                SumY2 = 0
                NX = 0
                For k = 0 To NumRow - 1
                    If InMatCol(k, i) <> MissingVal AndAlso InMatCol(k, j) <> MissingVal Then
                        SumXY += InMatCol(k, i) * InMatCol(k, j)
                        Sum1X += InMatCol(k, i)
                        Sum1Y += InMatCol(k, j)
                        SumX2 += InMatCol(k, i) ^ 2
                        SumY2 += InMatCol(k, j) ^ 2
                        NX += 1
                    End If
                Next k
                p1 = NX * SumXY - Sum1X * Sum1Y
                bDegenerate = False
                ' u is NX times the centred sum of squares of column i. A value of zero or below
                ' means that column has no spread among the kept rows, or no rows at all, so
                ' neither its square root nor the slope divisor can be used.
                u = NX * SumX2 - Sum1X * Sum1X
                If u <= 0 Then
                    bDegenerate = True
                Else
                    p2 = Sqrt(u)
                End If
                If Not bDegenerate Then
                    ' The same test for column j runs only when column i passed.
                    u = NX * SumY2 - Sum1Y * Sum1Y
                    If u <= 0 Then
                        bDegenerate = True
                    Else
                        p3 = Sqrt(u)
                    End If
                End If
                ' A degenerate pair gets the fixed correlation 0.0000001 and a zero slope. Its
                ' intercept is the mean of column j over the kept rows, or 5 when no row was kept.
                If bDegenerate Then
                    CorrMat(i, j) = 0.0000001
                    Slope(i, j) = 0
                    If NX = 0 Then
                        Intercept(i, j) = 5
                    Else
                        Intercept(i, j) = Sum1Y / NX
                    End If
                Else
                    CorrMat(i, j) = p1 / (p2 * p3)
                    ' The slope numerator equals p1 and the denominator equals the value first
                    ' tested as u for column i, so the divisor is positive here.
                    Slope(i, j) = (NX * SumXY - Sum1X * Sum1Y) / (NX * SumX2 - Sum1X * Sum1X)
                    Intercept(i, j) = (Sum1Y - Slope(i, j) * Sum1X) / NX
                End If

            Next j
        Next i
    End Sub
    ''' <summary>
    ''' Sample covariance matrix with divisor NumCase - 1. GetCPLM supplies centred cross products
    ''' for the lower triangle and the variable means, and the diagonal is built here from those
    ''' means. Only the lower triangle and the diagonal of OutCovMat are written.
    ''' </summary>
    Public Function GetCovMat(ByRef InMat(,) As Double, ByRef OutCovMat(,) As Double, ByVal NumCase As Long, ByVal NumVar As Long, Optional ByVal bVarInCol As Boolean = True) As Boolean
        'set bVarInCol = True (default) when the variables are in columns and cases are in rows.
        'set bVarInCol = False when the variables are in rows and cases are in columns.

        Dim CPMat(,) As Double
        Dim MultMean() As Double
        Dim j, k As Long
        Dim VarSum As Double

        If bVarInCol = True Then
            ReDim CPMat(NumVar - 1, NumVar - 1)
            ReDim MultMean(NumVar - 1)
            ' A False from GetCPLM ends the function with False before OutCovMat is touched.
            If Not GetCPLM(InMat, CPMat, NumCase, NumVar, MultMean, bVarInCol) Then
                GetCovMat = False
                Exit Function
            End If
            For j = 1 To NumVar - 1
                For k = 0 To j - 1
                    ' Off-diagonal entries divide the centred cross products by NumCase - 1, as the
                    ' diagonal below does. Only the lower triangle and the diagonal are filled.
                    OutCovMat(j, k) = CPMat(j, k) / (NumCase - 1)
                Next k
            Next j
            ' Variances are computed here because GetCPLM fills only entries below the diagonal;
            ' for a column 1, 2, 3 the mean is 2, VarSum is 2 and the variance is 1.
            For k = 0 To NumVar - 1
                VarSum = 0
                For j = 0 To NumCase - 1
                    VarSum += (InMat(j, k) - MultMean(k)) ^ 2
                Next j
                OutCovMat(k, k) = VarSum / (NumCase - 1)
            Next k
        Else
            ' Same steps with variables in rows, so MultMean is indexed by the row variable j
            ' below.
            ReDim CPMat(NumVar - 1, NumVar - 1)
            ReDim MultMean(NumVar - 1)
            If Not GetCPLM(InMat, CPMat, NumCase, NumVar, MultMean, bVarInCol) Then
                GetCovMat = False
                Exit Function
            End If
            For j = 1 To NumVar - 1
                For k = 0 To j - 1
                    OutCovMat(j, k) = CPMat(j, k) / (NumCase - 1)
                Next k
            Next j
            For j = 0 To NumVar - 1
                VarSum = 0
                For k = 0 To NumCase - 1
                    VarSum += (InMat(j, k) - MultMean(j)) ^ 2
                Next k
                OutCovMat(j, j) = VarSum / (NumCase - 1)
            Next j


        End If
        Return True
    End Function
    ''' <summary>
    ''' Covariance of two columns over rows where neither value is MissingVal, dividing by the kept
    ''' count N; pairs (1,2), (2,4), (3,6) give 4 / 3. With no kept rows the divisions are 0 / 0 and
    ''' the result is NaN.
    ''' </summary>
    Public Function CovWithMissing(ByRef DataMatVarInCol(,) As Double, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal Col1 As Integer, ByVal Col2 As Integer, ByVal MissingVal As Double) As Double
        Dim i As Integer
        Dim SumXY As Double
        Dim Sum1X As Double
        Dim Sum1Y As Double
        Dim N As Integer
        For i = 0 To NumRow - 1
            If DataMatVarInCol(i, Col1) <> MissingVal AndAlso DataMatVarInCol(i, Col2) <> MissingVal Then
                SumXY += DataMatVarInCol(i, Col1) * DataMatVarInCol(i, Col2)
                Sum1X += DataMatVarInCol(i, Col1)
                Sum1Y += DataMatVarInCol(i, Col2)
                N += 1
            End If
        Next i
        CovWithMissing = (SumXY - Sum1X * Sum1Y / N) / N
    End Function
    ''' <summary>
    ''' Same as CovWithMissing but divides by N - 1, so the same pairs give 4 / 2 = 2; a single kept
    ''' row gives 0 / 0.
    ''' </summary>
    Public Function CovWithMissing2(ByRef DataMatVarInCol(,) As Double, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal Col1 As Integer, ByVal Col2 As Integer, ByVal MissingVal As Double) As Double
        Dim i As Integer
        Dim SumXY As Double
        Dim Sum1X As Double
        Dim Sum1Y As Double
        Dim N As Integer
        For i = 0 To NumRow - 1
            If DataMatVarInCol(i, Col1) <> MissingVal AndAlso DataMatVarInCol(i, Col2) <> MissingVal Then
                SumXY += DataMatVarInCol(i, Col1) * DataMatVarInCol(i, Col2)
                Sum1X += DataMatVarInCol(i, Col1)
                Sum1Y += DataMatVarInCol(i, Col2)
                N += 1
            End If
        Next i
        CovWithMissing2 = (SumXY - Sum1X * Sum1Y / N) / (N - 1)
    End Function
    ''' <summary>
    ''' Fills the lower triangle of CovMat with CovWithMissing and the diagonal with each column's
    ''' variance over its own non-missing rows. ProgressBar1 advances through both phases and is
    ''' reset to 0 at the end.
    ''' </summary>
    Public Sub GetCovMatWithMissing(ByRef DataMat(,) As Double, ByRef CovMat(,) As Double, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal ProgressBar1 As Windows.Forms.ProgressBar, ByVal MissingVal As Double)
        Dim i, j, k As Integer
        ProgressBar1.Minimum = 0
        ' One step per lower-triangle entry, NumCol * (NumCol - 1) / 2 in all; 4 columns give 6.
        ProgressBar1.Maximum = NumCol * (NumCol - 1) / 2
        For i = 1 To NumCol - 1
            For j = 0 To i - 1
                CovMat(i, j) = CovWithMissing(DataMat, NumRow, NumCol, i, j, MissingVal)
                ' k is stored before it is incremented, so Value runs from 0 up to Maximum - 1 and
                ' never exceeds Maximum.
                ProgressBar1.Value = k
                k += 1
            Next j
        Next i
        ' The bar is reused for the diagonal pass, one step per column.
        ProgressBar1.Maximum = NumCol
        Dim Square1, Sum1 As Double
        Dim N As Integer
        For j = 0 To NumCol - 1
            Square1 = 0
            Sum1 = 0
            N = 0
            For i = 0 To NumRow - 1
                ' Each column counts its own non-missing rows, independent of the pairings used
                ' for the off-diagonal entries.
                If DataMat(i, j) <> MissingVal Then
                    Square1 += DataMat(i, j) ^ 2
                    Sum1 += DataMat(i, j)
                    N += 1
                End If
            Next i
            ' The sample variance of the N values that are not missing, e.g. 1,2,3 gives
            ' (3 * 14 - 36) / (3 * 2) = 1.
            CovMat(j, j) = (N * Square1 - Sum1 ^ 2) / (N * (N - 1))
            ProgressBar1.Value = j
        Next j
        ProgressBar1.Value = 0
    End Sub
    ''' <summary>
    ''' Same layout as GetCovMatWithMissing without a progress bar. The off-diagonal entries come
    ''' from CovWithMissing2, so they also divide by the kept count minus one.
    ''' </summary>
    Public Sub GetCovMatWithMissing2(ByRef DataMat(,) As Double, ByRef CovMat(,) As Double, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal MissingVal As Double)
        Dim i, j As Integer
        For i = 1 To NumCol - 1
            For j = 0 To i - 1
                CovMat(i, j) = CovWithMissing2(DataMat, NumRow, NumCol, i, j, MissingVal)
            Next j
        Next i
        Dim Square1, Sum1 As Double
        Dim N As Integer
        For j = 0 To NumCol - 1
            Square1 = 0
            Sum1 = 0
            N = 0
            For i = 0 To NumRow - 1
                If DataMat(i, j) <> MissingVal Then
                    Square1 += DataMat(i, j) ^ 2
                    Sum1 += DataMat(i, j)
                    N += 1
                End If
            Next i
            ' Sample variance of the non-missing values of column j; a column with fewer than two
            ' such values gives a zero divisor.
            CovMat(j, j) = (N * Square1 - Sum1 ^ 2) / (N * (N - 1))
        Next j
    End Sub
    ''' <summary>
    ''' Partial correlation of variables 2 and 3 with variable 1 held fixed; with all three inputs
    ''' 0.5 it is 0.25 / 0.75, about 0.333. An R12 or R13 of magnitude 1 makes the divisor zero.
    ''' </summary>
    Public Function GetPartialR23(ByVal R23 As Double, ByVal R12 As Double, ByVal R13 As Double) As Double
        Dim p As Double
        p = (R23 - R12 * R13) / Sqrt((1 - R12 * R12) * (1 - R13 * R13))
        Return p
    End Function
    ''' <summary>
    ''' Fills OutMultMean through mStatDescriptive.GetMultMean. It then fills the strict lower
    ''' triangle of CPMat with sums of products of deviations from those means. The diagonal is not
    ''' written, and the function returns True in every case.
    ''' </summary>
    Public Function GetCPLM(ByRef InMat(,) As Double, ByRef CPMat(,) As Double, ByVal NumCase As Long, ByVal NumVar As Long, ByRef OutMultMean() As Double, Optional ByVal bVarInCol As Boolean = True) As Boolean
        'if bVarInCol = True (default to True), then variables are in columns and cases are in rows
        'if bVarInCol = False, then variables are in rows and cases are in columns
        Dim i, j, k As Integer

        ' ReDim on this ByRef parameter hands the caller a new zeroed array of NumVar elements in
        ' place of whatever it passed in.
        ReDim OutMultMean(NumVar - 1)
        mStatDescriptive.GetMultMean(InMat, OutMultMean, NumVar, NumCase, bVarInCol)

        If bVarInCol = True Then
            For i = 1 To NumVar - 1
                For j = 0 To i - 1
                    CPMat(i, j) = 0
                    For k = 0 To NumCase - 1
                        ' For cases 1, 2, 3 against 3, 2, 1, both means are 2, so the deviation
                        ' products sum to (-1)(1) + 0 + (1)(-1) = -2.
                        CPMat(i, j) = CPMat(i, j) + (InMat(k, i) - OutMultMean(i)) * (InMat(k, j) - OutMultMean(j))
                    Next k
                Next j
            Next i
        Else
            For i = 1 To NumVar - 1
                For j = 0 To i - 1
                    CPMat(i, j) = 0
                    For k = 0 To NumCase - 1
                        CPMat(i, j) = CPMat(i, j) + (InMat(i, k) - OutMultMean(i)) * (InMat(j, k) - OutMultMean(j))
                    Next k
                Next j
            Next i
        End If
        Return True
    End Function
    ''' <summary>
    ''' Rescales a distance matrix so that its largest value becomes 1. LowerMat2Col converts it
    ''' into the one-dimensional Col1D, every entry is divided by the largest, and Col2LowerMat
    ''' writes the result into NewXLDistMat.
    ''' </summary>
    Public Sub TransformXLDistMat(ByRef XLDistMat() As Double, ByVal MatSize As Integer, ByRef NewXLDistMat() As Double)
        Dim LenMat1D As Long
        Dim i As Integer
        Dim ColMax As Double
        Dim Col1D() As Double

        'transform the distance matrix to another euclidean distance 
        LenMat1D = MatSize * (MatSize - 1) / 2
        ' The flat array holds MatSize * (MatSize - 1) / 2 entries, one per pair of items; MatSize
        ' 4 gives 6.
        ReDim Col1D(LenMat1D - 1)
        Call LowerMat2Col(XLDistMat, MatSize, Col1D)
        ' The whole flat array is searched; a largest value of 2 halves every entry in the loop
        ' below.
        ColMax = MaxValueDbl(Col1D, LenMat1D)
        For i = 0 To LenMat1D - 1
            Col1D(i) = Col1D(i) / ColMax
        Next i
        Call Col2LowerMat(Col1D, LenMat1D, NewXLDistMat, MatSize)
    End Sub
    ''' <summary>
    ''' Returns n! as a Double: 1 for any Number below 2, literal table values for 2 through 40, and
    ''' Exp(LnGamma(Number + 1)) above that. Above 170 the value exceeds the Double range and Exp
    ''' returns infinity.
    ''' </summary>
    Public Function Factorial(ByVal Number As Long) As Double
        'use LnGamma to speed up the calculation. The speed difference is significant.
        'Factorial Gets Very Big Very Quickly
        If Number < 2 Then
            Factorial = 1
        Else
            Select Case Number
                Case 2
                    Factorial = 2
                Case 3
                    Factorial = 6
                Case 4
                    Factorial = 24
                Case 5
                    Factorial = 120
                Case 6
                    Factorial = 720
                Case 7
                    Factorial = 5040
                Case 8
                    Factorial = 40320
                Case 9
                    Factorial = 362880
                Case 10
                    Factorial = 3628800
                Case 11
                    Factorial = 39916800
                Case 12
                    Factorial = 479001600
                Case 13
                    Factorial = 6227020800
                Case 14
                    Factorial = 87178291200
                Case 15
                    Factorial = 1307674368000
                Case 16
                    Factorial = 20922789888000
                Case 17
                    Factorial = 355687428096000
                Case 18
                    Factorial = 6402373705728000
                Case 19
                    Factorial = 1.21645100408832E+17
                Case 20
                    Factorial = 2.4329020081766400000000000000000000000000E+18
                Case 21
                    Factorial = 5.1090942171709440000000000000000000000000E+19
                Case 22
                    Factorial = 1.1240007277776077000000000000000000000000E+21
                Case 23
                    Factorial = 2.5852016738884976000000000000000000000000E+22
                Case 24
                    Factorial = 6.2044840173323940000000000000000000000000E+23
                Case 25
                    Factorial = 1.5511210043330986000000000000000000000000E+25
                Case 26
                    Factorial = 4.0329146112660565000000000000000000000000E+26
                Case 27
                    Factorial = 1.0888869450418352000000000000000000000000E+28
                Case 28
                    Factorial = 3.0488834461171387000000000000000000000000E+29
                Case 29
                    Factorial = 8.8417619937396863000000000000000000000000E+30
                Case 30
                    Factorial = 2.6525285981219104000000000000000000000000E+32
                Case 31
                    Factorial = 8.2228386541779200000000000000000000000000E+33
                Case 32
                    Factorial = 2.6313083693369345000000000000000000000000E+35
                Case 33
                    Factorial = 8.6833176188118859000000000000000000000000E+36
                Case 34
                    Factorial = 2.9523279903960413000000000000000000000000E+38
                Case 35
                    Factorial = 1.0333147966386145000000000000000000000000E+40
                Case 36
                    Factorial = 3.7199332678990122000000000000000000000000E+41
                Case 37
                    Factorial = 1.3763753091226345000000000000000000000000E+43
                Case 38
                    Factorial = 5.2302261746660111000000000000000000000000E+44
                Case 39
                    Factorial = 2.0397882081197444000000000000000000000000E+46
                Case 40
                    Factorial = 8.1591528324789757000000000000000000000000E+47
                Case Else
                    Factorial = Exp(LnGamma(Number + 1))
            End Select
        End If
    End Function
    ''' <summary>
    ''' Multinomial coefficient Numerator! / (Denom1! Denom2! Denom3! Denom4!), computed in log
    ''' space so that large factorials are never formed before the division; 4, 1, 1, 1, 1 gives 24.
    ''' No return type is declared, so the Double from Exp comes back as Object.
    ''' </summary>
    Public Function TetraNomial(ByVal Numerator As Long, ByVal Denom1 As Long, ByVal Denom2 As Long, ByVal Denom3 As Long, ByVal Denom4 As Long)
        'tetranomial works only when the sum of all four denom's equal the numerator.
        TetraNomial = Exp(LnGamma(Numerator + 1) - LnGamma(Denom1 + 1) - LnGamma(Denom2 + 1) - LnGamma(Denom3 + 1) - LnGamma(Denom4 + 1))
    End Function
    ''' <summary>
    ''' Fills ExpMat with the expected counts of a contingency table under independence: row total
    ''' times column total over the grand total. For the 2 by 2 table 10, 20 / 30, 40 the row totals
    ''' are 30 and 70 and the column totals 40 and 60, so ExpMat(0, 0) is 30 * 40 / 100 = 12.
    ''' </summary>
    Public Sub Obs2Exp(ByVal FreqMat As Object, ByVal NumRow As Integer, ByVal NumCol As Integer, ByVal ExpMat(,) As Double, ByVal RowSum() As Double, ByVal ColSum() As Double, ByVal total As Double)
        Dim i, j As Long
        ' X and Y are the last row and column indexes used by the final loop.
        Dim X, Y As Long
        X = NumRow - 1
        Y = NumCol - 1
        ' A single row or single column shows a message and returns before any output array is
        ' changed.
        If NumRow = 1 Or NumCol = 1 Then
            MsgBox("The input is an array, not an matrix", vbCritical)
            Exit Sub
        End If
        For i = 0 To NumRow - 1
            RowSum(i) = 0
        Next i
        For j = 0 To NumCol - 1
            ColSum(j) = 0
        Next j
        For i = 0 To NumRow - 1
            For j = 0 To NumCol - 1
                ExpMat(i, j) = 0
            Next j
        Next i
        ' total is ByVal, so the grand total accumulated here is not returned to the caller.
        ' RowSum, ColSum and ExpMat are arrays, so the caller sees their new contents.
        total = 0
        For i = 0 To NumRow - 1
            For j = 0 To NumCol - 1
                ' FreqMat is an Object, so element access and the additions are resolved at run
                ' time.
                RowSum(i) += (FreqMat(i, j))
                ColSum(j) += (FreqMat(i, j))
                total += (FreqMat(i, j))
            Next j
        Next i
        For i = 0 To X
            For j = 0 To Y
                ExpMat(i, j) = RowSum(i) * ColSum(j) / total
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Writes into Prop each element of vArray divided by the sum of the first NumDat elements; 1
    ''' and 3 give 0.25 and 0.75.
    ''' </summary>
    Public Sub ArrayFreq2Prop(ByVal vArray As Object, ByVal NumDat As Long, ByVal Prop() As Double, Optional ByVal total As Double = 0)
        'this procedure changes an array of frequencies to probabilities
        Dim i As Long
        ' Any total passed in is discarded, and since total is ByVal the sum stays local.
        total = 0
        For i = 0 To NumDat - 1
            ' Prop is cleared first so that it stays all zeros when the sum is not positive.
            Prop(i) = 0
        Next i
        For i = 0 To NumDat - 1
            total += vArray(i)
        Next i
        If total > 0 Then
            For i = 0 To NumDat - 1
                Prop(i) = vArray(i) / total
            Next i
        End If
    End Sub


End Module
