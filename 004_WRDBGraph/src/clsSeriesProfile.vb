' Draws two kinds of ZedGraph profile series: a longitudinal profile that plots one parameter
' against river mile or segment number at one moment, and a depth profile that plots one parameter
' against depth at one station. Each overrides GetData, which calls the base GetData, clears the
' curve and refills it. The data comes from BMD model arrays, or from a database query limited to
' a time window centred on _DateTime. GetData then writes a summary into _StatsText and clears
' _NeedsReload. In box-whisker mode the longitudinal profile groups results by river mile, gets
' quartiles from CalcStats and draws each box as a polyline through AddBWSymbol.
Imports ZedGraph
Friend Class clsSeriesLongProfile : Inherits clsSeries

    ''' <summary>
    ''' Registers the series as a profile graph type and turns on filled symbols.
    ''' </summary>
    Friend Sub New(ByRef Zed As ZedGraphControl)
        MyBase.New(Zed, modGraph.enumGraphType.Profile)
        SymbolFill = True
    End Sub
    Private _ProfXPlot As clsGraphTab.enumProfileXPlot
    <System.ComponentModel.DisplayName("2a. Profile Option"), System.ComponentModel.Category("(Data)"), System.ComponentModel.Description("Controls how values are plotted on the X Axis")> _
    Public Property ProfXPlot() As clsGraphTab.enumProfileXPlot
        Get
            Return _ProfXPlot
        End Get
        Set(ByVal value As clsGraphTab.enumProfileXPlot)
            ' The X values depend on this option, so the data is reloaded at once; the axis title
            ' is rewritten only when the axis extra info has AutoTitle set.
            _ProfXPlot = value
            GetData()
            If clsAxis.AxisExtra(_Zed.GraphPane.XAxis.Tag).AutoTitle Then
                _Zed.GraphPane.XAxis.Title.Text = IIf(_ProfXPlot = clsGraphTab.enumProfileXPlot.RiverMile, "River Mile", "Segment Number")
            End If
        End Set
    End Property
    Friend Overrides Sub GetDefaultLabel()
        Label = String.Format("{0} at {1}", _PCode, _DateTime.ToString(MyDateTimeFormat))
    End Sub
    Overrides Property Label() As String
        Get
            ' For calibration tables the stored label carries the simulated legend suffix; the
            ' getter strips it, and the setter puts the suffixes back on both the simulated and
            ' measured curves, e.g. value "DO" gives "DO " plus suffix, and an empty value leaves
            ' only the suffix.
            If _Table IsNot Nothing AndAlso _Table.TableType = clsTable.enumTableType.Calibration Then
                Return MyBase.Label.Replace(_Table.Calibration.LegendSuffixSimulated, "").Trim
            Else
                Return MyBase.Label
            End If
        End Get
        Set(ByVal value As String)
            If _Table IsNot Nothing AndAlso _Table.TableType = clsTable.enumTableType.Calibration Then
                _ZedCurve.Label.Text = IIf(value = "", "", value & " ") & _Table.Calibration.LegendSuffixSimulated
                _ZedCurveMeas.Label.Text = IIf(value = "", "", value & " ") & _Table.Calibration.LegendSuffixMeasured
            Else
                MyBase.Label = value
            End If
        End Set
    End Property
    Friend Overrides Sub GetData()
        ' Calibration tables are not loaded here; the early exit also leaves _NeedsReload
        ' unchanged.
        If _Table.TableType = clsTable.enumTableType.Calibration Then Exit Sub
        MyBase.GetData()
        If _PCode <> "" Then
            _ZedCurve.Clear()

            ' Min and Max start at opposite extremes so the first accepted value replaces both.
            Dim Mean As Double = 0.0, Min As Single = Single.MaxValue, Max As Single = Single.MinValue
            Dim minRM As Single = Single.MaxValue, maxRM As Single = Single.MinValue
            ' The window takes half of the window's minutes on each side of _DateTime, e.g. a 60
            ' minute window at 12:00 gives 11:30 to 12:30; only the database query uses it.
            Dim tMin As Date = _DateTime.AddMinutes(-_TimeWindowMin(_TimeWindow) / 2), tMax As Date = _DateTime.AddMinutes(_TimeWindowMin(_TimeWindow) / 2)
            Dim tAr() As Date, cAr() As Single, sSeg As String, tSub As Integer, Result As Double, RMile As Double
            If _Table.TableType = clsTable.enumTableType.BMD Then
                tAr = _Table.dsBMD.Times
                ' A time outside the model's time range gives no points and skips the stats and
                ' the _NeedsReload reset.
                If _DateTime < tAr(0) Or _DateTime > tAr(tAr.Length - 1) Then Exit Sub
                ' Conc yields one value per segment, indexed the same way as SegmentName.
                cAr = _Table.dsBMD.Conc(_PCode, _DateTime)
                For tSub = 0 To _Table.dsBMD.NumSegments - 1
                    sSeg = _Table.dsBMD.SegmentName(tSub)
                    If _Table.StationSupport.ContainsKey(sSeg) Then
                        ' A segment is kept if "All Branches" is selected and it either plots by
                        ' segment number or has a non-negative river mile, or if its branch
                        ' matches the selected branch and its river mile is non-negative.
                        If (_StationID = "All Branches" AndAlso (_ProfXPlot = clsGraphTab.enumProfileXPlot.SegmentNum OrElse _Table.StationSupport(sSeg).RiverMile >= 0)) OrElse (_StationID = _Table.StationSupport(sSeg).BranchID AndAlso _Table.StationSupport(sSeg).RiverMile >= 0) Then
                            If Not Single.IsNaN(cAr(tSub)) Then
                                ' X is the river mile or the 1-based segment index; NaN
                                ' concentrations are skipped and do not count toward the
                                ' statistics.
                                _ZedCurve.AddPoint(IIf(_ProfXPlot = clsGraphTab.enumProfileXPlot.RiverMile, _Table.StationSupport(sSeg).RiverMile, tSub + 1), cAr(tSub))
                                Mean += cAr(tSub)
                                Min = Math.Min(Min, cAr(tSub))
                                Max = Math.Max(Max, cAr(tSub))
                                minRM = Math.Min(minRM, _Table.StationSupport(sSeg).RiverMile)
                                maxRM = Math.Max(maxRM, _Table.StationSupport(sSeg).RiverMile)
                            End If
                        End If
                    End If
                Next

            ElseIf _Table.TableType = clsTable.enumTableType.WRDB5 OrElse _Table.TableType = clsTable.enumTableType.WRDB4 Then
                Dim dr As System.Data.Common.DbDataReader
                ' Database rows are read only in river mile mode; in segment number mode the curve
                ' stays empty and the stats show zero counts.
                If _ProfXPlot = clsGraphTab.enumProfileXPlot.RiverMile Then
                    ' Single quotes in the PCode are doubled for the SQL literal, and the date
                    ' bounds are formatted by the DB object.
                    dr = _Table.WRDBProject.DB.ExecuteReader("Select Station_ID,RCode,Result from {0} where PCode='{1}' and Date_Time Between {2} and {3}", _Table.TableName, Replace(_PCode, "'", "''"), _Table.WRDBProject.DB.DateTime(tMin), _Table.WRDBProject.DB.DateTime(tMax))
                    If dr Is Nothing Then Exit Sub
                    With dr
                        'For each sample date
                        Dim SD As String
                        ' Groups result lists by river mile in ascending order for box-whisker
                        ' drawing.
                        Dim Results As New SortedDictionary(Of Double, List(Of Double))
                        While .Read
                            SD = .GetString(0)
                            'If the station is in support and the river mile is not negative and 
                            ' the selected branch is All branches or the selected station's branch equals this station's branch
                            If _Table.StationSupport.ContainsKey(SD) AndAlso _Table.StationSupport(SD).RiverMile >= 0 AndAlso _
                                (_StationID = "All Branches" OrElse _StationID = _Table.StationSupport(SD).BranchID) Then
                                RMile = _Table.StationSupport(SD).RiverMile
                                'plot this profile point if the PCode value is taken at the current Date_Time 
                                If Table.GetResult("", _PCode, _DateTime, .GetValue(1), .GetValue(2), Result) Then
                                    ' In box-whisker mode plotting waits until all rows are read;
                                    ' otherwise every result is added at once, so several samples
                                    ' at one river mile stack vertically.
                                    If SymbolType = enumSymbolType.Box_Whisker Then
                                        If Results.ContainsKey(RMile) Then
                                            Results(RMile).Add(Result)
                                        Else
                                            Results.Add(RMile, New List(Of Double)({Result}))
                                        End If
                                    Else
                                        _ZedCurve.AddPoint(RMile, Result)
                                    End If
                                    Mean += Result
                                    Min = Math.Min(Min, Result)
                                    Max = Math.Max(Max, Result)
                                    minRM = Math.Min(minRM, RMile)
                                    maxRM = Math.Max(maxRM, RMile)
                                End If
                            End If
                        End While
                        ' The reader is closed before the boxes are built, because the boxes need
                        ' only the grouped values.
                        .Close()
                        dr = Nothing
                        If _SymbolType = enumSymbolType.Box_Whisker Then
                            Dim rm, med, q25, q75, minVal, maxVal, sz As Double
                            For Each kvPRV As KeyValuePair(Of Double, List(Of Double)) In Results
                                If kvPRV.Value.Count > 0 Then
                                    rm = kvPRV.Key
                                    'Get statistics
                                    CalcStats(kvPRV.Value, med, q25, q75, minVal, maxVal)
                                    'Get symbol size
                                    sz = (_Zed.GraphPane.XAxis.Scale.Max - _Zed.GraphPane.XAxis.Scale.Min) * SymbolSize / 1000.0
                                    ' This median point comes before the box's leading gap, so the
                                    ' connecting line runs from the previous box's median to this
                                    ' one.
                                    If _LineType <> enumLineType.None Then _ZedCurve.AddPoint(rm, med)
                                    With _ZedCurve
                                        .Line.IsVisible = True
                                        AddBWSymbol(_ZedCurve, rm, sz, med, q25, q75, minVal, maxVal)
                                    End With
                                    ' A second median point after the box, following the trailing
                                    ' (r2, Median) from AddBWSymbol, so the line can continue to
                                    ' the next river mile.
                                    If _LineType <> enumLineType.None Then _ZedCurve.AddPoint(rm, med)
                                End If
                            Next
                        End If
                    End With
                End If

                With _ZedCurve
                    ' With no points the extremes are reset to zero, and the mean and exceedance
                    ' percentage divide by at least 1.
                    If .NPts = 0 Then minRM = 0 : maxRM = 0 : Min = 0 : Max = 0
                    _StatsText = String.Format( _
                        "Branch: {0}\nPCode: {1}\nDate: {2}\nCount: {3}\nNon-Calc: {4}\nNon-Det: {5}\n" & _
                        "Exceed: {6} ({12:N1}%)\nMin RMile: {7:N2}\nMax RMile: {8:N2}\nMin Value: {9:N3}\n" & _
                        "Max Value: {10:N3}\nMean Value: {11:N3}", _StationID, _PCode, _DateTime.ToString(modCommon.MyDateTimeFormat), _
                        .NPts, Table.NumNonCalc, Table.NumNonDetect, Table.NumExceed, minRM, maxRM, Min, Max, Mean / _
                        Math.Max(.NPts, 1), Table.NumExceed * 100 / Math.Max(.NPts, 1))
                End With
            End If
        End If
        ' Also reached when PCode is empty, so an empty selection still counts as loaded.
        _NeedsReload = False
    End Sub
    ''' <summary>
    ''' Sorts the list in place, then takes the median and the quartiles by linear interpolation at
    ''' positions (n-1)/4 and 3(n-1)/4; e.g. values 1 to 6 give median 3.5, Q25 at position 1.25 =
    ''' 2.25, and Q75 at position 3.75 = 4.75.
    ''' </summary>
    Private Sub CalcStats(ByVal lst As System.Collections.Generic.List(Of Double), ByRef Median As Double, ByRef Q25 As Double, ByRef Q75 As Double, ByRef Min As Double, ByRef Max As Double)
        lst.Sort()
        ' The check comes after the sort; the caller passes only lists with at least one value.
        If lst.Count = 0 Then Throw New System.IndexOutOfRangeException("An empty list was passed to CalcMedian.")
        If lst.Count Mod 2 = 0 Then
            Median = (lst(lst.Count / 2 - 1) + lst(lst.Count / 2)) / 2
        Else
            Median = lst((lst.Count - 1) / 2)
        End If
        Min = lst(0)
        Max = lst(lst.Count - 1)
        ' A single value gives Q25 and Q75 equal to the median, min and max.
        If lst.Count = 1 Then
            Q25 = lst(0)
            Q75 = lst(0)
            Exit Sub
        Else
            Dim i As Double
            Dim fl, fh As Integer
            i = (lst.Count - 1) / 4.0
            fl = Math.Floor(i)
            fh = Math.Ceiling(i)
            i = i - fl : Q25 = lst(fl) + (lst(fh) - lst(fl)) * i
            i = (lst.Count - 1) * 3 / 4.0
            fl = Math.Floor(i)
            fh = Math.Ceiling(i)
            i = i - fl : Q75 = lst(fl) + (lst(fh) - lst(fl)) * i
        End If
    End Sub
    ''' <summary>
    ''' Draws one box-whisker as a single polyline: a bottom bar at Min, a stem to Q25, the box
    ''' outline, a median bar, a stem from Q75 to Max and a top bar. The half width lies on each
    ''' side of RMile. Double.MaxValue points are ZedGraph missing values that break the line before
    ''' and after the box, and the last lone median point restarts the line.
    ''' </summary>
    Private Sub AddBWSymbol(ByRef crv As LineItem, ByVal RMile As Double, ByVal Width As Double, ByVal Median As Double, ByVal Q25 As Double, ByVal Q75 As Double, ByVal Min As Double, ByVal Max As Double)
        With crv
            Dim r1 As Double = RMile - Width / 2, r2 As Double = RMile, r3 As Double = RMile + Width / 2
            .AddPoint(Double.MaxValue, Double.MaxValue)
            .AddPoint(r1, Min)
            .AddPoint(r3, Min)
            .AddPoint(r2, Min)
            .AddPoint(r2, Q25)
            .AddPoint(r1, Q25)
            .AddPoint(r1, Q75)
            .AddPoint(r3, Q75)
            .AddPoint(r3, Q25)
            .AddPoint(r1, Q25)
            .AddPoint(r1, Median)
            .AddPoint(r3, Median)
            .AddPoint(r3, Q75)
            .AddPoint(r2, Q75)
            .AddPoint(r2, Max)
            .AddPoint(r1, Max)
            .AddPoint(r3, Max)
            .AddPoint(Double.MaxValue, Double.MaxValue)
            .AddPoint(r2, Median)
        End With
    End Sub
    ''' <summary>
    ''' Averages the Y values of curve points that share an X into crv, in ascending X order;
    ''' DoEvents keeps the UI responsive in long loops, and errors are reported through ErrorMsg.
    ''' </summary>
    Private Sub ComputeProfile(ByRef crv As LineItem)
        Try
            With _ZedCurve
                Dim dct As New System.Collections.Generic.SortedDictionary(Of Double, Double), cnt As New System.Collections.Generic.SortedDictionary(Of Double, Integer)
                For i As Integer = 0 To .NPts - 1
                    With .Points(i)
                        If Not dct.ContainsKey(.X) Then dct.Add(.X, 0.0) : cnt.Add(.X, 0)
                        dct(.X) += .Y
                        cnt(.X) += 1
                    End With
                    System.Windows.Forms.Application.DoEvents()
                Next
                For Each d As Double In dct.Keys
                    crv.AddPoint(d, dct(d) / cnt(d))
                Next
            End With

        Catch ex As Exception
            ErrorMsg("", ex) : Exit Sub
        End Try
    End Sub

End Class
''' <summary>
''' Depth profile for one station: each point is a value on X against its depth on Y.
''' </summary>
Friend Class clsSeriesDepthProfile : Inherits clsSeries

    ''' <summary>
    ''' Defaults to filled circles with no connecting line.
    ''' </summary>
    Friend Sub New(ByRef Zed As ZedGraphControl)
        MyBase.New(Zed, modGraph.enumGraphType.Depth)
        SymbolFill = True
        SymbolType = clsSeries.enumSymbolType.Circle
        LineType = clsSeries.enumLineType.None
    End Sub

    Friend Overrides Sub GetDefaultLabel()
        ' The label uses the station because each depth profile belongs to one station.
        Label = String.Format("{0} at {1}", _StationID, _DateTime.ToString(MyDateTimeFormat))
    End Sub
    Friend Overrides Sub GetData()
        Dim Result As Double, dr As System.Data.Common.DbDataReader
        Dim Depth As Double

        If _Table.TableType = clsTable.enumTableType.Calibration Then Exit Sub
        MyBase.GetData()
        If _PCode <> "" Then
            With _ZedCurve
                .Clear()
                Select Case _Table.TableType
                    ' These table types end with an empty curve and leave _NeedsReload unchanged.
                    Case clsTable.enumTableType.CalibTarget, clsTable.enumTableType.SWLTargetVolumes
                        Exit Sub
                End Select
                Dim Mean As Double = 0.0, Min As Single = Single.MaxValue, Max As Single = Single.MinValue
                Dim minZ As Single = Single.MaxValue, maxZ As Single = Single.MinValue
                Dim tMin As Date = _DateTime.AddMinutes(-_TimeWindowMin(_TimeWindow) / 2)
                ' The query bounds are widened one minute past each half-window edge, e.g. a 60
                ' minute window at 12:00 queries 11:29 to 12:31, while GetResult is still given
                ' _DateTime.
                Dim tMstart As Date = tMin.AddMinutes(-1)
                Dim tMax As Date = _DateTime.AddMinutes(_TimeWindowMin(_TimeWindow) / 2)
                Dim tMend As Date = tMax.AddMinutes(1)
                ' Every other table type is read through the database query, and rows with no
                ' depth are excluded in SQL.
                dr = _Table.WRDBProject.DB.ExecuteReader("SELECT Depth_M,RCode,Result from {0} WHERE Station_ID='{1}' AND PCode='{2}' AND Depth_M IS NOT NULL AND Date_Time BETWEEN {3} and {4}", _Table.TableName, Replace(_StationID, "'", "''"), Replace(_PCode, "'", "''"), _Table.WRDBProject.DB.DateTime(tMstart), _Table.WRDBProject.DB.DateTime(tMend))
                If dr Is Nothing Then Exit Sub
                While dr.Read
                    Depth = dr.GetValue(0)
                    If Table.GetResult(_StationID, _PCode, _DateTime, dr.GetValue(1), dr.GetValue(2), Result) Then
                        ' The value goes on X and the depth on Y.
                        .AddPoint(Result, Depth)
                        Mean += Result
                        Min = Math.Min(Min, Result)
                        Max = Math.Max(Max, Result)
                        minZ = Math.Min(minZ, Depth)
                        maxZ = Math.Max(maxZ, Depth)
                    End If
                    System.Windows.Forms.Application.DoEvents() : Continue While
                End While
                dr.Close() : dr = Nothing
                ' Same zero-count guard as the longitudinal profile, so an empty query reports
                ' zeros.
                If .NPts = 0 Then minZ = 0 : maxZ = 0 : Min = 0 : Max = 0
                _StatsText = String.Format( _
                                  "Station: {0}\nPCode: {1}\nDate: {2}\nCount: {3}\nNon-Calc: {4}\nNon-Det: {5}\n" & _
                                  "Exceed: {6} ({12:N1}%)\nMin Depth: {7:N2}\nMax Depth: {8:N2}\nMin Value: {9:N3}\n" & _
                                  "Max Value: {10:N3}\nMean Value: {11:N3}", _StationID, _PCode, _DateTime.ToString(modCommon.MyDateTimeFormat), _
                                  .NPts, Table.NumNonCalc, Table.NumNonDetect, Table.NumExceed, minZ, maxZ, Min, Max, Mean / _
                                  Math.Max(.NPts, 1), Table.NumExceed * 100 / Math.Max(.NPts, 1))
            End With
        End If
        _NeedsReload = False
    End Sub
    ''' <summary>
    ''' Mirror of the longitudinal version: groups by depth (Y), averages the X values and adds them
    ''' to crv in ascending depth order.
    ''' </summary>
    Private Sub ComputeProfile(ByRef crv As LineItem)
        Try
            With _ZedCurve
                Dim dct As New System.Collections.Generic.SortedDictionary(Of Double, Double), cnt As New System.Collections.Generic.SortedDictionary(Of Double, Integer)
                For i As Integer = 0 To .NPts - 1
                    With .Points(i)
                        If Not dct.ContainsKey(.Y) Then dct.Add(.Y, 0.0) : cnt.Add(.Y, 0)
                        dct(.Y) += .X
                        cnt(.Y) += 1
                    End With
                    System.Windows.Forms.Application.DoEvents()
                Next
                For Each d As Double In dct.Keys
                    crv.AddPoint(dct(d) / cnt(d), d)
                Next
            End With
        Catch ex As Exception
            ErrorMsg("", ex) : Exit Sub
        End Try
    End Sub

End Class
