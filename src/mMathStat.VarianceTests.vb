' Builds plain-text statistical reports on variances and computes a one-way analysis of variance.
' CompareTwoVar appends an F-test table for two variances to the caller's string. Bartlett
' replaces the string with four parts: a Bartlett chi-square result, a table of per-variance
' F-tests against one reference row, and the text that SNKTestVar returns. OneWayANOVA writes no
' text and returns sums of squares, mean squares, degrees of freedom, F and its probability
' through its ByRef arguments. Both report routines lay out tables the same way: they size a blank
' buffer from fixed row widths, then write each row into it in order with the Mid statement.
Partial Module mMathStat
    ''' <summary>
    ''' The smaller of the two variances becomes the reference row (Best) and the other is divided
    ''' by it, so F is never below 1. For example, variances 8 and 2 give Best = 1 and F = 4, tested
    ''' with DF(0) as numerator and DF(1) as denominator. Equal variances take the Else branch,
    ''' which makes row 0 the reference with F = 1. The report is appended to whatever sOutStr
    ''' already holds.
    ''' </summary>
    Public Sub CompareTwoVar(ByRef varArray As Object, ByRef DFArray As Object, ByRef sOutStr As String, ByRef sVarArrayHeadingMax7 As String, Optional ByRef OptArray As Object = Nothing, Optional ByRef OptArrayHeadingMax14 As String = " ")
        'Purpose: compares two variances, and shows F-regults
        'Inputs: varArray is a variance array that contains two variances.
        '   DFArray contains DF for Variances in varArray.
        '   sVarArrayHeadingMax7: heading of variance array var.
        '       This heading will be used when outputing test results.
        '   OptArray (optional) is on array to be displayed with variance
        '   OptArrayHeadingMax14: heading of OptArray
        'Outputs: sOutStr: output string containing the report.
        'Dependents: NF, FmtStr, FArea

        'NOTE: F = larger variance / smaller variance with shortcut.
        '   The algorithem here compare and shuffle orders of variances
        '   automatically. Therefore, the user need not worry about the
        '   issue;and may just enter varitances in arbitrary order.
        Dim J As Integer
        Dim VRatio, Prob As Double
        Dim VMin As Double
        Dim TheTests As String
        Dim linewidth As Integer
        Dim linewidth1 As Integer
        Dim height1 As Integer
        Dim Best As Integer
        Dim n As Integer

        ' n fixes the row count at two, and every buffer size below is computed from it.
        n = 2
        'Calculate Variance and F
        If varArray(0) > varArray(1) Then
            VRatio = varArray(0) / varArray(1)
            Prob = FArea(DFArray(0), DFArray(1), VRatio)
            ' VMin is the F denominator used in the table loop.
            VMin = varArray(1)
            Best = 1
        Else
            VRatio = varArray(1) / varArray(0)
            Prob = FArea(DFArray(1), DFArray(0), VRatio)
            VMin = varArray(0)
            Best = 0
        End If

        'Output Title and heading
        sOutStr = sOutStr & "F-test of the difference between two variances." & vbCrLf
        sOutStr = sOutStr & "===================================================================" & vbCrLf

        ' When the reference variance is not positive, no F can be formed, so only the variance
        ' column is printed. Tested rows then shrink to 20 characters, or 34 with OptArray.
        If VMin > 0 Then
            If OptArray Is Nothing Then
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7) & "   Variance          F       ProbF" & vbCrLf
                ' Row widths are the sums of the requested field widths. A tested row is
                ' 7+11+11+12 plus the two-character line break, which is 43. The reference row is
                ' 7+11 plus the 13-character "  <--Best-fit" marker plus the line break, which is
                ' 33.
                linewidth = 43
                linewidth1 = 33
                ' Mid overwrites in place and never lengthens the string, so the buffer must hold
                ' exactly one reference row and n-1 tested rows: 43*1+33 = 76 characters here.
                TheTests = Space(linewidth * (n - 1) + linewidth1)
                height1 = 1
                For J = 0 To n - 1
                    ' height1 is the 1-based start of the next row. It advances by the width of
                    ' the row just written, so the rows stay contiguous wherever Best falls.
                    If J = Best Then
                        Mid(TheTests, height1) = FmtStr(J + 1, 7) & NF(varArray(J), 11, 5) & "  <--Best-fit" & vbCrLf
                        height1 = height1 + linewidth1
                    Else
                        ' This repeats the ratio and probability from the top of the method, with
                        ' the reference row's DF as the denominator DF.
                        VRatio = varArray(J) / VMin
                        Prob = FArea(DFArray(J), DFArray(Best), VRatio)
                        Mid(TheTests, height1) = FmtStr(J + 1, 7) & NF(varArray(J), 11, 5) & NF(VRatio, 11, 3) & NF(Prob, 12, 5) & vbCrLf
                        height1 = height1 + linewidth
                    End If
                Next
            Else
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7) & FmtStr(OptArrayHeadingMax14, 14, False) & "   Variance          F       ProbF" & vbCrLf
                ' The 14-wide OptArray column widens both row kinds by 14, giving 57 and 47.
                linewidth = 57
                linewidth1 = 47
                TheTests = Space(linewidth * (n - 1) + linewidth1)
                height1 = 1
                For J = 0 To n - 1
                    If J = Best Then
                        Mid(TheTests, height1) = FmtStr(J + 1, 7) & NF(OptArray(J), 14, 5) & NF(varArray(J), 11, 5) & "  <--Best-fit" & vbCrLf
                        height1 = height1 + linewidth1
                    Else
                        VRatio = varArray(J) / VMin
                        Prob = FArea(DFArray(J), DFArray(Best), VRatio)
                        Mid(TheTests, height1) = FmtStr(J + 1, 7) & NF(OptArray(J), 14, 5) & NF(varArray(J), 11, 5) & NF(VRatio, 11, 3) & NF(Prob, 12, 5) & vbCrLf
                        height1 = height1 + linewidth
                    End If
                Next
            End If
        Else
            If OptArray Is Nothing Then
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7) & "   Variance" & vbCrLf
                linewidth = 20
                linewidth1 = 33
                TheTests = Space(linewidth * (n - 1) + linewidth1)
                height1 = 1
                For J = 0 To n - 1
                    If J = Best Then
                        Mid(TheTests, height1) = FmtStr(J + 1, 7) & NF(varArray(J), 11, 5) & "  <--Best-fit" & vbCrLf
                        height1 = height1 + linewidth1
                    Else
                        Mid(TheTests, height1) = FmtStr(J + 1, 7) & NF(varArray(J), 11, 5) & vbCrLf
                        height1 = height1 + linewidth
                    End If
                Next
            Else
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7) & FmtStr(OptArrayHeadingMax14, 14, False) & "   Variance" & vbCrLf
                linewidth = 34
                linewidth1 = 47
                TheTests = Space(linewidth * (n - 1) + linewidth1)
                height1 = 1
                For J = 0 To n - 1
                    If J = Best Then
                        Mid(TheTests, height1) = FmtStr(J + 1, 7) & NF(OptArray(J), 14, 5) & NF(varArray(J), 11, 5) & "  <--Best-fit" & vbCrLf
                        height1 = height1 + linewidth1
                    Else
                        Mid(TheTests, height1) = FmtStr(J + 1, 7) & NF(OptArray(J), 14, 5) & NF(varArray(J), 11, 5) & vbCrLf
                        height1 = height1 + linewidth
                    End If
                Next
            End If
        End If
        sOutStr = sOutStr & TheTests & "===================================================================" & CRCR
    End Sub

    ''' <summary>
    ''' Each variance must be positive because it is logged, and each DF must be nonzero because it
    ''' is inverted. ArraySize must be at least 2 for the correction factor. sOutStr is overwritten,
    ''' not appended to.
    ''' </summary>
    Public Sub Bartlett(ByRef varArray() As Double, ByRef DFArray() As Integer, ByVal ArraySize As Integer, ByRef sOutStr As String, ByRef sVarArrayHeadingMax7 As String, Optional ByRef OptArray As Object = Nothing, Optional ByRef OptArrayHeadingMax14 As String = " ")
        'Purchase: to do the Bartlett test for heterogeneity of variances
        'Inputs: varArray contains variances involved in the ANOVA table
        '   DFArray contains DF of Sum of Squres for variances
        '   ArraySize = number of variances involved

        Dim MinVar As Double
        Dim Best As Integer

        Dim i As Integer
        Dim N, DFError As Integer
        Dim sOutStrB, sOutStrA As String
        Dim SumDFVar, DFAlnVar As Double
        Dim ProB, ProbF, FRatio, PooledVar, SumL, sumx, X, C, ChiSqdValue, Numer As Double
        Dim lnVar() As Double
        Dim linewidth As Integer
        Dim linewidth1 As Integer
        Dim height1 As Integer

        ReDim lnVar(0 To ArraySize - 1)

        'Initialize variables
        Numer = 0

        'Bartlett
        For i = 0 To ArraySize - 1
            ' Numer, sumx, SumDFVar and N accumulate Σdf·ln(var), Σ1/df, Σdf·var and Σdf. The last
            ' three start from the zero that VB gives to locals.
            lnVar(i) = Math.Log(varArray(i))
            DFAlnVar = DFArray(i)
            Numer = Numer + DFAlnVar * lnVar(i)
            sumx = sumx + 1 / DFAlnVar
            SumDFVar = SumDFVar + varArray(i) * DFAlnVar
            ' N is the total DF, so SumDFVar / N is the DF-weighted pooled variance.
            N = N + DFArray(i)
        Next

        ' Worked example: variances 4 and 1 with 10 DF each give N = 20 and a pooled variance of
        ' 50/20 = 2.5. Then SumL = 20·ln 2.5 − 10·ln 4 ≈ 4.463, X = 1 + (0.2 − 0.05)/3 = 1.05, and
        ' the chi-square is ≈ 4.250 on 1 DF.
        PooledVar = SumDFVar / N
        SumL = Math.Log(PooledVar) * N - Numer
        ' X is Bartlett's correction factor. It is at least 1 because each 1/df is at least 1/N.
        X = 1 + 1 / (3 * (ArraySize - 1)) * (sumx - 1 / N)
        ChiSqdValue = SumL / X
        ' The log of the DF-weighted pooled variance is never below the DF-weighted mean of the
        ' logs, so SumL is non-negative in exact arithmetic. The clamp keeps any negative result,
        ' such as one from rounding, away from ChiSqd.
        C = IIf(ChiSqdValue < 0, 0, ChiSqdValue)

        'Test significance of ChiSqd
        ProB = 1 - ChiSqd(ArraySize - 1, C)

        'Output for Bartlett test
        sOutStr = "===================================================================" & vbCrLf
        ' The assignment just above starts the report afresh and discards anything the caller left
        ' in sOutStr.
        sOutStr = sOutStr & "Performing Bartlett"
        sOutStr = sOutStr & "Null hypothesis: the variances are all equal." & CRCR
        sOutStr = sOutStr & "Bartlett"
        sOutStr = sOutStr & "DF = " & ArraySize - 1 & vbCrLf
        sOutStr = sOutStr & "ProbF. = " & NF(ProB, 8, 4) & CRCR

        ' ProB is one minus what ChiSqd returns. Above 0.99 the report stops here with no
        ' individual tests. Above 0.95, or above 0.05, a note is added and the tests follow. At
        ' 0.05 or below, no note is added.
        If ProB > 0.99 Then
            sOutStr = sOutStr & "The null hypothesis of equal variance is not rejected. There is hardly" & vbCrLf
            sOutStr = sOutStr & "any difference among " & sVarArrayHeadingMax7 & "s. Individual tests were not carried out." & vbCrLf
            Exit Sub
        ElseIf ProB > 0.95 Then
            sOutStr = sOutStr & "The null hypothesis of equal variance is not rejected. There is hardly" & vbCrLf
            sOutStr = sOutStr & "any difference among " & sVarArrayHeadingMax7 & "s. You should ignore the individual tests below." & CRCR
        ElseIf ProB > 0.05 Then
            sOutStr = sOutStr & "The null hypothesis of equal variance is not rejected. One may" & vbCrLf
            sOutStr = sOutStr & "ignore the rest of the tests below." & CRCR
        End If

        'Output heading for individual tests
        sOutStr = sOutStr & "===================================================================" & vbCrLf
        sOutStr = sOutStr & "The tests in Part I have not adjusted for experimentwise error rate," & vbCrLf
        sOutStr = sOutStr & "and are therefore not appropriate for multiple comparisons. However," & vbCrLf
        sOutStr = sOutStr & "such tests have been done frequently in literature." & CRCR
        sOutStr = sOutStr & "The tests in Part II are based on Student-Newman-Keuls test for" & vbCrLf
        sOutStr = sOutStr & "multiple comparisons,and have been adjusted for experimentwise" & vbCrLf
        sOutStr = sOutStr & "error rate." & CRCR

        ' MinVar is the F denominator for every other row and DFError is its DF. The row at Best
        ' is printed without a test.
        MinVar = MinValueDbl(varArray, ArraySize, Best)
        ' Each F below uses the reference row's DF as its denominator DF and the row's own DF as
        ' its numerator DF.
        DFError = DFArray(Best)

        sOutStr = sOutStr & "Part I:" & vbCrLf
        sOutStr = sOutStr & "===================================================================" & vbCrLf
        'Perform individual tests
        'Caluculate F ratios
        If MinVar > 0 Then
            If OptArray Is Nothing Then
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7) & "   Variance          F       ProbF" & vbCrLf
                ' Here linewidth1 is the tested-row width and linewidth is the reference-row
                ' width, the reverse of CompareTwoVar. With ArraySize = 4 the buffer is 43·3 + 33
                ' = 162 characters, sized for exactly one reference row.
                linewidth1 = 43
                linewidth = 33
                sOutStrA = Space(linewidth1 * (ArraySize - 1) + linewidth)
                height1 = 1
                For i = 0 To ArraySize - 1
                    ' height1 advances by the width of whichever row was just written, so the
                    ' single reference row can sit at any position.
                    If i = Best Then
                        Mid(sOutStrA, height1) = FmtStr(i + 1, 7) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbCrLf
                        height1 = height1 + linewidth
                    Else
                        FRatio = varArray(i) / MinVar
                        ProbF = FArea(DFArray(i), DFError, FRatio)
                        Mid(sOutStrA, height1) = FmtStr(i + 1, 7) & NF(varArray(i), 11, 5) & NF(FRatio, 11, 3) & NF(ProbF, 12, 5) & vbCrLf
                        height1 = height1 + linewidth1
                    End If
                Next
            Else
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7) & FmtStr(OptArrayHeadingMax14, 14, False) & "   Variance          F       ProbF" & vbCrLf
                linewidth1 = 57
                linewidth = 47
                sOutStrA = Space(linewidth1 * (ArraySize - 1) + linewidth)
                height1 = 1
                For i = 0 To ArraySize - 1
                    If i = Best Then
                        Mid(sOutStrA, height1) = FmtStr(i + 1, 7) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbCrLf
                        height1 = height1 + linewidth
                    Else
                        FRatio = varArray(i) / MinVar
                        ProbF = FArea(DFArray(i), DFError, FRatio)
                        Mid(sOutStrA, height1) = FmtStr(i + 1, 7) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & NF(FRatio, 11, 3) & NF(ProbF, 12, 5) & vbCrLf
                        height1 = height1 + linewidth1
                    End If
                Next
            End If
        Else
            ' A non-positive MinVar leaves only the variance column, with 20-character tested rows
            ' (34 with OptArray), as in CompareTwoVar.
            If OptArray Is Nothing Then
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7) & "   Variance" & vbCrLf
                linewidth1 = 20
                linewidth = 33
                sOutStrA = Space(linewidth1 * (ArraySize - 1) + linewidth)
                height1 = 1
                For i = 0 To ArraySize - 1
                    If i = Best Then
                        Mid(sOutStrA, height1) = FmtStr(i + 1, 7) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbCrLf
                        height1 = height1 + linewidth
                    Else
                        Mid(sOutStrA, height1) = FmtStr(i + 1, 7) & NF(varArray(i), 11, 5) & vbCrLf
                        height1 = height1 + linewidth1
                    End If
                Next
            Else
                sOutStr = sOutStr & FmtStr(sVarArrayHeadingMax7, 7) & FmtStr(OptArrayHeadingMax14, 14, False) & "   Variance" & vbCrLf
                linewidth1 = 34
                linewidth = 47
                sOutStrA = Space(linewidth1 * (ArraySize - 1) + linewidth)
                height1 = 1
                For i = 0 To ArraySize - 1
                    If i = Best Then
                        Mid(sOutStrA, height1) = FmtStr(i + 1, 7) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & "  <--Best-fit" & vbCrLf
                        height1 = height1 + linewidth
                    Else
                        Mid(sOutStrA, height1) = FmtStr(i + 1, 7) & NF(OptArray(i), 14, 5) & NF(varArray(i), 11, 5) & vbCrLf
                        height1 = height1 + linewidth1
                    End If
                Next
            End If
        End If
        'Output the result
        sOutStr = sOutStr & sOutStrA & "===================================================================" & CRCR

        'Execute SNK multi-variance test
        sOutStr = sOutStr & "Part II:" & vbCrLf
        ' sOutStrB is cleared so that after the call it holds only what SNKTestVar produced, which
        ' then follows the Part II label.
        sOutStrB = ""

        Call SNKTestVar(varArray, DFArray, ArraySize, sOutStrB)
        sOutStr = sOutStr & vbCrLf & sOutStrB

    End Sub
    ''' <summary>
    ''' Treats MultCol(i) as group i's values, indexed 0 to NPerGroup(i) − 1, and uses the
    ''' computational formulas with the correction term (ΣX)²/N. Results come back only through the
    ''' ByRef arguments.
    ''' </summary>
    Public Sub OneWayANOVA(ByRef MultCol As Object, ByVal NumGroup As Short, ByRef NPerGroup As Object, ByRef SST As Double, ByRef SSB As Double, ByRef SSE As Double, ByRef MSB As Double, ByRef MSE As Double, ByRef DFB As Integer, ByRef DFE As Integer, ByRef F As Double, ByRef ProbF As Double)
        ' See Hayes, W. L. 1981 (Statistics, 3rd Edition, CBS College Publishing) p. 299
        Dim i As Integer
        Dim j As Integer
        Dim NTotal As Integer
        Dim GroupSum() As Double, GroupMean() As Double, GroupSumSqs() As Double, CorrTerm As Double, TotalSum As Double, TotalSumSqs As Double, AllSumSqs As Double
        For i = 0 To NumGroup - 1
            ' An empty group raises an error through RaiseErr and leaves at once. Every output
            ' argument is assigned only after the loop, so all of them keep the caller's values.
            If NPerGroup(i) = 0 Then
                Call RaiseErr("OneWayANOVA", "Group " & i + 1 & " is empty.")
                Exit Sub
            End If

            ' The three arrays are re-created on every pass, so only entry i is filled afterwards.
            ' Everything carried between groups lives in the scalar totals.
            ReDim GroupSum(0 To NumGroup - 1)
            ReDim GroupMean(0 To NumGroup - 1)
            ReDim GroupSumSqs(0 To NumGroup - 1)
            For j = 0 To NPerGroup(i) - 1
                GroupSum(i) = GroupSum(i) + MultCol(i)(j)
                TotalSumSqs = TotalSumSqs + MultCol(i)(j) ^ 2
            Next j
            NTotal = NTotal + NPerGroup(i)
            TotalSum = TotalSum + GroupSum(i)
            GroupMean(i) = GroupSum(i) / NPerGroup(i)
            GroupSumSqs(i) = GroupSum(i) ^ 2 / NPerGroup(i)
            AllSumSqs = AllSumSqs + GroupSumSqs(i)
        Next i

        DFB = NumGroup - 1
        DFE = NTotal - NumGroup
        ' Worked example: groups {1,2,3} and {4,5,6} give CorrTerm = 21²/6 = 73.5, SST = 91 − 73.5
        ' = 17.5 and SSB = 36/3 + 225/3 − 73.5 = 13.5. That leaves SSE = 4, DFB = 1, DFE = 4 and F
        ' = 13.5/1 = 13.5.
        CorrTerm = TotalSum ^ 2 / NTotal
        SST = TotalSumSqs - CorrTerm
        SSB = AllSumSqs - CorrTerm
        SSE = SST - SSB
        ' The mean squares, and so F, are finite only with at least two groups (DFB > 0) and more
        ' observations than groups (DFE > 0).
        MSB = SSB / DFB
        MSE = SSE / DFE
        F = MSB / MSE
        ' FArea receives DFB as the numerator DF and DFE as the denominator DF, matching the order
        ' used in the two report routines.
        ProbF = FArea(DFB, DFE, F)
    End Sub
End Module
