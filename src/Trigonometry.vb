Module Trigonometry
    ''' <summary>
    ''' log(cosh x) written as |x| + log(1 + e^(−2|x|)) − log 2, which never forms cosh x itself,
    ''' so it does not overflow: StableLogCosh(1000) is 1000 − log 2 = 999.307, where
    ''' Math.Log(Math.Cosh(1000)) is infinity. For small x it equals log(cosh x).
    ''' </summary>
    Public Function StableLogCosh(ByVal x As Double) As Double
        Dim a As Double = Math.Abs(x)
        Return a + Math.Log(1 + Math.Exp(-2 * a)) - Math.Log(2)
    End Function
End Module
