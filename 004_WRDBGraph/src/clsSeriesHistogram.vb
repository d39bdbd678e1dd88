''' <summary>
''' Builds a normalized histogram series for one station and PCode. GetData reads RCode and Result
''' for each matching row, converts each through Table.GetResult, and bins the values into
''' NumIntervals equal-width bins between their minimum and maximum. Each bin is drawn as a
''' four-point outline whose height is that bin's share of all counted values. Changing NumIntervals
''' reloads and rezooms at once, while HistOption only marks the series for reload. GetData skips
''' calibration tables; for those, the Label, LineType and constructor code keep the measured
''' curve's label and dashed style.
''' </summary>
Friend Class clsSeriesHistogram
    Inherits clsSeries

    Friend Enum enumHistOptions
        Histogram
        Cumulative
        Histogram_Cumulative
    End Enum

    Private _HistOptions As enumHistOptions = enumHistOptions.Histogram
    ''' <summary>
    ''' Default bin count. GetData sizes its count array from this value, and zero or less means no
    ''' bins, so the curve stays empty.
    ''' </summary>
    Private _NumIntervals As Integer = 8

    '1 PROPERTY
    <System.ComponentModel.DisplayName("1. Type of Plot"),
    System.ComponentModel.Description("Defines the type of histogram plot (read-only)"),
    System.ComponentModel.Category("Histogram"),
    System.ComponentModel.ReadOnly(True)>
    Public Property HistOption() As enumHistOptions
        Get
            Return _HistOptions
        End Get
        Set(ByVal value As enumHistOptions)
            _HistOptions = value
            ' Only flags the series as stale. Unlike NumIntervals, nothing is redrawn until
            ' GetData next runs.
            _NeedsReload = True
        End Set
    End Property

    Friend Sub New(ByRef Zed As ZedGraph.ZedGraphControl)
        MyBase.New(Zed, modGraph.enumGraphType.Histogram)
        ' These assignments go through the overrides below, so SymbolType ends up None. For a
        ' calibration table, the measured curve is also set to a dashed line.
        LineType = enumLineType.Solid
        SymbolType = enumSymbolType.None
        If Not _Table Is Nothing Then
            If _Table.TableType = clsTable.enumTableType.Calibration Then
                _ZedCurveMeas.Line.Style = Drawing2D.DashStyle.Dash
            End If
        End If
    End Sub

    '2 PROPERTY
    <System.ComponentModel.Category("Histogram"),
    System.ComponentModel.DisplayName("2. Number of Intervals"),
    System.ComponentModel.Description("Defines the number of intervals (bins) the histograph is divided into")>
    Public Property NumIntervals() As Integer
        Get
            Return _NumIntervals
        End Get
        Set(ByVal value As Integer)
            _NumIntervals = value
            _NeedsReload = True
            ' Reloads at once so the new bin count is drawn, then zooms the active graph tab to
            ' fit the new extents.
            GetData()
            ActiveGraphTab.ZoomExtents(Nothing, Nothing)
        End Set
    End Property


    Public Overrides Property Label() As String
        Get
            If Not _Table Is Nothing Then
                If _Table.TableType = clsTable.enumTableType.Calibration Then
                    ' For calibration tables the stored label carries the simulated suffix, so it
                    ' is stripped here to return the bare name the setter was given.
                    Return MyBase.Label.Replace(_Table.Calibration.LegendSuffixSimulated, "").Trim
                End If
            End If
            Return MyBase.Label
        End Get
        Set(ByVal value As String)
            If Not _Table Is Nothing Then
                If _Table.TableType = clsTable.enumTableType.Calibration Then
                    ' Each curve gets the name plus its own suffix, and an empty name leaves just
                    ' the suffix with no leading space. Example: "Stn1" becomes "Stn1 " followed
                    ' by the simulated suffix on one curve and the measured suffix on the other.
                    _ZedCurve.Label.Text = IIf(value = "", "", value & " ") & _Table.Calibration.LegendSuffixSimulated
                    _ZedCurveMeas.Label.Text = IIf(value = "", "", value & " ") & _Table.Calibration.LegendSuffixMeasured
                Else
                    MyBase.Label = value
                End If
            Else
                MyBase.Label = value
            End If
        End Set
    End Property

    '3 PROPERTY
    Public Overrides Property LineType() As clsSeries.enumLineType
        Get
            ' Always reports None, whatever was set.
            Return enumLineType.None
        End Get
        Set(ByVal value As clsSeries.enumLineType)
            ' The base style is changed only when None is requested, and then to Solid; any other
            ' value leaves the base style as it was.
            If value = enumLineType.None Then MyBase.LineType = clsSeries.enumLineType.Solid
            If Not _Table Is Nothing Then
                If _Table.TableType = clsTable.enumTableType.Calibration Then
                    _ZedCurveMeas.Line.Style = Drawing2D.DashStyle.Dash
                End If
            End If
        End Set
    End Property

    '4 PROPERTY
    Public Overrides Property SymbolType() As clsSeries.enumSymbolType
        Get
            Return MyBase.SymbolType
        End Get
        Set(ByVal value As clsSeries.enumSymbolType)
            ' The incoming value is ignored, so histogram series never draw symbols.
            MyBase.SymbolType = enumSymbolType.None
        End Set
    End Property


    Friend Overrides Sub GetData()
        ' Calibration tables are not binned; returning here also leaves _NeedsReload unchanged.
        If _Table.TableType = clsTable.enumTableType.Calibration Then
            'not supported
            Exit Sub
        End If

        MyBase.GetData()
        ' Both a station and a PCode must be chosen. Otherwise no query runs and only the reload
        ' flag is cleared.
        If _StationID <> "" And _PCode <> "" Then

            Dim dblY As Double
            Dim sum As Double = 0.0
            Dim minY As Double = Double.MaxValue
            Dim maxY As Double = Double.MinValue
            Dim Count As Integer = 0
            Dim ArrValues As New List(Of Double) 'convenient for adding values
            ' Quotes in the station and PCode are doubled by SqlText before being placed in the
            ' query text.
            Dim Reader As System.Data.Common.DbDataReader = _Table.WRDBProject.DB.ExecuteReader("Select RCode,Result from {0} where Station_ID='{1}' and PCode='{2}'", {_Table.TableName, SqlText(_StationID), SqlText(_PCode)})
            If Reader Is Nothing Then Exit Sub
            Do While Reader.Read
                ' Only rows for which GetResult returns True, filling dblY, are counted, summed
                ' and kept for binning.
                If Table.GetResult(_StationID, _PCode, Nothing, Reader.GetValue(0), Reader.GetValue(1), dblY) Then
                    Count += 1
                    sum += dblY
                    minY = Math.Min(minY, dblY)
                    maxY = Math.Max(maxY, dblY)
                    ArrValues.Add(dblY)
                End If
                ' Processes pending window messages so the form keeps responding during long
                ' reads.
                Application.DoEvents()
            Loop
            Reader.Close()

            ZedCurve.IsVisible = True

            ' The tiny addition keeps the maximum value inside the last bin and gives a non-zero
            ' width when all values are equal. Example: values 1, 2, 3, 4 with 2 bins give a step
            ' just over 1.5, so 1 and 2 fall in bin 0 and 3 and 4 in bin 1.
            Dim step_ As Double = (maxY - minY + 0.000001) / _NumIntervals
            ' The upper bound is -1 when NumIntervals is zero or less, which gives an empty array.
            Dim r(0 To Math.Max(_NumIntervals, 0) - 1) As Integer
            ' Values are binned only when there are values and at least one bin. When every value
            ' is equal, all of them land in bin 0.
            If Count > 0 AndAlso _NumIntervals > 0 Then
                For Each Value As Double In ArrValues
                    Dim n As Integer = CInt(Int((Value - minY) / step_))
                    r(n) += 1
                Next Value
            End If

            Dim crv As ZedGraph.LineItem = ZedCurve
            ' Cleared first so each load replaces the previous points.
            crv.Clear()
            ' Uses the base label, bypassing this class's Label override.
            crv.Label.Text = MyBase.Label & "-Histogram"

            If Count > 0 Then
                For i As Integer = 0 To _NumIntervals - 1
                    Dim Value As Double = minY + (step_ * i)
                    crv.AddPoint(Value, 0)
                    ' Each bin adds left-bottom, left-top, right-top and right-bottom points, so
                    ' adjacent bins draw as a stepped outline. Heights are fractions of Count and
                    ' add up to 1; in the example above, each bin is 0.5 high.
                    crv.AddPoint(Value, CDbl(r(i)) / CDbl(Count))
                    crv.AddPoint(Value + step_, CDbl(r(i)) / CDbl(Count))
                    crv.AddPoint(Value + step_, 0)
                Next
            End If

            If Count = 0 Then
                'no data available
                minY = 0.0
                maxY = 0.0
            End If

            'StationID,PCode,Count,Non-Det,Exceed,Min...,Max...,Mean..., Non-calc
            _StatsText = String.Format("Station: {0}\nPCode: {1}\nCount: {2}\nNon-Calc: {3}\nNon-Det: {4}\nExceed: {5} ({10:N1}%)\nMin Value: {6:N3}\nMax Value: {7:N3}\nMean Value: {8:N3}\nNum Bins: {9}", {_StationID, _PCode, Count, Table.NumNonCalc, Table.NumNonDetect, Table.NumExceed, minY, maxY, sum / Math.Max(Count, 1), _NumIntervals, Table.NumExceed * 100 / Math.Max(Count, 1)})
            crv = Nothing
        End If
        _NeedsReload = False
    End Sub

    ''' <summary>
    ''' Doubles each single quote, so A'B becomes A''B inside the quoted SQL literal; Nothing is
    ''' returned unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function
End Class
