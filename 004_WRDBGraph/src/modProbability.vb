' Statistics routines used elsewhere in the program: summary statistics, normal-based outlier
' fences, percentiles, a least-squares line fit with correlation, and standard normal distribution
' functions. NormalInv feeds both the fence overload of CalcStats and LP3, ERF feeds Normal, and
' Normal_density feeds Normal_Cumulative. Most routines catch exceptions and report them through
' ErrorMsg instead of throwing, so outputs may be left partly set. The percentile overload and ERF
' have no handler and let exceptions reach the caller.
Option Strict On
Option Explicit On

Module modProbability

    ''' <summary>
    ''' Makes a single pass collecting the sum, the sum of squares and the extremes, then derives
    ''' the mean and the sample (n-1) standard deviation. For example, 2, 4, 6 gives Sum 12 and
    ''' SumSqr 56, so StdDev = sqrt((3*56-144)/(3*2)) = 2 and Mean = 4.
    ''' </summary>
    Friend Sub CalcStats(ByVal Values() As Double, ByRef Sum As Double, ByRef Mean As Double, _
                         ByRef StdDev As Double, ByRef Count As Integer, ByRef MinValue As Double, _
                         ByRef MaxValue As Double)
        Try
            Dim I As Integer
            Dim SumSqr As Double
            Sum = 0
            SumSqr = 0
            ' The extremes start at the opposite ends of the Double range, so the first value
            ' always replaces both.
            MinValue = Double.MaxValue
            MaxValue = Double.MinValue
            For I = 0 To Values.Length - 1
                Sum += Values(I)
                SumSqr = SumSqr + (Values(I) ^ 2)
                MinValue = Math.Min(MinValue, Values(I))
                MaxValue = Math.Max(MaxValue, Values(I))
            Next
            ' An empty array would leave the sentinel extremes in place, so every output is reset
            ' to zero here.
            If Values.Length = 0 Then
                Mean = 0
                StdDev = 0
                MinValue = 0
                MaxValue = 0
            ElseIf Values.Length = 1 Then
                Mean = Values(0)
                StdDev = 0
            Else
                Mean = Sum / Values.Length
                ' Computational form of the sample variance, n*Σx² − (Σx)² over n(n−1), which
                ' avoids a second pass over the data.
                StdDev = Math.Sqrt((Values.Length * SumSqr - Sum ^ 2) / _
                     (Values.Length * (Values.Length - 1.0)))
            End If
            Count = Values.Length
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Treats the data as normally distributed: it estimates the quartiles from the mean and
    ''' standard deviation instead of sorting, then applies 1.5×IQR Tukey fences.
    ''' </summary>
    Friend Sub CalcStats(ByVal Values() As Double, ByRef Mean As Double, ByRef StdDev As Double, ByRef LowerFence As Double, ByRef UpperFence As Double)
        Try
            Dim I As Integer
            Dim Q1 As Double
            Dim Q3 As Double
            Dim IQR As Double
            Dim SumSqr As Double
            Dim Sum As Double
            Sum = 0
            SumSqr = 0
            For I = 0 To Values.Length - 1
                Sum += Values(I)
                SumSqr = SumSqr + (Values(I) ^ 2)
            Next
            ' With zero or one value the fences are opened to the full Double range so nothing is
            ' flagged, and Mean and StdDev are left as the caller passed them.
            If Values.Length <= 1 Then
                LowerFence = Double.MinValue
                UpperFence = Double.MaxValue
                Exit Sub
            End If
            Mean = Sum / Values.Length
            StdDev = Math.Sqrt((Values.Length * SumSqr - Sum ^ 2) / _
                 (Values.Length * (Values.Length - 1.0)))
            ' NormalInv is symmetric, so Q1 and Q3 sit equally far below and above the mean, near
            ' ∓0.674 standard deviations, which puts the fences about 2.7 standard deviations from
            ' the mean.
            Q1 = NormalInv(0.25) * StdDev + Mean
            Q3 = NormalInv(0.75) * StdDev + Mean
            IQR = Q3 - Q1
            LowerFence = Q1 - 1.5 * IQR
            UpperFence = Q3 + 1.5 * IQR
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Fills Percentiles with the 5th through 95th percentiles in steps of 5, so 19 entries, using
    ''' the (n+1) rank method with linear interpolation between neighbouring sorted values. Any
    ''' existing contents of Percentiles are replaced.
    ''' </summary>
    Friend Sub CalcStats(ByVal Values() As Double, ByRef Percentiles() As Double)
        Dim TempArray As New List(Of Double)
        ' Values is copied into a list before sorting so the caller's array order is left alone.
        TempArray.AddRange(Values)
        TempArray.Sort()
        ReDim Percentiles(18)
        For I As Integer = 1 To 19
            ' One-based rank of percentile I*5. For 9 values the 50th percentile gives 50*10/100 =
            ' 5, so the 5th smallest value is returned.
            Dim Index As Double = I * 5.0 * (TempArray.Count + 1) / 100
            ' A rank outside the data gives 0 rather than an extrapolated value. With 9 values,
            ' the 5th percentile (rank 0.5) and the 95th (rank 9.5) both come out as 0, and an
            ' empty array gives all zeros.
            If Index < 1 Or Index > TempArray.Count Then
                Percentiles(I - 1) = 0
            Else
                Dim LowerIndex As Integer = CInt(Math.Truncate(Index))
                Dim LowerVal As Double = TempArray(LowerIndex - 1)
                ' A rank exactly equal to Count has no upper neighbour to interpolate toward.
                If LowerIndex = TempArray.Count Then
                    Percentiles(I - 1) = LowerVal
                Else
                    Percentiles(I - 1) = LowerVal + (Index - LowerIndex) * (TempArray(LowerIndex) - LowerVal)
                End If
            End If
        Next
    End Sub

    ' ********************************************************
    '   ComputeLeastSquares()
    '
    '   This routine computes the slope and intercept of a least
    '   squares fit of a straight line to the points passed
    '   in the Values array.  Values is an array with Values(0, i) and
    '   Values(1, i) containing the X and Y values of the i-th data
    '   point.
    '
    '   If FitType is SemiLogY, compute the least squares fit using
    '   the natural log of the Y values.  That is:  y = b(e ^ (mx))
    '
    '   If FitType is Log10, compute the least squares fit using
    '   the natural log of both X and Y.  That is:  y = bx^m
    '
    '********************************************************
    Public Function ComputeLeastSquares(ByVal Values(,) As Double, ByVal FitType As enumCurveFit, ByRef Stats As structFitStats) As Boolean
        ' Stats returns the point count, the raw X and Y extremes, the slope, the intercept and
        ' the absolute correlation. Slope and intercept are in the transformed space, so for
        ' SemiLogY the intercept is ln(b). For (1,2), (2,4), (3,6) with Linear the slope is 2, the
        ' intercept 0 and CorrCoef 1.
        Try

            Dim X As Double
            Dim Y As Double
            Dim Sumxsqr As Double
            Dim Sumysqr As Double
            Dim Sumx As Double
            Dim Sumy As Double
            Dim Sumxy As Double

            Dim MeanX As Double
            Dim MeanY As Double

            Dim i As Integer
            Stats.XMin = Double.MaxValue
            Stats.XMax = Double.MinValue
            Stats.YMin = Double.MaxValue
            Stats.YMax = Double.MinValue
            Sumx = 0.0
            Sumxsqr = 0.0
            Sumy = 0.0
            Sumysqr = 0.0
            Sumxy = 0.0

            ' ****************************************************
            '   Initialize the variables used to compute the sums
            '   needed to compute the slope and intercept.  Also
            '   take the log of X and/or Y if requested.
            ' ****************************************************
            Stats.NumPoints = Values.GetLength(1)
            For i = 0 To Stats.NumPoints - 1
                X = Values(0, i)
                Y = Values(1, i)

                ' The extremes are taken before any log transform, so they describe the raw data
                ' and are also what the later zero-range test checks.
                Stats.XMin = Math.Min(Stats.XMin, X)
                Stats.XMax = Math.Max(Stats.XMax, X)
                Stats.YMin = Math.Min(Stats.YMin, Y)
                Stats.YMax = Math.Max(Stats.YMax, Y)

                Select Case FitType
                    Case enumCurveFit.Linear
                    Case enumCurveFit.Log10
                        ' Any non-positive value aborts the whole fit with False, because its log
                        ' is undefined.
                        If X <= 0 Or Y <= 0 Then
                            ErrorMsg("Cannot fit logarithmic data to non-positive data", Nothing)
                            Return False
                        End If
                        X = Math.Log(X)
                        Y = Math.Log(Y)
                    Case enumCurveFit.SemiLogY
                        If Y <= 0 Then
                            ErrorMsg("Cannot fit logarithmic data to non-positive data", Nothing)
                            Return False
                        End If
                        Y = Math.Log(Y)
                End Select
                ' *****************************************************
                '   Compute the sums needed to determine the slope and
                '   y-intercept.
                ' *****************************************************
                Sumx += X
                Sumxsqr += X ^ 2
                Sumy += Y
                Sumysqr += Y ^ 2
                Sumxy += X * Y
                ' Keeps the user interface processing window messages while large data sets are
                ' summed.
                Application.DoEvents()
            Next i

            ' *******************************************************
            '   Now compute the slope and intercept using the above
            '   computed sums.
            '
            '   Compute the correlation coefficient, sum, and mean
            '   of the standardized X and Y variables.
            ' *******************************************************
            'check for no division by zero
            If Stats.NumPoints > 1 And Stats.YMax - Stats.YMin > 0 And Stats.XMax - Stats.XMin > 0 Then
                ' Standard normal-equation slope (Σxy − ΣxΣy/n)/(Σx² − (Σx)²/n). The guard above
                ' ensures at least two points and a nonzero X range, so the denominator is not
                ' zero.
                Stats.Slope = (Sumxy - Sumx * Sumy / Stats.NumPoints) / _
                       (Sumxsqr - Sumx ^ 2 / Stats.NumPoints)
                Stats.Intercept = (Sumy - Stats.Slope * Sumx) / Stats.NumPoints

                MeanX = Sumx / Stats.NumPoints
                MeanY = Sumy / Stats.NumPoints

                ' The sums are reused to hold squared deviations from the means, which the
                ' correlation coefficient needs.
                Sumxsqr = 0
                Sumysqr = 0
                Sumxy = 0

                ' The log transform is repeated without the positivity checks, because the first
                ' pass has already returned False on any non-positive value.
                For i = 0 To Stats.NumPoints - 1
                    X = Values(0, i)
                    Y = Values(1, i)
                    Select Case FitType
                        Case enumCurveFit.Linear
                        Case enumCurveFit.Log10
                            X = Math.Log(X)
                            Y = Math.Log(Y)
                        Case enumCurveFit.SemiLogY
                            Y = Math.Log(Y)
                    End Select
                    ' *****************************************************
                    '   Compute the sums needed to determine the slope and
                    '   y-intercept.
                    ' *******************************************************
                    Sumxsqr += (X - MeanX) ^ 2
                    Sumysqr += (Y - MeanY) ^ 2
                    Sumxy += (X - MeanX) * (Y - MeanY)
                Next i
                ' The absolute value discards the sign, so CorrCoef runs from 0 to 1 whatever the
                ' direction of the slope.
                Stats.CorrCoef = Math.Abs(Sumxy / Math.Sqrt(Sumxsqr * Sumysqr))
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Turns a probability into a skewed frequency factor by passing the standard normal deviate z
    ''' through 2/g·((1 + g·z/6 − g²/36)³ − 1). For Prob 0.5 and Skew 1 this gives 2·(35/36)³ − 2 ≈
    ''' −0.162.
    ''' </summary>
    Friend Function LP3(ByVal Prob As Double, ByVal Skew As Double) As Double
        Try
            Dim XI As Double
            XI = NormalInv(Prob)
            ' A zero skew would divide by zero below, and the skewed factor reduces to the normal
            ' deviate in that case anyway.
            If Skew = 0 Then
                LP3 = XI
                Exit Function
            End If
            LP3 = 2 / Skew * ((1 + Skew * XI / 6 - Skew ^ 2 / 36) ^ 3) - 2 / Skew
        Catch ex As Exception
            ErrorMsg("", ex)

        End Try

    End Function

    ''' <summary>
    ''' Standard normal cumulative probability Φ(z) = ½(1 + erf(z/√2)). Negative z is computed from
    ''' |z| through Φ(z) = 1 − Φ(|z|). For z = 0, ERF gives 0, so the result is 0.5.
    ''' </summary>
    Friend Function Normal(ByVal z As Double) As Double
        Try
            If z < 0 Then
                Normal = 1 - 0.5 * (1 + ERF(Math.Abs(z) * Math.Sqrt(0.5)))
            Else
                Normal = 0.5 * (1 + ERF(Math.Abs(z) * Math.Sqrt(0.5)))
            End If
        Catch ex As Exception
            ErrorMsg("", ex)

        End Try

    End Function
    ''' <summary>
    ''' Inverse standard normal by a rational approximation in y = −ln(2p) for the nearer tail. The
    ''' result is negated for p &gt; 0.5, which makes NormalInv(1−p) = −NormalInv(p).
    ''' </summary>
    Friend Function NormalInv(ByVal Prob As Double) As Double
        Try
            Dim y As Double
            Dim Result As Double

            ' Probabilities at or outside 0 and 1 assign nothing, so the function returns the
            ' Double default of 0.
            If Prob <= 0 Or Prob >= 1 Then
            ElseIf Prob = 0.5 Then
                NormalInv = 0
            Else
                If Prob < 0.5 Then
                    y = -Math.Log(2 * Prob)
                Else
                    y = -Math.Log(2 * (1 - Prob))
                End If

                Result = -Math.Sqrt(y * y * ((4 * y + 100) * y + 205) / _
                      (((2 * y + 56) * y + 192) * y + 131))

                If Prob > 0.5 Then Result = -Result

                NormalInv = Result

            End If
        Catch ex As Exception
            ErrorMsg("", ex)

        End Try

    End Function

    ''' <summary>
    ''' Error function computed by a power series for |X| &lt; 3.5 and by an asymptotic expansion of
    ''' the complement beyond that.
    ''' </summary>
    Public Function ERF(ByVal X As Double) As Double
        ' Assumes real argument X.
        '
        ' Return value: The error function of X; assumes X real.

        Const eps As Double = 0.00000000001
        Dim ERF_w As Double       ' Returned function value.
        Dim erf_Cons As Double
        Dim erf_Sum As Double     ' Current value of sum.
        Dim erf_Sum1 As Double    ' Currentterm in sum.
        Dim erf_X2 As Double      ' X * X.
        Dim erf_nF As Short    ' Factorial term in sum.

        erf_X2 = X * X

        If (Math.Abs(X) < 3.5) Then
            erf_Sum = 1.0
            erf_Sum1 = 1.0
            erf_nF = 1
            Do While (erf_nF <= 50)
                ' Each term is the previous one times 2x²/(2n+1), so the sum grows as e^{x²}. The
                ' series stops at 50 terms, or sooner when a term falls below 1e-11 of the running
                ' sum.
                erf_Sum1 = erf_Sum1 * erf_X2 / (erf_nF + 0.5)
                erf_Sum = erf_Sum + erf_Sum1

                If (Math.Abs(erf_Sum1) <= Math.Abs(erf_Sum) * eps) Then Exit Do

                erf_nF = CShort(erf_nF + 1)
            Loop

            ' The factor X is odd, so the series branch gives the sign of erf without a separate
            ' test.
            erf_Cons = 2 / Math.Sqrt(Math.PI) * X * Math.Exp(-erf_X2)
            ERF_w = erf_Cons * erf_Sum
        Else
            erf_Sum = 1.0
            erf_Sum1 = 1.0
            erf_nF = 1

            ' The asymptotic series diverges if carried too far, so it is cut at a fixed 12 terms.
            ' Each term is the previous one times −(2n−1)/(2x²).
            Do While (erf_nF <= 12)
                erf_Sum1 = -erf_Sum1 * (erf_nF - 0.5) / erf_X2
                erf_Sum = erf_Sum + erf_Sum1

                erf_nF = CShort(erf_nF + 1)
            Loop

            ERF_w = Math.Exp(-erf_X2) / (Math.Abs(X) * Math.Sqrt(Math.PI))
            ERF_w = 1 - ERF_w * erf_Sum

            ' The expansion was built from |X|, so the odd symmetry erf(−x) = −erf(x) restores the
            ' sign.
            If (X < 0) Then ERF_w = -ERF_w
        End If

        ERF = ERF_w
    End Function

    ''' <summary>
    ''' Polynomial approximation of Φ(z). The density at |z|, times a fifth-degree polynomial in K,
    ''' gives the upper-tail area beyond |z|. At z = 0, K = 1 and the coefficients sum to about
    ''' 1.2533, which times the density 0.3989 gives 0.5.
    ''' </summary>
    Function Normal_Cumulative(ByVal Z As Double) As Double
        Try
            Dim K As Double
            Dim Temp As Double
            K = 1 / (1 + 0.2316419 * Math.Abs(Z))
            Temp = Normal_density(Math.Abs(Z)) * (0.31938153 * K - 0.356563781 * K ^ 2 + 1.781477937 * K ^ 3 - 1.821255978 * K ^ 4 + 1.330274429 * K ^ 5)
            If Z > 0 Then
                Normal_Cumulative = 1 - Temp
            Else
                Normal_Cumulative = Temp
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Function

    ''' <summary>
    ''' Standard normal probability density. At z = 0 it is 1/√(2π) ≈ 0.3989.
    ''' </summary>
    Public Function Normal_density(ByVal Z As Double) As Double
        Try
            Normal_density = Math.Exp(-Z * Z / 2) / Math.Sqrt(2 * Math.PI)
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Function

End Module
