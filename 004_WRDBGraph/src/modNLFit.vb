''' <summary>Nonlinear least-squares fits</summary>
Module modNLFit

    ''' <summary>
    ''' Fits y = Mean + Amplitude * Sin(2 * PI / Period * t + PhaseAngle) by least squares. For a
    ''' given period the model is linear in Mean, a = Amplitude * Cos(PhaseAngle) and
    ''' b = Amplitude * Sin(PhaseAngle); the period is searched over 1/20 to 2 times the span of t
    ''' (coarse grid, then golden-section refinement) for the least sum of squares. StdDev is the
    ''' standard error of the fit (n - 4 degrees of freedom).
    ''' </summary>
    Friend Sub ComputeSineCurve(ByVal t() As Double, ByVal y() As Double, ByRef Mean As Double, ByRef Amplitude As Double,
                                ByRef PhaseAngle As Double, ByRef Period As Double, ByRef StdDev As Double, ByRef Description As String)
        Dim n As Integer = t.Length
        If n < 4 Then Throw New ArgumentException("At least 4 points are needed to fit a sine curve.")
        Dim Span As Double = t.Max - t.Min
        If Span <= 0 Then Throw New ArgumentException("The points must span a range of X values.")

        Dim BestP As Double = Span, BestSSE As Double = Double.MaxValue
        Dim Steps As Integer = 400
        For i As Integer = 0 To Steps
            Dim P As Double = Span / 20 * Math.Pow(40, i / Steps)
            Dim SSE As Double = FitPeriod(t, y, P, Nothing)
            If SSE < BestSSE Then BestSSE = SSE : BestP = P
        Next
        'golden-section search between the neighbouring grid periods
        Dim Lo As Double = BestP / Math.Pow(40, 1 / Steps), Hi As Double = BestP * Math.Pow(40, 1 / Steps)
        Dim g As Double = (Math.Sqrt(5) - 1) / 2
        For k As Integer = 1 To 60
            Dim p1 As Double = Hi - g * (Hi - Lo), p2 As Double = Lo + g * (Hi - Lo)
            If FitPeriod(t, y, p1, Nothing) < FitPeriod(t, y, p2, Nothing) Then Hi = p2 Else Lo = p1
        Next
        Period = (Lo + Hi) / 2
        Dim Coef() As Double = Nothing
        Dim Best As Double = FitPeriod(t, y, Period, Coef)
        Mean = Coef(0)
        Amplitude = Math.Sqrt(Coef(1) ^ 2 + Coef(2) ^ 2)
        PhaseAngle = Math.Atan2(Coef(2), Coef(1))
        StdDev = If(n > 4, Math.Sqrt(Best / (n - 4)), 0)
        Description = String.Format("Sine Curve Fit:\nMean: {0:N3}\nAmplitude: {1:N3}\nPhase Angle: {2:N3}\nPeriod: {3:N3}\nStd. Error: {4:N3}\nNum. Points: {5}",
                                    Mean, Amplitude, PhaseAngle, Period, StdDev, n)
    End Sub

    ''' <summary>Linear least squares of y on {1, sin(wt), cos(wt)}; returns the sum of squared residuals</summary>
    Private Function FitPeriod(ByVal t() As Double, ByVal y() As Double, ByVal Period As Double, ByRef Coef() As Double) As Double
        Dim w As Double = 2 * Math.PI / Period
        Dim A(2, 3) As Double 'normal equations, augmented
        For i As Integer = 0 To t.Length - 1
            Dim x() As Double = {1, Math.Sin(w * t(i)), Math.Cos(w * t(i))}
            For r As Integer = 0 To 2
                For c As Integer = 0 To 2
                    A(r, c) += x(r) * x(c)
                Next
                A(r, 3) += x(r) * y(i)
            Next
        Next
        'Gauss-Jordan elimination with partial pivoting
        For c As Integer = 0 To 2
            Dim p As Integer = c
            For r As Integer = c + 1 To 2
                If Math.Abs(A(r, c)) > Math.Abs(A(p, c)) Then p = r
            Next
            If Math.Abs(A(p, c)) < 1.0E-300 Then Return Double.MaxValue
            For k As Integer = 0 To 3
                Dim tmp As Double = A(c, k) : A(c, k) = A(p, k) : A(p, k) = tmp
            Next
            For r As Integer = 0 To 2
                If r <> c Then
                    Dim f As Double = A(r, c) / A(c, c)
                    For k As Integer = c To 3
                        A(r, k) -= f * A(c, k)
                    Next
                End If
            Next
        Next
        Coef = {A(0, 3) / A(0, 0), A(1, 3) / A(1, 1), A(2, 3) / A(2, 2)}
        Dim SSE As Double = 0
        For i As Integer = 0 To t.Length - 1
            Dim e As Double = y(i) - (Coef(0) + Coef(1) * Math.Sin(w * t(i)) + Coef(2) * Math.Cos(w * t(i)))
            SSE += e * e
        Next
        Return SSE
    End Function

End Module
