Option Strict On
Option Explicit On

Imports atcUtility
Imports atcData

Friend Module modProbability

    ''' <summary>
    ''' Calculate basic statistical data 
    ''' </summary>
    ''' <param name="Values">Values to process</param>
    ''' <param name="Sum">calculated sum of Values</param>
    ''' <param name="Mean">calculated mean of Values</param>
    ''' <param name="StdDev">calculated standard deviation of Values</param>
    ''' <param name="Count">number of values in Values</param>
    ''' <param name="MinValue">calculated minimum of values in Values</param>
    ''' <param name="MaxValue">calculated maximum of values in Values</param>
    Friend Sub CalcStats(ByVal Values() As Double, _
                    ByRef Sum As Double, ByRef Mean As Double, ByRef StdDev As Double, ByRef Count As Integer, _
                    ByRef MinValue As Double, ByRef MaxValue As Double)
        Try
            Sum = 0
            Dim Sum2 As Double = 0
            ' Start at the extremes so any first value replaces them; for empty input both are
            ' reset to 0 below.
            MinValue = Double.MaxValue : MaxValue = Double.MinValue
            For i As Integer = 0 To Values.Length - 1
                Sum += Values(i)
                Sum2 += Math.Pow(Values(i), 2)
                MinValue = Math.Min(MinValue, Values(i))
                MaxValue = Math.Max(MaxValue, Values(i))
            Next i

            ' Empty input reports every result as 0 instead of leaving the starting extremes.
            If Values.Length = 0 Then 'no values
                Mean = 0 : StdDev = 0 : MinValue = 0 : MaxValue = 0
            ElseIf Values.Length = 1 Then 'one value
                Mean = Values(0)
                StdDev = 0
            Else 'two or more values
                Mean = Sum / Values.Length
                ' Sample standard deviation (n - 1 divisor) from running sums. For 1, 2, 3:
                ' Sum=6, Sum2=14, (3*14 - 36)/(3*2) = 1, so StdDev = 1.
                StdDev = Math.Sqrt((Values.Length * Sum2 - Sum ^ 2) / (Values.Length * (Values.Length - 1.0)))
            End If

            ' Count is set only after the loop finishes, so after a caught error it keeps the
            ' caller's value.
            Count = Values.Length

        Catch ex As Exception
            ' On error, the ByRef outputs may hold partly updated values.
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calculate basic statistical data with outlier bounds
    ''' </summary>
    ''' <param name="Values">Values to process</param>
    ''' <param name="Mean">calculated mean of values in Values</param>
    ''' <param name="StdDev">calculated standard deviation of values in Values</param>
    ''' <param name="LowerFence">calculated lower fence based on quartiles</param>
    ''' <param name="UpperFence">calculated upper fence based on quartiles</param>
    Friend Sub CalcStats(ByVal Values() As Double, _
                    ByRef Mean As Double, ByRef StdDev As Double, _
                    ByRef LowerFence As Double, ByRef UpperFence As Double)

        Try
            Dim Sum As Double = 0, Sum2 As Double = 0, Q1 As Double, Q3 As Double, IQR As Double

            For i As Integer = 0 To Values.Length - 1
                Sum += Values(i)
                Sum2 += Math.Pow(Values(i), 2)
            Next i

            If Values.Length >= 2 Then
                Mean = Sum / Values.Length
                StdDev = Math.Sqrt((Values.Length * Sum2 - Sum ^ 2) / (Values.Length * (Values.Length - 1.0)))
                ' Quartiles assume normal data instead of coming from the sorted values.
                ' NormalInv(0.25) is about -0.67, so IQR is about 1.35*StdDev and the fences
                ' are about Mean ± 2.7*StdDev.
                Q1 = NormalInv(0.25) * StdDev + Mean : Q3 = NormalInv(0.75) * StdDev + Mean
                IQR = Q3 - Q1
                LowerFence = Q1 - 1.5 * IQR : UpperFence = Q3 + 1.5 * IQR
            Else
                ' With fewer than two values, Mean and StdDev keep the caller's values and the
                ' fences are as wide as possible, so nothing falls outside them.
                LowerFence = Double.MinValue : UpperFence = Double.MaxValue
            End If

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Calculate standard percentile data
    ''' </summary>
    ''' <param name="Values">Values to process</param>
    ''' <param name="Percentiles">Calculated percentiles for Values</param>
    ''' <remarks>Percentiles is a 19 item array from 5-95 by 5</remarks>
    Friend Sub CalcStats(ByVal Values() As Double, ByRef Percentiles() As Double)
        Dim Vals As New List(Of Double)
        Dim Percent As Double, Integer_Percent As Integer, Fraction_Percent As Double

        ' The input is copied so that sorting does not reorder the caller's array.
        Vals.AddRange(Values)
        Vals.Sort()
        ReDim Percentiles(18)

        For i As Integer = 1 To 19
            ' Rank is p*(n+1). With 9 values, the 50th percentile has rank 5 (fifth smallest),
            ' and the 5th percentile has rank 0.5.
            Percent = i * 5.0 * (Vals.Count + 1) / 100
            If Percent < 1 Or Percent > Vals.Count Then
                ' Nothing in a Double slot is 0, so ranks outside 1..n, or empty input, read
                ' as 0.
                Percentiles(i - 1) = Nothing
            Else
                Integer_Percent = CInt(Math.Truncate(Percent))
                Fraction_Percent = Vals(Integer_Percent - 1)
                ' At rank n there is no next value to interpolate toward.
                If Integer_Percent = Vals.Count Then
                    Percentiles(i - 1) = Fraction_Percent
                Else
                    ' Linear interpolation between neighbouring ranks. For 10, 20, 30, 40 the
                    ' 50th percentile has rank 2.5, giving 20 + 0.5*(30 - 20) = 25.
                    Percentiles(i - 1) = Fraction_Percent + (Percent - Integer_Percent) * (Vals(Integer_Percent) - Fraction_Percent)

                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Calculate probability factor for log-Pearson type III distribution
    ''' </summary>
    ''' <param name="Prob">Probability</param>
    ''' <param name="Skew">Skewness</param>
    ''' <returns>Calculated factor</returns>
    Friend Function LP3(ByVal Prob As Double, ByVal Skew As Double) As Double
        Dim z As Double

        Try
            z = NormalInv(Prob)

            ' Zero skew falls back to the normal factor and avoids dividing by zero.
            If Skew = 0 Then
                LP3 = z
            Else
                LP3 = 2 / Skew * (1 + Skew * z / 6 - (Skew ^ 2) / 36) ^ 3 - 2 / Skew
            End If

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Function

    ''' <summary>
    ''' Calculate probability factor for normal (Gaussian) distribution
    ''' </summary>
    ''' <param name="z">Value to calculate factor</param>
    ''' <returns>Calculated factor</returns>
    Friend Function Normal(ByVal z As Double) As Double
        Try
            If z < 0 Then
                ' Uses symmetry: the value for negative z is 1 minus the value for |z|.
                Normal = 1 - 0.5 * (1 + ERF(Math.Abs(z) * Math.Sqrt(0.5)))
            Else
                Normal = 0.5 * (1 + ERF(Math.Abs(z) * Math.Sqrt(0.5)))
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Function

    ''' <summary>
    ''' Calculate value of a normal (Gaussian) distribution at a probability 
    ''' </summary>
    ''' <param name="Prob">Probability</param>
    ''' <returns>Calculated value</returns>
    Friend Function NormalInv(ByVal Prob As Double) As Double
        Dim z As Double, n As Double
        Try
            ' Probabilities outside (0, 1) return 0, the same result as 0.5.
            If Prob <= 0 Or Prob >= 1 Then Exit Function 'must be greater than 0 (zero) and less than 1
            If Prob = 0.5 Then NormalInv = 0 : Exit Function
            If Prob < 0.5 Then
                n = -Math.Log(2 * Prob)
            Else
                n = -Math.Log(2 * (1 - Prob))
            End If
            ' Rational approximation in n = -ln(2p) for the lower tail. The sign is flipped
            ' below for the upper tail.
            z = -Math.Sqrt(n * n * ((4 * n + 100) * n + 205) / (((2 * n + 56) * n + 192) * n + 131))
            If Prob > 0.5 Then z = -z
            NormalInv = z
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Function

    Public Function ERF(ByVal X As Double) As Double
        Dim Precision As Double = 0.00000000001
        Dim xsqr As Double
        Dim n As Int16
        Dim total As Double
        Dim ierf As Double
        Dim something As Double
        xsqr = X * X
        ' Below 3.5 a power series is used; beyond it, a 12-term asymptotic expansion.
        If Math.Abs(X) < 3.5 Then
            total = 1
            something = 1
            For n = 1 To 50
                ' "/" is floating division here, so 1 / 2 is 0.5, not 0.
                something = something * xsqr / (n + 1 / 2)
                total += something
                ' Stops once a term falls to 1e-11 of the total, or after 50 terms.
                If Math.Abs(something) <= Math.Abs(total) * Precision Then Exit For
            Next
            ierf = (2 / Math.Sqrt(Math.PI)) * X * Math.Exp(-xsqr)
            ERF = ierf * total
            Exit Function
        End If
        total = 1
        something = 1
        For n = 1 To 12
            something = -something * (n - 1 / 2) / xsqr
            total += something
        Next
        ierf = Math.Exp(-xsqr) / (Math.Abs(X) * Math.Sqrt(Math.PI))
        ERF = 1 - ierf * total
        ' Only this branch needs a sign fix; the series branch carries the sign through its X
        ' factor.
        If X < 0 Then ERF = -ERF
    End Function

    ''' <summary>
    ''' Calculate Normal cumulative distribution data for a given Z curve
    ''' </summary>
    ''' <returns>CDF</returns>
    Public Function Normal_Cumulative(ByVal Z As Double) As Double
        Dim Output As Double
        Dim k As Double

        Try
            k = 1 / (1 + 0.2316419 * Math.Abs(Z))

            ' Output is the tail area beyond |Z|.
            Output = Normal_density(Math.Abs(Z)) * (0.31938153 * k - 0.356563781 * Math.Pow(k, 2) + 1.781477937 * Math.Pow(k, 3) - 1.821255978 * Math.Pow(k, 4) + 1.330274429 * Math.Pow(k, 5))

            ' Z = 0 returns the tail area itself, about 0.5.
            If Z > 0 Then
                Normal_Cumulative = 1 - Output
            Else
                Normal_Cumulative = Output
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Function

    ''' <summary>
    ''' Calculate Normal density distribution data for a given Z curve
    ''' </summary>
    ''' <returns>density distribution</returns>
    Public Function Normal_density(ByVal Z As Double) As Double

        Try
            Normal_density = Math.Exp(-Z * Z / 2) / Math.Sqrt(2 * Math.PI)
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Function
End Module
