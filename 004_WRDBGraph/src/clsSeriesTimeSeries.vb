' Holds optional filters for station results (date, depth and width ranges plus four code lists)
' and describes in text which of them are set. It also defines a time-series graph series that
' loads one station and parameter code into ZedGraph curves and builds a statistics text. GetData
' checks whether the series is calculated, calls the base loader, then fills the curves from the
' table. Calibration tables fill a simulated and a measured curve from the calibration object.
' Other tables query results, which are drawn as points, bars, or folded onto a single year.
' _NeedsReload is cleared only when a load reaches the end without exiting early or raising an
' error.
Option Explicit On
Imports WRDB.Data


''' <summary>
''' Filter bounds passed to the table query, with defaults that leave every range open and every
''' code list empty.
''' </summary>
Friend Class clsMoreCriteria
    Friend Property MinDate As Date
    Friend Property MaxDate As Date
    Friend Property MinDepth As Double
    Friend Property MaxDepth As Double
    Friend Property MinWidth As Double
    Friend Property MaxWidth As Double
    Friend Property lstCCodes As List(Of String)
    Friend Property lstLCodes As List(Of String)
    Friend Property lstSCodes As List(Of String)
    Friend Property lstQCodes As List(Of String)
    ''' <summary>
    ''' Each default is the extreme of its type, so ToString reports "None" until a caller narrows
    ''' something.
    ''' </summary>
    Public Sub New()
        MinDate = Date.MinValue
        MaxDate = Date.MaxValue
        MinDepth = Double.MinValue
        MaxDepth = Double.MaxValue
        MinWidth = Double.MinValue
        MaxWidth = Double.MaxValue
        lstCCodes = New List(Of String)
        lstLCodes = New List(Of String)
        lstSCodes = New List(Of String)
        lstQCodes = New List(Of String)
    End Sub
    Public Overrides Function ToString() As String
        Dim ret As String = ""

        ' The default MinValue and MaxValue fall outside the 1800–3000 window, so an unset range
        ' is not reported. An unset end still prints its default date.
        If MinDate > New Date(1800, 1, 1) Or MaxDate < New Date(3000, 1, 1) Then
            ret &= IIf(ret = "", "", "; ") & String.Format("Dates: {0:MM/dd/yyyy}-{1:MM/dd/yyyy}", MinDate, MaxDate)
        End If

        ' Both the type extremes and ±9999 count as unset, and the printed bounds are clamped to
        ' ±9999. For example, MinDepth=2 with the default MaxDepth prints "Depths: 2-9999".
        If Not (MinDepth = Double.MinValue Or MinDepth = -9999) Or Not (MaxDepth = Double.MaxValue Or MaxDepth = 9999) Then
            ret &= IIf(ret = "", "", "; ") & String.Format("Depths: {0}-{1}", Math.Max(-9999, MinDepth), Math.Min(9999, MaxDepth))
        End If

        If Not (MinWidth = Double.MinValue Or MinWidth = -9999) Or Not (MaxWidth = Double.MaxValue Or MaxWidth = 9999) Then
            ret &= IIf(ret = "", "", "; ") & String.Format("Widths: {0}-{1}", Math.Max(-9999, MinWidth), Math.Min(9999, MaxWidth))
        End If

        ' Choose is 1-based and pairs each list with its label by index, so both Choose calls must
        ' keep the same order.
        For i = 1 To 4
            Dim codes = CType(Choose(i, lstCCodes, lstLCodes, lstSCodes, lstQCodes), List(Of String))
            Dim name = CStr(Choose(i, "CCodes", "LCodes", "SCodes", "QCodes"))
            Dim list As String = ""
            For Each code In codes
                list &= IIf(list = "", "", ",") & code
            Next
            If codes.Count > 0 Then
                ret &= IIf(ret = "", "", "; ") & String.Format("{0}: {1}", name, list)
            End If
        Next
        ' GetData compares against "None" to decide whether to pass these criteria to the query.
        If ret = "" Then ret = "None"
        Return ret
    End Function
End Class

Friend Class clsSeriesTimeSeries
    Inherits clsSeries

    ''' <summary>
    ''' The base constructor receives the graph control and the TimeSeries graph type.
    ''' </summary>
    Friend Sub New(ByRef Zed As ZedGraph.ZedGraphControl)
        MyBase.New(Zed, enumGraphType.TimeSeries)
    End Sub


    Friend Overrides Sub GetDefaultLabel()
        ' Non-calibration tables, and calibration tables with AutoSeriesPrefix set, get "PCode at
        ' StationID". Otherwise the calibration's fixed prefix is used.
        If _Table.TableType <> clsTable.enumTableType.Calibration OrElse _Table.Calibration.AutoSeriesPrefix Then
            Label = String.Format("{0} at {1}", _PCode, _StationID)
        Else
            Label = _Table.Calibration.SeriesPrefix
        End If
    End Sub
    Public Overrides Property Label() As String
        Get
            ' Strips the simulated suffix that the setter appends, so reading a label and writing
            ' it back does not double the suffix.
            If Not _Table Is Nothing AndAlso _Table.TableType = clsTable.enumTableType.Calibration Then
                Return MyBase.Label.Replace(_Table.Calibration.LegendSuffixSimulated, "").Trim
            Else
                Return MyBase.Label
            End If
        End Get
        Set(ByVal value As String)
            If Not _Table Is Nothing AndAlso _Table.TableType = clsTable.enumTableType.Calibration Then
                ' Both curves share the user text and differ only by suffix. An empty value leaves
                ' each legend as its bare suffix.
                _ZedCurve.Label.Text = IIf(value = "", "", value & " ") & _Table.Calibration.LegendSuffixSimulated
                _ZedCurveMeas.Label.Text = IIf(value = "", "", value & " ") & _Table.Calibration.LegendSuffixMeasured
            Else
                MyBase.Label = value
            End If

        End Set
    End Property
    Public Overrides Property Table() As clsTable
        Get
            Return MyBase.Table
        End Get
        Set(ByVal value As clsTable)
            MyBase.Table = value
            ' In calibration mode the measured curve is inserted at index 1 of the pane's curve
            ' list so it is drawn alongside the simulated curve.
            If Not value Is Nothing AndAlso _Table.TableType = clsTable.enumTableType.Calibration Then
                _Zed.GraphPane.CurveList.Insert(1, _ZedCurveMeas)
            End If
        End Set
    End Property
    Public Overrides Property SymbolType() As clsSeries.enumSymbolType
        Get
            Return MyBase.SymbolType
        End Get
        Set(ByVal value As clsSeries.enumSymbolType)
            MyBase.SymbolType = value
            ' Calibration mode hides symbols on the simulated curve whatever symbol type was
            ' chosen.
            If Not _Table Is Nothing AndAlso _Table.TableType = clsTable.enumTableType.Calibration Then
                _ZedCurve.Symbol.IsVisible = False
            End If
        End Set
    End Property
    Friend Overrides Sub GetData()
        Try
            ' Calculated series are not loaded from a table. Exiting here skips clearing
            ' _NeedsReload.
            If _IsCalc Then Exit Sub
            MyBase.GetData()

            ' Without both a station and a parameter code nothing is plotted, but the reload flag
            ' is still cleared below.
            If _StationID <> "" And _PCode <> "" Then
                Dim axisX = clsAxis.AxisExtra(_Zed.GraphPane.XAxis.Tag)
                ' The X-axis scale type decides whether dates are folded onto one year
                ' (Date_Julian) and whether bars can be drawn.
                Dim sclDateOnly As clsAxis.enumScaleType = axisX.ScaleType

                If _Table.TableType = clsTable.enumTableType.Calibration Then
                    Dim calibration = _Table.Calibration
                    Dim dt_measured = calibration.GetData(_StationID, _PCode, clsCalibration.enumDataType.Measured)
                    Dim dt_simulated = calibration.GetData(_StationID, _PCode, clsCalibration.enumDataType.Simulated)
                    Dim dt_temp As DateTime
                    Dim row_temp As DataRow


                    _ZedCurve.Clear()
                    If Not dt_simulated Is Nothing Then
                        For Each row_temp In dt_simulated.Rows
                            dt_temp = CDate(row_temp.Item(0))
                            ' Moves every date into 1904, a leap year, so points from different
                            ' years overlay by day of year and Feb 29 stays valid.
                            If sclDateOnly = clsAxis.enumScaleType.Date_Julian Then
                                dt_temp = New Date(1904, dt_temp.Month, dt_temp.Day, dt_temp.Hour, dt_temp.Minute, dt_temp.Second)
                            End If
                            _ZedCurve.AddPoint(dt_temp.ToOADate, CDbl(row_temp.Item(1)))
                        Next
                    End If

                    _ZedCurveMeas.Clear()
                    If Not dt_measured Is Nothing Then
                        For Each row_temp In dt_measured.Rows
                            dt_temp = CDate(row_temp.Item(0))
                            If sclDateOnly = clsAxis.enumScaleType.Date_Julian Then
                                dt_temp = New Date(1904, dt_temp.Month, dt_temp.Day, dt_temp.Hour, dt_temp.Minute, dt_temp.Second)
                            End If
                            _ZedCurveMeas.AddPoint(dt_temp.ToOADate, CDbl(row_temp.Item(1)))
                        Next
                    End If

                    'create stats
                    Dim Stats As clsCalibration.structStats() = Nothing
                    Dim numMissingMeas_unused As Integer, numMissingSim_unused As Double
                    ' CalcStats fills Stats. The text below labels index 1 with the simulated
                    ' suffix and index 0 with the measured suffix.
                    calibration.CalcStats(dt_measured, dt_simulated, Stats, numMissingMeas_unused, numMissingSim_unused)
                    _StatsText = String.Format("Station: {0}\nPCode: {1}\nMin Date: {2}\nMax Date: {3}\n----{4} Data----\nCount: {5}\nMean Value: {6:N3}\n{7} %tile: {8:N3}\n{9} %tile: {10:N3}\n----{11} Data----\nCount: {12}\nMean Value: {13:N3}\n{14} %tile: {15:N3}\n{16} %tile: {17:N3}", _
                        _StationID, _PCode, _
                        _Table.Calibration.MinDate.ToString(MyDateTimeFormat), _
                        _Table.Calibration.MaxDate.ToString(MyDateTimeFormat), _
                        _Table.Calibration.LegendSuffixSimulated, Stats(1).Count, _
                        Stats(1).Mean, calibration.PercentileStringLo, calibration.PercentileLo(Stats(1).Percentiles), calibration.PercentileStringHi, calibration.PercentileHi(Stats(1).Percentiles), _
                        _Table.Calibration.LegendSuffixMeasured, Stats(0).Count, _
                        Stats(0).Mean, calibration.PercentileStringLo, calibration.PercentileLo(Stats(0).Percentiles), calibration.PercentileStringHi, calibration.PercentileHi(Stats(0).Percentiles))
                    calibration = Nothing
                Else
                    Dim ln As ZedGraph.LineItem = _ZedCurve
                    ln.Clear()

                    Dim crit As clsMoreCriteria = MoreCriteria
                    Dim dt_Station As DataTable
                    ' The criteria are used only when some filter is set. Otherwise a fixed set of
                    ' arguments is passed, with no code lists.
                    If Not MoreCriteria Is Nothing AndAlso MoreCriteria.ToString <> "None" Then
                        dt_Station = _Table.GetResults(_StationID, _PCode, crit.MinDate, crit.MaxDate, crit.MinDepth, crit.MaxDepth, crit.MinWidth, crit.MaxWidth, crit.lstCCodes, crit.lstLCodes, crit.lstSCodes, crit.lstQCodes)
                    Else
                        dt_Station = _Table.GetResults(_StationID, _PCode, #1/1/1000#, #1/1/1000#, Double.MinValue, Double.MaxValue, Double.MinValue, Double.MaxValue, Nothing, Nothing, Nothing, Nothing)
                    End If
                    crit = Nothing
                    ' An empty result leaves the curve cleared, keeps the previous _StatsText and
                    ' skips clearing _NeedsReload.
                    If dt_Station Is Nothing OrElse dt_Station.Rows.Count = 0 Then Exit Sub

                    Dim _AvgValue As Double, minVal As Single = Single.MaxValue, maxVal As Single = Single.MinValue
                    Dim dt As DateTime
                    ' Rows are read through the sorted DefaultView, with column 0 as the date and
                    ' column 1 as the value.
                    dt_Station.DefaultView.Sort = "Date_Time"
                    Dim dtFirst As DateTime = CDate(dt_Station.DefaultView(0).Item(0))
                    Dim iFirstYear As Integer = dtFirst.Year
                    ' Steps back to the nearest leap year at or before the first sample, so folded
                    ' Feb 29 dates remain valid. For example, a first date in 2003 gives 2000.
                    While Not Date.IsLeapYear(iFirstYear)
                        iFirstYear = iFirstYear - 1
                    End While
                    For i As Integer = 0 To dt_Station.DefaultView.Count - 1
                        dt = CDate(dt_Station.DefaultView(i).Item(0))
                        Dim dbl As Double = CDbl(dt_Station.DefaultView(i).Item(1))
                        ' Each bar spans from the previous timestamp to the current one as four
                        ' points: (start,0), (start,v), (t,v), (t,0). With samples at day 1 and
                        ' day 3, the second bar covers days 1–3.
                        If LineType = clsSeries.enumLineType.Bars And sclDateOnly <> clsAxis.enumScaleType.Date_Julian Then
                            Dim dtStart As DateTime
                            If i = 0 Then
                                ' The first bar's width copies the gap to the second sample. With
                                ' a single row that gap is zero and the bar has no width.
                                Dim ts As TimeSpan = TimeSpan.Zero
                                If dt_Station.Rows.Count > 1 Then
                                    ts = dt_Station.DefaultView(1).Item(0).Subtract(dt)
                                End If

                                dtStart = dt.Add(-ts)
                            Else
                                dtStart = CDate(dt_Station.DefaultView(i - 1).Item(0))
                            End If
                            ln.AddPoint(dtStart.ToOADate, 0)
                            ln.AddPoint(dtStart.ToOADate, dbl)
                            ln.AddPoint(dt.ToOADate, dbl)
                            ln.AddPoint(dt.ToOADate, 0)
                        Else
                            If sclDateOnly = clsAxis.enumScaleType.Date_Julian Then
                                dt = New Date(iFirstYear, dt.Month, dt.Day, dt.Hour, dt.Minute, dt.Second)
                            End If
                            ln.AddPoint(dt.ToOADate, dbl)
                        End If
                        ' Running sum, minimum and maximum are taken over every row, including
                        ' those drawn as bars.
                        _AvgValue += dbl
                        minVal = Math.Min(minVal, dbl)
                        maxVal = Math.Max(maxVal, dbl)
                    Next i

                    Dim MinDate, MaxDate As DateTime
                    If ln.NPts = 0 Then
                        minVal = 0
                        maxVal = 0
                        MinDate = Now
                        MaxDate = Now
                    Else
                        ' The dates come from the first and last plotted points. In bar mode the
                        ' first point is the first bar's start, so MinDate can precede the
                        ' earliest sample.
                        MinDate = Date.FromOADate(ln.Points(0).X)
                        MaxDate = Date.FromOADate(ln.Points(ln.NPts - 1).X)
                    End If

                    ' Mean and exceedance percentage divide by at least 1. For example, 3
                    ' exceedances in 40 rows give 7.5%. The non-calc, non-detect and exceedance
                    ' counts are read from Table.
                    _StatsText = String.Format("Station: {0}\nPCode: {1}\nCount: {2}\nNon-Calc: {3}\nNon-Det: {4}\nExceed: {5} ({11:N1}%)\nMin Date: {6}\nMax Date: {7}\nMin Value: {8:N3}\nMax Value: {9:N3}\nMean Value: {10:N3}", _StationID, _PCode, dt_Station.DefaultView.Count, Table.NumNonCalc, Table.NumNonDetect, Table.NumExceed, MinDate.ToString(MyDateTimeFormat), MaxDate.ToString(MyDateTimeFormat), minVal, maxVal, _AvgValue / Math.Max(dt_Station.DefaultView.Count, 1), Table.NumExceed * 100.0 / Math.Max(dt_Station.DefaultView.Count, 1))
                    ln = Nothing
                End If
            End If
            ' Reached only after a complete load. Exceptions are reported through ErrorMsg and
            ' leave the flag unchanged.
            _NeedsReload = False
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub
End Class
