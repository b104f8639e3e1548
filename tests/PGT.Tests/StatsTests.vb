Public Class StatsTests
    Private Const Rule As String = "==================================================================="

    <Fact>
    Public Sub CompareTwoVarAndBartlettPrintTheirExamples()
        ' CompareTwoVar's example: 4 and 2 on DF 10 and 8 give F = 2 and ProbF = 0.16899.
        Dim s As String = ""
        mMathStat.CompareTwoVar(New Double() {4, 2}, New Integer() {10, 8}, s, "Sample")
        Assert.Contains("1          4.00000      2.000     0.16899" & vbCrLf & "2          2.00000  <--Best-fit" & vbCrLf & Rule, s)
        ' Bartlett's example: 4.463 / 1.05 = 4.250 on 1 DF, p = 0.0392; Part II follows.
        mMathStat.Bartlett(New Double() {4, 1}, New Integer() {10, 10}, 2, s, "Sample")
        Assert.Contains("DF = 1" & vbCrLf & "ProbF. =   0.0392", s)
        Assert.Contains("Part II:" & vbCrLf & vbCrLf & "Student-Newman-Keuls", s)
        Assert.Contains("1 / 2          1      4.000     0.01958     0.02500  Different", s)
    End Sub

    <Fact>
    Public Sub OneWayANOVAGivesTheHayesExampleAndReportsAnEmptyGroup()
        Dim SST, SSB, SSE, MSB, MSE, F, ProbF As Double
        Dim DFB, DFE As Integer
        mMathStat.OneWayANOVA(New Object() {New Double() {1, 2, 3}, New Double() {4, 5, 6}}, 2, New Integer() {3, 3}, SST, SSB, SSE, MSB, MSE, DFB, DFE, F, ProbF)
        Assert.Equal({17.5, 13.5, 4, 13.5, 0.02131}, {SST, SSB, SSE, F, Math.Round(ProbF, 5)})
        Assert.Equal({1, 4}, {DFB, DFE})
        SST = -1
        Using m As New Modal(Modal.Click("OK"))
            mMathStat.OneWayANOVA(New Object() {New Double() {1, 2, 3}, New Double() {}}, 2, New Integer() {3, 0}, SST, SSB, SSE, MSB, MSE, DFB, DFE, F, ProbF)
            Assert.Equal({"OneWayANOVA: Group 2 is empty."}, m.Seen)
        End Using
        Assert.Equal(-1, SST)
    End Sub

    <Fact>
    Public Sub DistributionsMatchTablesAndFactorialUsesLnGammaAbove40()
        Assert.Equal(0.05, mStatDist.FArea(10, 8, 3.347), 4)
        Assert.Equal(0.01, mStatDist.FArea(1, 4, 21.2), 4)
        Assert.Equal(0.95, mStatDist.ChiSqd(1, 3.841), 4)
        Assert.Equal(0.95, mStatDist.ChiSqd(10, 18.307), 4)
        Assert.Equal(1, mMathStat.Factorial(41) / 3.3452526613163807E+49, 10)
        Assert.Equal(24, CDbl(mMathStat.TetraNomial(4, 1, 1, 1, 1)), 9)
    End Sub

    <Fact>
    Public Sub StableLogCoshDoesNotOverflow()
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
        Dim Y As Double() = X.Select(Function(x1) 5 * x1 / (2 + x1)).ToArray()
        Dim V, K, StdV, StdK As Double
        Assert.True(New clsMathnetNumericsStats().FitMichaelisMenten(X, Y, V, K, StdV, StdK))
        Assert.Equal(5, V, 3)
        Assert.Equal(2, K, 3)
        Assert.True(StdV < 0.001 AndAlso StdK < 0.001)
    End Sub

    <Fact>
    Public Sub MedianSortsAndAveragesTheMiddleForEvenN()
        Assert.Equal(3.0, mMathStat.Median({5.0, 1, 4, 2}, 4))
        Assert.Equal(4.0, mMathStat.Median({5.0, 1, 4}, 3))
    End Sub

    <Fact>
    Public Sub GetCPLMTakesMeansByColumnsOrRows()
        Dim M(,) As Double = {{1, 2}, {3, 4}, {5, 7}}
        Dim T(,) As Double = {{1, 3, 5}, {2, 4, 7}}
        Dim CP(1, 1) As Double, Mean() As Double = Nothing
        mMathStat.GetCPLM(M, CP, 3, 2, Mean)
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
End Class
