''' <summary>
''' Plots measured values across a channel at one date. GetData reads rows for one station and PCode
''' that have a LEW_Pct value and a Date_Time within half the time window on either side of the
''' chosen date. It plots LEW_Pct on X against the converted result on Y and fills summary
''' statistics on count, width range and value range. Non-calculated series are held to filled
''' symbols without lines. ComputeProfile collapses the plotted points into one mean per distinct X
''' position.
''' </summary>
<System.ComponentModel.DefaultProperty("StationID")> _
Friend Class clsSeriesWidthProfile
    Inherits clsSeries

    Friend Sub New(ByRef Zed As ZedGraph.ZedGraphControl)
        MyBase.New(Zed, modGraph.enumGraphType.Width)
        SymbolFill = True
    End Sub

    Friend Overrides Sub GetDefaultLabel()
        ' The label combines the station with the chosen date in the shared date format.
        Label = String.Format("{0} at {1}", _StationID, _DateTime.ToString(modCommon.MyDateTimeFormat))
    End Sub

    Public Overrides Property LineType() As clsSeries.enumLineType
        Get
            Return MyBase.LineType
        End Get
        Set(ByVal value As clsSeries.enumLineType)
            ' Non-calculated series always store None, so their points are never joined by lines.
            If IsCalc = True Then
                MyBase.LineType = value
            Else
                MyBase.LineType = clsSeries.enumLineType.None
            End If
        End Set
    End Property

    Public Overrides Property SymbolType() As clsSeries.enumSymbolType
        Get
            Return MyBase.SymbolType
        End Get
        Set(ByVal value As clsSeries.enumSymbolType)
            ' None becomes Circle for non-calculated series so their points stay visible.
            If value = clsSeries.enumSymbolType.None And IsCalc = False Then
                MyBase.SymbolType = clsSeries.enumSymbolType.Circle
            Else
                MyBase.SymbolType = value
            End If
        End Set
    End Property

    Friend Overrides Sub GetData()
        ' Calibration tables are not supported; returning here leaves _NeedsReload unchanged.
        If _Table.TableType = clsTable.enumTableType.Calibration Then
            'not supported
            Exit Sub
        End If

        MyBase.GetData()
        If _PCode <> "" Then
            Dim crv As ZedGraph.LineItem = ZedCurve
            crv.Clear()

            ' Categorical and Surrogate tables leave the curve cleared and empty, and exiting here
            ' also skips clearing _NeedsReload.
            Select Case _Table.TableType
                Case clsTable.enumTableType.Categorical,
                     clsTable.enumTableType.Surrogate
                    Exit Sub
                Case Else
            End Select

            Dim dblY As Double
            'loop once to get min/max values
            Dim sum As Double = 0.0
            Dim minY As Single = Single.MaxValue
            Dim maxY As Single = Single.MinValue
            Dim minX As Single = Single.MaxValue
            Dim maxX As Single = Single.MinValue
            ' The window is centred on the chosen date, with half its length on each side.
            ' Example: a 60-minute window around 12:00 selects 11:30 through 12:30, both ends
            ' included by BETWEEN.
            Dim MinDate As DateTime = _DateTime.AddMinutes(-_TimeWindowMin(_TimeWindow) / 2)
            Dim MaxDate As DateTime = _DateTime.AddMinutes(_TimeWindowMin(_TimeWindow) / 2)
            Dim sql As String = "SELECT LEW_Pct,RCode,Result FROM {0} WHERE " &
                                "Station_ID='{1}' AND PCode='{2}' AND " &
                                "LEW_Pct IS NOT NULL AND Date_Time BETWEEN {3} and {4}"
            ' Dates are rendered by the project database's DateTime method, and the station and
            ' PCode are quote-escaped by SqlText.
            Dim Reader As System.Data.Common.DbDataReader = _Table.WRDBProject.DB.ExecuteReader(sql,
                                                    {_Table.TableName, SqlText(_StationID), SqlText(_PCode),
                                                    _Table.WRDBProject.DB.DateTime(MinDate),
                                                    _Table.WRDBProject.DB.DateTime(MaxDate)})
            If Reader Is Nothing Then Exit Sub
            While Reader.Read
                'get data in Pct Area Units
                Dim X As Double = CDbl(Reader.GetValue(0))
                'Result
                If Table.GetResult(_StationID, _PCode, _DateTime, Reader.GetValue(1), Reader.GetValue(2), dblY) Then
                    crv.AddPoint(X, dblY)
                    sum += dblY
                    minY = Math.Min(minY, dblY)
                    maxY = Math.Max(maxY, dblY)
                    minX = Math.Min(minX, X)
                    maxX = Math.Max(maxX, X)
                End If
                Application.DoEvents()
            End While
            Reader.Close()
            Reader = Nothing


            ' The extremes are reset so an empty read reports zeros rather than the Single seeds.
            If crv.NPts = 0 Then
                'no data available
                minX = 0
                maxX = 0
                minY = 0
                maxY = 0
            End If

            'Station ID, Date/Time, PCode, 
            _StatsText = String.Format("Station: {0}\nPCode: {1}\nDate: {2}\nCount: {3}\nNon-Calc: {4}\nNon-Det: {5}\nExceed: {6} ({12:N1}%)\nMin Width: {7:N2}\nMax Width: {8:N2}\nMin Value: {9:N3}\nMax Value: {10:N3}\nMean Value: {11:N3}", {_StationID, _PCode, _DateTime.ToString(modCommon.MyDateTimeFormat), crv.NPts, Table.NumNonCalc, Table.NumNonDetect, Table.NumExceed, minX, maxX, minY, maxY, sum / Math.Max(crv.NPts, 1), Table.NumExceed * 100 / Math.Max(crv.NPts, 1)})
            crv = Nothing
        End If 'pcode <> ""
        _NeedsReload = False
    End Sub

    ''' <summary>
    ''' Doubles single quotes for use inside quoted SQL literals; Nothing is returned as is.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Groups the points of ZedCurve by exact X value, averages their Y values and appends the
    ''' means to crv in ascending X order. Example: points (10,2), (10,4) and (20,5) give (10,3) and
    ''' (20,5). Any exception is reported through ErrorMsg rather than thrown.
    ''' </summary>
    Private Sub ComputeProfile(ByRef crv As ZedGraph.LineItem)
        Try
            '---------------------------------------------------------
            'compute averages for width profile
            Dim ZC As ZedGraph.LineItem = ZedCurve
            Dim SumProf As New SortedDictionary(Of Double, Double)
            Dim CntProf As New SortedDictionary(Of Double, Integer)
            For i As Integer = 0 To ZC.NPts - 1
                Dim Pt As ZedGraph.PointPair = ZC.Points(i)
                If SumProf.ContainsKey(Pt.X) = False Then
                    SumProf.Add(Pt.X, 0)
                    CntProf.Add(Pt.X, 0)
                End If
                SumProf(Pt.X) += Pt.Y
                CntProf(Pt.X) += 1
                Pt = Nothing
                Application.DoEvents()
            Next
            For Each Key As Double In SumProf.Keys
                crv.AddPoint(Key, SumProf(Key) / CntProf(Key))
            Next
            ZC = Nothing
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub


End Class
