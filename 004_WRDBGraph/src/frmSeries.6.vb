' Fits curves to graph series and keeps the series grid in step with the series objects of the
' active graph tab. For a scatter fit, ComputeScatterFit calls ComputeLeastSquares for a
' regression on raw or log-transformed points, then samples the fitted line into a new curve. For
' a probability fit, ComputeProbFit calls ComputeProbStats for the moments and plots a Normal,
' LogNormal or LogPearson3 line against z. It also writes a text block of statistics and updates
' any "Q10 =" note. The grid events send each committed cell change through SaveGrid, which
' updates the series on that row, rebuilds dependent dropdown lists, reloads data when needed and
' redraws the graph.
Imports ZedGraph

Partial Public Class frmSeries
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region " Utilities "

    ''' <summary>
    ''' Adds the fitted points to newcrv and puts a statistics summary into FitStats; when the fit
    ''' cannot be computed, newcrv and FitStats are left untouched. The \n sequences in the format
    ''' string are not escapes in VB, so FitStats holds them as literal backslash-n text.
    ''' </summary>
    Friend Shared Sub ComputeScatterFit(ByVal FitType As enumCurveFit, _
                                        ByRef basecrv As LineItem, _
                                        ByRef newcrv As LineItem, _
                                        ByRef FitStats As String)

        Try
            Dim Stats As structFitStats
            If ComputeLeastSquares(basecrv, FitType, Stats) Then
                Dim StartVal As Double = Stats.XMin
                Dim EndVal As Double = Stats.XMax
                ' ComputeLeastSquares returns True only when XMax > XMin, so Increment is positive
                ' here and the loop ends; a range of 0 to 10 gives a step of 0.01 and about 1001
                ' points.
                Dim Increment As Double = (Stats.XMax - Stats.XMin) / 1000
                For x As Double = StartVal To EndVal Step Increment
                    Select Case FitType
                        Case enumCurveFit.Linear
                            ' Linear: y = Intercept + Slope·x, with both coefficients taken from
                            ' the untransformed data.
                            newcrv.AddPoint(x, Stats.Intercept + (Stats.Slope * x))

                        Case enumCurveFit.Logarithmic
                            ' The Logarithmic fit was made on ln x and ln y, so the result is
                            ' transformed back as y = e^Intercept · x^Slope.
                            newcrv.AddPoint(x, Math.Exp(Stats.Intercept + (Stats.Slope * Math.Log(x))))

                        Case enumCurveFit.Exponential
                            ' The Exponential fit was made on x and ln y, so y = e^(Intercept +
                            ' Slope·x).
                            newcrv.AddPoint(x, Math.Exp(Stats.Intercept + (Stats.Slope * x)))
                    End Select
                Next

                FitStats = String.Format("Num Pts = {0}\nSlope = {1:N3}\nIntercept = {2:N3}\nCorr. Coef = {3:N3}", _
                                         Stats.NumPoints, Stats.Slope, Stats.Intercept, Stats.CorrCoef)

            Else
                ' Outside expert mode the user gets a warning; in expert mode the failure is
                ' silent.
                If Not modGraph.ExpertMode Then modCommon.WarningMsg("Unable to compute least squares fit.")
            End If

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True and fills Stats with the slope, intercept, absolute correlation and raw X/Y
    ''' extremes. It returns False when a log fit meets non-positive data, when there are fewer than
    ''' two points, or when X or Y has zero range. Stats may be only partly filled when it returns
    ''' False.
    ''' </summary>
    Friend Shared Function ComputeLeastSquares(ByVal SourceCurve As LineItem, _
                                               ByVal FitType As enumCurveFit, _
                                               ByRef Stats As structFitStats) As Boolean

        Try
            Dim i As Integer
            Dim a, b, c, bc, c2 As Double
            Dim X, Y As Double
            Dim XAvg, YAvg As Double

            ' MaxValue/MinValue seeds make sure the first point replaces each extreme.
            Stats.XMin = Double.MaxValue
            Stats.XMax = Double.MinValue
            Stats.YMin = Double.MaxValue
            Stats.YMax = Double.MinValue
            a = 0
            b = 0
            c = 0
            c2 = 0
            bc = 0
            ' Pass one accumulates a = ΣX, b = ΣX², c = ΣY, c2 = ΣY² and bc = ΣXY on the
            ' transformed values. The min/max are taken before the transform, so they stay in data
            ' units for sampling the fitted curve.
            Stats.NumPoints = SourceCurve.NPts
            For i = 0 To Stats.NumPoints - 1
                X = SourceCurve.Points(i).X
                Y = SourceCurve.Points(i).Y
                Stats.XMin = Math.Min(Stats.XMin, X)
                Stats.XMax = Math.Max(Stats.XMax, X)
                Stats.YMin = Math.Min(Stats.YMin, Y)
                Stats.YMax = Math.Max(Stats.YMax, Y)

                Select Case FitType

                    Case enumCurveFit.Logarithmic
                        ' Both coordinates must be positive before taking logs; the first bad
                        ' point stops the fit.
                        If X <= 0 Or Y <= 0 Then
                            modCommon.ErrorMsg("Cannot fit logarithmic data to non-positive data", Nothing)
                            Return False
                        Else
                            X = Math.Log(X)
                            Y = Math.Log(Y)
                        End If

                    Case enumCurveFit.Exponential
                        ' Exponential fits transform only Y, so only Y must be positive.
                        If Y <= 0 Then
                            modCommon.ErrorMsg("Cannot fit logarithmic data to non-positive data", Nothing)
                            Return False
                        Else
                            Y = Math.Log(Y)
                        End If

                End Select

                a += X
                b += X ^ 2
                c += Y
                c2 += Y ^ 2
                bc += X * Y

                ' Keeps the UI responsive on long series, but it also lets other events run during
                ' the loop.
                Application.DoEvents()
            Next i

            ' The zero-range tests keep both the slope denominator (Σ(X−mean)²) and the later
            ' correlation denominator away from zero.
            If Stats.NumPoints > 1 And Stats.YMax - Stats.YMin > 0 And Stats.XMax - Stats.XMin > 0 Then
                ' Normal-equation slope (ΣXY − ΣXΣY/n)/(ΣX² − (ΣX)²/n). For points
                ' (1,2),(2,4),(3,6): (28 − 24)/(14 − 12) = 2, and the intercept is (12 − 2·6)/3 =
                ' 0.
                Stats.Slope = (bc - ((a * c) / Stats.NumPoints)) / _
                              (b - (a ^ 2 / Stats.NumPoints))
                Stats.Intercept = (c - Stats.Slope * a) / Stats.NumPoints

                XAvg = a / Stats.NumPoints
                YAvg = c / Stats.NumPoints
                ' b, c2 and bc are reused for the centred sums Sxx, Syy and Sxy. The points are
                ' re-read and re-transformed because X and Y were overwritten, and pass one has
                ' already checked them for positivity.
                b = 0
                c2 = 0
                bc = 0
                For i = 0 To Stats.NumPoints - 1
                    X = SourceCurve.Points(i).X
                    Y = SourceCurve.Points(i).Y

                    Select Case FitType
                        Case enumCurveFit.Logarithmic
                            X = Math.Log(X)
                            Y = Math.Log(Y)
                        Case enumCurveFit.Exponential
                            Y = Math.Log(Y)
                    End Select

                    b += (X - XAvg) ^ 2
                    c2 += (Y - YAvg) ^ 2
                    bc += (X - XAvg) * (Y - YAvg)
                Next i

                ' r = Sxy/√(Sxx·Syy), taken as an absolute value so a falling fit also reports a
                ' positive coefficient. For the example above, 4/√(2·8) = 1.
                Stats.CorrCoef = Math.Abs((bc) / Math.Sqrt(b * c2))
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
    ''' Builds a fitted line of about 101 points across the plotting-position range, estimates Q10
    ''' into the graph note when a "Q10 =" marker exists, and writes the moments plus nine
    ''' probability estimates into FitStats. The GreaterThan options mirror the probability so that
    ''' values read as exceedances.
    ''' </summary>
    Friend Shared Sub ComputeProbFit(ByVal FitType As modGraph.enumProbFit, _
                                     ByVal ProbOptions As modGraph.enumProbOption, _
                                     ByRef basecrv As LineItem, _
                                     ByRef newcrv As LineItem, _
                                     ByRef FitStats As String)

        Try
            Dim Stats As modGraph.structProbStats
            ComputeProbStats(basecrv, FitType, Stats)

            Dim ZStart, ZEnd, ZInc As Double
            ' Plotting positions 1/(n+1) and n/(n+1) bound the line; with nine points these are
            ' 0.1 and 0.9.
            ZStart = modProbability.NormalInv(1 / (basecrv.NPts + 1))
            ZEnd = modProbability.NormalInv(basecrv.NPts / (basecrv.NPts + 1))
            ZInc = (ZEnd - ZStart) / 100
            ' With one point both positions are 1/2, so ZStart equals ZEnd; a step of 1 keeps the
            ' For loop valid and it runs once.
            If ZInc = 0 Then ZInc = 1
            Dim XVal As Double

            For z As Double = ZStart To ZEnd Step ZInc
                XVal = modProbability.Normal(z)
                ' For the GreaterThan options the x position uses the complement probability,
                ' while the y value below still uses z.
                If ProbOptions = modGraph.enumProbOption.GreaterThan_Decr Or ProbOptions = modGraph.enumProbOption.GreaterThan_Incr Then XVal = 1 - XVal
                XVal = modProbability.NormalInv(XVal) 'the probability axis is linear in z (modGraph.SetProbabilityAxis)
                Select Case FitType
                    Case modGraph.enumProbFit.Normal
                        newcrv.AddPoint(XVal, Stats.Mean + z * Stats.StdDev)
                    Case modGraph.enumProbFit.LogNormal
                        ' The log statistics are base-10 (Log10 in ComputeProbStats), so values
                        ' are recovered with 10^.
                        newcrv.AddPoint(XVal, 10 ^ (Stats.MeanLog + z * Stats.StdDevLog))
                    Case modGraph.enumProbFit.LogPearson3
                        ' LP3 of the probability and the log skew replaces z as the multiplier of
                        ' the log standard deviation.
                        newcrv.AddPoint(XVal, 10 ^ (Stats.MeanLog + modProbability.LP3(modProbability.Normal(z), Stats.SkewLog) * Stats.StdDevLog))
                End Select
                Application.DoEvents()
            Next

            '----- Default Q10 estimate
            Dim Index As Integer
            ' The Q10 value uses probability 0.1, with the z sign flipped for the exceedance
            ' options, to match the curve's orientation.
            Dim ZVal As Double = modProbability.NormalInv(0.1)
            If ProbOptions = modGraph.enumProbOption.GreaterThan_Decr Or ProbOptions = modGraph.enumProbOption.GreaterThan_Incr Then ZVal *= -1
            Dim Q10 As Double
            Select Case FitType
                Case modGraph.enumProbFit.Normal
                    Q10 = Stats.Mean + ZVal * Stats.StdDev
                Case modGraph.enumProbFit.LogNormal
                    Q10 = 10 ^ (Stats.MeanLog + ZVal * Stats.StdDevLog)
                Case modGraph.enumProbFit.LogPearson3
                    Q10 = 10 ^ (Stats.MeanLog + modProbability.LP3(modProbability.Normal(ZVal), Stats.SkewLog) * Stats.StdDevLog)
            End Select
            ' Keeps all the note text up to and including the last "Q10 =" and replaces whatever
            ' followed with the new value. "Site A Q10 = 12.00" becomes "Site A Q10 = 34.56", and
            ' any text after the old number is lost. TestNull guards only the Contains check,
            ' which also ensures the note is non-null for the lines that follow.
            If modCommon.TestNull(modGraph.ActiveGraphTab(0).GraphOptions.NoteText, "").Contains("Q10 =") Then
                Index = modGraph.ActiveGraphTab(0).GraphOptions.NoteText.LastIndexOf("Q10 =")
                modGraph.ActiveGraphTab(0).GraphOptions.NoteText = modGraph.ActiveGraphTab(0).GraphOptions.NoteText.Substring(0, Index + 5) & " " & Q10.ToString("N2")
            End If

            ' The Normal fit reports arithmetic moments; the log fits report the base-10 log
            ' moments, including skew.
            If FitType = modGraph.enumProbFit.Normal Then
                FitStats = String.Format("Num Pts = {0}\nMean = {1:N3}\nStd Dev = {2:N3}", _
                                         Stats.NumPoints, Stats.Mean, Stats.StdDev)
            Else
                FitStats = String.Format("Num Pts = {0}\nMean = {1:N3}\nStd Dev = {2:N3}\nSkew = {3:N3}\n(Stats are for logs)", _
                                         Stats.NumPoints, Stats.MeanLog, Stats.StdDevLog, Stats.SkewLog)
            End If

            FitStats &= "\nProbability estimates:"

            Dim P, PVal, ZProb As Double
            For Index = 1 To 9
                ' Choose is 1-based, so Index 1 to 9 walks the nine listed probabilities in order.
                P = Choose(Index, 0.01, 0.02, 0.05, 0.1, 0.5, 0.9, 0.95, 0.98, 0.99)
                ZProb = modProbability.NormalInv(P)
                If ProbOptions = modGraph.enumProbOption.GreaterThan_Decr Or ProbOptions = modGraph.enumProbOption.GreaterThan_Incr Then ZProb *= -1
                Select Case FitType
                    Case modGraph.enumProbFit.Normal
                        PVal = Stats.Mean + ZProb * Stats.StdDev
                    Case modGraph.enumProbFit.LogNormal
                        PVal = 10 ^ (Stats.MeanLog + ZProb * Stats.StdDevLog)
                    Case modGraph.enumProbFit.LogPearson3
                        PVal = 10 ^ (Stats.MeanLog + modProbability.LP3(modProbability.Normal(ZProb), Stats.SkewLog) * Stats.StdDevLog)
                End Select
                ' Each estimate is added as "P%: value", e.g. "10%: 12.34".
                FitStats &= String.Format("\n{0}%: {1:N2}", P * 100, PVal)
            Next

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills Stats with the count, mean, sample standard deviation and skew of the Y values, plus
    ''' base-10 log moments for non-Normal fits. sum2, sum3 and sum4 hold Σx, Σx² and Σx³; sum5,
    ''' sum6 and sum7 hold the same powers of the logs.
    ''' </summary>
    Friend Shared Sub ComputeProbStats(ByVal SourceCurve As LineItem, _
                                       ByVal FitType As modGraph.enumProbFit, _
                                       ByRef Stats As modGraph.structProbStats)

        Try
            Dim i As Integer
            Dim sum2, sum3, sum4, sum5, sum6, sum7, value, max, min As Double
            sum2 = 0
            sum3 = 0
            sum4 = 0
            sum5 = 0
            sum6 = 0
            sum7 = 0
            min = Double.MaxValue
            max = Double.MinValue

            For i = 0 To SourceCurve.NPts - 1
                value = SourceCurve.Points(i).Y
                min = Math.Min(min, value)
                max = Math.Max(max, value)
                sum2 += value
                sum3 += value * value
                sum4 += value * value * value

                If FitType <> modGraph.enumProbFit.Normal Then
                    ' The 0.0001 offset turns a zero value into Log10(0.0001) = −4 instead of
                    ' negative infinity.
                    sum5 += Math.Log10(value + 0.0001)
                    sum6 += Math.Log10(value + 0.0001) ^ 2
                    sum7 += Math.Log10(value + 0.0001) ^ 3
                End If

                Application.DoEvents()
            Next i

            Stats.NumPoints = SourceCurve.NPts
            Stats.Mean = sum2 / Stats.NumPoints
            ' Sample standard deviation √((nΣx² − (Σx)²)/(n(n−1))). For 1, 2, 3: (3·14 − 36)/(3·2)
            ' = 1. One point, or all values equal, gives exactly 0 instead of a rounding residue.
            If Stats.NumPoints > 1 And Not (max = min) Then
                Stats.StdDev = Math.Sqrt((Stats.NumPoints * sum3 - sum2 ^ 2) / _
                                         (Stats.NumPoints * (Stats.NumPoints - 1)))
            Else
                Stats.StdDev = 0
            End If
            If Stats.NumPoints > 2 And Stats.StdDev <> 0 Then
                ' Sample skew (n²Σx³ − 3nΣxΣx² + 2(Σx)³)/(n(n−1)(n−2)s³). For 1, 2, 3 the
                ' numerator is 324 − 756 + 432 = 0, which is a symmetric sample. It needs s ≠ 0,
                ' so it must follow the StdDev step.
                Stats.Skew = (Stats.NumPoints ^ 2 * sum4 - 3 * Stats.NumPoints * sum2 * sum3 + 2 * sum2 ^ 3) / _
                             (Stats.NumPoints * (Stats.NumPoints - 1) * (Stats.NumPoints - 2) * Stats.StdDev ^ 3)
            Else
                Stats.Skew = 0
            End If

            If FitType <> modGraph.enumProbFit.Normal Then
                Stats.MeanLog = sum5 / Stats.NumPoints
                If Stats.NumPoints <= 1 Then
                    ' With one point, n − 1 would be zero, so the log standard deviation is set to
                    ' 1.
                    Stats.StdDevLog = 1
                Else
                    Stats.StdDevLog = Math.Sqrt((Stats.NumPoints * sum6 - sum5 ^ 2) / _
                                                (Stats.NumPoints * (Stats.NumPoints - 1)))
                End If
                If Stats.NumPoints > 2 Then
                    ' Uses StdDevLog from the step above, so the order of these two blocks must
                    ' stay as it is.
                    Stats.SkewLog = (Stats.NumPoints ^ 2 * sum7 - 3 * Stats.NumPoints * sum5 * sum6 + 2 * sum5 ^ 3) / _
                                    (Stats.NumPoints * (Stats.NumPoints - 1) * (Stats.NumPoints - 2) * Stats.StdDevLog ^ 3)
                Else
                    Stats.SkewLog = 0
                End If
            End If

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

#End Region

#Region " dgSeries Events "

    Private Sub dgSeries_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgSeries.CellValidated
        ' Redraws after validation so the graph shows the value just committed.
        ActiveGraphTab.Zed.Refresh()
    End Sub

    Private Sub dgSeries_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgSeries.CurrentCellDirtyStateChanged
        Try
            With dgSeries
                ' Commits combo and check-box changes as soon as they are made rather than when
                ' the cell is left, and saves them right away. Layout is suspended because
                ' SaveGrid may rewrite dropdown lists and other cells in the row.
                If .IsCurrentCellDirty Then
                    .SuspendLayout()
                    .CommitEdit(DataGridViewDataErrorContexts.Commit)
                    SaveGrid()
                    .ResumeLayout()
                End If
            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private EditValue As Object 'the value of the cell being edited, as its edit began

    Private Sub dgSeries_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgSeries.CellBeginEdit
        ' Stored for comparison when the edit ends, so an edit that changed nothing is not saved
        ' again.
        EditValue = dgSeries(e.ColumnIndex, e.RowIndex).Value
    End Sub

    Private Sub dgSeries_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgSeries.CellEndEdit
        ' Mono's grid raises no CurrentCellDirtyStateChanged, so there a changed value is saved as its edit ends
        ' (a list cell whose edit the program ends, rebuilding the grid, comes back blank there: not an edit).
        Dim Value As Object = dgSeries(e.ColumnIndex, e.RowIndex).Value
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Not Equals(EditValue, Value) AndAlso CStr(Value) <> "" Then SaveGrid()
    End Sub

    ''' <summary>
    ''' Applies the current cell's value to the series at the same index in ActiveGraphTab.Series,
    ''' so grid rows must stay in the same order as the series. The first Select sets the property
    ''' and rebuilds dependent lists; the second reloads data or axes when needed; the last steps
    ''' recompute the axes and redraw.
    ''' </summary>
    Private Sub SaveGrid()

        Try
            Dim colSeriesIdx As enumCol
            Dim Idx As Integer = dgSeries.CurrentCellAddress.Y
            colSeriesIdx = dgSeries.CurrentCellAddress.X
            Dim Value As Object = dgSeries.CurrentCell.FormattedValue
            If Idx < 0 Then Exit Sub
            Dim crvSeries As clsSeries = ActiveGraphTab.Series.Item(Idx)

            With crvSeries
                Select Case colSeriesIdx
                    Case enumCol.iXStation
                        ' X columns exist only on scatter graphs, hence the cast. A new X station
                        ' rebuilds the X PCode list, a semicolon-separated string. If the current
                        ' PCode is not in it, the first entry is used; with a list "A;B" and
                        ' PCodeX "C", PCodeX becomes "A" and the grid cell is updated.
                        With CType(crvSeries, clsSeriesScatter)
                            .StationIDX = Value
                            .PCodeListX = .GetPCodeList(.StationIDX)
                            dgvSeries.SetCellFormatList(enumCol.iXPCode, Idx, .PCodeListX, "", False)
                            Dim PCodeList As New List(Of String)(.PCodeListX.Split(";"))
                            If Not PCodeList.Contains(.PCodeX) Then
                                .PCodeX = PCodeList(0)
                                dgSeries.Item(enumCol.iXPCode, Idx).Value = .PCodeX
                            End If
                        End With

                    Case enumCol.iXPCode
                        CType(crvSeries, clsSeriesScatter).PCodeX = Value

                    Case enumCol.iYStation
                        .StationID = Value
                        ' Same cascade for the Y station: the PCode list is rebuilt and the PCode
                        ' falls back to the first entry if it is no longer offered.
                        .PCodeList = .GetPCodeList(.StationID)
                        dgvSeries.SetCellFormatList(enumCol.iYPCode, Idx, .PCodeList, "", False)
                        Dim PCodeList As New List(Of String)(.PCodeList.Split(";"))
                        If Not PCodeList.Contains(.PCode) Then
                            .PCode = PCodeList(0)
                            dgSeries.Item(enumCol.iYPCode, Idx).Value = .PCode
                        End If

                    Case enumCol.iYPCode
                        .PCode = Value
                        ' The date list depends on station and PCode, and is refreshed only when
                        ' the Date column is shown.
                        If dgSeries.Columns(enumCol.iDate).Visible Then
                            .DateList = crvSeries.GetDateList(.StationID, .PCode)
                            dgvSeries.SetCellFormatList(enumCol.iDate, Idx, .DateList, "", False)
                            Dim DateList As New List(Of String)(.DateList.Split(";"))
                            If Not DateList.Contains(.DateTime) Then
                                .DateTime = DateList(0)
                                dgSeries.Item(enumCol.iDate, Idx).Value = .DateTime
                            End If
                        End If

                    Case enumCol.iDate
                        .DateTime = Value

                    Case enumCol.iTimeWindow
                        ' Display text is turned into an enum member name: "All" and "None" pass
                        ' through unchanged, and any other value gets a leading underscore with
                        ' spaces replaced, so "X Y" parses as "_X_Y".
                        If Value <> "All" And Value <> "None" Then Value = "_" & CStr(Value).Replace(" ", "_")
                        .TimeWindow = CType(System.Enum.Parse(GetType(modGraph.enumTimeWindow), Value), modGraph.enumTimeWindow)

                    Case enumCol.iSource
                        ' The file name's position in lstFiles selects the table from OpenTables,
                        ' so both must list files in the same order. After the table is replaced,
                        ' every list cell and value in the row is reloaded from the series.
                        .ReplaceTable(modGraph.OpenTables(lstFiles.Items.IndexOf(Value)))
                        Dim StationList As New List(Of String)(.StationList.Split(";"))
                        If GraphType = modGraph.enumGraphType.Scatter Then
                            With CType(crvSeries, clsSeriesScatter)
                                dgvSeries.SetCellFormatList(enumCol.iXStation, Idx, .StationList, "", False)
                                dgSeries.Item(enumCol.iXStation, Idx).Value = .StationIDX
                                dgvSeries.SetCellFormatList(enumCol.iXPCode, Idx, .PCodeListX, "", False)
                                dgSeries.Item(enumCol.iXPCode, Idx).Value = .PCodeX
                            End With
                        End If
                        dgvSeries.SetCellFormatList(enumCol.iYStation, Idx, .StationList, "", False)
                        dgSeries.Item(enumCol.iYStation, Idx).Value = .StationID
                        dgvSeries.SetCellFormatList(enumCol.iYPCode, Idx, .PCodeList, "", False)
                        dgSeries.Item(enumCol.iYPCode, Idx).Value = .PCode
                        dgvSeries.SetCellFormatList(enumCol.iDate, Idx, .DateList, "", False)
                        dgSeries.Item(enumCol.iDate, Idx).Value = .DateTime
                        dgSeries.Item(enumCol.iTimeWindow, Idx).Value = [Enum].GetName(GetType(modGraph.enumTimeWindow), .TimeWindow)
                        With ActiveGraphTab
                            .ResetYAxes()
                            .Zed.AxisChange()
                            .Zed.Refresh()
                            ' With a single series the view zooms to its full extent.
                            If .Series.Count = 1 Then ActiveGraphTab.ZoomExtents(Nothing, Nothing)
                        End With

                    Case enumCol.iVisible
                        .Visible = Value

                    Case enumCol.iYAxis
                        .YAxis = CType(AxisList.IndexOf(Value), clsSeries.enumYAxis)

                    Case enumCol.iYIndex
                        .YAxisIndex = CType(IndexList.IndexOf(Value), clsSeries.enumYAxisIndex)

                    Case enumCol.iColor
                        .LineColor = Color.FromName(Value)

                    Case enumCol.iLine
                        ' The list index is shifted down by one, so the first list entry maps to
                        ' −1.
                        .LineType = StyleList.IndexOf(Value) - 1

                    Case enumCol.iWidth
                        .LineWidth = Value

                    Case enumCol.iSymbol
                        .SymbolType = SymbolList.IndexOf(Value) - 1
                        ' Writes the list entry for the stored symbol back into the cell so its
                        ' text matches the series.
                        dgSeries.CurrentCell.Value = SymbolList(.SymbolType + 1)

                    Case enumCol.iSize
                        ' An empty size becomes 0 through TestNull's fallback.
                        .SymbolSize = TestNull(Value, 0)

                    Case enumCol.iFill
                        .SymbolFill = Value

                    Case enumCol.iLabel
                        .Label = Value
                End Select

                Select Case colSeriesIdx
                    Case enumCol.iXStation, enumCol.iXPCode, enumCol.iYStation, enumCol.iYPCode, enumCol.iDate, enumCol.iTimeWindow
                        ' Calculated series are not reloaded from a table, and this exit also
                        ' skips the axis and redraw steps at the end.
                        If crvSeries.IsCalc Then Exit Sub
                        crvSeries.GetData()
                        crvSeries.GetDefaultLabel()
                        ActiveGraphTab.SetGraphTitle()
                        ActiveGraphTab.ResetYAxes()
                        dgSeries.Item(enumCol.iLabel, Idx).Value = crvSeries.Label
                        Select Case GraphType
                            ' When the edited series is the only one, its date and time window set
                            ' the tab-wide animation and profile settings.
                            Case enumGraphType.Animate, enumGraphType.TimeSeries, enumGraphType.Profile
                                If ActiveGraphTab.Series.Count = 1 Then
                                    ActiveGraphTab.SetSeriesDateTime(crvSeries.DateTime, crvSeries.TimeWindow)
                                    ActiveGraphTab.AnimationInfo.TimeWindow = crvSeries.TimeWindow
                                    ActiveGraphTab.AnimationInfo.DateTime = crvSeries.DateTime
                                    ActiveGraphTab.ResetProfileScales()
                                    GraphForm.ResetAnimationLimits()
                                End If
                            Case enumGraphType.Scatter
                                If ActiveGraphTab.Series.Count = 1 Then
                                    ActiveGraphTab.AnimationInfo.TimeWindow = crvSeries.TimeWindow
                                End If
                        End Select

                    Case enumCol.iYAxis, enumCol.iYIndex
                        ActiveGraphTab.ResetYAxes()
                        If GraphType = enumGraphType.Profile Then ActiveGraphTab.ResetProfileScales()
                End Select

            End With

            Select Case colSeriesIdx
                ' Only columns that change data or axis assignment need the axes recomputed; style
                ' columns only redraw.
                Case enumCol.iXStation, enumCol.iXPCode, enumCol.iYStation, enumCol.iYPCode, enumCol.iDate, enumCol.iTimeWindow, enumCol.iVisible, enumCol.iYAxis, enumCol.iYIndex
                    ActiveGraphTab.Zed.AxisChange()
            End Select
            ActiveGraphTab.Zed.Refresh()

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub dgSeries_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgSeries.RowsAdded
        ' Skipped while the grid is hidden.
        If dgSeries.Visible Then EnableSeriesButtons()
    End Sub

    Private Sub dgSeries_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles dgSeries.RowsRemoved
        If dgSeries.Visible Then EnableSeriesButtons()
    End Sub

    Private Sub dgSeries_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgSeries.SelectionChanged
        If dgSeries.Visible Then EnableSeriesButtons()
    End Sub

    ''' <summary>
    ''' The Select, Remove and Calculate buttons need at least one row, and Calculate is also off
    ''' for histograms. Selected cells are reduced to distinct rows: single-series calculations need
    ''' exactly one selected row, while Add and Subtract need at least one.
    ''' </summary>
    Private Sub EnableSeriesButtons()

        Try
            Dim flag As Boolean = dgSeries.RowCount > 0
            btnSeriesSelect.Enabled = flag
            btnSeriesRemove.Enabled = flag
            btnCalculate.Enabled = flag And GraphType <> enumGraphType.Histogram

            Dim SelectedRows As New List(Of Integer)
            For Each cell As DataGridViewCell In dgSeries.SelectedCells
                If Not SelectedRows.Contains(cell.RowIndex) Then SelectedRows.Add(cell.RowIndex)
            Next
            mnuCalcConst.Enabled = (SelectedRows.Count = 1)
            mnuCalcPCodeLimit.Enabled = (SelectedRows.Count = 1)
            mnuCalcDailyAvg.Enabled = (SelectedRows.Count = 1)
            mnuCalcMovingAvg.Enabled = (SelectedRows.Count = 1)
            mnuCalcSine.Enabled = (SelectedRows.Count = 1)
            mnuCalcAdjust.Enabled = (SelectedRows.Count = 1)
            mnuCalcAdd.Enabled = (SelectedRows.Count >= 1)
            mnuCalcSubtract.Enabled = (SelectedRows.Count >= 1)

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

#End Region

    Private Sub frmSeries_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Stores the window position and splitter distance under the "WRDBGRAPH" settings key.
        SaveWindowPos("WRDBGRAPH", Me)
        SaveSetting("WRDBGRAPH", Me.Name, "SplitterDistance", SplitContainer1.SplitterDistance)
    End Sub

End Class
