Imports System.IO
Imports Xunit
Imports WRDB.Graph

''' <summary>The graph program's jobs on a data file made here: tables, graph tabs, calibration statistics.</summary>
Public Class GraphTests

    ''' <summary>A folder with Data.csv: DO at station S1 (measured) and S2 (simulated), in WRDB import columns.</summary>
    Private Shared Function MakeDataFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbgraph_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllLines(Path.Combine(dir, "Data.csv"), {
            "Station_ID,PCode,Date_Time,Result,RCode",
            "S1,DO,2020-01-01 06:00,6,", "S1,DO,2020-01-01 18:00,8,", "S1,DO,2020-01-02 12:00,5,",
            "S2,DO,2020-01-01 00:00,7.5,", "S2,DO,2020-01-02 00:00,6,", "S2,DO,2020-01-02 12:00,4,", "S2,DO,2020-01-03 00:00,9,"})
        Return dir
    End Function

    Private Shared Function OpenTable(ByVal dir As String) As clsTable
        Dim tbl As New clsTable("", True)
        Assert.True(tbl.CreateDatabaseTable(dir & "\", "Data.csv"))
        Return tbl
    End Function

    ''' <summary>A table opened from a file and drawn as a time series in the graph window's active tab.</summary>
    <Fact>
    Public Sub TimeSeriesFromTableIsDrawn()
        Dim tbl As clsTable = OpenTable(MakeDataFolder())
        Dim f As New frmGraph
        GraphForm = f 'as the program's start does
        Try
            f.Show()
            Application.DoEvents()
            OpenTables.Add(tbl)
            Dim tab As clsGraphTab = ActiveGraphTab()
            Assert.Equal(enumGraphType.TimeSeries, tab.GraphType)
            Assert.True(tab.AddSeries(tbl, "S1", "DO", Nothing, enumTimeWindow.All, "S1", "DO", "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True))
            tab.Refresh()
            Dim crv As ZedGraph.CurveItem = tab.Zed.GraphPane.CurveList(0)
            Assert.Equal(3, crv.NPts)
            Assert.Equal(#1/1/2020 6:00:00 PM#.ToOADate, crv.Points(1).X)
            Assert.Equal(5.0, crv.Points(2).Y)
            Assert.Equal(ZedGraph.AxisType.Date, tab.Zed.GraphPane.XAxis.Type)
            Using bmp As Bitmap = tab.Zed.GraphPane.GetImage()
                Assert.True(bmp.Width > 0)
            End Using
            'the time window menu position is the enumTimeWindow value, which indexes the series' window lengths
            Assert.Equal("1 Day", f.mnuGraphTimeWindow.DropDownItems(enumTimeWindow._1_Day).Text)
            Dim WindowMin() As Double = GetType(clsSeries).GetField("_TimeWindowMin", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(tab.Series(0))
            Assert.Equal(1440.0, WindowMin(enumTimeWindow._1_Day))
            Assert.Equal(60.0, WindowMin(enumTimeWindow._1_Hour))
            Assert.Equal("All", f.mnuGraphTimeWindow.DropDownItems(enumTimeWindow.All).Text)
            'every menu position is a named window (the series grid shows the name)
            Assert.Equal(f.mnuGraphTimeWindow.DropDownItems.Count, WindowMin.Length)
            For i As Integer = 0 To WindowMin.Length - 1
                Assert.NotNull([Enum].GetName(GetType(enumTimeWindow), i))
            Next
        Finally
            OpenTables.Clear()
            f.Dispose()
            GraphForm = Nothing
        End Try
    End Sub

    ''' <summary>A calibration averages measured and simulated results per day and compares them.</summary>
    <Fact>
    Public Sub CalibrationDailyMeansAndReport()
        Dim tbl As clsTable = OpenTable(MakeDataFolder())
        Dim c As New clsCalibration("Calib")
        c.tblMeasured = tbl : c.tblSimulated = tbl
        c.MinDate = #1/1/2020# : c.MaxDate = #1/31/2020#
        c.TimeAggregation = clsCalibration.enumTimeAgg._1_Day
        Dim p As New clsParameter("Oxygen")
        p.lstStationsMeas.Add("S1") : p.lstParametersMeas.Add("DO")
        p.lstStationsSim.Add("S2") : p.lstParametersSim.Add("DO")
        Dim sta As New clsStation("Site") : sta.dictParameters.Add(p.Name, p)
        Dim br As New clsBranch("Main") : br.dictStations.Add(sta.Name, sta)
        c.dictBranches.Add(br.Name, br)

        Dim meas As DataTable = c.GetData("Site", "Oxygen", clsCalibration.enumDataType.Measured)
        Dim sim As DataTable = c.GetData("Site", "Oxygen", clsCalibration.enumDataType.Simulated)
        'daily means: measured 1/1 (6+8)/2 = 7, 1/2 5; simulated 1/1 7.5, 1/2 (6+4)/2 = 5, 1/3 9
        Assert.Equal({#1/1/2020#, #1/2/2020#}, meas.Rows.Cast(Of DataRow).Select(Function(r) CDate(r(0))).ToArray)
        Assert.Equal({7.0, 5.0}, meas.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r(1))).ToArray)
        Assert.Equal({7.5, 5.0, 9.0}, sim.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r(1))).ToArray)

        Dim Stats() As clsCalibration.structStats = Nothing, nMissMeas As Integer, nMissSim As Double
        c.CalcStats(meas, sim, Stats, nMissMeas, nMissSim)
        Assert.Equal(2, Stats(0).Count) : Assert.Equal(6.0, Stats(0).Mean)
        Assert.Equal(3, Stats(1).Count) : Assert.Equal(7.1666666666666661, Stats(1).Mean, 10)
        Assert.Equal(0, nMissMeas) : Assert.Equal(1.0, nMissSim)

        'paired errors (sim - meas): 0.5 and 0 -> mean 0.25, RMS sqrt(0.125) = 0.354, relative 0.5/12 = 4.2%
        Dim html As String = c.CreateReport("Site", "Oxygen", HTMLBuilder.clsHTMLBuilder.enumFontSize.Normal)
        Assert.Contains("<td>Mean Error</td><td align=""right"">0.250</td>", html)
        Assert.Contains("<td>RMS Error</td><td align=""right"">0.354</td>", html)
        Assert.Contains("<td>Relative Error (%)</td><td align=""right"">4.2</td>", html)
    End Sub

    ''' <summary>A calibration saved in a graph file comes back whole, its tables found among the open tables by name.</summary>
    <Fact>
    Public Sub CalibrationSettingsRoundTrip()
        Dim tbl As clsTable = OpenTable(MakeDataFolder())
        Dim c As New clsCalibration("Calib")
        c.tblMeasured = tbl : c.tblSimulated = tbl
        c.MinDate = #3/1/2020 6:30:00 AM# : c.MaxDate = #4/1/2020#
        c.TimeAggregation = clsCalibration.enumTimeAgg._1_Week : c.PreferredPercentiles = 2 : c.LegendSuffixMeasured = "Obs"
        Dim p As New clsParameter("Oxygen") With {.MinDepth = 0.5}
        p.lstStationsMeas.AddRange({"S1", "S3"}) : p.lstParametersSim.Add("DO")
        Dim sta As New clsStation("Site") With {.Length = 2.25}
        sta.dictParameters.Add(p.Name, p)
        Dim br As New clsBranch("Main") : br.dictStations.Add(sta.Name, sta)
        c.dictBranches.Add(br.Name, br)
        Dim FileName As String = Path.Combine(MakeDataFolder(), "Group.graph")
        Dim ini As New WRDB.IniFile.clsIniFile(FileName, True)
        c.SaveSettings(ini, "Table0")
        ini.Save()

        OpenTables = New List(Of clsTable) From {tbl}
        Try
            Dim c2 As New clsCalibration("")
            c2.LoadSettings(New WRDB.IniFile.clsIniFile(FileName, False), "Table0")
            Assert.Equal("Calib", c2.Name)
            Assert.Same(tbl, c2.tblMeasured)
            Assert.Equal(#3/1/2020 6:30:00 AM#, c2.MinDate)
            Assert.Equal(clsCalibration.enumTimeAgg._1_Week, c2.TimeAggregation)
            Assert.Equal({"20th", "Obs"}, {c2.PercentileStringLo, c2.LegendSuffixMeasured})
            Dim p2 As clsParameter = c2.GetParameter("Site", "Oxygen")
            Assert.Equal({"S1", "S3"}, p2.lstStationsMeas.ToArray)
            Assert.Equal({"DO"}, p2.lstParametersSim.ToArray)
            Assert.Empty(p2.lstStationsSim)
            Assert.Equal({0.5, Double.MaxValue}, {p2.MinDepth, p2.MaxDepth})
            Assert.Equal(2.25, c2.dictBranches("Main").dictStations("Site").Length)
        Finally
            OpenTables = Nothing
        End Try
    End Sub

    ''' <summary>Preferred percentiles pick the 5/95, 10/90 or 20/80 slots of the 5%-step percentiles (position p(n+1)/100).</summary>
    <Fact>
    Public Sub CalibrationPercentiles()
        Dim dt As New DataTable
        dt.Columns.Add("Date_Time", GetType(Date)) : dt.Columns.Add("Result", GetType(Double))
        For i As Integer = 1 To 19
            dt.Rows.Add(#1/1/2020#.AddDays(i), CDbl(i))
        Next
        Dim c As New clsCalibration("c")
        Dim Stats() As clsCalibration.structStats = Nothing, nMissMeas As Integer, nMissSim As Double
        c.CalcStats(dt, dt, Stats, nMissMeas, nMissSim)
        Assert.Equal(10.0, Stats(0).Mean)
        c.PreferredPercentiles = 0
        Assert.Equal({"5th", "95th"}, {c.PercentileStringLo, c.PercentileStringHi})
        Assert.Equal({1.0, 19.0}, {c.PercentileLo(Stats(0).Percentiles), c.PercentileHi(Stats(0).Percentiles)})
        c.PreferredPercentiles = 1
        Assert.Equal({2.0, 18.0}, {c.PercentileLo(Stats(0).Percentiles), c.PercentileHi(Stats(0).Percentiles)})
        c.PreferredPercentiles = 2
        Assert.Equal({"20th", "80th"}, {c.PercentileStringLo, c.PercentileStringHi})
        Assert.Equal({4.0, 16.0}, {c.PercentileLo(Stats(0).Percentiles), c.PercentileHi(Stats(0).Percentiles)})
    End Sub

    <Fact>
    Public Sub CalibrationStringRoundTrip()
        Dim s As String = clsCalibration.GetCalibrationString("Calib 1", "Main", "Site A", "DO")
        Dim cal As String = "", br As String = "", sta As String = "", parm As String = ""
        Assert.True(clsCalibration.TryParseCalibrationString(s, cal, br, sta, parm))
        Assert.Equal({"Calib 1", "Main", "Site A", "DO"}, {cal, br, sta, parm})
        'a graph tab caption is not a calibration string, and leaves the values as they were
        Assert.False(clsCalibration.TryParseCalibrationString("Graph 1", cal, br, sta, parm))
        Assert.Equal("Calib 1", cal)
    End Sub

    ''' <summary>Axis limits typed as text: a date on date axes, a day of the year on Julian axes, a number, or automatic.</summary>
    <Fact>
    Public Sub AxisLimitsFromText()
        Dim IsAuto As Boolean = True, Value As Double
        SetAxisLimit("3/15/2020", ZedGraph.AxisType.Date, IsAuto, Value)
        Assert.False(IsAuto) : Assert.Equal(#3/15/2020#.ToOADate, Value)
        SetAxisLimit("32", ZedGraph.AxisType.DateAsOrdinal, IsAuto, Value)
        Assert.Equal(#2/1/1900#.ToOADate, Value) 'Julian series are drawn in 1900
        SetAxisLimit("2.5", ZedGraph.AxisType.Log, IsAuto, Value)
        Assert.Equal(2.5, Value)
        SetAxisLimit("Not Set", ZedGraph.AxisType.Linear, IsAuto, Value)
        Assert.True(IsAuto) : Assert.Equal(2.5, Value)
    End Sub

    ''' <summary>A WRDB 4 table opened under the project name a graph file saves for it (WRDB4_ and the project) keeps that name.</summary>
    <Fact>
    Public Sub WRDB4TableKeepsSavedProjectName()
        Dim tbl As New clsTable("", True)
        Using New DialogDriver() 'the project's .prj file is not here: its error box is answered
            tbl.CreateWRDB4Table("WRDB4_Lake") 'as the graph file's loaders pass the saved ProjectName
        End Using
        Assert.Equal("WRDB4_Lake", tbl.ProjectName)
        Assert.Equal("Lake", tbl.DataSource)
    End Sub

    ''' <summary>A data file moved together with its graph file is found by its saved relative path.</summary>
    <Fact>
    Public Sub MovedDataFileFoundByRelativePath()
        Dim dir As String = MakeDataFolder()
        Dim GraphDir As String = Path.GetDirectoryName(dir)
        Dim Moved As String = Path.Combine(dir, "Data.csv")
        Assert.Equal(Moved, FindFile("/old/place/Data.csv", GraphDir, Path.GetFileName(dir)))
        Dim Settings As String = Path.Combine(dir, "Group.graph")
        File.WriteAllText(Settings, "")
        Assert.Equal(Moved, FindFile("/old/place/Data.csv", "", Settings)) 'beside the settings file
        Assert.Equal("", FindFile("/old/place/Other.csv", GraphDir, Path.GetFileName(dir)))
    End Sub

    ''' <summary>
    ''' A probability graph's X axis is normal-probability: stock ZedGraph has no such scale, so the
    ''' axis is linear in z, points plot NormalInv(plotting position) and labels show Normal(z) in %.
    ''' </summary>
    <Fact>
    Public Sub ProbabilityGraphHasNormalProbabilityAxis()
        Dim tbl As clsTable = OpenTable(MakeDataFolder())
        Dim f As New frmGraph
        GraphForm = f
        Try
            f.Show()
            Application.DoEvents()
            OpenTables.Add(tbl)
            Assert.True(f.ChangeGraphType(enumGraphType.Probability)) 'no series yet, so no question
            Dim tab As clsGraphTab = ActiveGraphTab()
            Assert.True(tab.AddSeries(tbl, "S1", "DO", Nothing, enumTimeWindow.All, "S1", "DO", "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True))
            tab.Refresh()
            Dim pane As ZedGraph.GraphPane = tab.Zed.GraphPane
            'values 5, 6, 8 at Weibull positions 1/4, 2/4, 3/4: z = -0.674, 0, 0.674
            Dim crv As ZedGraph.CurveItem = pane.CurveList(0)
            Assert.InRange(crv.Points(0).X, -0.676, -0.673) : Assert.Equal(5.0, crv.Points(0).Y)
            Assert.Equal(0.0, crv.Points(1).X, 6)
            Assert.Equal(ZedGraph.AxisType.Linear, pane.XAxis.Type)
            Assert.Equal("50", AxisLabel(pane, 0))
            Assert.Equal("97.72", AxisLabel(pane, 2))
            'every scale type of the property grid can be chosen, none throws
            Dim ax As New clsAxis(tab.Zed, clsAxis.enumAxis.XAxis, 0, 1)
            Assert.Equal(clsAxis.enumScaleType.Probability, ax.AxisType)
            For Each t As clsAxis.enumScaleType In [Enum].GetValues(GetType(clsAxis.enumScaleType))
                ax.AxisType = t
                Assert.Equal(t, ax.AxisType)
            Next
            Assert.Null(AxisLabel(pane, 0)) 'back to plain numbers after leaving Probability
        Finally
            OpenTables.Clear()
            f.Dispose()
            GraphForm = Nothing
        End Try
    End Sub

    ''' <summary>The label the X axis' label handler gives a scale value (Nothing without a handler)</summary>
    Private Shared Function AxisLabel(ByVal pane As ZedGraph.GraphPane, ByVal Value As Double) As String
        Dim Handler As [Delegate] = GetType(ZedGraph.Axis).GetField("ScaleFormatEvent", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(pane.XAxis)
        Return If(Handler Is Nothing, Nothing, CStr(Handler.DynamicInvoke(pane, pane.XAxis, Value, 0)))
    End Function

End Class
