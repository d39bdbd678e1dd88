Imports System.Globalization
Imports WRDB.IniFile
Imports HTMLBuilder

''' <summary>
''' A calibration data set: measured and simulated tables and, per branch, aggregate stations whose
''' aggregate parameters each gather measured and simulated station IDs and PCodes. GetData averages
''' the gathered results per aggregation interval; CalcStats and CreateReport compare the two.
''' </summary>
Public Class clsCalibration

    ''' <summary>
    ''' Selects which table and which of the aggregate parameter's station/PCode lists GetData
    ''' reads; only Simulated data is weighted.
    ''' </summary>
    Public Enum enumDataType
        Measured
        Simulated
    End Enum

    ''' <summary>Positions of the time aggregation list ("None", "1 Hour", "1 Day", "1 Week", "1 Month")</summary>
    Public Enum enumTimeAgg
        All = 0
        _1_Hour = 1
        _1_Day = 2
        _1_Week = 3
        _1_Month = 4
        ''' <summary>
        ''' The aliases share the values of the longer names, so IntervalStart and the saved integer
        ''' treat _1_Hr and _1_Hour alike.
        ''' </summary>
        _1_Hr = _1_Hour
        _1_Wk = _1_Week
        _1_Mo = _1_Month
    End Enum

    ''' <summary>Count, mean and the 5th to 95th percentiles in steps of 5 (19 values)</summary>
    Public Structure structStats
        Dim Count As Integer
        Dim Mean As Double
        ''' <summary>
        ''' Filled by modProbability.CalcStats, then read only through PercentileLo and PercentileHi
        ''' by slot index (slot 0 = 5th, slot 18 = 95th).
        ''' </summary>
        Dim Percentiles() As Double
    End Structure

    ''' <summary>
    ''' Marks layout strings as calibration references; TryParseCalibrationString rejects any text
    ''' not starting with it.
    ''' </summary>
    Private Const CalibPrefix As String = "Calibration Stats...: "

    Public Property Name As String
    Friend Property dictBranches As New Dictionary(Of String, clsBranch)
    Public Property MinDate As Date = Now.Date
    Public Property MaxDate As Date = Now.Date
    Public Property TimeAggregation As enumTimeAgg = enumTimeAgg.All
    ''' <summary>Position of the percentile list: 0 = 5% and 95%, 1 = 10% and 90%, 2 = 20% and 80%</summary>
    Public Property PreferredPercentiles As Integer = 1
    ''' <summary>Simulated parameter whose values weight the averaging of simulated results ("" = none)</summary>
    Public Property WeightingParameter As String = ""
    Public Property AutoSeriesPrefix As Boolean = True
    Public Property SeriesPrefix As String = ""
    Public Property LegendSuffixMeasured As String = "Measured"
    Public Property LegendSuffixSimulated As String = "Simulated"

    ''' <summary>
    ''' Cached table references; the getters fill them lazily from the stored names.
    ''' </summary>
    Private _tblMeasured As clsTable, _tblSimulated As clsTable
    'names of the tables read by LoadSettings; the open tables of these names are used once loaded
    Private _tblMeasuredName As String = "", _tblSimulatedName As String = ""

    Public Sub New(ByVal CalibName As String)
        Name = CalibName
    End Sub

    Public Property tblMeasured As clsTable
        Get
            ' A table that is not open yet stays Nothing and is looked up again on the next get,
            ' so the name can be resolved later; setting Nothing also forces a new lookup by the
            ' stored name.
            If _tblMeasured Is Nothing Then _tblMeasured = FindTable(_tblMeasuredName)
            Return _tblMeasured
        End Get
        Set(ByVal value As clsTable)
            _tblMeasured = value
        End Set
    End Property

    Public Property tblSimulated As clsTable
        Get
            If _tblSimulated Is Nothing Then _tblSimulated = FindTable(_tblSimulatedName)
            Return _tblSimulated
        End Get
        Set(ByVal value As clsTable)
            _tblSimulated = value
        End Set
    End Property

    Private Shared Function FindTable(ByVal TableName As String) As clsTable
        ' An empty name or no open tables gives Nothing, which GetData treats as "no data".
        If TableName = "" OrElse OpenTables Is Nothing Then Return Nothing
        For Each t As clsTable In OpenTables
            ' Calibration tables are skipped so a calibration cannot use itself as its data
            ' source; the first matching name wins.
            If t.TableType <> clsTable.enumTableType.Calibration AndAlso t.TableName = TableName Then Return t
        Next
        Return Nothing
    End Function

    ''' <summary>Deep copy (branches, stations and parameters are cloned; the tables are shared)</summary>
    Public Function Clone() As clsCalibration
        ' MemberwiseClone copies every field, including the table references, cached names and
        ' settings, so both objects share the same clsTable instances.
        Dim c As clsCalibration = DirectCast(MemberwiseClone(), clsCalibration)
        ' A new dictionary is needed because the copied field still points at the original's
        ' dictionary; without it, editing the clone's branches would change the original.
        c.dictBranches = New Dictionary(Of String, clsBranch)
        For Each kvp As KeyValuePair(Of String, clsBranch) In dictBranches
            c.dictBranches.Add(kvp.Key, kvp.Value.Clone)
        Next
        Return c
    End Function

#Region "Data"

    ''' <summary>The aggregate parameter of an aggregate station (first branch that has it), or Nothing</summary>
    Friend Function GetParameter(ByVal Station As String, ByVal Parameter As String) As clsParameter
        ' Branches are searched in dictionary order, so if two branches hold a station of the same
        ' name, the first one with the parameter is used.
        For Each Branch As clsBranch In dictBranches.Values
            If Branch.dictStations.ContainsKey(Station) AndAlso Branch.dictStations(Station).dictParameters.ContainsKey(Parameter) Then
                Return Branch.dictStations(Station).dictParameters(Parameter)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Results of an aggregate station and parameter between MinDate and MaxDate (and the
    ''' parameter's depth range): column 0 the date, column 1 the value. All results of the
    ''' gathered station IDs and PCodes in one aggregation interval (or at one time, with no
    ''' aggregation) are averaged; simulated results are weighted by the WeightingParameter's values.
    ''' </summary>
    Public Function GetData(ByVal Station As String, ByVal Parameter As String, ByVal DataType As enumDataType) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Date_Time", GetType(Date))
        dt.Columns.Add("Result", GetType(Double))
        Dim Parm As clsParameter = GetParameter(Station, Parameter)
        ' Reading the property (not the field) triggers the lazy lookup of a table loaded by name.
        Dim tbl As clsTable = If(DataType = enumDataType.Measured, tblMeasured, tblSimulated)
        If Parm Is Nothing OrElse tbl Is Nothing Then Return dt

        Dim Stations As List(Of String) = If(DataType = enumDataType.Measured, Parm.lstStationsMeas, Parm.lstStationsSim)
        Dim PCodes As List(Of String) = If(DataType = enumDataType.Measured, Parm.lstParametersMeas, Parm.lstParametersSim)
        ' The weighting parameter is read from the same station and table as the results, so it
        ' only applies to simulated data.
        Dim Weighted As Boolean = DataType = enumDataType.Simulated AndAlso WeightingParameter <> ""
        ' SortedDictionary keeps the output rows in time order. Each interval accumulates across
        ' all stations and PCodes, e.g. values 2 and 4 with weights 1 and 3 give (2 + 12) / 4 =
        ' 3.5.
        Dim Sums As New SortedDictionary(Of Date, Double()) 'interval start -> {sum of weight*value, sum of weights}

        For Each sta As String In Stations
            ' Weights are rebuilt per station because each station has its own weighting series.
            Dim Weights As New Dictionary(Of Date, Double)
            If Weighted Then
                Dim dtW As DataTable = tbl.GetResults(sta, WeightingParameter, MinDate, MaxDate, Parm.MinDepth, Parm.MaxDepth)
                If dtW IsNot Nothing Then
                    For Each r As DataRow In dtW.Rows
                        ' Weights are keyed by exact timestamp; a later row at the same time
                        ' overwrites an earlier one.
                        Weights(CDate(r(0))) = CDbl(r(1))
                    Next
                End If
            End If
            For Each pcode As String In PCodes
                Dim dtR As DataTable = tbl.GetResults(sta, pcode, MinDate, MaxDate, Parm.MinDepth, Parm.MaxDepth)
                If dtR Is Nothing Then Continue For
                For Each r As DataRow In dtR.Rows
                    Dim t As Date = CDate(r(0))
                    Dim w As Double = 1
                    ' A result with no weight at exactly its time counts with weight 1, as if
                    ' unweighted.
                    If Weighted AndAlso Weights.ContainsKey(t) Then w = Weights(t)
                    ' Grouping happens here: with no aggregation the key is the time itself, so
                    ' only results at identical times are averaged.
                    Dim Key As Date = IntervalStart(t)
                    If Not Sums.ContainsKey(Key) Then Sums.Add(Key, New Double() {0, 0})
                    Sums(Key)(0) += w * CDbl(r(1))
                    Sums(Key)(1) += w
                Next
            Next
        Next
        For Each kvp As KeyValuePair(Of Date, Double()) In Sums
            ' Intervals whose weights sum to zero are dropped rather than divided by zero.
            If kvp.Value(1) <> 0 Then dt.Rows.Add(kvp.Key, kvp.Value(0) / kvp.Value(1))
        Next
        Return dt
    End Function

    ''' <summary>Start of the aggregation interval holding t (weeks start on Sunday)</summary>
    Friend Function IntervalStart(ByVal t As Date) As Date
        Select Case TimeAggregation
            ' Truncates minutes and seconds, e.g. 14:37 becomes 14:00 on the same day.
            Case enumTimeAgg._1_Hour : Return New Date(t.Year, t.Month, t.Day, t.Hour, 0, 0)
            Case enumTimeAgg._1_Day : Return t.Date
            ' DayOfWeek counts Sunday as 0, so a Wednesday (3) moves back three days to its
            ' Sunday.
            Case enumTimeAgg._1_Week : Return t.Date.AddDays(-CInt(t.DayOfWeek))
            Case enumTimeAgg._1_Month : Return New Date(t.Year, t.Month, 1)
            ' "All" (no aggregation) keeps the exact time, so measured and simulated results pair
            ' only when their timestamps match.
            Case Else : Return t
        End Select
    End Function

#End Region

#Region "Statistics"

    ''' <summary>
    ''' Stats(0) for the measured, Stats(1) for the simulated results; nMissMeas counts measured
    ''' times with no simulated result, nMissSim simulated times with no measured result.
    ''' </summary>
    Public Sub CalcStats(ByVal dtMeas As DataTable, ByVal dtSim As DataTable, ByRef Stats() As structStats, ByRef nMissMeas As Integer, ByRef nMissSim As Double)
        ReDim Stats(1)
        ' The time sets serve only to count unpaired times; the HashSet counts a repeated time
        ' once.
        Dim Times(1) As HashSet(Of Date)
        For i As Integer = 0 To 1
            Dim dt As DataTable = If(i = 0, dtMeas, dtSim)
            Dim Values As New List(Of Double)
            Times(i) = New HashSet(Of Date)
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    Values.Add(CDbl(r(1)))
                    Times(i).Add(CDate(r(0)))
                Next
            End If
            Stats(i).Count = Values.Count
            ' Guards Enumerable.Average, which throws on an empty sequence; an empty data set
            ' reports a mean of 0.
            Stats(i).Mean = If(Values.Count = 0, 0, Values.Average)
            modProbability.CalcStats(Values.ToArray, Stats(i).Percentiles)
        Next
        ' A time is unpaired when it is absent from the other set, e.g. measured {1, 2, 3} and
        ' simulated {2, 3, 4} give 1 each way.
        nMissMeas = Times(0).Where(Function(t) Not Times(1).Contains(t)).Count
        nMissSim = Times(1).Where(Function(t) Not Times(0).Contains(t)).Count
    End Sub

    Private Function PercentileIndex(ByVal Hi As Boolean) As Integer
        ' PreferredPercentiles is clamped to 0..2 and mapped through Choose to slot 0, 1 or 3 (5%,
        ' 10%, 20%).
        Dim Lo As Integer = Choose(Math.Max(0, Math.Min(2, PreferredPercentiles)) + 1, 0, 1, 3) 'slots of 5%, 10%, 20%
        ' Mirrors the low slot across the 19 slots, e.g. 1 (10%) gives 17 (90%) and 3 (20%) gives
        ' 15 (80%).
        Return If(Hi, 18 - Lo, Lo)
    End Function

    Public ReadOnly Property PercentileStringLo As String
        Get
            ' Slot index to percent: slot 1 gives (1 + 1) * 5 = 10, shown as "10th".
            Return ((PercentileIndex(False) + 1) * 5).ToString & "th"
        End Get
    End Property

    Public ReadOnly Property PercentileStringHi As String
        Get
            Return ((PercentileIndex(True) + 1) * 5).ToString & "th"
        End Get
    End Property

    Public Function PercentileLo(ByVal Percentiles() As Double) As Double
        Return Percentiles(PercentileIndex(False))
    End Function

    Public Function PercentileHi(ByVal Percentiles() As Double) As Double
        Return Percentiles(PercentileIndex(True))
    End Function

    ''' <summary>
    ''' HTML report for an aggregate station and parameter: count, mean, min, max and preferred
    ''' percentiles of both data sets, then the errors (simulated - measured) of the values paired
    ''' by time: mean error, absolute mean error, RMS error and relative error (sum of absolute
    ''' errors over sum of measured values).
    ''' </summary>
    Public Function CreateReport(ByVal Station As String, ByVal Parameter As String, ByVal FontSize As clsHTMLBuilder.enumFontSize) As String
        Dim html As New clsHTMLBuilder(FontSize)
        'the report form's "(All Stations--Long Report)": every aggregate station with the parameter
        If Station.StartsWith("(All") Then
            ' Every station in every branch that has the parameter is appended in dictionary
            ' order, each with its own heading.
            For Each Branch As clsBranch In dictBranches.Values
                For Each Sta As clsStation In Branch.dictStations.Values
                    If Sta.dictParameters.ContainsKey(Parameter) Then AppendReport(html, Sta.Name, Parameter)
                Next
            Next
        Else
            AppendReport(html, Station, Parameter)
        End If
        Return html.ToString
    End Function

    Private Sub AppendReport(ByVal html As clsHTMLBuilder, ByVal Station As String, ByVal Parameter As String)
        ' Both data sets come from GetData with the same aggregation, so their interval keys line
        ' up for the pairing below.
        Dim dtMeas As DataTable = GetData(Station, Parameter, enumDataType.Measured)
        Dim dtSim As DataTable = GetData(Station, Parameter, enumDataType.Simulated)
        Dim Stats() As structStats = Nothing, nMissMeas As Integer, nMissSim As Double
        CalcStats(dtMeas, dtSim, Stats, nMissMeas, nMissSim)

        html.AppendHeading(String.Format("{0}: {1} at {2}", Name, Parameter, Station))
        html.AppendParagraph(String.Format("{0} to {1}", MinDate.ToString(MyDateTimeFormat), MaxDate.ToString(MyDateTimeFormat)))
        Dim Rows As New List(Of String())
        ' Aggregate without a seed throws on an empty sequence, so empty tables show a blank cell
        ' instead of a number.
        Dim MinMax = Function(dt As DataTable, IsMax As Boolean) If(dt.Rows.Count = 0, "", (From r As DataRow In dt.Rows Select CDbl(r(1))).Aggregate(Function(a, b) If(IsMax, Math.Max(a, b), Math.Min(a, b))).ToString("N3"))
        Rows.Add({"Count", Stats(0).Count.ToString, Stats(1).Count.ToString})
        Rows.Add({"Unpaired", nMissMeas.ToString, nMissSim.ToString})
        Rows.Add({"Mean", Stats(0).Mean.ToString("N3"), Stats(1).Mean.ToString("N3")})
        Rows.Add({"Minimum", MinMax(dtMeas, False), MinMax(dtSim, False)})
        Rows.Add({"Maximum", MinMax(dtMeas, True), MinMax(dtSim, True)})
        Rows.Add({PercentileStringLo & " Percentile", PercentileLo(Stats(0).Percentiles).ToString("N3"), PercentileLo(Stats(1).Percentiles).ToString("N3")})
        Rows.Add({PercentileStringHi & " Percentile", PercentileHi(Stats(0).Percentiles).ToString("N3"), PercentileHi(Stats(1).Percentiles).ToString("N3")})
        html.AppendTable({"Statistic", LegendSuffixMeasured, LegendSuffixSimulated}, Rows)

        Dim Errors As New List(Of Double), SumMeas As Double = 0
        Dim Sim As New Dictionary(Of Date, Double)
        ' GetData always returns a table, so no Nothing check is needed; it also yields one row
        ' per time, so no key is overwritten.
        For Each r As DataRow In dtSim.Rows
            Sim(CDate(r(0))) = CDbl(r(1))
        Next
        For Each r As DataRow In dtMeas.Rows
            ' Pairs only on exact time equality; unpaired measured values add to neither the
            ' errors nor SumMeas.
            If Sim.ContainsKey(CDate(r(0))) Then
                Errors.Add(Sim(CDate(r(0))) - CDbl(r(1)))
                ' Only paired measured values enter the denominator of the relative error.
                SumMeas += CDbl(r(1))
            End If
        Next
        Rows = New List(Of String())
        Rows.Add({"Number of Pairs", Errors.Count.ToString})
        If Errors.Count > 0 Then
            Rows.Add({"Mean Error", Errors.Average.ToString("N3")})
            Rows.Add({"Absolute Mean Error", Errors.Average(Function(e) Math.Abs(e)).ToString("N3")})
            ' Root of the mean squared error, e.g. errors -1 and 3 give sqrt((1 + 9) / 2) = 2.236.
            Rows.Add({"RMS Error", Math.Sqrt(Errors.Average(Function(e) e * e)).ToString("N3")})
            ' Skipped when the paired measured values sum to zero; e.g. errors -1 and 3 against
            ' measured 10 and 20 give 4 / 30 * 100 = 13.3.
            If SumMeas <> 0 Then Rows.Add({"Relative Error (%)", (Errors.Sum(Function(e) Math.Abs(e)) / SumMeas * 100).ToString("N1")})
        End If
        html.AppendTable({"Paired Statistic", "Value"}, Rows)
    End Sub

#End Region

#Region "Settings and layout strings"

    Public Shared Function GetCalibrationString(ByVal Calibration As String, ByVal Branch As String, ByVal Station As String, ByVal Parameter As String) As String
        ' Fields are joined with "|", so a field that contains "|" cannot be read back by
        ' TryParseCalibrationString.
        Return CalibPrefix & String.Join("|", {Calibration, Branch, Station, Parameter})
    End Function

    ''' <summary>Reads a string made by GetCalibrationString; False (arguments unchanged) for any other text</summary>
    Public Shared Function TryParseCalibrationString(ByVal s As String, ByRef Calibration As String, ByRef Branch As String, ByRef Station As String, ByRef Parameter As String) As Boolean
        If s Is Nothing OrElse Not s.StartsWith(CalibPrefix) Then Return False
        Dim Parts() As String = s.Substring(CalibPrefix.Length).Split("|"c)
        ' Exactly four fields are required; extra separators inside a name make the count differ
        ' and the parse fail.
        If Parts.Length <> 4 Then Return False
        Calibration = Parts(0) : Branch = Parts(1) : Station = Parts(2) : Parameter = Parts(3)
        Return True
    End Function

    Public Sub SaveSettings(ByVal ini As clsIniFile, ByVal Section As String)
        ' Invariant culture with "s" dates and "R" numbers lets LoadSettings parse the values back
        ' exactly on any locale.
        Dim ic As CultureInfo = CultureInfo.InvariantCulture
        With ini
            .SetKeyText(Section, "CalibName", Name, "")
            ' Only the table name is stored; LoadSettings restores the reference lazily through
            ' FindTable.
            .SetKeyText(Section, "CalibTblMeasured", If(tblMeasured Is Nothing, "", tblMeasured.TableName), "")
            .SetKeyText(Section, "CalibTblSimulated", If(tblSimulated Is Nothing, "", tblSimulated.TableName), "")
            .SetKeyText(Section, "CalibMinDate", MinDate.ToString("s", ic), "")
            .SetKeyText(Section, "CalibMaxDate", MaxDate.ToString("s", ic), "")
            .SetKeyText(Section, "CalibTimeAgg", CInt(TimeAggregation).ToString, "")
            .SetKeyText(Section, "CalibPercentiles", PreferredPercentiles.ToString, "")
            .SetKeyText(Section, "CalibWeighting", WeightingParameter, "")
            .SetKeyText(Section, "CalibAutoPrefix", AutoSeriesPrefix.ToString, "")
            .SetKeyText(Section, "CalibPrefix", SeriesPrefix, "")
            .SetKeyText(Section, "CalibSuffixMeas", LegendSuffixMeasured, "")
            .SetKeyText(Section, "CalibSuffixSim", LegendSuffixSimulated, "")
            ' Counts are written before the items so LoadSettings knows how many indexed keys to
            ' read; keys are numbered by position, not by name.
            .SetKeyText(Section, "CalibNumBranches", dictBranches.Count.ToString, "")
            Dim b As Integer = 0
            For Each Branch As clsBranch In dictBranches.Values
                Dim kb As String = "CalibBranch" & b
                .SetKeyText(Section, kb, Branch.Name, "")
                .SetKeyText(Section, kb & "NumStations", Branch.dictStations.Count.ToString, "")
                Dim s As Integer = 0
                For Each Sta As clsStation In Branch.dictStations.Values
                    Dim ks As String = kb & "Station" & s
                    ' Station record is "name|length"; LoadSettings splits it on "|".
                    .SetKeyText(Section, ks, Sta.Name & "|" & Sta.Length.ToString("R", ic), "")
                    .SetKeyText(Section, ks & "NumParms", Sta.dictParameters.Count.ToString, "")
                    Dim p As Integer = 0
                    For Each Parm As clsParameter In Sta.dictParameters.Values
                        ' Seven "|" fields: name, min depth, max depth, then the four lists joined
                        ' with ";". Unbounded depths (Double.MinValue/MaxValue) survive because
                        ' "R" round-trips them.
                        .SetKeyText(Section, ks & "Parm" & p, String.Join("|", {Parm.Name, Parm.MinDepth.ToString("R", ic), Parm.MaxDepth.ToString("R", ic),
                            String.Join(";", Parm.lstStationsMeas), String.Join(";", Parm.lstParametersMeas),
                            String.Join(";", Parm.lstStationsSim), String.Join(";", Parm.lstParametersSim)}), "")
                        p += 1
                    Next
                    s += 1
                Next
                b += 1
            Next
        End With
    End Sub

    Public Sub LoadSettings(ByVal ini As clsIniFile, ByVal Section As String)
        Dim ic As CultureInfo = CultureInfo.InvariantCulture
        ' Empty entries are removed, so an empty saved list becomes an empty list rather than one
        ' blank item.
        Dim ToList = Function(s As String) New List(Of String)(s.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries))
        With ini
            Name = .GetKeyText(Section, "CalibName", Name)
            ' Clears the cached tables so the getters look up the newly loaded names instead of
            ' keeping the old tables.
            _tblMeasured = Nothing : _tblSimulated = Nothing
            _tblMeasuredName = .GetKeyText(Section, "CalibTblMeasured", "")
            _tblSimulatedName = .GetKeyText(Section, "CalibTblSimulated", "")
            ' A missing key falls back to the current value in the same "s" format, leaving it
            ' unchanged.
            MinDate = Date.Parse(.GetKeyText(Section, "CalibMinDate", MinDate.ToString("s", ic)), ic)
            MaxDate = Date.Parse(.GetKeyText(Section, "CalibMaxDate", MaxDate.ToString("s", ic)), ic)
            TimeAggregation = CInt(.GetKeyText(Section, "CalibTimeAgg", "0"))
            PreferredPercentiles = CInt(.GetKeyText(Section, "CalibPercentiles", "1"))
            WeightingParameter = .GetKeyText(Section, "CalibWeighting", "")
            AutoSeriesPrefix = CBool(.GetKeyText(Section, "CalibAutoPrefix", "True"))
            SeriesPrefix = .GetKeyText(Section, "CalibPrefix", "")
            LegendSuffixMeasured = .GetKeyText(Section, "CalibSuffixMeas", LegendSuffixMeasured)
            LegendSuffixSimulated = .GetKeyText(Section, "CalibSuffixSim", LegendSuffixSimulated)
            ' The branch tree is rebuilt from scratch, replacing whatever was defined before.
            dictBranches.Clear()
            For b As Integer = 0 To CInt(.GetKeyText(Section, "CalibNumBranches", "0")) - 1
                Dim kb As String = "CalibBranch" & b
                Dim Branch As New clsBranch(.GetKeyText(Section, kb, ""))
                For s As Integer = 0 To CInt(.GetKeyText(Section, kb & "NumStations", "0")) - 1
                    Dim ks As String = kb & "Station" & s
                    ' The default "|0" keeps the split at two fields, so a missing station key
                    ' yields an empty name and length 0.
                    Dim f() As String = .GetKeyText(Section, ks, "|0").Split("|"c)
                    Dim Sta As New clsStation(f(0))
                    Sta.Length = Double.Parse(f(1), ic)
                    For p As Integer = 0 To CInt(.GetKeyText(Section, ks & "NumParms", "0")) - 1
                        f = .GetKeyText(Section, ks & "Parm" & p, "").Split("|"c)
                        ' Records with fewer than seven fields are skipped rather than failing on
                        ' a missing index.
                        If f.Length < 7 Then Continue For
                        Dim Parm As New clsParameter(f(0))
                        Parm.MinDepth = Double.Parse(f(1), ic)
                        Parm.MaxDepth = Double.Parse(f(2), ic)
                        Parm.lstStationsMeas = ToList(f(3))
                        Parm.lstParametersMeas = ToList(f(4))
                        Parm.lstStationsSim = ToList(f(5))
                        Parm.lstParametersSim = ToList(f(6))
                        ' Assignment by name means a later record with a duplicate name replaces
                        ' the earlier one; the same holds for stations and branches below.
                        Sta.dictParameters(Parm.Name) = Parm
                    Next
                    Branch.dictStations(Sta.Name) = Sta
                Next
                dictBranches(Branch.Name) = Branch
            Next
        End With
    End Sub

#End Region

End Class
