Imports MathNet.Numerics
Imports MathNet.Numerics.Distributions

Module mStatDist
    ''' <summary>
    ''' The upper-tail probability of F with DF1 (numerator) and DF2 (denominator) degrees of
    ''' freedom, the ProbF the reports print. Example: FArea(10, 8, 3.347) = 0.05, the 5% point of
    ''' the table.
    ''' </summary>
    Public Function FArea(ByVal DF1 As Double, ByVal DF2 As Double, ByVal F As Double) As Double
        Return 1 - FisherSnedecor.CDF(DF1, DF2, F)
    End Function

    ''' <summary>
    ''' The lower-tail (cumulative) chi-square probability of x with DF degrees of freedom, so
    ''' 1 − ChiSqd is the p-value: ChiSqd(1, 3.841) = 0.95.
    ''' </summary>
    Public Function ChiSqd(ByVal DF As Double, ByVal x As Double) As Double
        Return ChiSquared.CDF(DF, x)
    End Function

    ''' <summary>
    ''' ln Γ(x); for a whole number n, LnGamma(n + 1) = ln n!.
    ''' </summary>
    Public Function LnGamma(ByVal x As Double) As Double
        Return SpecialFunctions.GammaLn(x)
    End Function

    ''' <summary>
    ''' Student-Newman-Keuls-style comparison of ArraySize variances; sOut is replaced by the
    ''' table. The variances are ranked from smallest to largest, and each range of ranks, widest
    ''' first, is tested by F = its largest / its smallest variance (numerator DF from the larger).
    ''' The larger is put on top, so the test is two-tailed, and a range spanning s steps is held
    ''' to Level = 0.05 / (2s): wider ranges need stronger evidence, as SNK's critical values grow
    ''' with the range. A range found not different leaves every range inside it untested and not
    ''' different. Example: 9, 1.5, 1, 1.2 (DF 20 each) rank 3 4 2 1; 9/1 differs, 1.5/1 does
    ''' not, so 1.2/1 and 1.5/1.2 inside it are not tested, and 9/1.2 and 9/1.5 differ.
    ''' </summary>
    Public Sub SNKTestVar(ByRef varArray() As Double, ByRef DFArray() As Integer, ByVal ArraySize As Integer, ByRef sOut As String)
        Const Alpha As Double = 0.05
        Dim Order(ArraySize - 1) As Integer
        Dim Sorted(ArraySize - 1) As Double
        ' NotDiff(lo, hi) marks a range of ranks found, or lying inside one found, not different.
        Dim NotDiff(ArraySize - 1, ArraySize - 1) As Boolean
        Dim Steps, lo, hi, iLo, iHi As Integer
        Dim F, ProbF, Level As Double
        Dim sPair As String

        For lo = 0 To ArraySize - 1
            Order(lo) = lo
        Next lo
        Array.Copy(varArray, Sorted, ArraySize)
        Array.Sort(Sorted, Order)

        sOut = "Student-Newman-Keuls comparisons of the variances." & vbCrLf
        sOut &= "Ranked from smallest to largest:"
        For lo = 0 To ArraySize - 1
            sOut &= " " & Order(lo) + 1
        Next lo
        sOut &= vbCrLf & "Level = 0.05 / (2 x Steps): two-tailed, adjusted for the steps spanned." & vbCrLf
        sOut &= "===================================================================" & vbCrLf
        sOut &= FmtStr("Pair", 9) & "  Steps          F       ProbF       Level" & vbCrLf
        For Steps = ArraySize - 1 To 1 Step -1
            For lo = 0 To ArraySize - 1 - Steps
                hi = lo + Steps
                iLo = Order(lo)
                iHi = Order(hi)
                ' Pairs are named by the variances' own numbers, larger first.
                sPair = FmtStr(iHi + 1 & " / " & iLo + 1, 9) & NFInt(Steps, 7)
                ' The two ranges one step wider that hold this one; marks pass inward through them.
                If (lo > 0 AndAlso NotDiff(lo - 1, hi)) OrElse (hi < ArraySize - 1 AndAlso NotDiff(lo, hi + 1)) Then
                    NotDiff(lo, hi) = True
                    sOut &= sPair & "  Inside a range not different" & vbCrLf
                Else
                    F = Sorted(hi) / Sorted(lo)
                    ProbF = FArea(DFArray(iHi), DFArray(iLo), F)
                    Level = Alpha / (2 * Steps)
                    NotDiff(lo, hi) = ProbF >= Level
                    sOut &= sPair & NF(F, 11, 3) & NF(ProbF, 12, 5) & NF(Level, 12, 5) & If(NotDiff(lo, hi), "  Not different", "  Different") & vbCrLf
                End If
            Next lo
        Next Steps
        sOut &= "===================================================================" & CRCR
    End Sub
End Module
