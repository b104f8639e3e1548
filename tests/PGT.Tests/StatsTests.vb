''' <summary>
''' Checks the statistics modules against results worked by hand or read from printed tables, from
''' variance comparisons and ANOVA to ranks, covariance matrices and least-squares fits. Printed
''' reports are matched piece by piece, with Rule standing for the separator line they contain. A
''' Modal answers the one message box, raised for an empty ANOVA group. The onset tests build exact
''' data with OnsetData from known parameters and recompute each returned fit's residual sum with
''' OnsetRSS, so a fit is judged by its own objective.
''' </summary>
Public Class StatsTests
    Private Const Rule As String = "==================================================================="

    <Fact>
    Public Sub CompareTwoVarAndBartlettPrintTheirExamples()
        ' CompareTwoVar's example: 4 and 2 on DF 10 and 8 give F = 2 and ProbF = 0.16899.
        Dim s As String = ""
        mMathStat.CompareTwoVar(New Double() {4, 2}, New Integer() {10, 8}, s, "Sample")
        ' Row 1 carries F = 4 / 2 = 2 with its probability; row 2 holds the smaller variance, 2,
        ' which is marked best-fit and has no F of its own.
        Assert.Contains("1          4.00000      2.000     0.16899" & vbCrLf & "2          2.00000  <--Best-fit" & vbCrLf & Rule, s)
        ' Bartlett's example: 4.463 / 1.05 = 4.250 on 1 DF, p = 0.0392; Part II follows.
        mMathStat.Bartlett(New Double() {4, 1}, New Integer() {10, 10}, 2, s, "Sample")
        Assert.Contains("DF = 1" & vbCrLf & "ProbF. =   0.0392", s)
        Assert.Contains("Part II:" & vbCrLf & vbCrLf & "Student-Newman-Keuls", s)
        ' The pair 1/2 spans one step, so its level is 0.05 / (2 × 1) = 0.025; F = 4 / 1 = 4 with
        ' ProbF 0.01958 falls below it, hence Different.
        Assert.Contains("1 / 2          1      4.000     0.01958     0.02500  Different", s)
    End Sub

    <Fact>
    Public Sub OneWayANOVAGivesTheHayesExampleAndReportsAnEmptyGroup()
        Dim SST, SSB, SSE, MSB, MSE, F, ProbF As Double
        Dim DFB, DFE As Integer
        mMathStat.OneWayANOVA(New Object() {New Double() {1, 2, 3}, New Double() {4, 5, 6}}, 2, New Integer() {3, 3}, SST, SSB, SSE, MSB, MSE, DFB, DFE, F, ProbF)
        ' Grand mean 3.5: SST = 6.25 + 2.25 + 0.25 + 0.25 + 2.25 + 6.25 = 17.5; SSB = 3 × 1.5² × 2
        ' = 13.5; SSE = 2 + 2 = 4; with DFB 1 and DFE 4, MSE = 1 and F = 13.5.
        Assert.Equal({17.5, 13.5, 4, 13.5, 0.02131}, {SST, SSB, SSE, F, Math.Round(ProbF, 5)})
        Assert.Equal({1, 4}, {DFB, DFE})
        ' No sum of squares can be -1, so if it survives the call the empty group stopped the run
        ' before any output was written.
        SST = -1
        Using m As New Modal(Modal.Click("OK"))
            mMathStat.OneWayANOVA(New Object() {New Double() {1, 2, 3}, New Double() {}}, 2, New Integer() {3, 0}, SST, SSB, SSE, MSB, MSE, DFB, DFE, F, ProbF)
            Assert.Equal({"OneWayANOVA: Group 2 is empty."}, m.Seen)
        End Using
        Assert.Equal(-1, SST)
    End Sub

    <Fact>
    Public Sub DistributionsMatchTablesAndFactorialUsesLnGammaAbove40()
        ' FArea is checked as an upper-tail area at tabled points: 3.347 is F's 5% point on 10 and
        ' 8 DF, and 21.2 its 1% point on 1 and 4 DF.
        Assert.Equal(0.05, mStatDist.FArea(10, 8, 3.347), 4)
        Assert.Equal(0.01, mStatDist.FArea(1, 4, 21.2), 4)
        ' ChiSqd is checked as a lower-tail area: 3.841 and 18.307 are the 95th percentiles on 1
        ' and 10 DF.
        Assert.Equal(0.95, mStatDist.ChiSqd(1, 3.841), 4)
        Assert.Equal(0.95, mStatDist.ChiSqd(10, 18.307), 4)
        Assert.Equal(1, mMathStat.Factorial(41) / 3.3452526613163807E+49, 10)
        Assert.Equal(24, CDbl(mMathStat.TetraNomial(4, 1, 1, 1, 1)), 9)
    End Sub

    <Fact>
    Public Sub StableLogCoshDoesNotOverflow()
        ' For large |x|, ln cosh x equals |x| − ln 2 to double precision because e^−|x| vanishes;
        ' the next line shows the direct formula overflowing at 1000.
        Assert.Equal(1000 - Math.Log(2), Trigonometry.StableLogCosh(-1000), 9)
        Assert.True(Double.IsInfinity(Math.Log(Math.Cosh(1000))))
        Assert.Equal(Math.Log(Math.Cosh(0.5)), Trigonometry.StableLogCosh(0.5), 14)
    End Sub

    <Fact>
    Public Sub RanksGiveTiesTheirMeanRank()
        Assert.Equal({1, 4, 2.5, 2.5}, mRanking.RankingWithTiesUsingDict({10.0, 30, 20, 20}))
        ' Y rises with X, though not on a line, so their ranks lie on one.
        Assert.Equal(0, New clsMathnetNumericsStats().RankLinearRSS({10.0, 30, 20, 20}, {1.0, 900, 4, 4}), 9)
    End Sub

    <Fact>
    Public Sub FitMichaelisMentenRecoversVAndK()
        Dim X As Double() = Enumerable.Range(1, 12).Select(Function(i) CDbl(i)).ToArray()
        ' Y is exactly 5x / (2 + x): at x = 2, Y = 10 / 4 = 2.5, half of V, which is where K sits.
        Dim Y As Double() = X.Select(Function(x1) 5 * x1 / (2 + x1)).ToArray()
        Dim V, K, StdV, StdK As Double
        Assert.True(New clsMathnetNumericsStats().FitMichaelisMenten(X, Y, V, K, StdV, StdK))
        Assert.Equal(5, V, 3)
        Assert.Equal(2, K, 3)
        Assert.True(StdV < 0.001 AndAlso StdK < 0.001)
    End Sub

    <Fact>
    Public Sub MedianSortsAndAveragesTheMiddleForEvenN()
        ' Sorted 1, 2, 4, 5, the two middle values average to (2 + 4) / 2 = 3; for odd n, 1, 4, 5
        ' gives the single middle value 4.
        Assert.Equal(3.0, mMathStat.Median({5.0, 1, 4, 2}, 4))
        Assert.Equal(4.0, mMathStat.Median({5.0, 1, 4}, 3))
    End Sub

    <Fact>
    Public Sub GetCPLMTakesMeansByColumnsOrRows()
        Dim M(,) As Double = {{1, 2}, {3, 4}, {5, 7}}
        Dim T(,) As Double = {{1, 3, 5}, {2, 4, 7}}
        Dim CP(1, 1) As Double, Mean() As Double = Nothing
        mMathStat.GetCPLM(M, CP, 3, 2, Mean)
        ' Means are 9 / 3 = 3 and 13 / 3; CP(1, 0) sums the deviation products (−2)(−7/3) + 0 +
        ' 2(8/3) = 14/3 + 16/3 = 10.
        Assert.Equal({3, 13 / 3}, Mean)
        Assert.Equal(10, CP(1, 0), 9)
        CP(1, 0) = 0
        mMathStat.GetCPLM(T, CP, 3, 2, Mean, False)
        Assert.Equal({3, 13 / 3}, Mean)
        Assert.Equal(10, CP(1, 0), 9)
    End Sub

    <Fact>
    Public Sub SNKTestVarStopsInsideARangeNotDifferent()
        ' Ranked 3 (1), 4 (1.2), 2 (1.5), 1 (9): 2/3 is not different, so 4/3 and 2/4 inside it
        ' go untested.
        Dim s As String = ""
        ' Pairs are tested widest span first; once 2/3 is not different, pairs ranked between 3
        ' and 2 are reported untested. Three steps give level 0.05 / 6 = 0.00833, two 0.0125, one
        ' 0.025; 1/4 has F = 9 / 1.2 = 7.5.
        mStatDist.SNKTestVar({9, 1.5, 1, 1.2}, {20, 20, 20, 20}, 4, s)
        Assert.Equal("Student-Newman-Keuls comparisons of the variances." & vbCrLf &
                     "Ranked from smallest to largest: 3 4 2 1" & vbCrLf &
                     "Level = 0.05 / (2 x Steps): two-tailed, adjusted for the steps spanned." & vbCrLf & Rule & vbCrLf &
                     "Pair       Steps          F       ProbF       Level" & vbCrLf &
                     "1 / 3          3      9.000     0.00000     0.00833  Different" & vbCrLf &
                     "2 / 3          2      1.500     0.18609     0.01250  Not different" & vbCrLf &
                     "1 / 4          2      7.500     0.00002     0.01250  Different" & vbCrLf &
                     "4 / 3          1  Inside a range not different" & vbCrLf &
                     "2 / 4          1  Inside a range not different" & vbCrLf &
                     "1 / 2          1      6.000     0.00009     0.02500  Different" & vbCrLf & Rule & vbCrLf & vbCrLf, s)
    End Sub

    <Fact>
    Public Sub CovarianceMatricesDivideByNMinus1AndSkipMissingValues()
        ' Variables (1, 3, 5) and (2, 4, 7): variances 4 and 19/3, covariance 10 / 2.
        Dim M(,) As Double = {{1, 2}, {3, 4}, {5, 7}}
        Dim T(,) As Double = {{1, 3, 5}, {2, 4, 7}}
        For Each bVarInCol As Boolean In {True, False}
            Dim Cov(1, 1) As Double
            Assert.True(mMathStat.GetCovMat(If(bVarInCol, M, T), Cov, 3, 2, bVarInCol))
            Assert.Equal({4, 5, Math.Round(19 / 3, 9)}, {Cov(0, 0), Cov(1, 0), Cov(1, 1)}.Select(Function(x) Math.Round(x, 9)))
        Next
        ' -9 marks a missing value: the first column's variance is that of 1, 2, 3.
        Dim D(,) As Double = {{1, 2}, {2, 4}, {3, 6}, {-9, 8}}
        Dim Cov1(1, 1) As Double, Cov2(1, 1) As Double
        Using Bar As New ProgressBar
            ' The second column has no -9, so all of 2, 4, 6, 8 count: mean 5, squared deviations
            ' 9 + 1 + 1 + 9 = 20, divided by 3 gives 20/3.
            mMathStat.GetCovMatWithMissing(D, Cov1, 4, 2, Bar, -9)
        End Using
        mMathStat.GetCovMatWithMissing2(D, Cov2, 4, 2, -9)
        Assert.Equal({1, Math.Round(20 / 3, 9)}, {Cov1(0, 0), Cov1(1, 1)}.Select(Function(x) Math.Round(x, 9)))
        Assert.Equal({1, Math.Round(20 / 3, 9)}, {Cov2(0, 0), Cov2(1, 1)}.Select(Function(x) Math.Round(x, 9)))
    End Sub

    <Fact>
    Public Sub OutputsPassedByReferenceReachTheCaller()
        Dim SumX As Double
        ' Y = 2X exactly, so the correlation is 1, and SumX comes back as 1 + 2 + 3 = 6.
        Assert.Equal(1, mMathStat.Correl2({1.0, 2, 3}, {2.0, 4, 6}, 0, 2, SumX), 9)
        Assert.Equal(6, SumX)
        ' An array too small for two more items grows by ten.
        Dim IDs As Object = New Integer(1) {}
        mMathStat.CheckDimension(IDs, 1, 2, 10)
        Assert.Equal(11, UBound(IDs))
    End Sub

    ''' <summary>
    ''' The onset scans' objective at TD, TAToTDRatio, SD and onset TA, with weights 1.
    ''' </summary>
    Private Shared Function OnsetRSS(X As Double(), Y As Double(), TD As Double, K As Double, SD As Double, TA As Double) As Double
        ' Residuals before the onset are weighted by TA − x + 1 (x = 5 with TA = 8 gives 4), later
        ' ones by 1; the weight multiplies the squared residual, since ^ binds before *.
        Return X.Select(Function(x1, i) If(TA > x1, TA - x1 + 1, 1) * (Y(i) - (1.5 * TD * (x1 - TA) + TD / 2 / K * (Trigonometry.StableLogCosh(K * (x1 - SD)) - Trigonometry.StableLogCosh(K * (TA - SD))))) ^ 2).Sum()
    End Function

    ''' <summary>
    ''' The onset model with TD 1, TAToTDRatio 0.5, SD 20 and onset 8 at x = 0 to 40.
    ''' </summary>
    Private Shared Function OnsetData(ByRef X As Double()) As Double()
        X = Enumerable.Range(0, 41).Select(Function(i) CDbl(i)).ToArray()
        Return X.Select(Function(x1) 1.5 * (x1 - 8) + (Math.Log(Math.Cosh(0.5 * (x1 - 20))) - Math.Log(Math.Cosh(0.5 * (8 - 20))))).ToArray()
    End Function

    <Fact>
    Public Sub OnsetScansReturnTheBestTrialWithinTheRange()
        ' Scanned from 12, the best onset is the range's lower end, and the scan's last trial is
        ' not its best.
        Dim X As Double() = Nothing, Y As Double() = OnsetData(X)
        Dim rp As New clsMathnetNumericsStats
        Dim P As Double() = {}
        Dim RSS As Double = rp.NonLinearRSS_fixedTA(X, Y, {1, 0.5, 20}, 12, 40, P)
        Assert.Equal(4, P.Length)
        Assert.InRange(P(3), 12, 40)
        ' The returned RSS must equal the objective recomputed at the returned parameters, which
        ' holds only if the best trial's parameters came back with it.
        Assert.Equal(RSS, OnsetRSS(X, Y, P(0), P(1), P(2), P(3)), 6)
        RSS = rp.NonLinearWeightedRSS_fixedTA(X, Y, {1, 0.5, 20, 0}, X.Select(Function(x1) 1.0).ToArray(), 12, 40, P)
        Assert.Equal(5, P.Length)
        Assert.InRange(P(4), 12, 40)
        Assert.Equal(RSS, OnsetRSS(X, Y, P(0), P(1), P(2), P(4)), 6)
        ' When every trial stops at its iteration limit, 1e20 comes back and Param is kept.
        Assert.Equal(1.0E+20, rp.NonLinearRSS_fixedTA(X, Y, {1, 0.5, 20}, 12, 40, P, 1))
        Assert.Equal(5, P.Length)
    End Sub

    <Fact>
    Public Sub QuadraticAndBoundedFitsUseTheirOwnParameters()
        Dim X As Double() = Enumerable.Range(0, 10).Select(Function(i) CDbl(i)).ToArray()
        Dim Y As Double() = X.Select(Function(x1) 1 + 4 * x1 + 2 * x1 * x1).ToArray()
        Dim rp As New clsMathnetNumericsStats
        Dim P As Double() = Nothing, Pred As Double() = Nothing, RSS, lnL As Double
        ' Predictions are the fitted quadratic's, from its three coefficients.
        rp.ConstrainedPoly(X, Y, {1, 4, 2}, 2, P, Pred, RSS, lnL)
        Assert.Equal(X.Select(Function(x1) P(0) + P(1) * x1 + P(2) * x1 ^ 2), Pred)
        rp.ConstrainedPolyWt(X, Y, {1, 4, 2}, 2, P, X.Select(Function(x1) 1.0).ToArray(), Pred, RSS, lnL)
        Assert.Equal(X.Select(Function(x1) P(0) + P(1) * x1 + P(2) * x1 ^ 2), Pred)
        ' The bounded fit of the onset model reads the points that the last fit loaded.
        Y = OnsetData(X)
        rp.NonLinearRSS(X, Y, {1, 0.5, 20, 8})
        Dim V = Function(a As Double()) MathNet.Numerics.LinearAlgebra.Vector(Of Double).Build.DenseOfArray(a)
        ' Starting from (1.2, 0.6, 18, 7) within bounds 0.1 to 10 for the first two and 0 to 40
        ' for the last two, the fit must reach the generating 1, 0.5, 20, 8 to 3 places.
        Dim r = rp.TD_LM_Der(V(X), V(Y), V({1.2, 0.6, 18, 7}), V({0.1, 0.1, 0, 0}), V({10, 10, 40, 40}))
        Assert.Equal({1, 0.5, 20, 8}, r.MinimizingPoint.Select(Function(p1) Math.Round(p1, 3)))
    End Sub
End Class
