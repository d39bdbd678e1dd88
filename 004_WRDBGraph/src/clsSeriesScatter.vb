''' <summary>
''' Pairs two time series into an X-Y scatter. GetData loads one station and PCode for Y and another
''' for X. For each X observation, it picks the Y value whose timestamp is nearest within plus or
''' minus the time window, then plots the pair. For calibration tables, Y is the measured data, X is
''' the simulated data, and the time window follows the calibration's time aggregation. StationIDY
''' and PCodeY are the base class's station and PCode fields; the four station and PCode setters
''' only mark the series for reload.
''' </summary>
Friend Class clsSeriesScatter
    Inherits clsSeries

    Private _StationIDX As String 'id of X-axis station
    Private _PCodeX As String 'PCode on XAxis
    Private _PCodeListX As String ' as read from the settings file which likely has a PCode list defining the set of PCodes from which the user will select
    Friend Property PCodeListX As String
        Get
            Return _PCodeListX
        End Get
        Set(ByVal value As String)
            _PCodeListX = value
        End Set
    End Property

    Friend Sub New(ByRef Zed As ZedGraph.ZedGraphControl)
        MyBase.New(Zed, modGraph.enumGraphType.Scatter)
        LineType = enumLineType.None
        SymbolType = enumSymbolType.Circle
    End Sub

    ''' <summary>
    ''' Calibration series are labelled by their two legend suffixes. Otherwise the label is one
    ''' station name when both axes share a station, else "Y vs X".
    ''' </summary>
    Friend Overrides Sub GetDefaultLabel()
        If _Table.TableType = clsTable.enumTableType.Calibration Then
            Label = String.Format("{0} vs. {1}", _Table.Calibration.LegendSuffixSimulated, _Table.Calibration.LegendSuffixMeasured)
        Else
            If _StationID = _StationIDX Then
                Label = _StationID
            Else
                Label = String.Format("{0} vs {1}", _StationID, _StationIDX)
            End If
        End If
    End Sub

    '5a PROPERTY
    <System.ComponentModel.DisplayName("5a. Station ID (X-Axis)"),
    System.ComponentModel.Description("Station ID plotted on X-Axis (read-only)"),
    System.ComponentModel.Category("(Data)"),
    System.ComponentModel.ReadOnly(True)>
    Public Property StationIDX() As String
        Get
            Return _StationIDX
        End Get
        Set(ByVal value As String)
            _StationIDX = value
            _NeedsReload = True
        End Set
    End Property

    '6a PROPERTY
    <System.ComponentModel.DisplayName("6a. PCode (X-Axis)"),
    System.ComponentModel.Description("PCode plotted on X-Axis (read-only)"),
    System.ComponentModel.Category("(Data)"),
    System.ComponentModel.ReadOnly(True)>
    Public Property PCodeX() As String
        Get
            Return _PCodeX
        End Get
        Set(ByVal value As String)
            _PCodeX = value
            _NeedsReload = True
        End Set
    End Property

    ''' <summary>
    ''' The Y-axis station lives in the base field, so base-class code sees it as the series
    ''' station.
    ''' </summary>
    Friend Property StationIDY() As String
        Get
            Return _StationID
        End Get
        Set(ByVal value As String)
            _StationID = value
            _NeedsReload = True
        End Set
    End Property

    Friend Property PCodeY() As String
        Get
            Return _PCode
        End Get
        Set(ByVal value As String)
            _PCode = value
            _NeedsReload = True
        End Set
    End Property

    '2 PROPERTY
    Public Overrides Property LineType() As clsSeries.enumLineType
        Get
            ' Only calculated series may report or keep a line style; all others report and store
            ' None.
            If IsCalc = True Then
                Return MyBase.LineType
            Else
                Return enumLineType.None
            End If
        End Get
        Set(ByVal value As clsSeries.enumLineType)
            If IsCalc = True Then
                MyBase.LineType = value
            Else
                MyBase.LineType = clsSeries.enumLineType.None
            End If
        End Set
    End Property

    '3 PROPERTY
    Public Overrides Property SymbolType() As clsSeries.enumSymbolType
        Get
            Return MyBase.SymbolType
        End Get
        Set(ByVal value As clsSeries.enumSymbolType)
            ' A non-calculated series must show a marker, so None is turned into Circle;
            ' calculated series may go without symbols.
            If value = enumSymbolType.None And IsCalc = False Then
                MyBase.SymbolType = clsSeries.enumSymbolType.Circle
            Else
                MyBase.SymbolType = value
            End If
        End Set
    End Property

    Friend Overrides Sub GetData()
        If _Table Is Nothing Then Exit Sub
        MyBase.GetData()
        ' All four identifiers must be set. Otherwise nothing is loaded and only the reload flag
        ' is cleared.
        If _StationIDX <> "" And _PCodeX <> "" And _StationID <> "" And _PCode <> "" Then

            Dim MinX As Double = Double.MaxValue
            Dim maxX As Double = Double.MinValue
            Dim minY As Double = Double.MaxValue
            Dim maxY As Double = Double.MinValue
            Dim SumY As Double = 0.0
            Dim SumX As Double = 0.0

            ' Cleared first so each load replaces the previous pairs.
            Dim crv As ZedGraph.LineItem = ZedCurve
            crv.Clear()

            ' Holds Y values keyed by time in ascending order. The sort lets the matching loop
            ' stop once keys pass the window end.
            Dim XY As New SortedList(Of Date, Double)
            Dim DTbly As DataTable
            Dim DTblX As DataTable
            If _Table.TableType = clsTable.enumTableType.Calibration Then
                'get table with regression pairs for the selected stations/PCodes
                DTbly = _Table.Calibration.GetData(_StationID, _PCode, clsCalibration.enumDataType.Measured)
                DTblX = _Table.Calibration.GetData(_StationIDX, _PCodeX, clsCalibration.enumDataType.Simulated)
                'set the time window to correspond to the calibration time aggregation
                Select Case _Table.Calibration.TimeAggregation
                    Case clsCalibration.enumTimeAgg._1_Hour : TimeWindow = enumTimeWindow._1_Hour
                    Case clsCalibration.enumTimeAgg._1_Day : TimeWindow = enumTimeWindow._1_Day
                    Case clsCalibration.enumTimeAgg._1_Week : TimeWindow = enumTimeWindow._1_Week
                    Case clsCalibration.enumTimeAgg._1_Month : TimeWindow = enumTimeWindow._1_Month
                End Select
            Else
                DTbly = _Table.GetResults(_StationID, _PCode, #1/1/1000#, #1/1/1000#, Double.MinValue, Double.MaxValue, Double.MinValue, Double.MaxValue, Nothing, Nothing, Nothing, Nothing)
                DTblX = _Table.GetResults(_StationIDX, _PCodeX, #1/1/1000#, #1/1/1000#, Double.MinValue, Double.MaxValue, Double.MinValue, Double.MaxValue, Nothing, Nothing, Nothing, Nothing)
            End If
            For Each row As DataRow In DTbly.Rows
                ' When several Y rows share a timestamp, only the first one read is kept.
                If XY.ContainsKey(CDate(row(0))) = False Then XY.Add(CDate(row(0)), CDbl(row(1)))
                Application.DoEvents()
            Next
            For Each rowX As DataRow In DTblX.Rows
                Dim DTX As Date = CDate(rowX(0))
                ' The window extends the full window length on each side of the X time. Example: a
                ' 60-minute window around 10:00 accepts Y times from 9:00 to 11:00.
                Dim FromX As Date = DTX.AddMinutes(-_TimeWindowMin(_TimeWindow))
                Dim ToX As Date = DTX.AddMinutes(_TimeWindowMin(_TimeWindow))
                Dim X As Double = CDbl(rowX(1))
                Dim diffmin As Double = Double.MaxValue
                Dim ClosestY As Double = Double.MinValue
                For Each dt As Date In XY.Keys
                    If Not (dt < FromX OrElse dt > ToX) Then
                        Dim diff As TimeSpan = DTX.Subtract(dt)
                        Dim absdiff As Double = Math.Abs(diff.TotalDays)
                        ' The strict comparison keeps the earliest of equally close Y times.
                        ' Example: X at 10:00 with Y at 9:20 and 10:30 picks 10:30, which is 30
                        ' minutes away rather than 40.
                        If absdiff < diffmin Then
                            diffmin = absdiff
                            ClosestY = XY(dt)
                        End If
                    End If
                    ' Keys are sorted, so no later key can fall inside the window.
                    If dt > ToX Then Exit For
                Next
                ' If diffmin is still MaxValue, no Y time fell in the window, so this X value is
                ' dropped and left out of the statistics.
                If diffmin <> Double.MaxValue Then
                    crv.AddPoint(X, ClosestY)
                    MinX = Math.Min(MinX, X)
                    maxX = Math.Max(maxX, X)
                    minY = Math.Min(minY, ClosestY)
                    maxY = Math.Max(maxY, ClosestY)
                    SumX += X
                    SumY += ClosestY
                End If
                Application.DoEvents()
            Next rowX

            ' With no pairs, the extremes are reset to 0 so the stats show zeros instead of the
            ' MaxValue and MinValue seeds. The user is told which stations, PCodes and window
            ' produced nothing.
            If crv.NPts = 0 Then
                'no data available
                MinX = 0
                maxX = 0
                minY = 0
                maxY = 0
                frmInfoMsg.ShowInfoMsg("Scatter Plot Warning",
                                            "No matching points were found for the combination of stations and PCodes you selected ({0}/{1} vs {2}/{3}) and the specified time window ({4} minutes). You may need to reselect your stations and/or PCodes or make the time window larger to allow points to be paired that are not exactly coincident in time.",
                                            {_StationID, _PCode, _StationIDX, _PCodeX, CStr(_TimeWindowMin(_TimeWindow))})
            End If

            'StationY,PCodeY,StationX,PCodeX, Station ID, Date/Time, PCode, 
            _StatsText = String.Format("StationY: {0}\nPCodeY: {1}\nStationX: {9}\nPCodeX: {10}\nCount: {2}\nMin X Value: {3:N3}\nMax X Value: {4:N3}\nMean X Value: {5:N3}\nMin Y Value: {6:N3}\nMax Y Value: {7:N3}\nMean Y Value: {8:N3}", {_StationID, _PCode, crv.NPts, MinX, maxX, SumX / Math.Max(crv.NPts, 1), minY, maxY, SumY / Math.Max(crv.NPts, 1), _StationIDX, _PCodeX, Table.NumExceed * 100 / Math.Max(crv.NPts, 1)})
            crv = Nothing
        End If
        ' Cleared on every path past the Table check, including when identifiers are missing.
        _NeedsReload = False
    End Sub

End Class
