' Fits curves to paired X, Y data with Math.NET Numerics and reports residual sums of squares,
' fitted parameters, predicted values and Gaussian log-likelihoods. For a nonlinear fit, a public
' method first stores the data in the shared fields mX, mY and, when weighted, mWt. It then hands
' a private objective function to a Nelder–Mead simplex, or to a Levenberg–Marquardt minimizer in
' TD_LM_Der, and that objective reads those fields on every evaluation, so an instance can carry
' only one fit at a time. The fixed-TA routines also write mTA before each trial while they scan a
' shrinking grid of onset values and fit the remaining parameters at each one. Linear, polynomial,
' exponential, logarithmic, power, trigonometric and Michaelis–Menten fits wrap the library's Fit
' helpers or do their own least-squares algebra.
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics.LinearRegression
Imports MathNet.Numerics.Optimization

Friend Class clsMathnetNumericsStats
    ''' <summary>
    ''' The current data set. Every public nonlinear fit overwrites these before it minimises, and
    ''' every objective reads them by index from 0 to mX.Count − 1, so mY, and mWt for weighted
    ''' objectives, need at least as many entries as mX.
    ''' </summary>
    Dim mX, mY, mWt As Vector(Of Double)
    ''' <summary>
    ''' Onset value fixed for the current fixed-TA trial. The fixed-TA objectives read it in place
    ''' of a fourth parameter, and every iteration-limit message reports it.
    ''' </summary>
    Dim mTA As Double
    ''' <summary>
    ''' Returned in place of an RSS when minimisation throws, so a caller that compares RSS values
    ''' ranks a failed fit behind any finished one.
    ''' </summary>
    Dim mLargeRSS As Double = 1.0E+30
    ''' <summary>
    ''' Minimises the pre-onset-weighted RSS of the four-parameter onset model in GetRSS (TD, ratio,
    ''' SD, TA, in that order) and returns the minimum. On any exception it appends the reason to
    ''' sErr and returns mLargeRSS. Param is overwritten with the minimising point only when the
    ''' caller passes a non-Nothing array.
    ''' </summary>
    Public Function NonLinearRSS(X() As Double, Y() As Double, initGuess As Double(), Optional ByRef Param() As Double = Nothing, Optional NumIter As Integer = 50000, Optional ByRef sErr As String = "") As Double
        'Start with guess values of TD (x0) and TA (x1)
        'convert to vector version
        mX = Vector(Of Double).Build.DenseOfArray(X)
        ' These must be set before FindMinimum runs, because GetRSS takes only the parameter
        ' vector and reads the data from the fields.
        mY = Vector(Of Double).Build.DenseOfArray(Y)
        'initial guess point
        Dim initGuessVect = Vector(Of Double).Build.DenseOfArray(initGuess)
        Dim initGuessVectFull = Vector(Of Double).Build.DenseOfArray(initGuess)

        For i = 0 To initGuess.Length - 1
            ' The initial simplex step along each axis is 0.25% of that parameter's guess. For
            ' example, a TD guess of 40 gives a first step of 0.1, so the simplex starts with
            ' small, proportionate moves.
            initGuessVectFull(i) = initGuessVect(i) * 0.0025
        Next

        'minimizer used
        Dim minimizer As New NelderMeadSimplex(1.0E-10, NumIter)
        ' The minimizer calls GetRSS many times, each time with a candidate vector as long as
        ' initGuess. GetRSS reads entries 0 to 3, so initGuess needs at least four.
        Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf GetRSS)
        ' solve

        Dim result As MinimizationResult
        Try
            ' The third argument is the initial perturbation vector, which sets the size of the
            ' starting simplex.
            result = minimizer.FindMinimum([OF], initGuessVect, initGuessVectFull)

            If Param IsNot Nothing Then
                'output the parameters
                Param = result.MinimizingPoint.ToArray
            End If
            ' Value of GetRSS at the minimising point, which is the pre-onset-weighted sum of
            ' squares and not a plain RSS.
            NonLinearRSS = result.FunctionInfoAtMinimum.Value
        Catch ex As MathNet.Numerics.Optimization.MaximumIterationsException
            ' Reaching NumIter iterations is treated as a failure, and Param is left untouched.
            ' This method never sets mTA, so the message shows whatever the last fixed-TA scan on
            ' this instance left there, or 0 on a new instance.
            sErr &= "Reached the maximimum " & NumIter & " iterations when TA = " & mTA.ToString & Environment.NewLine
            NonLinearRSS = mLargeRSS

        Catch ex As Exception
            sErr &= ex.Message & Environment.NewLine
            NonLinearRSS = mLargeRSS
        End Try
    End Function
    ''' <summary>
    ''' Runs the same fit as NonLinearRSS but returns the parameters, the fitted values at X and a
    ''' log-likelihood through ByRef arguments, with a finer starting step of 0.025% of each guess.
    ''' On any exception only sErr changes, and RSS, ParamList, Pred and lnL keep the values the
    ''' caller passed in.
    ''' </summary>
    Public Sub NonLinear(X() As Double, Y() As Double, initGuess As Double(), ByRef ParamList() As Double, ByRef Pred() As Double, ByRef RSS As Double, ByRef lnL As Double, Optional NumIter As Integer = 50000,
                         Optional ByRef sErr As String = "")
        Dim result As MinimizationResult

        mX = Vector(Of Double).Build.DenseOfArray(X)
        mY = Vector(Of Double).Build.DenseOfArray(Y)
        'Start with guess values of TD (x0) and TA (x1)
        'convert to vector version
        'initial guess point
        Dim GuessVect = Vector(Of Double).Build.DenseOfArray(initGuess)
        ' Clone gives an independent vector, so scaling the perturbation below leaves the start
        ' point GuessVect unchanged.
        Dim GuessVectFull As Vector(Of Double) = GuessVect.Clone

        For i = 0 To initGuess.Length - 1
            ' For example, a guess of 40 gives a step of 0.01, ten times smaller than NonLinearRSS
            ' uses.
            GuessVectFull(i) = GuessVect(i) * 0.00025
        Next

        'minimizer used
        Dim minimizer As New NelderMeadSimplex(1.0E-10, NumIter)
        Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf GetRSS)
        ' solve

        Try
            result = minimizer.FindMinimum([OF], GuessVect, GuessVectFull)

            ' The minimum of GetRSS, which still includes the extra factor on residuals before TA.
            RSS = result.FunctionInfoAtMinimum.Value
            ParamList = result.MinimizingPoint.ToArray
            ' Maximised Gaussian log-likelihood with the variance estimated as RSS/n: −n/2·(ln RSS
            ' + ln(2π/n) + 1). For example, n = 10 and RSS = 5 give −5·(1.609 − 0.465 + 1) ≈
            ' −10.72. RSS must be positive for the logarithm.
            lnL = -X.Length / 2 * (Math.Log(RSS) + Math.Log(2 * Math.PI / X.Length) + 1)
            ' GetPred uses the same parameter order (TD, ratio, SD, TA) and evaluates at mX, which
            ' is the X just stored.
            Pred = GetPred(ParamList)

        Catch ex As MathNet.Numerics.Optimization.MaximumIterationsException
            sErr &= "Reached the maximimum " & NumIter & " iterations when TA = " & mTA.ToString & Environment.NewLine
        Catch ex As Exception
            sErr &= ex.Message & Environment.NewLine
        End Try
    End Sub
    ''' <summary>
    ''' Weighted counterpart of NonLinearRSS. It minimises GetRSS_Wt, returns its minimum, or
    ''' mLargeRSS on failure, and fills Param only if the caller passes a non-Nothing array. The
    ''' starting step is 0.02% of each guess.
    ''' </summary>
    Public Function NonLinearWeightedRSS(X() As Double, Y() As Double, InitGuess() As Double, Weights() As Double,
                                          Optional ByRef Param() As Double = Nothing, Optional NumIter As Integer = 50000, Optional ByRef sErr As String = "") As Double
        'Start with guess values of TD (x0) and TA (x1)
        'convert to vector version
        mX = Vector(Of Double).Build.DenseOfArray(X)
        mY = Vector(Of Double).Build.DenseOfArray(Y)
        ' GetRSS_Wt multiplies each squared residual by mWt at the same index, so Weights must
        ' line up with X point by point.
        mWt = Vector(Of Double).Build.DenseOfArray(Weights)
        'initial guess point
        Dim InitGuessVect = Vector(Of Double).Build.DenseOfArray(InitGuess)
        Dim InitGuessVectFull = Vector(Of Double).Build.DenseOfArray(InitGuess)

        For i = 0 To InitGuess.Length - 1
            ' For example, a guess of 50 gives an initial step of 0.01.
            InitGuessVectFull(i) = InitGuessVect(i) * 0.0002
        Next

        'minimizer used
        Dim minimizer As New NelderMeadSimplex(1.0E-10, NumIter)
        ' The objective is GetRSS_Wt, and this method sets mWt just above.
        Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf GetRSS_Wt)

        ' solve
        Dim result As MinimizationResult
        Try
            ' If this throws, the Catch blocks below return mLargeRSS and Param keeps its incoming
            ' value.
            result = minimizer.FindMinimum([OF], InitGuessVect, InitGuessVectFull)

            If Param IsNot Nothing Then
                'output the parameters
                Param = result.MinimizingPoint.ToArray
            End If
            NonLinearWeightedRSS = result.FunctionInfoAtMinimum.Value

        Catch ex As MathNet.Numerics.Optimization.MaximumIterationsException
            sErr &= "Reached the maximimum " & NumIter & " iterations when TA = " & mTA.ToString & Environment.NewLine
            NonLinearWeightedRSS = mLargeRSS
        Catch ex As Exception
            sErr &= ex.Message & Environment.NewLine
            NonLinearWeightedRSS = mLargeRSS
        End Try
    End Function
    ''' <summary>
    ''' Weighted counterpart of NonLinear. It fills ParamList, Pred, RSS and lnL from the GetRSS_Wt
    ''' minimum, and on any exception it leaves them as passed and appends the reason to sErr.
    ''' </summary>
    Public Sub NonLinearWeightedLS(X() As Double, Y() As Double, InitGuess() As Double, Weights() As Double, ByRef ParamList() As Double, ByRef Pred() As Double, ByRef RSS As Double, ByRef lnL As Double,
                                 Optional NumIter As Integer = 50000, Optional ByRef sErr As String = "")
        'Start with guess values of TD (x0) and TA (x1)
        'convert to vector version
        mX = Vector(Of Double).Build.DenseOfArray(X)
        mY = Vector(Of Double).Build.DenseOfArray(Y)
        ' Must be in place before FindMinimum, since GetRSS_Wt reads mWt on every evaluation.
        mWt = Vector(Of Double).Build.DenseOfArray(Weights)
        'initial guess point
        Dim GuessVect = Vector(Of Double).Build.DenseOfArray(InitGuess)
        Dim GuessVectFull As Vector(Of Double) = GuessVect.Clone

        For i = 0 To InitGuess.Length - 1
            ' The step is 0.025% of each guess, the same as NonLinear.
            GuessVectFull(i) = GuessVect(i) * 0.00025
        Next

        'minimizer used
        Dim minimizer As New NelderMeadSimplex(1.0E-10, NumIter)
        Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf GetRSS_Wt)

        ' solve

        Dim result As MinimizationResult

        Try
            result = minimizer.FindMinimum([OF], GuessVect, GuessVectFull)

            RSS = result.FunctionInfoAtMinimum.Value
            ParamList = result.MinimizingPoint.ToArray
            ' Same log-likelihood formula as NonLinear, but RSS here is the weighted minimum, so
            ' the weights feed into lnL.
            lnL = -X.Length / 2 * (Math.Log(RSS) + Math.Log(2 * Math.PI / X.Length) + 1)
            ' Predictions are unweighted model values at mX. The weights only shape the parameter
            ' search.
            Pred = GetPred(ParamList)

        Catch ex As MathNet.Numerics.Optimization.MaximumIterationsException
            sErr &= "Reached the maximimum " & NumIter & " iterations when TA = " & mTA.ToString & Environment.NewLine
        Catch ex As Exception
            sErr &= ex.Message & Environment.NewLine
        End Try
    End Sub
    ''' <summary>
    ''' Objective for the four-parameter onset model. With r the ratio and c1 = TD/2, the prediction
    ''' is 1.5·TD·(x − TA) + c1/r·(logcosh(r(x − SD)) − logcosh(r(TA − SD))), which is zero at x =
    ''' TA. Its slope 1.5·TD + 0.5·TD·tanh(r(x − SD)) moves from TD well below SD to 2·TD well above
    ''' SD when r &gt; 0. A ratio of 0 divides by zero.
    ''' </summary>
    Private Function GetRSS(ByVal parameters As Vector(Of Double)) As Double

        Dim TD = parameters(0)
        Dim TAToTDRatio = parameters(1)
        Dim SD = parameters(2)
        Dim TA = parameters(3)

        ' Filled point by point but only used to form each residual.
        Dim pred(mX.Count - 1) As Double
        Dim c1, c2a, c2b As Double
        Dim Diff As Double
        GetRSS = 0
        c1 = TD / 2

        ' The same offset is subtracted at every point so that the prediction passes through zero
        ' at x = TA. StableLogCosh computes log(cosh) without overflowing for large arguments.
        c2b = Trigonometry.StableLogCosh(TAToTDRatio * (TA - SD))
        For tId = 0 To mX.Count - 1
            c2a = (TD + c1) * (mX(tId) - TA)
            pred(tId) = c2a + c1 / TAToTDRatio * (Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) - c2b)
            Diff = mY(tId) - pred(tId)
            ' Squared residuals of points before the onset are multiplied by TA − x + 1. For
            ' example, TA = 10 and x = 7 give a factor of 4, and x = 9.5 gives 1.5, while points
            ' at or after TA count once.
            If TA > mX(tId) Then
                GetRSS += (TA - mX(tId) + 1) * Diff * Diff
            Else
                GetRSS += Diff * Diff
            End If
        Next


    End Function
    ''' <summary>
    ''' Same model and pre-onset factor as GetRSS, with each term also multiplied by mWt at that
    ''' index. For example, weight 2 at x = 7 with TA = 10 contributes 2·4·Diff². The return
    ''' variable starts at 0, the default for Double.
    ''' </summary>
    Private Function GetRSS_Wt(ByVal parameters As Vector(Of Double)) As Double

        Dim TD = parameters(0)
        Dim TAToTDRatio = parameters(1)
        Dim SD = parameters(2)
        Dim TA = parameters(3)

        Dim pred(mX.Count - 1) As Double
        Dim c1, c2a, c2b As Double
        Dim Diff As Double

        c1 = TD / 2

        c2b = Trigonometry.StableLogCosh(TAToTDRatio * (TA - SD))
        For tId = 0 To mX.Count - 1
            c2a = (TD + c1) * (mX(tId) - TA)
            pred(tId) = c2a + c1 / TAToTDRatio * (Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) - c2b)
            Diff = mY(tId) - pred(tId)
            If TA > mX(tId) Then
                GetRSS_Wt += mWt(tId) * (TA - mX(tId) + 1) * Diff * Diff
            Else
                GetRSS_Wt += mWt(tId) * Diff * Diff
            End If
        Next

    End Function


    ''' <summary>
    ''' Evaluates the GetRSS model at every point of mX for a finished parameter array (TD, ratio,
    ''' SD, TA) and returns one value per point, with no residuals or weights.
    ''' </summary>
    Private Function GetPred(ByVal parameters() As Double) As Double()

        Dim TD = parameters(0)
        Dim TAToTDRatio = parameters(1)
        Dim SD = parameters(2)
        Dim TA = parameters(3)

        Dim pred(mX.Count - 1) As Double
        Dim c1 As Double = TD / 2
        Dim c2a, c2b As Double

        c2b = Trigonometry.StableLogCosh(TAToTDRatio * (TA - SD))
        For tId = 0 To mX.Count - 1
            c2a = (TD + c1) * (mX(tId) - TA)
            ' Same formula as GetRSS, so these predictions match the fitted objective exactly.
            pred(tId) = c2a + c1 / TAToTDRatio * (Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) - c2b)

        Next

        GetPred = pred

    End Function
    'fixed TA fitting routines:
    Private Function GetRSS_fixedTA(ByVal parameters As Vector(Of Double)) As Double

        ' Only three parameters (TD, ratio, SD) are fitted here. The onset comes from mTA, which
        ' the scanning caller writes before each FindMinimum, so the model and the pre-onset
        ' factor both use that fixed value.
        Dim TD = parameters(0)
        Dim TAToTDRatio = parameters(1)
        Dim SD = parameters(2)

        Dim pred(mX.Count - 1) As Double
        Dim c1, c2a, c2b As Double
        Dim Diff As Double

        c1 = TD / 2

        ' The offset is anchored at mTA, so the prediction is zero at the fixed onset.
        c2b = Trigonometry.StableLogCosh(TAToTDRatio * (mTA - SD))
        For tId = 0 To mX.Count - 1
            c2a = (TD + c1) * (mX(tId) - mTA)
            pred(tId) = c2a + c1 / TAToTDRatio * (Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) - c2b)
            Diff = mY(tId) - pred(tId)
            ' The same pre-onset factor as GetRSS, measured from mTA. For example, mTA = 20 and x
            ' = 18 give a factor of 3.
            If mTA > mX(tId) Then
                GetRSS_fixedTA += (mTA - mX(tId) + 1) * Diff * Diff
            Else
                GetRSS_fixedTA += Diff * Diff
            End If
        Next

    End Function

    ''' <summary>
    ''' Weighted fixed-onset objective. It is like GetRSS_fixedTA with each term multiplied by mWt
    ''' at the same index. It reads parameters 0 to 2 only, and any further entries in the vector
    ''' are carried by the minimizer without affecting the value.
    ''' </summary>
    Private Function GetRSS_Wt_fixedTA(ByVal parameters As Vector(Of Double)) As Double

        Dim TD = parameters(0)
        Dim TAToTDRatio = parameters(1)
        Dim SD = parameters(2)

        Dim pred(mX.Count - 1) As Double
        Dim c1, c2a, c2b As Double
        Dim Diff As Double

        c1 = TD / 2

        c2b = Trigonometry.StableLogCosh(TAToTDRatio * (mTA - SD))
        For tId = 0 To mX.Count - 1
            c2a = (TD + c1) * (mX(tId) - mTA)
            pred(tId) = c2a + c1 / TAToTDRatio * (Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) - c2b)
            Diff = mY(tId) - pred(tId)
            If mTA > mX(tId) Then
                ' The weight and the pre-onset factor multiply together. For example, weight 0.5
                ' with mTA − x = 2 gives 1.5·Diff².
                GetRSS_Wt_fixedTA += mWt(tId) * (mTA - mX(tId) + 1) * Diff * Diff
            Else
                GetRSS_Wt_fixedTA += mWt(tId) * Diff * Diff
            End If
        Next

    End Function

    ''' <summary>
    ''' Vector form of the GetPred model for the Levenberg–Marquardt fit in TD_LM_Der. It reads TD,
    ''' ratio, SD and TA from parameters and evaluates at mX, with the result sized to X.Count.
    ''' </summary>
    Private Function TD_model(parameters As Vector(Of Double), X As Vector(Of Double)) As Vector(Of Double)
        Dim ModelVect As Vector(Of Double) = CreateVector.Dense(Of Double)(X.Count)
        Dim TD = parameters(0)
        Dim TAToTDRatio = parameters(1)
        Dim SD = parameters(2)
        Dim TA = parameters(3)

        Dim c1 As Double = TD / 2
        Dim c2a, c2b As Double

        c2b = Trigonometry.StableLogCosh(TAToTDRatio * (TA - SD))
        For tId = 0 To mX.Count - 1
            c2a = (TD + c1) * (mX(tId) - TA)
            ModelVect(tId) = c2a + c1 / TAToTDRatio * (Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) - c2b)

        Next

        Return ModelVect

    End Function
    ''' <summary>
    ''' Objective for the five-parameter hyperbolic model (Be, A, ratio, SD, TA). With c1 = (A −
    ''' Be)/2, the slope Be + c1·(1 + tanh(r(x − SD))) runs from Be well below SD to A well above it
    ''' when r &gt; 0. The constant c2b makes the prediction zero at x = TA, and points before TA
    ''' get the same extra factor as GetRSS.
    ''' </summary>
    Private Function GetRSS_Hyperbolic(parameters As Vector(Of Double)) As Double

        Dim Be = parameters(0)
        Dim A = parameters(1)
        Dim TAToTDRatio = parameters(2)
        Dim SD = parameters(3)
        Dim TA = parameters(4)

        Dim pred(mX.Count - 1) As Double
        Dim c1, c2a, c2b As Double
        Dim Diff As Double
        GetRSS_Hyperbolic = 0
        c1 = (A - Be) / 2
        ' The model's value at x = TA with the sign reversed, so pred(TA) = c2b + c2a(TA) = 0
        ' whatever the other parameters are.
        c2b = -Be * TA - c1 * (TA + Trigonometry.StableLogCosh(TAToTDRatio * (TA - SD)) / TAToTDRatio)
        For tId = 0 To mX.Count - 1
            c2a = Be * mX(tId) + c1 * (mX(tId) + Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) / TAToTDRatio)
            pred(tId) = c2b + c2a
            Diff = mY(tId) - pred(tId)
            If TA > mX(tId) Then
                GetRSS_Hyperbolic += (TA - mX(tId) + 1) * Diff * Diff
            Else
                GetRSS_Hyperbolic += Diff * Diff
            End If
        Next


    End Function
    ''' <summary>
    ''' Objective for the five-parameter logistic-slope model (Be, A, K, SD, D). The slope (A + Be)
    ''' − Be·s, with s = 1/(1 + e^(K(x − SD))), moves from A well below SD to A + Be well above it
    ''' when K &gt; 0. The onset D plays the role that TA has in the other objectives, both for the
    ''' zero crossing and for the pre-onset factor.
    ''' </summary>
    Private Function GetRSS_Logistic(parameters As Vector(Of Double)) As Double
        'd0 = Be
        'd1 = A
        'd2 = K
        'd3 = SD
        'd4 = D

        Dim Be = parameters(0)
        Dim A As Double = parameters(1)
        Dim K As Double = parameters(2)
        Dim SD As Double = parameters(3)
        Dim D As Double = parameters(4)
        Dim ABe As Double = A + Be

        Dim pred(mX.Count - 1) As Double
        Dim m As Double
        Dim b As Double
        Dim Diff As Double
        GetRSS_Logistic = 0
        ' When |K| is below 1e-9, Be/K would blow up, so a straight line through (D, 0) is used
        ' instead. Its slope A + Be/2 is the logistic slope at x = SD, where s = 1/2.
        If Math.Abs(K) < 0.000000001 Then
            m = A + Be / 2
            For tId = 0 To mX.Count - 1
                pred(tId) = m * (mX(tId) - D)
                Diff = mY(tId) - pred(tId)
                If D > mX(tId) Then
                    GetRSS_Logistic += (D - mX(tId) + 1) * Diff * Diff
                Else
                    GetRSS_Logistic += Diff * Diff
                End If
            Next
        Else
            m = Be / K
            ' b is the curve's value at x = D, so subtracting it makes the prediction zero at the
            ' onset. For example, at x = D the logarithm terms cancel exactly.
            b = ABe * D + m * Math.Log(1 + Math.Exp(-K * (D - SD)))
            For tId = 0 To mX.Count - 1
                ' Math.Exp can overflow to infinity for large −K(x − SD), which makes the
                ' logarithm infinite for that point.
                pred(tId) = ABe * mX(tId) + m * Math.Log(1 + Math.Exp(-K * (mX(tId) - SD))) - b
                Diff = mY(tId) - pred(tId)
                If D > mX(tId) Then
                    GetRSS_Logistic += (D - mX(tId) + 1) * Diff * Diff
                Else
                    GetRSS_Logistic += Diff * Diff
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Weighted hyperbolic objective. It uses the same model and onset anchoring as
    ''' GetRSS_Hyperbolic, with each squared residual also multiplied by mWt at its index.
    ''' </summary>
    Private Function GetRSS_Hyperbolic_Wt(parameters As Vector(Of Double)) As Double

        Dim Be = parameters(0)
        Dim A = parameters(1)
        Dim TAToTDRatio = parameters(2)
        Dim SD = parameters(3)
        Dim TA = parameters(4)

        Dim pred(mX.Count - 1) As Double
        Dim c1, c2a, c2b As Double
        Dim Diff As Double
        GetRSS_Hyperbolic_Wt = 0
        c1 = (A - Be) / 2
        c2b = -Be * TA - c1 * (TA + Trigonometry.StableLogCosh(TAToTDRatio * (TA - SD)) / TAToTDRatio)
        For tId = 0 To mX.Count - 1
            c2a = Be * mX(tId) + c1 * (mX(tId) + Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) / TAToTDRatio)
            pred(tId) = c2b + c2a
            Diff = mY(tId) - pred(tId)
            If TA > mX(tId) Then
                GetRSS_Hyperbolic_Wt += mWt(tId) * (TA - mX(tId) + 1) * Diff * Diff
            Else
                GetRSS_Hyperbolic_Wt += mWt(tId) * Diff * Diff
            End If
        Next


    End Function

    ''' <summary>
    ''' Weighted logistic objective. It keeps the same two branches on |K| as GetRSS_Logistic and
    ''' multiplies each term by mWt at its index.
    ''' </summary>
    Private Function GetRSS_Logistic_Wt(parameters As Vector(Of Double)) As Double
        'd0 = Be
        'd1 = A
        'd2 = K
        'd3 = SD
        'd4 = D

        Dim Be = parameters(0)
        Dim A As Double = parameters(1)
        Dim K As Double = parameters(2)
        Dim SD As Double = parameters(3)
        Dim D As Double = parameters(4)
        Dim ABe As Double = A + Be

        Dim pred(mX.Count - 1) As Double
        Dim m As Double
        Dim b As Double
        Dim Diff As Double
        GetRSS_Logistic_Wt = 0
        ' The near-zero-K threshold is 1e-9, the same as in the other logistic objectives.
        If Math.Abs(K) < 0.000000001 Then
            m = A + Be / 2
            For tId = 0 To mX.Count - 1
                pred(tId) = m * (mX(tId) - D)
                Diff = mY(tId) - pred(tId)
                If D > mX(tId) Then
                    GetRSS_Logistic_Wt += mWt(tId) * (D - mX(tId) + 1) * Diff * Diff
                Else
                    GetRSS_Logistic_Wt += mWt(tId) * Diff * Diff
                End If
            Next
        Else
            m = Be / K
            b = ABe * D + m * Math.Log(1 + Math.Exp(-K * (D - SD)))
            For tId = 0 To mX.Count - 1
                pred(tId) = ABe * mX(tId) + m * Math.Log(1 + Math.Exp(-K * (mX(tId) - SD))) - b
                Diff = mY(tId) - pred(tId)
                If D > mX(tId) Then
                    GetRSS_Logistic_Wt += mWt(tId) * (D - mX(tId) + 1) * Diff * Diff
                Else
                    GetRSS_Logistic_Wt += mWt(tId) * Diff * Diff
                End If
            Next
        End If

    End Function
    ''' <summary>
    ''' Hyperbolic-model values at mX for a finished five-entry parameter array, using the same
    ''' formula as GetRSS_Hyperbolic, so predictions are zero at x = TA.
    ''' </summary>
    Private Function GetPred_Hyperbolic(parameters() As Double) As Double()

        Dim Be = parameters(0)
        Dim A = parameters(1)
        Dim TAToTDRatio = parameters(2)
        Dim SD = parameters(3)
        Dim TA = parameters(4)

        Dim pred(mX.Count - 1) As Double
        Dim c1 As Double
        Dim c2a, c2b As Double

        c1 = (A - Be) / 2
        c2b = -Be * TA - c1 * (TA + Trigonometry.StableLogCosh(TAToTDRatio * (TA - SD)) / TAToTDRatio)
        For tId = 0 To mX.Count - 1
            c2a = Be * mX(tId) + c1 * (mX(tId) + Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) / TAToTDRatio)
            pred(tId) = c2b + c2a
        Next

        Return pred

    End Function
    ''' <summary>
    ''' Logistic-model values at mX for a finished five-entry parameter array (Be, A, K, SD, D).
    ''' </summary>
    Private Function GetPred_Logistic(parameters() As Double) As Double()
        'd0 = Be
        'd1 = A
        'd2 = K
        'd3 = SD
        'd4 = D

        Dim Be = parameters(0)
        Dim A As Double = parameters(1)
        Dim K As Double = parameters(2)
        Dim SD As Double = parameters(3)
        Dim D As Double = parameters(4)
        Dim ABe As Double = A + Be

        Dim pred(mX.Count - 1) As Double
        Dim m As Double
        Dim b As Double

        ' This switch uses 1e-7, not the 1e-9 used by the logistic objectives, so for |K| between
        ' the two the straight-line branch is used here while the objective used the curved one.
        If Math.Abs(K) < 0.0000001 Then
            m = A + Be / 2
            For tId = 0 To mX.Count - 1
                pred(tId) = m * (mX(tId) - D)
            Next
        Else
            m = Be / K
            b = ABe * D + m * Math.Log(1 + Math.Exp(-K * (D - SD)))
            For tId = 0 To mX.Count - 1
                pred(tId) = ABe * mX(tId) + m * Math.Log(1 + Math.Exp(-K * (mX(tId) - SD))) - b
            Next
        End If

        Return pred

    End Function
    '--------------------------------------------------------
    'Fixed TA routines
    Public Function NonLinearRSS_fixedTA(X() As Double, Y() As Double, initGuess As Double(), MinTA As Double, MaxTA As Double, Optional ByRef Param() As Double = Nothing, Optional NumIter As Integer = 50000) As Double
        ' Scans onset values between MinTA and MaxTA. At each trial it fits TD, ratio and SD with
        ' GetRSS_fixedTA, keeps the lowest RSS, then narrows the window around the best onset and
        ' scans again. It returns that lowest RSS, and errors are collected only in the local
        ' sErr, so they do not reach the caller.
        Dim initGuessVect As Vector(Of Double)
        Dim initGuessVectFull As Vector(Of Double)
        'convert to vector version
        mX = Vector(Of Double).Build.DenseOfArray(X)
        mY = Vector(Of Double).Build.DenseOfArray(Y)

        Dim initGuessCurr(2) As Double
        ' Only the first three guesses (TD, ratio, SD) are used, and initGuess needs at least
        ' three entries.
        Array.Copy(initGuess, initGuessCurr, 3)
        Dim i As Integer
        ' Each pass tries NumTA + 1 points, including both ends of the window.
        Dim NumTA As Integer = 10
        Dim RSS As Double
        Dim MinTD As Double = MinTA
        Dim MaxTD As Double = MaxTA
        ' For example, MinTA = 0 and MaxTA = 100 give a first step of 10 and trials at 0, 10, …,
        ' 100.
        Dim TDInc As Double = (MaxTD - MinTD) / NumTA
        Dim BestTA As Double
        ' A trial must beat 1e20 to be recorded. If none does, BestTA stays 0, 1e20 is returned
        ' and Param is left as it came.
        Dim BestRSS As Double = 1.0E+20
        Dim BestRSSPara() As Double = {}
        ' 1, or -1 once the full range is scanned again from a negative SD guess.
        Dim SDGuessSign As Double = 1
        'minimizer used

        Dim minimizer As New NelderMeadSimplex(1.0E-10, NumIter)
        ' The objective is fixed before the loop. Each trial changes only mTA and the SD start
        ' value, which GetRSS_fixedTA and the minimizer pick up on their next use.
        Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf GetRSS_fixedTA)
        initGuessVect = Vector(Of Double).Build.DenseOfArray(initGuessCurr)
        initGuessVectFull = Vector(Of Double).Build.DenseOfArray(initGuessCurr)

        Dim result As MinimizationResult
        Dim sErr As String = ""
        Dim Cnt As Integer = 0
        For i = 0 To initGuessCurr.Length - 1
            ' The perturbation is taken from the caller's guesses before the loop overwrites entry
            ' 2, so the SD step stays 0.25% of the caller's SD guess on every trial.
            initGuessVectFull(i) = initGuessCurr(i) * 0.0025
        Next

        Do
            For i = 0 To NumTA
                ' mTA must be written before FindMinimum, because the objective reads the onset
                ' from this field and not from its parameter vector.
                mTA = MinTD + i * TDInc

                ' Before each trial the SD guess is reset to the trial onset plus 15, negated in
                ' the second scan of the full range.
                initGuessVect(2) = SDGuessSign * (mTA + 15)
                Try
                    ' Every trial starts again from the caller's TD and ratio guesses. Results of
                    ' earlier trials are not reused as starting points.
                    result = minimizer.FindMinimum([OF], initGuessVect, initGuessVectFull)

                    RSS = result.FunctionInfoAtMinimum.Value
                    ' Ties keep the earlier onset, since only a strictly smaller RSS replaces the
                    ' best.
                    If BestRSS > RSS Then
                        BestRSS = RSS
                        BestTA = mTA
                        BestRSSPara = result.MinimizingPoint.ToArray
                    End If
                Catch ex As MathNet.Numerics.Optimization.MaximumIterationsException
                    sErr &= "Reached the maximimum " & NumIter & " iterations when TA = " & mTA.ToString & Environment.NewLine

                Catch ex As Exception
                    sErr &= ex.Message & Environment.NewLine
                End Try
            Next

            ' The new width is 2·step − 2, so any pass whose step is 2 or less ends the loop.
            ' MinTA = MaxTA ends it after a single pass. The window never reaches below MinTA.
            MinTD = BestTA - TDInc + 1
            ' For example, with step 10 and best onset 40, the next window is 31 to 49 (step 1.8).
            ' A best of 35.4 then gives 34.6 to 36.2, whose width of 1.6 ends the scan.
            If MinTD < MinTA Then MinTD = MinTA
            MaxTD = BestTA + TDInc - 1
            ' A best onset within TDInc − 1 of MaxTA pushes the window past the upper limit. The
            ' first time this happens, the whole range is scanned again with negative SD guesses,
            ' and the second time the scan stops.
            If MaxTD > MaxTA Then
                Cnt += 1
                If Cnt = 2 Then
                    Exit Do
                Else
                    MinTD = MinTA
                    MaxTD = MaxTA
                    'try negative initial guess:
                    SDGuessSign = -1
                End If
            End If
            ' The step is recomputed for the new window, which always gets NumTA + 1 trials.
            TDInc = (MaxTD - MinTD) / NumTA

            If MaxTD - MinTD <= 2 Then
                Exit Do
            End If
        Loop

        ' BestRSS below 1e20 means at least one trial finished. Without one, BestRSSPara stays
        ' empty and Param is left as passed.
        If Param IsNot Nothing AndAlso BestRSS < 1.0E+20 Then
            'output the parameters
            ' Param comes back with four entries: three from the best trial, then BestTA.
            ReDim Param(3)
            For i = 0 To 2
                Param(i) = BestRSSPara(i)
            Next
            ' The onset is stored last, in the slot where GetPred reads TA.
            Param(3) = BestTA

        End If
        NonLinearRSS_fixedTA = BestRSS

    End Function
    ''' <summary>
    ''' Runs the same onset scan as NonLinearRSS_fixedTA, but with the iteration cap fixed at 50000,
    ''' a fixed positive SD guess of mTA + 15, and outputs through ByRef arguments. ParamList ends
    ''' as TD, ratio, SD, best onset, and it is followed by RSS, the log-likelihood and predictions
    ''' at X.
    ''' </summary>
    Public Sub NonLinear_fixedTA(X() As Double, Y() As Double, initGuess As Double(),
                                 MinTA As Double, MaxTA As Double, ByRef ParamList() As Double,
                                 ByRef Pred() As Double, ByRef RSS As Double, ByRef lnL As Double)
        Dim initGuessVect As Vector(Of Double)
        Dim initGuessVectFull As Vector(Of Double)
        'convert to vector version
        mX = Vector(Of Double).Build.DenseOfArray(X)
        mY = Vector(Of Double).Build.DenseOfArray(Y)

        Dim initGuessCurr(2) As Double
        Array.Copy(initGuess, initGuessCurr, 3)
        Dim i As Integer
        Dim NumTA As Integer = 10
        Dim CurrRSS As Double
        Dim MinTD As Double = MinTA
        Dim MaxTD As Double = MaxTA
        Dim TDInc As Double = (MaxTD - MinTD) / NumTA
        Dim BestTA As Double
        Dim BestRSS As Double = 1.0E+20
        Dim BestRSSPara() As Double = {}
        'minimizer used

        initGuessVect = Vector(Of Double).Build.DenseOfArray(initGuess)
        initGuessVectFull = Vector(Of Double).Build.DenseOfArray(initGuess)

        Dim minimizer As New NelderMeadSimplex(1.0E-10, 50000)
        Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf GetRSS_fixedTA)

        Dim result As MinimizationResult

        Dim sErr As String = ""
        Dim Cnt As Integer = 0
        ' ParamList is resized before the scan, so it has four entries even if the scan ends
        ' early.
        ReDim ParamList(3)
        For i = 0 To initGuessCurr.Length - 1
            initGuessVectFull(i) = initGuessCurr(i) * 0.0025
        Next

        Do
            For i = 0 To NumTA
                'try TA
                mTA = MinTD + i * TDInc

                ' Each trial's SD guess follows the trial onset. For example, mTA = 30 starts SD
                ' at 45.
                initGuessVect(2) = mTA + 15
                Try
                    result = minimizer.FindMinimum([OF], initGuessVect, initGuessVectFull)

                    CurrRSS = result.FunctionInfoAtMinimum.Value
                    If BestRSS > CurrRSS Then
                        BestRSS = CurrRSS
                        BestTA = mTA
                        BestRSSPara = result.MinimizingPoint.ToArray

                    End If

                Catch ex As MathNet.Numerics.Optimization.MaximumIterationsException
                    ' Messages go to the local sErr and are not returned.
                    sErr &= "Reached the maximimum " & 50000 & " iterations when TA = " & mTA.ToString & Environment.NewLine

                Catch ex As Exception
                    sErr &= ex.Message & Environment.NewLine
                End Try
            Next
            ' The window is narrowed around the best onset exactly as in NonLinearRSS_fixedTA, but
            ' a second full-range pass here keeps the same SD guesses.
            MinTD = BestTA - TDInc + 1
            If MinTD < MinTA Then MinTD = MinTA
            MaxTD = BestTA + TDInc - 1
            If MaxTD > MaxTA Then
                Cnt += 1
                If Cnt = 2 Then
                    Exit Do
                Else
                    MinTD = MinTA
                    MaxTD = MaxTA
                End If
            End If
            TDInc = (MaxTD - MinTD) / NumTA

            If MaxTD - MinTD <= 2 Then
                Exit Do
            End If
        Loop
        ' The four-entry ParamList matches GetPred's layout, so the predictions below use the
        ' fixed onset that won the scan.
        For i = 0 To 2
            ParamList(i) = BestRSSPara(i)
        Next
        ParamList(3) = BestTA
        RSS = BestRSS
        ' The same Gaussian log-likelihood as NonLinear, computed from the lowest RSS of the scan.
        lnL = -X.Length / 2 * (Math.Log(RSS) + Math.Log(2 * Math.PI / X.Length) + 1)
        Pred = GetPred(ParamList)

    End Sub


    ''' <summary>
    ''' Weighted onset scan using GetRSS_Wt_fixedTA. Four guesses are copied in, and after each
    ''' improving trial the next trial starts from the best parameters found so far. It returns the
    ''' lowest weighted RSS, and Param ends with the best trial's four values followed by the best
    ''' onset.
    ''' </summary>
    Public Function NonLinearWeightedRSS_fixedTA(X() As Double, Y() As Double, InitGuess() As Double, Weights() As Double, MinTA As Double, MaxTA As Double,
                                          Optional ByRef Param() As Double = Nothing) As Double

        Dim initGuessVect As Vector(Of Double)
        Dim initGuessVectFull As Vector(Of Double)
        'convert to vector version
        mX = Vector(Of Double).Build.DenseOfArray(X)
        mY = Vector(Of Double).Build.DenseOfArray(Y)
        mWt = Vector(Of Double).Build.DenseOfArray(Weights)
        Dim InitGuessCurr(3) As Double
        ' Four entries are copied, so InitGuess needs at least four.
        Array.Copy(InitGuess, InitGuessCurr, 4)

        Dim i As Integer
        Dim NumTA As Integer = 10
        Dim RSS As Double
        Dim MinTD As Double = MinTA
        Dim MaxTD As Double = MaxTA
        Dim TDInc As Double = (MaxTD - MinTD) / NumTA
        Dim BestTA As Double
        Dim BestRSS As Double = 1.0E+20
        ' 1, or 0.5 once the full range is scanned again from a halved SD guess.
        Dim SDGuessScale As Double = 1
        'minimizer used

        Dim minimizer As New NelderMeadSimplex(1.0E-10, 50000)
        Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf GetRSS_Wt_fixedTA)
        'initial guess point
        initGuessVect = Vector(Of Double).Build.DenseOfArray(InitGuessCurr)
        initGuessVectFull = Vector(Of Double).Build.DenseOfArray(InitGuessCurr)

        ' solve

        Dim result As MinimizationResult
        Dim sErr As String = ""
        Dim Cnt As Integer = 0
        For i = 0 To InitGuessCurr.Length - 1
            initGuessVectFull(i) = InitGuessCurr(i) * 0.0025
        Next

        Do
            For i = 0 To NumTA
                mTA = MinTD + i * TDInc

                ' For example, with the halved scale, mTA = 30 starts SD at 22.5 rather than 45.
                initGuessVect(2) = SDGuessScale * (mTA + 15)
                Try
                    result = minimizer.FindMinimum([OF], initGuessVect, initGuessVectFull)

                    RSS = result.FunctionInfoAtMinimum.Value
                    If BestRSS > RSS Then
                        BestRSS = RSS
                        BestTA = mTA
                        ' Param is written on every improvement, even when the caller passed
                        ' Nothing, so the check after the loop then sees a non-Nothing array.
                        Param = result.MinimizingPoint.ToArray
                        For j = 0 To 3
                            ' These warm starts carry the best trial's parameters into the next
                            ' trial. Entry 2 is then replaced by the next trial's SD guess.
                            initGuessVect(j) = Param(j)
                        Next
                    End If

                Catch ex As MathNet.Numerics.Optimization.MaximumIterationsException
                    sErr &= "Reached the maximimum " & 50000 & " iterations when TA = " & mTA.ToString & Environment.NewLine

                Catch ex As Exception
                    sErr &= ex.Message & Environment.NewLine
                End Try
            Next
            ' The window is narrowed as in NonLinearRSS_fixedTA. The first overflow past MaxTA
            ' rescans the full range with the halved SD guess.
            MinTD = BestTA - TDInc + 1
            If MinTD < MinTA Then MinTD = MinTA
            MaxTD = BestTA + TDInc - 1
            If MaxTD > MaxTA Then
                Cnt += 1
                If Cnt = 2 Then
                    Exit Do
                Else
                    MinTD = MinTA
                    MaxTD = MaxTA
                    SDGuessScale = 0.5  'try a different initial guess
                End If
            End If
            TDInc = (MaxTD - MinTD) / NumTA

            If MaxTD - MinTD <= 2 Then
                Exit Do
            End If
        Loop

        ' The best trial's values are kept in InitGuessCurr while Param is resized, since ReDim
        ' without Preserve clears the array.
        If Param IsNot Nothing AndAlso BestRSS < 1.0E+20 Then
            'output the parameters
            InitGuessCurr = Param
            ' Param ends with five entries: four from the best trial, then BestTA.
            ReDim Param(4)
            For i = 0 To 3
                Param(i) = InitGuessCurr(i)
            Next
            Param(4) = BestTA

        End If
        NonLinearWeightedRSS_fixedTA = BestRSS

    End Function
    'fixed TA fitting routines:
    Public Sub NonLinearWeightedLS_fixedTA(X() As Double, Y() As Double, InitGuess() As Double, Weights() As Double, MinTA As Double, MaxTA As Double,
                                 ByRef ParamList() As Double, ByRef Pred() As Double, ByRef RSS As Double, ByRef lnL As Double)

        ' Weighted counterpart of NonLinear_fixedTA. It scans onsets with GetRSS_Wt_fixedTA from
        ' three copied guesses and returns ParamList as TD, ratio, SD, best onset, along with the
        ' lowest weighted RSS, the log-likelihood and unweighted predictions.
        Dim initGuessVect As Vector(Of Double)
        Dim initGuessVectFull As Vector(Of Double)

        'convert to vector version
        mX = Vector(Of Double).Build.DenseOfArray(X)
        mY = Vector(Of Double).Build.DenseOfArray(Y)
        mWt = Vector(Of Double).Build.DenseOfArray(Weights)
        Dim i As Integer
        Dim InitGuessCurr(2) As Double
        ' Three guesses are copied, so the start vectors built from them have the three entries
        ' that GetRSS_Wt_fixedTA reads.
        Array.Copy(InitGuess, InitGuessCurr, 3)
        Dim NumTA As Integer = 10
        Dim CurrRSS As Double
        Dim MinTD As Double = MinTA
        Dim MaxTD As Double = MaxTA
        Dim TDInc As Double = (MaxTD - MinTD) / NumTA
        Dim BestTA As Double
        Dim BestRSS As Double = 1.0E+20
        Dim BestRSSPara() As Double = {}
        'minimizer used

        Dim minimizer As New NelderMeadSimplex(1.0E-10, 50000)
        Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf GetRSS_Wt_fixedTA)
        initGuessVect = Vector(Of Double).Build.DenseOfArray(InitGuessCurr)
        initGuessVectFull = Vector(Of Double).Build.DenseOfArray(InitGuessCurr)
        Dim result As MinimizationResult
        Dim sErr As String = ""
        Dim Cnt As Integer = 0
        ReDim ParamList(3)
        For i = 0 To InitGuessCurr.Length - 1
            initGuessVectFull(i) = InitGuessCurr(i) * 0.0025
        Next

        Do
            For i = 0 To NumTA
                'try TA
                mTA = MinTD + i * TDInc

                ' The SD guess is reset to mTA + 15 before every trial, and it stays positive on a
                ' second full-range pass.
                initGuessVect(2) = mTA + 15
                Try
                    result = minimizer.FindMinimum([OF], initGuessVect, initGuessVectFull)

                    CurrRSS = result.FunctionInfoAtMinimum.Value
                    If BestRSS > CurrRSS Then
                        ' The best point is stored before the RSS, so the two always describe the
                        ' same trial.
                        BestRSSPara = result.MinimizingPoint.ToArray
                        BestRSS = CurrRSS
                        BestTA = mTA

                    End If

                Catch ex As MathNet.Numerics.Optimization.MaximumIterationsException
                    sErr &= "Reached the maximimum " & 50000 & " iterations when TA = " & mTA.ToString & Environment.NewLine

                Catch ex As Exception
                    sErr &= ex.Message & Environment.NewLine
                End Try
            Next
            ' The same window narrowing and two-overflow stop as the other onset scans.
            MinTD = BestTA - TDInc + 1
            If MinTD < MinTA Then MinTD = MinTA
            MaxTD = BestTA + TDInc - 1
            If MaxTD > MaxTA Then
                Cnt += 1
                If Cnt = 2 Then
                    Exit Do
                Else
                    MinTD = MinTA
                    MaxTD = MaxTA
                End If
            End If
            TDInc = (MaxTD - MinTD) / NumTA

            If MaxTD - MinTD <= 2 Then
                Exit Do
            End If
        Loop
        For i = 0 To 2
            ParamList(i) = BestRSSPara(i)
        Next
        ParamList(3) = BestTA
        RSS = BestRSS
        ' The log-likelihood uses the weighted RSS in the same formula as the unweighted fits.
        lnL = -X.Length / 2 * (Math.Log(RSS) + Math.Log(2 * Math.PI / X.Length) + 1)
        ' Predictions come from the unweighted GetPred model with the fixed onset in slot 3.
        Pred = GetPred(ParamList)

    End Sub
    ''' <summary>
    ''' Fixed-onset version of GetRSS_Hyperbolic. It fits Be, A, ratio and SD, reads the onset from
    ''' mTA, and anchors the prediction at zero there.
    ''' </summary>
    Private Function GetRSS_Hyperbolic_fixedTA(parameters As Vector(Of Double)) As Double

        Dim Be = parameters(0)
        Dim A = parameters(1)
        Dim TAToTDRatio = parameters(2)
        Dim SD = parameters(3)

        Dim pred(mX.Count - 1) As Double
        Dim c1, c2a, c2b As Double
        Dim Diff As Double
        GetRSS_Hyperbolic_fixedTA = 0
        c1 = (A - Be) / 2
        c2b = -Be * mTA - c1 * (mTA + Trigonometry.StableLogCosh(TAToTDRatio * (mTA - SD)) / TAToTDRatio)
        For tId = 0 To mX.Count - 1
            c2a = Be * mX(tId) + c1 * (mX(tId) + Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) / TAToTDRatio)
            pred(tId) = c2b + c2a
            Diff = mY(tId) - pred(tId)
            If mTA > mX(tId) Then
                GetRSS_Hyperbolic_fixedTA += (mTA - mX(tId) + 1) * Diff * Diff
            Else
                GetRSS_Hyperbolic_fixedTA += Diff * Diff
            End If
        Next


    End Function
    ''' <summary>
    ''' Fixed-onset version of GetRSS_Logistic. It fits Be, A, K and SD, and mTA takes the place of
    ''' D both for the zero crossing and for the pre-onset factor.
    ''' </summary>
    Private Function GetRSS_Logistic_fixedTA(parameters As Vector(Of Double)) As Double
        'd0 = Be
        'd1 = A
        'd2 = K
        'd3 = SD

        Dim Be = parameters(0)
        Dim A As Double = parameters(1)
        Dim K As Double = parameters(2)
        Dim SD As Double = parameters(3)
        Dim ABe As Double = A + Be

        Dim pred(mX.Count - 1) As Double
        Dim m As Double
        Dim b As Double
        Dim Diff As Double
        GetRSS_Logistic_fixedTA = 0
        ' The same 1e-9 switch to the straight line of slope A + Be/2 used in GetRSS_Logistic.
        If Math.Abs(K) < 0.000000001 Then
            m = A + Be / 2
            For tId = 0 To mX.Count - 1
                pred(tId) = m * (mX(tId) - mTA)
                Diff = mY(tId) - pred(tId)
                If mTA > mX(tId) Then
                    GetRSS_Logistic_fixedTA += (mTA - mX(tId) + 1) * Diff * Diff
                Else
                    GetRSS_Logistic_fixedTA += Diff * Diff
                End If
            Next
        Else
            m = Be / K
            b = ABe * mTA + m * Math.Log(1 + Math.Exp(-K * (mTA - SD)))
            For tId = 0 To mX.Count - 1
                pred(tId) = ABe * mX(tId) + m * Math.Log(1 + Math.Exp(-K * (mX(tId) - SD))) - b
                Diff = mY(tId) - pred(tId)
                If mTA > mX(tId) Then
                    GetRSS_Logistic_fixedTA += (mTA - mX(tId) + 1) * Diff * Diff
                Else
                    GetRSS_Logistic_fixedTA += Diff * Diff
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Weighted fixed-onset hyperbolic objective, with each term scaled by mWt at its index on top
    ''' of the pre-onset factor measured from mTA.
    ''' </summary>
    Private Function GetRSS_Hyperbolic_Wt_fixedTA(parameters As Vector(Of Double)) As Double

        Dim Be = parameters(0)
        Dim A = parameters(1)
        Dim TAToTDRatio = parameters(2)
        Dim SD = parameters(3)

        Dim pred(mX.Count - 1) As Double
        Dim c1, c2a, c2b As Double
        Dim Diff As Double
        GetRSS_Hyperbolic_Wt_fixedTA = 0
        c1 = (A - Be) / 2
        c2b = -Be * mTA - c1 * (mTA + Trigonometry.StableLogCosh(TAToTDRatio * (mTA - SD)) / TAToTDRatio)
        For tId = 0 To mX.Count - 1
            c2a = Be * mX(tId) + c1 * (mX(tId) + Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) / TAToTDRatio)
            pred(tId) = c2b + c2a
            Diff = mY(tId) - pred(tId)
            If mTA > mX(tId) Then
                GetRSS_Hyperbolic_Wt_fixedTA += mWt(tId) * (mTA - mX(tId) + 1) * Diff * Diff
            Else
                GetRSS_Hyperbolic_Wt_fixedTA += mWt(tId) * Diff * Diff
            End If
        Next


    End Function

    ''' <summary>
    ''' Weighted fixed-onset logistic objective, combining the mTA anchoring of
    ''' GetRSS_Logistic_fixedTA with per-point weights from mWt.
    ''' </summary>
    Private Function GetRSS_Logistic_Wt_fixedTA(parameters As Vector(Of Double)) As Double
        'd0 = Be
        'd1 = A
        'd2 = K
        'd3 = SD

        Dim Be = parameters(0)
        Dim A As Double = parameters(1)
        Dim K As Double = parameters(2)
        Dim SD As Double = parameters(3)
        Dim ABe As Double = A + Be

        Dim pred(mX.Count - 1) As Double
        Dim m As Double
        Dim b As Double
        Dim Diff As Double
        GetRSS_Logistic_Wt_fixedTA = 0
        If Math.Abs(K) < 0.000000001 Then
            m = A + Be / 2
            For tId = 0 To mX.Count - 1
                pred(tId) = m * (mX(tId) - mTA)
                Diff = mY(tId) - pred(tId)
                If mTA > mX(tId) Then
                    GetRSS_Logistic_Wt_fixedTA += mWt(tId) * (mTA - mX(tId) + 1) * Diff * Diff
                Else
                    GetRSS_Logistic_Wt_fixedTA += mWt(tId) * Diff * Diff
                End If
            Next
        Else
            m = Be / K
            b = ABe * mTA + m * Math.Log(1 + Math.Exp(-K * (mTA - SD)))
            For tId = 0 To mX.Count - 1
                pred(tId) = ABe * mX(tId) + m * Math.Log(1 + Math.Exp(-K * (mX(tId) - SD))) - b
                Diff = mY(tId) - pred(tId)
                If mTA > mX(tId) Then
                    GetRSS_Logistic_Wt_fixedTA += mWt(tId) * (mTA - mX(tId) + 1) * Diff * Diff
                Else
                    GetRSS_Logistic_Wt_fixedTA += mWt(tId) * Diff * Diff
                End If
            Next
        End If

    End Function
    ''' <summary>
    ''' Plain RSS of the least-squares straight line through X and Y, with no pre-onset factor and
    ''' no weights.
    ''' </summary>
    Public Function LinearRSS(X() As Double, Y() As Double) As Double
        Dim Diff As Double
        LinearRSS = 0

        ' Fit.LineFunc returns the fitted line as a function, which is then evaluated at each X.
        Dim LF As Func(Of Double, Double) = Fit.LineFunc(X, Y)
        For i = 0 To X.Length - 1
            Diff = Y(i) - LF.Invoke(X(i))
            LinearRSS += Diff * Diff
        Next
    End Function
    ''' <summary>
    ''' Weighted least-squares line fitted by solving the normal equations (XᵀWX)β = XᵀWy, returning
    ''' the weighted RSS Σ wᵢ(yᵢ − β0 − β1·xᵢ)². With all weights equal to 1, this is the ordinary
    ''' least-squares RSS.
    ''' </summary>
    Public Function LinearWeightedRSS(xData() As Double, yData() As Double, Weights() As Double) As Double
        ' fit sample to linear regression model: y = op(0) + op(1)*x
        Dim n = xData.Length
        Dim p = 2
        ' Design matrix with n rows: a column of ones for the intercept, then the x values.
        Dim m As Matrix(Of Double) = DenseMatrix.OfColumns(n, p, {Enumerable.Repeat(1.0, xData.Length).ToArray(), xData})
        Dim v As Vector(Of Double) = DenseVector.OfArray(yData)

        'weighting matrix
        Dim w As Matrix(Of Double) = DenseMatrix.OfDiagonalVector(DenseVector.OfArray(Weights))

        ' Computes Xᵀ·W once and reuses it for both sides of the normal equations.
        Dim left As Matrix(Of Double) = m.TransposeThisAndMultiply(w)
        Dim left2 As Matrix(Of Double) = left * m
        Dim right As Vector(Of Double) = left * v
        ' op holds (intercept, slope). The 2×2 system has no unique solution when all x are equal
        ' or the weighted points cannot determine a line.
        Dim op As Vector(Of Double) = left2.Solve(right)

        Dim Diff, WtRSS As Double
        WtRSS = 0
        For i = 0 To xData.Length - 1
            Diff = yData(i) - (op(0) + op(1) * xData(i))
            ' Each residual is weighted by the same weight used in the fit.
            WtRSS += Weights(i) * Diff * Diff
        Next
        Return WtRSS
    End Function

    ''' <summary>
    ''' RSS of a least-squares line fitted to the arrays returned by
    ''' mRanking.RankingWithTiesUsingDict for X and for Y, rather than to the raw values.
    ''' </summary>
    Public Function RankLinearRSS(X() As Double, Y() As Double) As Double
        Dim Diff As Double
        Dim i As Integer
        RankLinearRSS = 0
        Dim RankX As Double() = mRanking.RankingWithTiesUsingDict(X)
        Dim RankY As Double() = mRanking.RankingWithTiesUsingDict(Y)
        Dim LF As Func(Of Double, Double) = Fit.LineFunc(RankX, RankY)
        For i = 0 To RankX.Length - 1
            Diff = RankY(i) - LF.Invoke(RankX(i))
            RankLinearRSS += Diff * Diff
        Next

    End Function
    ''' <summary>
    ''' Passes the rank arrays for X and Y to LinearWeightedRSS, with weights applied point by point
    ''' in the original order.
    ''' </summary>
    Public Function RankLinearWeightedRSS(X() As Double, Y() As Double, Wt() As Double) As Double

        Dim RankX As Double() = mRanking.RankingWithTiesUsingDict(X)
        Dim RankY As Double() = mRanking.RankingWithTiesUsingDict(Y)
        Return LinearWeightedRSS(RankX, RankY, Wt)
    End Function
    ''' <summary>
    ''' Returns the least-squares intercept and slope, and resizes PredY to X's length, filled with
    ''' the line's value at each X.
    ''' </summary>
    Public Sub FitsToBestLine(X() As Double, Y() As Double, ByRef Intercept As Double, ByRef Slope As Double, ByRef PredY() As Double)
        'result = (intercept, slope)
        Dim result As (Double, Double) = Fit.Line(X, Y)
        Intercept = result.Item1
        Slope = result.Item2

        ' The line is fitted a second time to get a callable form, which gives the same intercept
        ' and slope as Fit.Line.
        Dim f As Func(Of Double, Double) = Fit.LineFunc(X, Y)
        ReDim PredY(X.Length - 1)
        For i = 0 To X.Length - 1
            PredY(i) = f.Invoke(X(i))
        Next

    End Sub
    ''' <summary>
    ''' Same intercept and slope as FitsToBestLine, without computing predictions.
    ''' </summary>
    Public Sub FitsToBestLineParamOnly(X() As Double, Y() As Double, ByRef Intercept As Double, ByRef Slope As Double)
        'result = (intercept, slope)
        Dim result As (Double, Double) = Fit.Line(X, Y)
        Intercept = result.Item1
        Slope = result.Item2
    End Sub
    ''' <summary>
    ''' Fits y = slope·x with no intercept, and resizes PredY to X's length, filled with slope·X at
    ''' each point.
    ''' </summary>
    Public Sub FitsToBestLineThroughOrigin(X() As Double, Y() As Double, ByRef Slope As Double, ByRef PredY() As Double)
        Slope = Fit.LineThroughOrigin(X, Y)
        Dim f As Func(Of Double, Double) = Fit.LineThroughOriginFunc(X, Y)
        ReDim PredY(X.Length - 1)
        For i = 0 To X.Length - 1
            PredY(i) = f.Invoke(X(i))
        Next


    End Sub
    Public Sub FitsToExponentialSameAsExcelTrendLine(X() As Double, Y() As Double, ByRef A As Double, ByRef B As Double, ByRef PredY() As Double)
        'result = (Constant , Factor) of a*Exp(B*X)
        '         (Sometimes referred to as A*e^(B x).)
        '         :Input Arguments:
        'X Vector of items
        'Y Vector of items.Must be same length as X items.
        'direct regression method option (1 = QR)
        '         :Output Arguments:
        'A Constant
        'B Factor

        Dim result As (Double, Double) = Fit.Exponential(X, Y, DirectRegressionMethod.QR)

        ' The model is A·e^(B·x), so A is the value at x = 0 and B is the exponential rate.
        A = result.Item1
        B = result.Item2


        ' The predictions come from a second, identical fit, so PredY(i) equals A·e^(B·X(i)).
        Dim f As Func(Of Double, Double) = Fit.ExponentialFunc(X, Y, DirectRegressionMethod.QR)
        ReDim PredY(X.Length - 1)
        For i = 0 To X.Length - 1
            PredY(i) = f.Invoke(X(i))
        Next

    End Sub
    Public Sub FitsToLogarithmSameAsExcelTrendLine(X() As Double, Y() As Double, ByRef A As Double, ByRef B As Double, ByRef PredY() As Double)
        'result = (Constant, Factor) of a + b*Log(X)
        'Sometimes referred to as A + B ln(x)
        ':Remarks:
        'Internally uses ordinary least squares fitting.
        ' :Input Arguments:
        'X Vector of items
        'Y Vector of items.Must be same length as X items.
        'direct regression method option (1 = QR)
        ' :Output Arguments:
        'A Constant
        'B Factor

        'result = (Constant, Factor)
        Dim result As (Double, Double) = Fit.Logarithm(X, Y, DirectRegressionMethod.QR)
        ' The model is A + B·ln x, so every X must be positive for the logarithm.
        A = result.Item1
        B = result.Item2

        ' PredY is resized to X's length and filled with A + B·ln X(i).
        Dim f As Func(Of Double, Double) = Fit.LogarithmFunc(X, Y, DirectRegressionMethod.QR)
        ReDim PredY(X.Length - 1)
        For i = 0 To X.Length - 1
            PredY(i) = f.Invoke(X(i))
        Next

    End Sub
    Public Sub FitsToPowerSameAsExcelTrendLine(X() As Double, Y() As Double, ByRef A As Double, ByRef B As Double, ByRef PredY() As Double)
        'result = (Constant , Power) of a*X^b
        'Sometimes referred to as c*x^b
        ':Remarks:
        'Internally uses ordinary least squares fitting.
        ': Input Arguments:
        'X Vector of items
        'Y Vector of items.Must be same length as X items.
        'direct regression method option (1 = QR)
        ': Output Arguments:
        'A Constant
        'B Power

        'result = (Constant, Factor)
        Dim result As (Double, Double) = Fit.Power(X, Y, DirectRegressionMethod.QR)
        ' The model is A·x^B. PredY below is filled with that curve at each X.
        A = result.Item1
        B = result.Item2
        Dim f As Func(Of Double, Double) = Fit.PowerFunc(X, Y, DirectRegressionMethod.QR)
        ReDim PredY(X.Length - 1)
        For i = 0 To X.Length - 1
            PredY(i) = f.Invoke(X(i))
        Next

    End Sub
    ''' <summary>
    ''' Fits a polynomial of degree Order by QR least squares, returns its coefficients from the
    ''' constant term upward in RegCoef, and fills PredY with the fitted values at X.
    ''' </summary>
    Public Sub FitsToPolynomialSameAsExcelTrendLine(X() As Double, Y() As Double, Order As Integer, ByRef RegCoef() As Double, ByRef PredY() As Double)
        'result = (Constant, Coefficient, Quadratic Coefficient,...) p(x)=p0+p1*x+p2*x^2+ ...
        ':Remarks:
        'Internally uses ordinary least squares fitting.

        ' :Input Arguments:

        'x  Array of x sample data
        'y  Array of corresponding y sample data
        'order  The polynomial order.
        'direct regression method option (1 = QR)

        ':Output Arguments:

        'p Array of parameters (Constant, Coefficient, Quadratic Coefficient,...)

        Dim f As Func(Of Double, Double) = Fit.PolynomialFunc(X, Y, Order, DirectRegressionMethod.QR)
        ' Reads the coefficients late-bound from the delegate's Target object through a member
        ' named parameters, so this depends on how the library builds that delegate.
        RegCoef = f.Target.parameters 'these are the coefficients in the equation
        ReDim PredY(X.Length - 1)
        For i = 0 To X.Length - 1
            PredY(i) = f.Invoke(X(i))

        Next

    End Sub

    ''' <summary>
    ''' Returns the plain RSS of a polynomial of degree Order fitted by QR least squares. Param is
    ''' always replaced with the coefficients, even when the caller passed Nothing.
    ''' </summary>
    Public Function PolynomialRSS(X() As Double, Y() As Double, Order As Integer, Optional ByRef Param() As Double = Nothing) As Double
        Dim FittedLine As Func(Of Double, Double) = Fit.PolynomialFunc(X, Y, Order, DirectRegressionMethod.QR)
        Dim YPred(X.Length - 1) As Double
        Dim Diff As Double
        PolynomialRSS = 0
        ' Same late-bound read of the coefficients as in FitsToPolynomialSameAsExcelTrendLine.
        Param = FittedLine.Target.parameters 'these are the coefficients in the equation

        For i = 0 To X.Length - 1
            YPred(i) = FittedLine.Invoke(X(i))
            Diff = Y(i) - YPred(i)
            PolynomialRSS += Diff * Diff
        Next

    End Function

    ''' <summary>
    ''' Returns the weighted RSS Σ wᵢ(yᵢ − ŷᵢ)² after a weighted polynomial fit of degree Order.
    ''' </summary>
    Public Function PolynomialWeightedRSS(X() As Double, Y() As Double, Weights() As Double, Order As Integer) As Double
        Dim Param As Double()
        Param = Fit.PolynomialWeighted(X, Y, Weights, Order)
        Dim YPred(X.Length - 1) As Double
        Dim Diff As Double
        PolynomialWeightedRSS = 0

        For i = 0 To X.Length - 1
            ' The prediction uses the first three coefficients as the constant, linear and
            ' quadratic terms.
            YPred(i) = Param(0) + Param(1) * X(i) + Param(2) * X(i) * X(i)
            Diff = Y(i) - YPred(i)
            PolynomialWeightedRSS += Weights(i) * Diff * Diff
        Next

    End Function
    ''' <summary>
    ''' Fits y = C + A·sin x + B·cos x by least squares over the basis functions 1, sin and cos, and
    ''' fills PredY with the fitted values at X.
    ''' </summary>
    Public Sub FitsToTrigonometricLinearCombination(X() As Double, Y() As Double, ByRef A As Double, ByRef B As Double, ByRef C As Double, ByRef PredY() As Double)
        'Linear Combination of a set of function values.
        ': Remarks:
        'Internally uses ordinary least squares fitting.
        ':Input Arguments:
        'x Array of x sample data
        ' y Array of corresponding y sample data
        ' basis One or more functions to combine in the linear combination
        ' :Output Arguments:
        'p Array of scale parameters
        ': Example:
        'f(x) = p0 * f0(x) + p1 * f1(x) + p2 * f2(x) + ...

        Dim result As Double() = Fit.LinearCombination(X, Y, Function(z) 1.0, AddressOf Math.Sin, AddressOf Math.Cos)
        ' The coefficients come back in basis order (constant, sin, cos), which is why the
        ' constant goes to C and the sin and cos terms go to A and B.
        C = result(0)
        A = result(1)
        B = result(2)
        Dim f As Func(Of Double, Double) = Fit.LinearCombinationFunc(X, Y, Function(z) 1.0, AddressOf Math.Sin, AddressOf Math.Cos)

        ReDim PredY(X.Length - 1)
        For i = 0 To X.Length - 1
            PredY(i) = f.Invoke(X(i))
        Next

    End Sub
    ''' <summary>
    ''' Weighted polynomial fit of degree Order. RegCoef is not resized, so the caller must supply
    ''' at least Order + 1 entries, which receive the coefficients from the constant upward.
    ''' </summary>
    Public Sub FitsToPolynomialWeighted(X() As Double, Y() As Double, Order As Integer, Weight() As Double, ByRef RegCoef() As Double)
        'result = (Constant, Coefficient, Quadratic Coefficient,...) p(x)=p0+p1*x+p2*x^2+ ...
        ':Remarks:
        'Internally uses weighted ordinary least squares fitting.

        ' :Input Arguments:

        'x  Array of x sample data
        'y  Array of corresponding y sample data
        'weights array of weights.Higher weight means more importance given to matching that point
        'order  The polynomial order.

        ':Output Arguments:

        'p Array of parameters (Constant, Coefficient, Quadratic Coefficient,...)

        Dim f As Double() = Fit.PolynomialWeighted(X, Y, Weight, Order)
        ' Copies the Order + 1 coefficients returned by Fit.PolynomialWeighted.
        For i = 0 To Order
            RegCoef(i) = f(i) 'these are the coefficients in the equation
        Next
    End Sub
    ''' <summary>
    ''' Fits y = p0·x to six built-in sample points with Fit.Curve, starting from −1 with at most
    ''' 1000 iterations. The results stay in local variables.
    ''' </summary>
    Public Sub FitsCurveToBestLineThroughOrigin()
        Dim xData = Enumerable.Range(1, 6).Select(Function(z) Convert.ToDouble(z)).ToArray()
        Dim yData = New Double() {4.986, 2.347, 2.061, -2.995, -2.352, -5.782}

        ' f(x) = p0*x
        Dim p0 = Fit.Curve(xData, yData, Function(a, x) a * x, -1.0, 0.00000001, 1000)

        ' similar but as a function:
        Dim f = Fit.CurveFunc(xData, yData, Function(a, x) a * x, -1.0, 0.0000000001, 1000)

    End Sub

    ''' <summary>
    ''' Fits y = p0 + p1·x to the same six built-in points, starting from (1, −1) with at most 1000
    ''' iterations. The results stay in local variables.
    ''' </summary>
    Public Sub FitsCurveToBestLine()
        Dim xData = Enumerable.Range(1, 6).Select(Function(z) Convert.ToDouble(z)).ToArray()
        Dim yData = New Double() {4.986, 2.347, 2.061, -2.995, -2.352, -5.782}

        ' f(x) = p0 + p1*x
        Dim p = Fit.Curve(xData, yData, Function(b, a, x) b + a * x, 1.0, -1.0, 0.000000000001, 1000)

        ' similar but as a function:
        Dim f = Fit.CurveFunc(xData, yData, Function(b, a, x) b + a * x, 1.0, -1.0, 0.000000000001, 1000)

    End Sub
    ''' <summary>
    ''' Vector form of the hyperbolic model in GetPred_Hyperbolic. It evaluates at mX with the
    ''' result sized to X.Count, and the value is zero at x = TA.
    ''' </summary>
    Private Function TD_model_Hyperbolic(parameters As Vector(Of Double), X As Vector(Of Double)) As Vector(Of Double)

        Dim Be = parameters(0)
        Dim A = parameters(1)
        Dim TAToTDRatio = parameters(2)
        Dim SD = parameters(3)
        Dim TA = parameters(4)
        Dim TD_Model As Vector(Of Double) = CreateVector.Dense(Of Double)(X.Count)

        Dim c1 As Double
        Dim c2a, c2b As Double

        c1 = (A - Be) / 2
        c2b = -Be * TA - c1 * (TA + Trigonometry.StableLogCosh(TAToTDRatio * (TA - SD)) / TAToTDRatio)
        For tId = 0 To mX.Count - 1
            c2a = Be * mX(tId) + c1 * (mX(tId) + Trigonometry.StableLogCosh(TAToTDRatio * (mX(tId) - SD)) / TAToTDRatio)
            TD_Model(tId) = c2b + c2a
        Next

        Return TD_Model

    End Function
    ''' <summary>
    ''' Vector form of the logistic model. Unlike the other model functions, it evaluates at the X
    ''' passed in and uses the same 1e-9 straight-line switch as the logistic objectives.
    ''' </summary>
    Private Function TD_model_Logistic(parameters As Vector(Of Double), X As Vector(Of Double)) As Vector(Of Double)
        'd0 = Be
        'd1 = A
        'd2 = K
        'd3 = SD
        'd4 = D

        Dim Be = parameters(0)
        Dim A As Double = parameters(1)
        Dim K As Double = parameters(2)
        Dim SD As Double = parameters(3)
        Dim D As Double = parameters(4)
        Dim ABe As Double = A + Be
        Dim TD_Model As Vector(Of Double) = CreateVector.Dense(Of Double)(X.Count)

        Dim m As Double
        Dim b As Double

        If Math.Abs(K) < 0.000000001 Then
            m = A + Be / 2
            For tId = 0 To X.Count - 1
                TD_Model(tId) = m * (X(tId) - D)
            Next
        Else
            m = Be / K
            b = ABe * D + m * Math.Log(1 + Math.Exp(-K * (D - SD)))
            For tId = 0 To X.Count - 1
                TD_Model(tId) = ABe * X(tId) + m * Math.Log(1 + Math.Exp(-K * (X(tId) - SD))) - b
            Next
        End If

        Return TD_Model

    End Function


    ''' <summary>
    ''' Fits the four-parameter onset model of TD_model by bounded Levenberg–Marquardt least
    ''' squares, starting at TD_Start within TD_LB and TD_UB, and returns the library's result
    ''' object without catching exceptions.
    ''' </summary>
    Public Function TD_LM_Der(X As Vector(Of Double), Y As Vector(Of Double), TD_Start As Vector(Of Double), TD_LB As Vector(Of Double),
        TD_UB As Vector(Of Double), Optional InitialMu As Double = 1000) As NonlinearMinimizationResult

        ' No weights are given, and the Jacobian is estimated by numerical differences of accuracy
        ' order 2. The observed X is passed through to TD_model on each evaluation.
        Dim Model As IObjectiveModel = ObjectiveFunction.NonlinearModel(AddressOf TD_model, X, Y, Nothing, 2)
        ' The arguments are the initial damping, then gradient, step and function tolerances, then
        ' the iteration limit. A large InitialMu, 1000 by default, makes the first steps small and
        ' close to gradient descent.
        Dim MyLevenbergMarquardtMinimizer As New LevenbergMarquardtMinimizer(InitialMu, 1.0E-15, 1.0E-15, 1.0E-15, -1)
        ' One scale for each of the four parameters.
        Dim StopVector As Vector(Of Double) = New DenseVector(New Double() {0.1, 0.1, 0.1, 20})
        ' The scales vector is passed after the bounds, so the onset parameter is scaled 200 times
        ' larger than the other three.
        Return MyLevenbergMarquardtMinimizer.FindMinimum(Model, TD_Start, TD_LB, TD_UB, StopVector)

    End Function
    ''' <summary>
    ''' Objective for the quadratic b0 + b1·x + b2·x². Each squared residual is multiplied by 1000
    ''' times the absolute discriminant |b1² − 4·b0·b2|.
    ''' </summary>
    Private Function Poly2_Model(b As Vector(Of Double)) As Double

        Dim y As Double = 0
        Dim pred As Double
        ' For example, b = (1, 3, 2) gives 9 − 8 = 1, so every squared residual is multiplied by
        ' 1000.
        Dim WtFac As Double = 1000 * Math.Abs(b(1) ^ 2 - 4 * b(0) * b(2))

        For i = 0 To mX.Count - 1
            pred = b(0) + b(1) * mX(i) + b(2) * mX(i) ^ 2
            y += WtFac * (mY(i) - pred) ^ 2
        Next
        'b1^2 - 4*b2*b0 >0  for there to be no change in sign

        Return y

    End Function
    ''' <summary>
    ''' Weighted form of Poly2_Model, with each term scaled by mWt at its index as well as by the
    ''' discriminant factor.
    ''' </summary>
    Public Function Poly2_ModelWt(b As Vector(Of Double)) As Double

        Dim y As Double = 0
        Dim pred As Double
        Dim WtFac As Double = 1000 * Math.Abs(b(1) ^ 2 - 4 * b(0) * b(2))

        For i = 0 To mX.Count - 1
            pred = b(0) + b(1) * mX(i) + b(2) * mX(i) ^ 2
            y += WtFac * mWt(i) * (mY(i) - pred) ^ 2
        Next
        'b1^2 - 4*b2*b0 >0  for there to be no change in sign

        Return y

    End Function
    ''' <summary>
    ''' Values of the quadratic b0 + b1·x + b2·x² at mX, from the three coefficients that
    ''' Poly2_Model fits.
    ''' </summary>
    Private Function GetPred_Poly2(parameters() As Double) As Double()
        ' One value per point of mX, so the predictions line up with the X stored by the last fit.
        Dim pred(mX.Count - 1) As Double
        For i = 0 To mX.Count - 1
            pred(i) = parameters(0) + parameters(1) * mX(i) + parameters(2) * mX(i) ^ 2
        Next
        Return pred
    End Function
    ''' <summary>
    ''' Fits the three quadratic coefficients by Nelder–Mead on Poly2_Model and returns them with
    ''' predictions at X. Order is not read. No exception is caught here, so a failed minimisation
    ''' propagates to the caller.
    ''' </summary>
    Public Sub ConstrainedPoly(X() As Double, Y() As Double, initGuess() As Double, Order As Integer,
                               ByRef ParamList() As Double, ByRef Pred() As Double, ByRef RSS As Double, ByRef lnL As Double)
        Dim result As MinimizationResult

        mX = Vector(Of Double).Build.DenseOfArray(X)
        mY = Vector(Of Double).Build.DenseOfArray(Y)
        'convert to vector version
        'initial guess point
        Dim GuessVect = Vector(Of Double).Build.DenseOfArray(initGuess)
        Dim GuessVectFull As Vector(Of Double) = GuessVect.Clone

        For i = 0 To initGuess.Length - 1
            ' The simplex step is 0.025% of each coefficient guess. For example, a guess of 4
            ' gives 0.001.
            GuessVectFull(i) = GuessVect(i) * 0.00025
        Next

        'minimizer used
        Dim minimizer As New NelderMeadSimplex(1.0E-10, 50000)
        Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf Poly2_Model)
        ' solve

        result = minimizer.FindMinimum([OF], GuessVect, GuessVectFull)

        ' RSS is the minimum of Poly2_Model, so it includes the discriminant factor, and lnL below
        ' inherits it.
        RSS = result.FunctionInfoAtMinimum.Value
        ParamList = result.MinimizingPoint.ToArray
        lnL = -X.Length / 2 * (Math.Log(RSS) + Math.Log(2 * Math.PI / X.Length) + 1)
        Pred = GetPred_Poly2(ParamList)

    End Sub
    ''' <summary>
    ''' Weighted form of ConstrainedPoly. mWt is set from Weight before minimising Poly2_ModelWt,
    ''' and it returns the coefficients, unweighted predictions, the minimised objective and a
    ''' log-likelihood from it.
    ''' </summary>
    Public Sub ConstrainedPolyWt(X() As Double, Y() As Double, initGuess() As Double, Order As Integer,
                               ByRef ParamList() As Double, Weight As Double(), ByRef Pred() As Double, ByRef RSS As Double, ByRef lnL As Double)
        Dim result As MinimizationResult

        mX = Vector(Of Double).Build.DenseOfArray(X)
        mY = Vector(Of Double).Build.DenseOfArray(Y)
        ' Poly2_ModelWt reads mWt, so Weight must line up with X point by point.
        mWt = Vector(Of Double).Build.DenseOfArray(Weight)
        'convert to vector version
        'initial guess point
        Dim GuessVect = Vector(Of Double).Build.DenseOfArray(initGuess)
        Dim GuessVectFull As Vector(Of Double) = GuessVect.Clone

        For i = 0 To initGuess.Length - 1
            GuessVectFull(i) = GuessVect(i) * 0.00025
        Next

        'minimizer used
        Dim minimizer As New NelderMeadSimplex(1.0E-10, 50000)
        Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf Poly2_ModelWt)
        ' solve

        result = minimizer.FindMinimum([OF], GuessVect, GuessVectFull)

        RSS = result.FunctionInfoAtMinimum.Value
        ParamList = result.MinimizingPoint.ToArray
        lnL = -X.Length / 2 * (Math.Log(RSS) + Math.Log(2 * Math.PI / X.Length) + 1)
        Pred = GetPred_Poly2(ParamList)

    End Sub

    ''' <summary>
    ''' Fits y = V·x/(K + x) by Nelder–Mead, then estimates standard errors from the Jacobian at the
    ''' optimum. It returns False on any exception, and V or K may already have been assigned before
    ''' the failure.
    ''' </summary>
    Public Function FitMichaelisMenten(X() As Double, Y() As Double, ByRef V As Double, ByRef K As Double, ByRef StdV As Double, ByRef StdK As Double, Optional NumIter As Integer = 10000) As Boolean
        'with params V=maximum velocity; K=the Michaelis constant
        'y = V*x/(K+x)

        Dim initGuess As Vector(Of Double)
        Dim X_Index As Integer
        Dim Pred(X.Length - 1) As Double
        Dim Resid As Double
        Dim RSS As Double

        mX = Vector(Of Double).Build.DenseOfArray(X)
        mY = Vector(Of Double).Build.DenseOfArray(Y)
        'initial guess: maximum of Y and mean of X
        initGuess = Vector(Of Double).Build.DenseOfArray({Y.Max, X.Average})

        Try
            'minimizer used
            Dim minimizer As New NelderMeadSimplex(1.0E-08, NumIter)
            Dim [OF] As IObjectiveFunction = ObjectiveFunction.Value(AddressOf GetMichaelisMentenRSS)
            ' solve
            Dim result As MinimizationResult
            ' No perturbation vector is passed, so the library chooses the starting simplex around
            ' the guess (Y.Max, mean of X).
            result = minimizer.FindMinimum([OF], initGuess)

            ' the solution is found in result.MinimizingPoint:
            V = result.MinimizingPoint(0)
            K = result.MinimizingPoint(1)

            For X_Index = 0 To X.Length - 1
                'calculate RSS
                Pred(X_Index) = V * X(X_Index) / (K + X(X_Index))
                Resid = Y(X_Index) - Pred(X_Index)
                RSS += Resid * Resid
            Next
            Dim S2 As Double

            ' Residual variance with two degrees of freedom removed for V and K. For example, 12
            ' points with RSS 0.5 give S2 = 0.05.
            S2 = RSS / (X.Length - 2)
            'Compute the Covariance Matrix from the Jacobian
            ' d(f(x)) / dV = x / (K + x)
            ' d(f(x)) / dK = -x*V/(K + x)^2

            Dim StdMat As Matrix(Of Double)
            Dim StdMat2 As Matrix(Of Double)

            StdMat = Matrix(Of Double).Build.Dense(X.Length, 2)
            For X_Index = 0 To X.Length - 1
                StdMat(X_Index, 0) = X(X_Index) / (K + X(X_Index))
                StdMat(X_Index, 1) = -V * X(X_Index) / (K + X(X_Index)) ^ 2
            Next
            ' Parameter covariance is (JᵀJ)⁻¹·S2, where row i of J holds the two derivatives at
            ' X(i). A singular JᵀJ makes the inverse throw or give non-finite values.
            StdMat2 = (StdMat.TransposeThisAndMultiply(StdMat)).Inverse * S2

            ' Standard errors are the square roots of the covariance diagonal, in order V, then K.
            StdV = Math.Sqrt(StdMat2(0, 0))
            StdK = Math.Sqrt(StdMat2(1, 1))

            Return True

        Catch ex As Exception
            ' Any failure in fitting or in the covariance step lands here, and the ByRef outputs
            ' keep whatever was assigned before the exception.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Plain unweighted RSS of the Michaelis–Menten curve at mX, called by the simplex in
    ''' FitMichaelisMenten. A point with K + x = 0 makes the sum non-finite.
    ''' </summary>
    Private Function GetMichaelisMentenRSS(ByVal parameters As Vector(Of Double)) As Double

        Dim V = parameters(0)
        Dim K = parameters(1)

        Dim pred(mX.Count - 1) As Double
        Dim Diff As Double

        GetMichaelisMentenRSS = 0

        For tId = 0 To mX.Count - 1
            pred(tId) = V * mX(tId) / (K + mX(tId))
            Diff = mY(tId) - pred(tId)
            GetMichaelisMentenRSS += Diff * Diff

        Next
    End Function
End Class
