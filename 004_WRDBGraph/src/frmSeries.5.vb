' Derives new graph series from existing ZedGraph curves: sums and differences of two series,
' constant shifts or scalings, constant and criteria limit lines, moving and daily averages, and a
' fitted sine curve. Each routine reads a base LineItem, appends points to a caller-supplied
' newcrv and writes a one-line summary into FitStats for the caller to show. The active graph
' tab's type picks the orientation: on depth graphs the value lies on X and lines run vertically,
' elsewhere the value lies on Y. Routines catch their own exceptions and report them through
' ErrorMsg, so a failure leaves newcrv partly filled and FitStats possibly unset, rather than
' raising.
Imports ZedGraph
Imports INI
Imports WRDB.Project.modZedGraph

Partial Public Class frmSeries
    Inherits Form

#Region " Variables "

#End Region


#Region " Analysis Functions "

    ''' <summary>
    ''' Builds one output point for each crv1 point whose time lies within crv2's time span; its y
    ''' is crv1's y plus or minus crv2's value at that time. That value is exact on a time match,
    ''' otherwise linearly interpolated. Example: crv2 holds (1,10) and (3,20), and crv1 holds
    ''' (2,5); the search finds no exact 2, the next greater index is 1, and the interpolated value
    ''' is 10+(2-1)/(3-1)*(20-10)=15, giving 20 for add or -10 for subtract.
    ''' </summary>
    Private Sub ComputeAdd_Subtract(ByVal IsAdd As Boolean, ByRef crv1 As LineItem, ByVal crv2 As LineItem, ByRef newcrv As LineItem, ByRef FitStats As String)
        'Compute an add or subtract curve; perform the add or subtract at intersecting times

        Try
            ' The Finally block restores the cursor and clears progress on every exit path,
            ' including the early Exit Sub.
            Cursor = Cursors.WaitCursor
            WriteProgress(Me, "Computing differences...")

            'Sorted array of times in crv2 for the binary search for a match below:
            Dim t2(crv2.NPts - 1) As Double
            ' Times and values are copied into parallel arrays so they can be sorted together
            ' without touching crv2's own point order.
            Dim y2(crv2.NPts - 1) As Double
            For i As Integer = 0 To crv2.NPts - 1
                t2(i) = crv2.Points(i).X
                y2(i) = crv2.Points(i).Y
            Next
            ' Sorting the keys reorders y2 in step, so each value stays paired with its time;
            ' BinarySearch needs this ascending order, and with duplicate times it may return any
            ' one of the equal entries.
            Array.Sort(t2, y2)

            Dim x, y, y2intx As Double
            Dim i2 As Integer
            'Step through each time in crv1 and try to compute an out value:
            For i1 As Integer = 0 To crv1.NPts - 1
                x = crv1.Points(i1).X
                y = crv1.Points(i1).Y
                'See if there is a match on time in crv2:
                i2 = Array.BinarySearch(t2, x)
                ' A non-negative result is the index of an equal time.
                If i2 >= 0 Then
                    'Exact match
                    y2intx = y2(i2)
                Else
                    'Index of next greater item:
                    i2 = Not i2
                    ' After complementing, i2 is the index of the first larger time; 0 means x
                    ' precedes crv2's first time and NPts means it follows the last, so no
                    ' bracketing pair exists.
                    If i2 = 0 Or i2 >= crv2.NPts Then
                        'No intersection (beginning or ending time out of range of crv2)
                        y2intx = Double.MinValue
                    Else
                        'Interpolate between point i2-1 and point i2:
                        y2intx = y2(i2 - 1) + (x - t2(i2 - 1)) / (t2(i2) - t2(i2 - 1)) * (y2(i2) - y2(i2 - 1))
                    End If
                End If
                ' Double.MinValue is the marker for no overlap, so such crv1 points are silently
                ' dropped and newcrv can be shorter than crv1.
                If y2intx <> Double.MinValue Then
                    'Add the new point:
                    newcrv.AddPoint(x, y + y2intx * IIf(IsAdd, 1, -1))
                End If
                ' Reports the crv1 index against the last index, so the bar reaches full at the
                ' final point.
                WriteProgress(Me, i1, crv1.NPts - 1, "Computing differences...")
            Next

            ' With no overlap, FitStats is left as the caller passed it; the Finally block still
            ' resets the cursor and progress.
            If newcrv.NPts = 0 Then
                WarningMsg("Differences could not be computed; the series do not overlap in time.")
                Exit Sub
            End If

            'Fit stats:
            Dim sumdev As Double = 0.0              'Sum of deviations
            ' The statistics run over newcrv's y values, which for a subtraction are the
            ' point-by-point differences between the two series.
            Dim sumsqdev As Double = 0.0            'Sum of squares of deviations
            Dim sumabsdev As Double = 0.0           'Sum of absolute deviations
            ' Min and max start at the opposite extremes, so the first point always replaces both.
            Dim mindev As Double = Double.MaxValue  'Min deviation
            Dim maxdev As Double = Double.MinValue  'Max deviation
            With newcrv
                Dim curpoint As PointPair
                For i1 As Integer = 0 To .NPts - 1
                    curpoint = newcrv.Points(i1)
                    sumdev += curpoint.Y
                    sumsqdev += curpoint.Y * curpoint.Y
                    sumabsdev += Math.Abs(curpoint.Y)
                    mindev = Math.Min(mindev, curpoint.Y)
                    maxdev = Math.Max(maxdev, curpoint.Y)
                Next
                If IsAdd Then
                    ' An add reports only the count, because sums carry no deviation meaning.
                    ' Visual Basic has no backslash escapes, so each "\n" stays as two literal
                    ' characters in FitStats.
                    FitStats = String.Format("Add: First Series = {0}\nSecond Series = {1}\nCount = {2}", crv1.Label.Text, crv2.Label.Text, .NPts)
                Else
                    ' Mean, mean absolute and RMS all divide by the point count, which the check
                    ' above keeps non-zero. Example: differences -1 and 3 give mean 1, mean abs 2,
                    ' min -1, max 3 and RMS sqrt((1+9)/2)=2.23607.
                    FitStats = String.Format("Subtract: First Series = {0}\nSecond Series = {1}\nCount = {2}\nMean Deviation = {3:N5}\nMean Abs. Dev. = {4:N5}\nMin Deviation =  {5:N5}\nMax Deviation =  {6:N5}\nRMS Deviation =  {7:N5}", crv1.Label.Text, crv2.Label.Text, .NPts, sumdev / .NPts, sumabsdev / .NPts, mindev, maxdev, Math.Sqrt(sumsqdev / .NPts))
                End If
            End With
        Catch ex As Exception
            ' An exception mid-loop leaves the points added so far in newcrv.
            ErrorMsg("", ex)
        Finally
            Cursor = Cursors.Default
            WriteProgress(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Value's first character picks the operation and the rest is the operand, so "*1.2" turns
    ''' y=10 into 12 at the same x. Val reads only the leading numeric text, so "+abc" gives an
    ''' operand of 0. An empty Value makes Substring throw, which ends in ErrorMsg with no points
    ''' added.
    ''' </summary>
    Private Sub ComputeAdjust(ByVal Value As String, ByRef basecrv As LineItem, ByRef newcrv As LineItem, ByRef FitStats As String)
        'Perform an adjustment:
        '   Adjust = +2
        '   Adjust = -0.5
        '   Adjust = *1.2
        '   Adjust = /12

        Try
            With basecrv
                Dim curpoint As PointPair
                Dim newy As Double
                Dim AdjustValue As Double
                Dim AdjustType As String
                For i As Integer = 0 To .NPts - 1
                    curpoint = basecrv.Points(i)
                    ' The operand and operator are parsed again for every point but give the same
                    ' result each time.
                    AdjustValue = Val(Value.Substring(1))
                    AdjustType = Value.Substring(0, 1)
                    Select Case AdjustType
                        Case "+"
                            newy = curpoint.Y + AdjustValue
                        Case "-"
                            newy = curpoint.Y - AdjustValue
                        Case "*"
                            newy = curpoint.Y * AdjustValue
                        Case "/"
                            newy = curpoint.Y / AdjustValue
                    End Select
                    'Add to new curve:
                    newcrv.AddPoint(curpoint.X, newy)
                Next
                ' The summary echoes the raw adjustment text, not the parsed number.
                FitStats = "Adjust = " & Value
            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a two-point line spanning the base curve's first and last points, not its overall
    ''' extremes. An empty base curve makes Points(0) throw, which ErrorMsg reports.
    ''' </summary>
    Private Sub ComputeConstant(ByVal Value As Double, ByRef basecrv As LineItem, ByRef newcrv As LineItem, ByRef FitStats As String)
        'Draw a line with a constant y value between the first and last points of the existing series

        Try
            With basecrv
                ' On depth graphs the constant goes on X and the line runs vertically between the
                ' first and last depth; otherwise it runs horizontally across the first and last
                ' X.
                If ActiveGraphTab.GraphType = enumGraphType.Depth Then
                    newcrv.AddPoint(Value, .Points(0).Y)
                    newcrv.AddPoint(Value, .Points(.NPts - 1).Y)
                Else
                    newcrv.AddPoint(.Points(0).X, Value)
                    newcrv.AddPoint(.Points(.NPts - 1).X, Value)
                End If
                FitStats = "Constant = " & Value
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a min and/or a max limit line across the current axis scale. Double.MinValue for
    ''' MinLimit or Double.MaxValue for MaxLimit means that limit is absent and its line is skipped.
    ''' </summary>
    Private Sub ComputeLimits(ByVal MinLimit As Double, ByVal MaxLimit As Double, ByRef basecrv As LineItem, ByRef newcrv As LineItem, ByRef FitStats As String)
        'Compute min/max criteria to the width of the current graph y scale
        Dim MinY As Double
        Dim MaxY As Double
        Dim dY As Double
        Dim MinX As Double
        Dim MaxX As Double
        Dim dX As Double
        Dim CritStr As String
        Try
            With basecrv
                If ActiveGraphTab.GraphType = enumGraphType.Depth Then
                    ' Depth graphs read the Y scale because the limit lines stand vertically
                    ' there; the other branch mirrors this on the X scale.
                    MinY = modGraph.ActiveGraphTab.Zed.GraphPane.YAxis.Scale.Min
                    MaxY = modGraph.ActiveGraphTab.Zed.GraphPane.YAxis.Scale.Max
                    dY = MaxY - MinY
                    If .NPts > 0 Then
                        ' The line is inset by 10% of the axis range at each end, but still
                        ' stretches to reach the first and last points. Example: scale 0 to 100
                        ' with points from 5 to 90 gives min(10,5)=5 and max(90,90)=90.
                        MinY = Math.Min(MinY + dY * 0.1, .Points(0).Y)
                        MaxY = Math.Max(MaxY - dY * 0.1, .Points(.NPts - 1).Y)
                    End If
                    If MinLimit <> Double.MinValue Then
                        newcrv.AddPoint(MinLimit, MinY)
                        newcrv.AddPoint(MinLimit, MaxY)
                        ' A point of Double.MaxValue in both coordinates is ZedGraph's missing
                        ' value, so it breaks the line and keeps the min and max segments from
                        ' being joined.
                        newcrv.AddPoint(Double.MaxValue, Double.MaxValue)
                    End If
                    If MaxLimit <> Double.MaxValue Then
                        newcrv.AddPoint(MaxLimit, MinY)
                        newcrv.AddPoint(MaxLimit, MaxY)
                    End If
                Else
                    MinX = modGraph.ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Min
                    MaxX = modGraph.ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Max
                    dX = MaxX - MinX
                    If .NPts > 0 Then
                        MinX = Math.Min(MinX + dX * 0.1, .Points(0).X)
                        MaxX = Math.Max(MaxX - dX * 0.1, .Points(.NPts - 1).X)
                    End If
                    If MinLimit <> Double.MinValue Then
                        newcrv.AddPoint(MinX, MinLimit)
                        newcrv.AddPoint(MaxX, MinLimit)
                        newcrv.AddPoint(Double.MaxValue, Double.MaxValue)
                    End If
                    If MaxLimit <> Double.MaxValue Then
                        newcrv.AddPoint(MinX, MaxLimit)
                        newcrv.AddPoint(MaxX, MaxLimit)
                    End If
                End If
                ' The summary lists only the limits present. Example: 2 and 8 give "2 and 8", and
                ' a max alone of 8 gives "8".
                CritStr = "" 'Criteria form
                If MinLimit <> Double.MinValue Then
                    ' Assigning the Double to a String uses Visual Basic's implicit conversion in
                    ' the current culture.
                    CritStr = MinLimit
                End If
                If MaxLimit <> Double.MaxValue Then
                    CritStr &= IIf(CritStr = "", "", " and ") & MaxLimit
                End If
                FitStats = String.Format("Criteria Limits = {0}", CritStr)
            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared version that takes its limits from Criteria for a station and parameter. The values
    ''' read back from each TryGetCriteria call use Double.MinValue or Double.MaxValue to mean no
    ''' limit. Time-series graphs get month-by-month step lines covering the visible time span.
    ''' Other graph types get a single lookup at DateTime, drawn like the fixed-limit overload.
    ''' </summary>
    Public Shared Sub ComputeLimits(ByRef Criteria As WRDB.Project.clsCriteria, ByVal StationID As String, ByVal PCode As String, ByVal DateTime As Date, ByRef basecrv As LineItem, ByRef newcrv As LineItem, ByRef FitStats As String)
        'Compute min/max criteria lines for a station and parameter
        Dim MinY As Double
        Dim MaxY As Double
        Dim MonthMinDurPoint As Double  'Minimum duration point from Month criteria
        Dim MonthMaxDurPoint As Double  'Maximum duration point from Month criteria
        Dim CritMin As Double           'Minimum duration point from query criteria
        Dim CritMax As Double           'Maximum duration point from query criteria
        Dim dY As Double
        Dim MinX As Double
        Dim MaxX As Double
        Dim dX As Double
        Dim CritStr As String
        Dim CritDateMin As Date
        Dim CritDateMax As Date
        Dim CritDateTime As Date
        Dim Variable As Boolean

        Try
            With basecrv
                If ActiveGraphTab.GraphType = enumGraphType.TimeSeries Then
                    'Time series
                    'Start at the graph time period min / max, align to beginning of month:
                    CritDateMin = Date.FromOADate(ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Min)
                    ' Moves the start back to the first day of the axis's starting month.
                    CritDateMin = New Date(CritDateMin.Year, CritDateMin.Month, 1)
                    CritDateMax = Date.FromOADate(ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Max)
                    ' Stepping back a day first means an axis max falling exactly on a month
                    ' boundary does not pull in the following month. Example: an axis from 15 Jan
                    ' to 1 Mar 00:00 gives CritDateMin 1 Jan and CritDateMax 28 Feb in a non-leap
                    ' year.
                    CritDateMax = CritDateMax.AddDays(-1)
                    'Align critdatemax to end of month:
                    CritDateMax = New Date(CritDateMax.Year, CritDateMax.Month, 1)
                    CritDateMax = CritDateMax.AddMonths(1)
                    CritDateMax = CritDateMax.AddDays(-1)
                    ' Walks month by month; each pass goes from the 1st to the month's last day
                    ' and then one day further, to the next 1st. Example: 1 Jan, then 31 Jan, then
                    ' 1 Feb.
                    CritDateTime = New Date(CritDateMin.Year, CritDateMin.Month, 1)  'Align to first day of month
                    Variable = False
                    'Step through each month in the graph time period; get the min criteria points
                    'for each month and display as line items:
                    Do While CritDateTime <= CritDateMax
                        'Start of month:
                        If Criteria.TryGetCriteria(StationID, PCode, CritDateTime, "", 0.0, MonthMinDurPoint, MonthMaxDurPoint, "", False, True) AndAlso MonthMinDurPoint <> Double.MinValue Then
                            ' Points at the first and last day of each month carry that day's
                            ' minimum, forming a flat or sloped segment per month that links to
                            ' the next month.
                            newcrv.AddPoint(CritDateTime.ToOADate, MonthMinDurPoint)
                        End If
                        'End of month:
                        CritDateTime = CritDateTime.AddMonths(1)
                        CritDateTime = CritDateTime.AddDays(-1)
                        If Criteria.TryGetCriteria(StationID, PCode, CritDateTime, "", 0.0, CritMin, CritMax, "", False, True) AndAlso CritMin <> Double.MinValue Then
                            newcrv.AddPoint(CritDateTime.ToOADate, CritMin)
                        End If
                        ' Marks the criteria as variable when the first-day and last-day values of
                        ' any month differ in either limit.
                        If MonthMinDurPoint <> CritMin Or MonthMaxDurPoint <> CritMax Then
                            Variable = True
                        End If
                        CritDateTime = CritDateTime.AddDays(1)
                    Loop
                    ' The missing-value point separates the min trace from the max trace that
                    ' follows in the same curve.
                    newcrv.AddPoint(Double.MaxValue, Double.MaxValue)

                    'Max criteria points for each month:
                    CritDateTime = New Date(CritDateMin.Year, CritDateMin.Month, 1)
                    ' Second pass over the same months, this time collecting the maximum criteria.
                    Do While CritDateTime <= CritDateMax
                        'Start of month:
                        If Criteria.TryGetCriteria(StationID, PCode, CritDateTime, "", 0.0, MonthMinDurPoint, MonthMaxDurPoint, "", False, True) AndAlso MonthMaxDurPoint <> Double.MaxValue Then
                            newcrv.AddPoint(CritDateTime.ToOADate, MonthMaxDurPoint)
                        End If
                        'End of month:
                        CritDateTime = CritDateTime.AddMonths(1)
                        CritDateTime = CritDateTime.AddDays(-1)
                        If Criteria.TryGetCriteria(StationID, PCode, CritDateTime, "", 0.0, MonthMinDurPoint, MonthMaxDurPoint, "", False, True) AndAlso MonthMaxDurPoint <> Double.MaxValue Then
                            newcrv.AddPoint(CritDateTime.ToOADate, MonthMaxDurPoint)
                        End If
                        CritDateTime = CritDateTime.AddDays(1)
                    Loop
                    CritStr = "" 'Criteria form
                    ' The summary values are those left by the final lookup of the max pass, that
                    ' is, the last day of the last month; "Variable" overrides them when any month
                    ' changed.
                    If MonthMinDurPoint <> Double.MinValue Then
                        CritStr = MonthMinDurPoint
                    End If
                    If MonthMaxDurPoint <> Double.MaxValue Then
                        CritStr &= IIf(CritStr = "", "", " and ") & MonthMaxDurPoint
                    End If
                    If Variable Then
                        CritStr = "Variable"
                    End If
                    FitStats = String.Format("Criteria Limits = {0}", CritStr)
                Else
                    'Not a time series:
                    If Criteria.TryGetCriteria(StationID, PCode, DateTime, "", 0.0, MonthMinDurPoint, MonthMaxDurPoint, "", False, True) Then
                        If ActiveGraphTab.GraphType = enumGraphType.Depth Then
                            MinY = ActiveGraphTab.Zed.GraphPane.YAxis.Scale.Min
                            MaxY = ActiveGraphTab.Zed.GraphPane.YAxis.Scale.Max
                            dY = MaxY - MinY
                            If .NPts > 0 Then
                                ' Same 10% inset, stretched to the first and last points, as in
                                ' the fixed-limit overload.
                                MinY = Math.Min(MinY + dY * 0.1, .Points(0).Y)
                                MaxY = Math.Max(MaxY - dY * 0.1, .Points(.NPts - 1).Y)
                            End If
                            If MonthMinDurPoint <> Double.MinValue Then
                                newcrv.AddPoint(MonthMinDurPoint, MinY)
                                newcrv.AddPoint(MonthMinDurPoint, MaxY)
                                newcrv.AddPoint(Double.MaxValue, Double.MaxValue)
                            End If
                            If MonthMaxDurPoint <> Double.MaxValue Then
                                newcrv.AddPoint(MonthMaxDurPoint, MinY)
                                newcrv.AddPoint(MonthMaxDurPoint, MaxY)
                            End If
                        Else
                            MinX = ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Min
                            MaxX = ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Max
                            dX = MaxX - MinX
                            If .NPts > 0 Then
                                MinX = Math.Min(MinX + dX * 0.1, .Points(0).X)
                                MaxX = Math.Max(MaxX - dX * 0.1, .Points(.NPts - 1).X)
                            End If
                            If MonthMinDurPoint <> Double.MinValue Then
                                newcrv.AddPoint(MinX, MonthMinDurPoint)
                                newcrv.AddPoint(MaxX, MonthMinDurPoint)
                                newcrv.AddPoint(Double.MaxValue, Double.MaxValue)
                            End If
                            If MonthMaxDurPoint <> Double.MaxValue Then
                                newcrv.AddPoint(MinX, MonthMaxDurPoint)
                                newcrv.AddPoint(MaxX, MonthMaxDurPoint)
                            End If
                        End If
                        CritStr = "" 'Criteria form
                        If MonthMinDurPoint <> Double.MinValue Then
                            CritStr = MonthMinDurPoint
                        End If
                        If MonthMaxDurPoint <> Double.MaxValue Then
                            CritStr &= IIf(CritStr = "", "", " and ") & MonthMaxDurPoint
                        End If
                        FitStats = String.Format("Criteria Limits = {0}", CritStr)
                    End If
                End If 'If ActiveGraphTab.GraphType = enumGraphType.TimeSeries
            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each output point sits at a window's centre index and takes that point's X. Only centres
    ''' whose full window fits inside the data are emitted, so edge points get no average. Example:
    ''' Period 0 starts at Int(0.5)=0 and copies every point unchanged.
    ''' </summary>
    Private Sub ComputeMovingAvg(ByVal Period As Integer, ByRef basecrv As LineItem, ByRef newcrv As LineItem, ByRef FitStats As String)
        'Compute a moving average for a given period:
        '   Moving average is shown at the middle point of the period; overlapping data is not taken into account

        Try
            With basecrv
                ' Period equal to NPts passes this check but can still yield no points. Example:
                ' Period 5 with 5 points gives centres from 3 to 2, so nothing is emitted.
                If Period > .NPts Then
                    ErrorMsg("Insufficient data to compute moving average.", Nothing)
                    Exit Sub
                End If
                Dim Value As Double
                Dim datacount As Integer
                ' The window runs from i - Period\2 to i + Period\2, so it spans 2*(Period\2)+1
                ' points, and Period 4 averages 5 points. With Period 5 and 10 points, centres run
                ' from 3 to 7, and centre 7 averages indices 5 to 9.
                For i As Integer = Int((Period + 1) / 2) To .NPts - 1 - Period \ 2
                    Value = 0.0
                    datacount = 0
                    For i2 As Integer = i - Period \ 2 To i + Period \ 2
                        ' This guard keeps any index outside the data out of the sum and out of
                        ' datacount.
                        If i2 >= 0 And i2 < .NPts Then
                            Value += .Points(i2).Y
                            datacount += 1
                        End If
                    Next
                    'Add to new curve:
                    newcrv.AddPoint(.Points(i).X, Value / datacount)
                Next
                ' Reports the requested Period, which can be one less than the number of points
                ' actually averaged.
                FitStats = "Num Points = " & Period
            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Averages consecutive points that fall on the same calendar day and places each average at
    ''' noon of that day. Grouping breaks whenever the day changes, so points must be in time order;
    ''' a day reappearing later becomes a second point. Example: 1 Jan 06:00 y=2, 1 Jan 18:00 y=4
    ''' and 2 Jan 00:00 y=6 give (1 Jan 12:00, 3) and (2 Jan 12:00, 6).
    ''' </summary>
    Private Sub ComputeDailyAvg(ByRef basecrv As LineItem, ByRef newcrv As LineItem, ByRef FitStats As String)
        'Compute daily averages of a curve (assume no missing days)

        Try
            With basecrv
                Dim PrevTime As Date
                Dim SumVal As Double
                Dim CountVal As Integer
                Dim i As Integer = 0
                Dim minVal As Double = Double.MaxValue
                Dim maxVal As Double = Double.MinValue
                Dim Time As Date

                Do While i <= .NPts - 1
                    Time = Date.FromOADate(.Points(i).X)
                    ' Comparing both day-of-year and year detects a new day even when the same
                    ' day-of-year recurs in a different year.
                    If i = 0 OrElse ((Time.DayOfYear <> PrevTime.DayOfYear) Or (Time.Year <> PrevTime.Year)) Then
                        'First point or new day
                        If i > 0 Then
                            'Not first point, end of current day
                            newcrv.AddPoint(New Date(PrevTime.Year, PrevTime.Month, PrevTime.Day, 12, 0, 0).ToOADate, SumVal / CountVal)
                            ' Min and max are tracked over the daily averages, not over the raw
                            ' points.
                            minVal = Math.Min(minVal, SumVal / CountVal)
                            maxVal = Math.Max(maxVal, SumVal / CountVal)
                        End If
                        SumVal = 0
                        CountVal = 0
                    End If
                    SumVal += .Points(i).Y
                    CountVal += 1
                    PrevTime = Date.FromOADate(.Points(i).X)
                    i += 1
                Loop
                'End of current day
                newcrv.AddPoint(New Date(Time.Year, Time.Month, Time.Day, 12, 0, 0).ToOADate, SumVal / CountVal)
                minVal = Math.Min(minVal, SumVal / CountVal)
                maxVal = Math.Max(maxVal, SumVal / CountVal)

                ' Min and max are rounded to 4 decimals for display only; the plotted values stay
                ' unrounded.
                FitStats = String.Format("Count: {0}\nMin Value: {1}\nMax Value: {2}", newcrv.NPts, Math.Round(minVal, 4), Math.Round(maxVal, 4))
            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the base points into arrays, has modNLFit fit a sine curve, and reads the fitted
    ''' mean, amplitude, phase, period, standard deviation and description back from SineCurve's
    ''' fields. It then samples y = Mean + Amplitude*sin(2π/Period*x + PhaseAngle) across the base
    ''' curve's X range.
    ''' </summary>
    Private Sub ComputeSineCurve(ByRef SineCurve As modGraph.structSineCurve, ByRef basecrv As LineItem, ByRef newcrv As LineItem, ByRef FitStats As String)
        'Compute a nonlinear regression sine curve fit:
        Dim MinX As Double = Double.MaxValue
        Dim MaxX As Double = Double.MinValue
        Dim A(3) As Double
        Dim t() As Double
        Dim y() As Double
        Try
            With basecrv
                ReDim t(.NPts - 1)
                ReDim y(.NPts - 1)
                For i As Integer = 0 To .NPts - 1
                    t(i) = .Points(i).X
                    y(i) = .Points(i).Y
                    MinX = Math.Min(MinX, t(i))
                    MaxX = Math.Max(MaxX, t(i))
                Next
            End With
            ' Lets the form handle pending window messages before the fit runs.
            Application.DoEvents()

            'Compute the fit (modNLFit):
            modNLFit.ComputeSineCurve(t, y, SineCurve.Mean, SineCurve.Amplitude, SineCurve.PhaseAngle, SineCurve.Period, SineCurve.StdDev, SineCurve.Description)
            'Plot curve:
            Dim curx As Double
            ' The default step is 1, so samples fall at whole-unit offsets from MinX, which is one
            ' per day on an OLE-date time axis. Example: MinX 10.5 and MaxX 13.2 give samples at
            ' 10.5, 11.5 and 12.5, so the curve can stop short of MaxX.
            For curx = MinX To MaxX
                newcrv.AddPoint(curx, SineCurve.Mean + SineCurve.Amplitude * Math.Sin(2 * Math.PI / SineCurve.Period * curx + SineCurve.PhaseAngle))
            Next

            'Fit stats:
            FitStats = SineCurve.Description

        Catch ex As Exception
            ' A failed fit leaves newcrv empty, since plotting only starts after the fit returns.
            ErrorMsg("", ex)
        End Try
    End Sub

#End Region


End Class
