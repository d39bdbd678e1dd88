Imports System.IO
Imports Xunit
Imports WRDB.Graph


''' <summary>Data jobs of the graph window (open, close, series, graph types, ranges) on data made here.</summary>
Public Class GraphDataJobsTests

    ''' <summary>Data.csv: DO and TEMP at S1 (three times, depths 0 and 2 m at the first), DO at S2, widths in LEW_Pct.</summary>
    Private Shared Function MakeCsv() As String
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbdata_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllLines(Path.Combine(dir, "Data.csv"), {
            "Station_ID,PCode,Date_Time,Result,RCode,Depth_M,LEW_Pct",
            "S1,DO,2020-01-01 06:00,6,,0,10", "S1,DO,2020-01-01 06:00,4,,2,50", "S1,DO,2020-01-01 18:00,8,,0,10", "S1,DO,2020-01-02 12:00,5,,0,10",
            "S1,TEMP,2020-01-01 06:00,10,,0,", "S1,TEMP,2020-01-01 18:00,12,,0,", "S1,TEMP,2020-01-02 12:00,11,,0,",
            "S2,DO,2020-01-01 00:00,7.5,,0,", "S2,DO,2020-01-02 00:00,6,,0,", "S2,DO,2020-01-02 12:00,4,,0,", "S2,DO,2020-01-03 00:00,9,,0,"})
        Return Path.Combine(dir, "Data.csv")
    End Function

    Private Shared Function CsvTable(ByVal FileName As String) As clsTable
        Dim tbl As New clsTable("", True)
        Assert.True(tbl.CreateDatabaseTable(Path.GetDirectoryName(FileName), Path.GetFileName(FileName)))
        Return tbl
    End Function

    ''' <summary>The graph window as the program starts it, in expert mode (no confirmations), with these tables open.</summary>
    Private Shared Function ShowGraph(ByVal ParamArray Tables() As clsTable) As frmGraph
        Dim f As New frmGraph
        GraphForm = f
        f.Show()
        Application.DoEvents()
        ExpertMode = True 'after Load, which reads it from the settings
        OpenTables.AddRange(Tables)
        f.EnableMenus() 'as Manage Series does
        Return f
    End Function

    Private Shared Sub CloseGraph(ByVal f As frmGraph)
        OpenTables.Clear()
        f.Dispose()
        GraphForm = Nothing
        ExpertMode = False
    End Sub

    Private Shared Function AddSeries(ByVal tbl As clsTable, ByVal sta As String, ByVal pcode As String, Optional ByVal dt As Date = Nothing, Optional ByVal win As enumTimeWindow = enumTimeWindow.All) As clsSeries
        Assert.True(ActiveGraphTab.AddSeries(tbl, sta, pcode, dt, win, sta, pcode, "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True))
        ActiveGraphTab.Refresh()
        Return ActiveGraphTab.Series(ActiveGraphTab.Series.Count - 1)
    End Function

    Private Shared Function Pts(ByVal crv As ZedGraph.CurveItem) As String
        Return String.Join(" ", Enumerable.Range(0, crv.NPts).Select(Function(i) String.Format("({0:0.###},{1:0.###})", crv.Points(i).X, crv.Points(i).Y)))
    End Function

    ''' <summary>Answers the modal dialogs opened by the code under test, in order, from a timer inside their modal loops.</summary>
    Private Class Answer
        Implements IDisposable
        Private WithEvents tmr As New Timer With {.Interval = 150}
        Private ReadOnly Steps As New Queue(Of Func(Of Form, Boolean))
        Private Busy As Boolean
        Friend Sub New(ByVal ParamArray _Steps As Func(Of Form, Boolean)())
            For Each s In _Steps : Steps.Enqueue(s) : Next
            tmr.Start()
        End Sub
        Friend ReadOnly Property Done As Boolean
            Get
                Return Steps.Count = 0
            End Get
        End Property
        Private Sub tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmr.Tick
            If Busy Then Exit Sub 'a step's own dialogs tick here too; another Answer answers them
            Dim top As Form = Nothing
            For Each f As Form In Application.OpenForms
                If f.Visible AndAlso f.Modal Then top = f
            Next
            If top IsNot Nothing AndAlso DialogDriver.Loading(top) Then Exit Sub
            Busy = True
            Try
                If top IsNot Nothing AndAlso Steps.Count > 0 AndAlso Steps.Peek()(top) Then
                    Steps.Dequeue()
                ElseIf top IsNot Nothing AndAlso top.GetType.Name.Contains("MessageBox") Then
                    top.DialogResult = DialogResult.OK 'a box no step takes, e.g. Mono's grid now and then in SetCellFormatList: go on
                End If
            Finally
                Busy = False
            End Try
        End Sub
        Friend Shared Function Dialog(Of T As Form)(ByVal act As Action(Of T)) As Func(Of Form, Boolean)
            Return Function(f As Form)
                       If Not TypeOf f Is T Then Return False
                       act(DirectCast(f, T))
                       Return True
                   End Function
        End Function
        ''' <summary>An InputBox: type the answer and press OK.</summary>
        Friend Shared Function Input(ByVal Text As String) As Func(Of Form, Boolean)
            Return Function(d As Form)
                       Dim tb As TextBox = d.Controls.OfType(Of TextBox).FirstOrDefault
                       If tb Is Nothing Then Return False
                       tb.Text = Text : d.DialogResult = DialogResult.OK
                       Return True
                   End Function
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            tmr.Dispose()
        End Sub
    End Class

    ''' <summary>Tools > Manage Series: a station and PCode picked in frmSeries are added to the graph and listed; a label typed in the series grid is the series' label.</summary>
    <Fact>
    Public Sub ManageSeriesAddsPickedSeries()
        Dim f As frmGraph = ShowGraph(CsvTable(MakeCsv()))
        Try
            Using New Answer(Answer.Dialog(Of frmSeries)(Sub(s)
                                                             s.lstFiles.SelectedIndex = 0
                                                             Application.DoEvents()
                                                             s.lstStations.ClearSelected() : s.lstStations.SelectedItem = "S2"
                                                             s.lstPCodes.ClearSelected() : s.lstPCodes.SelectedItem = "DO"
                                                             s.btnAddLeft.PerformClick()
                                                             s.dgSeries.CurrentCell = s.dgSeries(s.dgSeries.ColumnCount - 1, 0) 'Label, edited as a user does
                                                             s.dgSeries.BeginEdit(True)
                                                             s.dgSeries.EditingControl.Text = "Mine"
                                                             s.dgSeries.EndEdit()
                                                             s.btnClose.PerformClick()
                                                         End Sub))
                f.mnuToolsManage.PerformClick()
            End Using
            Assert.Equal(1, ActiveGraphTab.Series.Count)
            Assert.Equal("Mine", ActiveGraphTab.Series(0).Label)
            Assert.Equal("(43831,7.5) (43832,6) (43832.5,4) (43833,9)", Pts(ActiveGraphTab.Series(0).ZedCurve))
            Assert.Equal(1, f.lstSeries.Items.Count)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>Data.sdb, an SQLite database: table Results (S1 DO twice, S2 DO once) and PCodes (DO criteria 5 to 8).</summary>
    Private Shared Function MakeSdb() As String
        Dim db As String = Path.ChangeExtension(MakeCsv(), ".sdb")
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & db)
            cn.Open()
            Using cmd As New System.Data.SQLite.SQLiteCommand("CREATE TABLE Results (Station_ID TEXT, PCode TEXT, Date_Time DATETIME, Result DOUBLE, RCode TEXT);" &
                "INSERT INTO Results VALUES ('S1','DO','2020-01-01 06:00:00',6,NULL),('S1','DO','2020-01-02 12:00:00',5,NULL),('S2','DO','2020-01-01 00:00:00',7.5,NULL);" &
                "CREATE TABLE PCodes (PCode TEXT, Anal_Name TEXT, Units TEXT, Det_Limit DOUBLE, Min_Criteria DOUBLE, Max_Criteria DOUBLE);" &
                "INSERT INTO PCodes VALUES ('DO','Dissolved Oxygen','mg/L',0.1,5,8)", cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return db
    End Function

    ''' <summary>File > Open of an SQLite database: frmSelectTable lists its tables and opens the picked one, drawn as a time series.</summary>
    <Fact>
    Public Sub OpenSQLiteDatabaseTable()
        Dim db As String = MakeSdb()
        Dim sel As New frmSelectTable(db, True)
        sel.Show()
        Application.DoEvents()
        Assert.Equal({"Pcodes", "Results"}, sel.lstTables.Items.Cast(Of String).ToArray)
        sel.lstTables.SelectedItem = "Results"
        sel.btnOK.PerformClick()
        Assert.Equal(DialogResult.OK, sel.DialogResult)
        Dim f As frmGraph = ShowGraph(sel.SelectedTables(0))
        Try
            Assert.Equal({"S1", "S2"}, OpenTables(0).GetStationList("").ToArray)
            Dim ser As clsSeries = AddSeries(OpenTables(0), "S1", "DO")
            Assert.Equal("(43831.25,6) (43832.5,5)", Pts(ser.ZedCurve))
        Finally
            CloseGraph(f)
        End Try
    End Sub


    ''' <summary>model.bmd: DO and River Mile (or, without it, TEMP) at Seg1 (RM 10) and Seg2 (RM 5), two hourly times; DO = 6 + t + s.</summary>
    Private Shared Function MakeBMD(Optional ByVal WithRiverMile As Boolean = True) As String
        Dim fn As String = Path.ChangeExtension(MakeCsv(), ".bmd")
        Dim b As New WRDB.DataSource.clsBMD(fn, True, 2020, True, 2, 2, 2)
        b.VarName(0) = "DO" : b.VarUnits(0) = "mg/L"
        b.VarName(1) = If(WithRiverMile, "River Mile", "TEMP") : b.VarUnits(1) = "mi"
        b.SegmentName(0) = "Seg1" : b.SegmentName(1) = "Seg2"
        For t As Integer = 0 To 1
            b.Time(t) = #1/1/2020#.AddHours(t)
            For s As Integer = 0 To 1
                b.Conc(0, s, t) = CSng(6 + t + s)
                b.Conc(1, s, t) = CSng(10 - 5 * s)
            Next
        Next
        b.Close()
        Return fn
    End Function

    ''' <summary>A BMD model file drawn as a longitudinal profile by river mile, then versus segment number, then a river-mile range.</summary>
    <Fact>
    Public Sub BMDLongitudinalProfilePlotVersusAndRiverMileRange()
        Dim tbl As New clsTable("", True)
        Assert.True(tbl.CreateBMDTable(MakeBMD()))
        Assert.Equal({"DO"}, tbl.GetPCodeList("").ToArray)
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            Assert.True(f.ChangeGraphType(enumGraphType.LongProfile))
            Dim ser As clsSeries = AddSeries(tbl, "All Branches", "DO", #1/1/2020 1:00:00 AM#)
            Assert.Equal("(10,7) (5,8)", Pts(ser.ZedCurve))
            f.mnuGraphPlotVersus.DropDownItems(1).PerformClick() 'Segment Number
            Assert.Equal("(1,7) (2,8)", Pts(ser.ZedCurve))
            Assert.Equal("Segment Number", ActiveGraphTab.Zed.GraphPane.XAxis.Title.Text)
            f.mnuGraphPlotVersus.DropDownItems(0).PerformClick() 'River Mile
            Assert.Equal("(10,7) (5,8)", Pts(ser.ZedCurve))
            Dim Max As Double = ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Max
            f.mnuGraphRMileRange.DropDownItems(4).PerformClick() '5 miles
            Assert.Equal(Max - 5, ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Min)
        Finally
            CloseGraph(f)
        End Try
        'a model file without river miles: all branches are drawn by segment number
        tbl = New clsTable("", True)
        Assert.True(tbl.CreateBMDTable(MakeBMD(False)))
        f = ShowGraph(tbl)
        Try
            Assert.True(f.ChangeGraphType(enumGraphType.LongProfile))
            Assert.Equal("(1,7) (2,8)", Pts(AddSeries(tbl, "All Branches", "DO", #1/1/2020 1:00:00 AM#).ZedCurve))
        Finally
            CloseGraph(f)
        End Try
    End Sub


    ''' <summary>Draws one series on a graph of the given type from Data.csv and returns its curve's points.</summary>
    Private Shared Function Draw(ByVal Type As enumGraphType, ByVal sta As String, ByVal pcode As String, Optional ByVal dt As Date = Nothing, Optional ByVal win As enumTimeWindow = enumTimeWindow.All, Optional ByVal Setup As Action(Of clsSeries) = Nothing) As String
        Dim tbl As clsTable = CsvTable(MakeCsv())
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            Assert.True(f.ChangeGraphType(Type))
            Assert.Equal(Type, ActiveGraphTab.GraphType)
            Dim ser As clsSeries = AddSeries(tbl, sta, pcode, dt, win)
            If Setup IsNot Nothing Then Setup(ser) : ser.GetData()
            Return Pts(ser.ZedCurve)
        Finally
            CloseGraph(f)
        End Try
    End Function

    ''' <summary>Depth profile: S1 DO at 6:00 at 0 m and 2 m, value on X and depth on Y.</summary>
    <Fact>
    Public Sub DepthProfileDrawn()
        Assert.Equal("(6,0) (4,2)", Draw(enumGraphType.Depth, "S1", "DO", #1/1/2020 6:00:00 AM#, enumTimeWindow._1_Hour))
    End Sub

    ''' <summary>Width profile: S1 DO at 6:00 across the channel (LEW %) on X.</summary>
    <Fact>
    Public Sub WidthProfileDrawn()
        Assert.Equal("(10,6) (50,4)", Draw(enumGraphType.Width, "S1", "DO", #1/1/2020 6:00:00 AM#, enumTimeWindow._1_Hour))
    End Sub

    ''' <summary>Scatter: S1 DO (Y) paired in time with S1 TEMP (X).</summary>
    <Fact>
    Public Sub ScatterPairsInTime()
        Assert.Equal("(10,6) (12,8) (11,5)", Draw(enumGraphType.Scatter, "S1", "DO", Nothing, enumTimeWindow._1_Hour,
                                                Sub(s) DirectCast(s, clsSeriesScatter).PCodeX = "TEMP"))
    End Sub

    ''' <summary>Histogram: S2 DO (4, 6, 7.5, 9) in the default number of bins, as fractions of the count.</summary>
    <Fact>
    Public Sub HistogramDrawn()
        Dim p As String = Draw(enumGraphType.Histogram, "S2", "DO")
        Assert.StartsWith("(4,0) (4,0.25) ", p)
    End Sub

    ''' <summary>Probability: S2 DO sorted, at z of the plotting positions 1/5 .. 4/5.</summary>
    <Fact>
    Public Sub ProbabilityDrawn()
        Assert.Equal("(-0.842,4) (-0.253,6) (0.253,7.5) (0.842,9)", Draw(enumGraphType.Probability, "S2", "DO"))
    End Sub

    ''' <summary>Load/flow duration: S2 DO against percent of values at or above.</summary>
    <Fact>
    Public Sub LoadDurationDrawn()
        Assert.Equal("(100,4) (66.667,6) (33.333,7.5) (0,9)", Draw(enumGraphType.FlowDuration, "S2", "DO"))
    End Sub


    ''' <summary>Graph > Time Window: a scatter of S2 DO against S1 TEMP pairs one point within an hour, three within a day.</summary>
    <Fact>
    Public Sub TimeWindowWidensScatterPairing()
        Dim tbl As clsTable = CsvTable(MakeCsv())
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            Assert.True(f.ChangeGraphType(enumGraphType.Scatter))
            Dim ser As clsSeriesScatter = AddSeries(tbl, "S2", "DO", Nothing, enumTimeWindow._1_Hour)
            ser.StationIDX = "S1" : ser.PCodeX = "TEMP" : ser.GetData()
            Assert.Equal("(11,4)", Pts(ser.ZedCurve))
            f.mnuGraphTimeWindow.DropDownItems(enumTimeWindow._1_Day).PerformClick()
            Assert.Equal(enumTimeWindow._1_Day, ActiveGraphTab.AnimationInfo.TimeWindow)
            Assert.Equal("(10,7.5) (12,6) (11,4)", Pts(ser.ZedCurve))
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>Graph > Time Range: the date axis keeps its start and spans the chosen range (1 day).</summary>
    <Fact>
    Public Sub TimeRangeSetsDateAxisSpan()
        Dim tbl As clsTable = CsvTable(MakeCsv())
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            AddSeries(tbl, "S2", "DO")
            Dim Min As Double = ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Min
            f.mnuGraphTimeRange.DropDownItems(2).PerformClick()
            Assert.Equal(Min, ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Min)
            Assert.Equal(Min + 1, ActiveGraphTab.Zed.GraphPane.XAxis.Scale.Max)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>Graph > Date/Time (frmSelectDate): picking another sample time redraws the depth profile at it.</summary>
    <Fact>
    Public Sub DateTimePickedRedrawsDepthProfile()
        Dim tbl As clsTable = CsvTable(MakeCsv())
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            Assert.True(f.ChangeGraphType(enumGraphType.Depth))
            Dim ser As clsSeries = AddSeries(tbl, "S1", "DO", #1/1/2020 6:00:00 PM#, enumTimeWindow._1_Hour)
            Assert.Equal("(8,0)", Pts(ser.ZedCurve))
            Dim Dates() As String = Nothing
            Using a As New Answer(Answer.Dialog(Of frmSelectDate)(Sub(d)
                                                                      Dates = d.lstDate.Items.Cast(Of String).ToArray
                                                                      d.lstDate.SelectedIndex = 0
                                                                      d.btnClose.PerformClick()
                                                                  End Sub))
                f.mnuGraphDateTime.PerformClick()
                Assert.True(a.Done)
            End Using
            Assert.Equal(3, Dates.Length)
            Assert.Equal(#1/1/2020 6:00:00 AM#, ActiveGraphTab.AnimationInfo.DateTime)
            Assert.Equal("(6,0) (4,2)", Pts(ser.ZedCurve))
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>File > Close: the table picked in frmClose is closed and its series leave every tab.</summary>
    <Fact>
    Public Sub CloseTableRemovesItsSeries()
        Dim t1 As clsTable = CsvTable(MakeCsv()), t2 As clsTable = CsvTable(MakeCsv())
        Dim f As frmGraph = ShowGraph(t1, t2)
        Try
            AddSeries(t1, "S1", "DO")
            AddSeries(t2, "S2", "DO")
            Using a As New Answer(Answer.Dialog(Of frmClose)(Sub(c)
                                                                 c.lstTables.SetSelected(0, True)
                                                                 c.DialogResult = DialogResult.OK
                                                             End Sub))
                f.mnuFileClose.PerformClick()
                Assert.True(a.Done)
            End Using
            Assert.Equal({t2}, OpenTables.ToArray)
            Assert.Equal(1, ActiveGraphTab.Series.Count)
            Assert.Same(t2, ActiveGraphTab.Series(0).Table)
            Assert.Equal(1, ActiveGraphTab.Zed.GraphPane.CurveList.Count)
        Finally
            CloseGraph(f)
        End Try
    End Sub


    ''' <summary>Tools > Annotate > Limits: the PCode's criteria (the database's PCodes table, through 006 clsCriteria) become a limits series at 5 and 8.</summary>
    <Fact>
    Public Sub AnnotateLimitsFromPCodeCriteria()
        Dim tbl As New clsTable("", True)
        Assert.True(tbl.CreateDatabaseTable(MakeSdb(), "Results"))
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            AddSeries(tbl, "S1", "DO")
            Using New Answer(Answer.Dialog(Of frmInfoMsg)(Sub(m) m.DialogResult = DialogResult.OK))
                f.mnuToolsAnnotateLimits.PerformClick()
            End Using
            Assert.Equal(2, ActiveGraphTab.Series.Count)
            Dim lim As ZedGraph.CurveItem = ActiveGraphTab.Series(1).ZedCurve
            Dim Ys = Enumerable.Range(0, lim.NPts).Select(Function(i) lim.Points(i).Y).Where(Function(y) y < Double.MaxValue).Distinct.ToArray
            Assert.Equal({5.0, 8.0}, Ys)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>Tools > Annotate > Statistics: the statistics of the series are placed on the graph as a note.</summary>
    <Fact>
    Public Sub AnnotateStatisticsAddsNote()
        Dim tbl As clsTable = CsvTable(MakeCsv())
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            AddSeries(tbl, "S2", "DO")
            f.mnuToolsAnnotateStats.PerformClick()
            Dim Notes As String = String.Join("|", ActiveGraphTab.Zed.GraphPane.GraphObjList.OfType(Of ZedGraph.TextObj).Select(Function(t) t.Text))
            Assert.Contains("Count: 4", Notes)
            Assert.Contains("Mean Value: 6.625", Notes)
            'drawn as bars, each value four points: the same statistics
            ActiveGraphTab.Series(0).LineType = clsSeries.enumLineType.Bars
            ActiveGraphTab.Series(0).GetData()
            Assert.Contains("Count: 4", ActiveGraphTab.Series(0).StatsText)
            Assert.Contains("Mean Value: 6.625", ActiveGraphTab.Series(0).StatsText)
        Finally
            StatsForm = Nothing
            CloseGraph(f)
        End Try
    End Sub


    ''' <summary>The series list beside the graph: unchecking hides the selected series, Remove takes it off the graph.</summary>
    <Fact>
    Public Sub SeriesListHidesAndRemoves()
        Dim tbl As clsTable = CsvTable(MakeCsv())
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            AddSeries(tbl, "S1", "DO")
            AddSeries(tbl, "S2", "DO")
            f.FillSeriesList()
            Assert.Equal({"DO at S1", "DO at S2"}, f.lstSeries.Items.Cast(Of String).ToArray)
            f.tabProperties.SelectedTab = f.TabPage4 'Series
            f.lstSeries.SelectedIndex = 1
            f.lstSeries.SetItemChecked(1, False)
            Assert.False(ActiveGraphTab.Series(1).ZedCurve.IsVisible)
            f.btnRemove.PerformClick()
            Assert.Equal({"DO at S1"}, f.lstSeries.Items.Cast(Of String).ToArray)
            Assert.Equal(1, ActiveGraphTab.Zed.GraphPane.CurveList.Count)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>Graph > Intervals: the histogram is rebinned into the number typed (S2 DO 4, 6, 7.5, 9 in 5 bins of width 1 from 4).</summary>
    <Fact>
    Public Sub HistogramIntervals()
        Dim tbl As clsTable = CsvTable(MakeCsv())
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            Assert.True(f.ChangeGraphType(enumGraphType.Histogram))
            Dim ser As clsSeries = AddSeries(tbl, "S2", "DO")
            Using a As New Answer(Answer.Input("5"))
                f.mnuGraphIntervals.PerformClick()
                Assert.True(a.Done)
            End Using
            Assert.Equal(5, ActiveGraphTab.AnimationInfo.NumIntervals)
            Dim Heights = Enumerable.Range(0, 5).Select(Function(i) ser.ZedCurve.Points(4 * i + 1).Y).ToArray
            Assert.Equal({0.25, 0.25, 0.0, 0.25, 0.25}, Heights)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>File > Replace: the one open table is replaced by a database table picked in frmSelectTable; the series keep station and PCode.</summary>
    <Fact>
    Public Sub ReplaceTableKeepsSeries()
        Dim tbl As clsTable = CsvTable(MakeCsv())
        Dim db As String = MakeSdb()
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            Dim ser As clsSeries = AddSeries(tbl, "S1", "DO")
            Using a As New Answer(Function(d As Form)
                                      If TypeOf d Is frmSelectTable Then Return False
                                      d.DialogResult = DialogResult.Cancel 'the file browser frmSelectTable opens: the file is given below
                                      Return True
                                  End Function,
                                  Answer.Dialog(Of frmSelectTable)(Sub(s)
                                                                       GetType(frmSelectTable).GetMethod("FillTables", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s, {db})
                                                                       s.lstTables.SelectedItem = "Results"
                                                                       s.btnOK.PerformClick()
                                                                   End Sub))
                f.mnuFileReplace.PerformClick()
                Assert.True(a.Done)
            End Using
            Assert.Equal(1, OpenTables.Count)
            Assert.Equal("Results", OpenTables(0).TableName)
            Assert.Same(OpenTables(0), ser.Table)
            Assert.Equal("(43831.25,6) (43832.5,5)", Pts(ser.ZedCurve))
        Finally
            CloseGraph(f)
        End Try
    End Sub


    ''' <summary>File > Open Group of a database file: only the table picked in frmSelectTable opens, and Manage Series opens once for it.</summary>
    <Fact>
    Public Sub OpenGroupOfDatabaseFileOpensPickedTable()
        Dim db As String = MakeSdb(), Managed As Integer = 0
        Dim f As frmGraph = ShowGraph()
        Try
            Using New Answer(Function(d As Form)
                                 If Not TypeOf d Is frmSeries Then Return False
                                 Managed += 1 : DirectCast(d, frmSeries).btnClose.PerformClick()
                                 Return False 'stays to close every Manage Series
                             End Function)
                Using a As New Answer(Function(d As Form)
                                          Dim Open As Button = DialogDriver.AllControls(d).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open")
                                          If Open Is Nothing Then Return False
                                          DialogDriver.AllControls(d).OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = db
                                          Open.PerformClick()
                                          Return True
                                      End Function,
                                      Function(d As Form)
                                          If Not TypeOf d Is frmSelectTable OrElse DirectCast(d, frmSelectTable).lstTables.Items.Count = 0 Then Return False
                                          DirectCast(d, frmSelectTable).lstTables.SelectedItem = "Results"
                                          DirectCast(d, frmSelectTable).btnOK.PerformClick()
                                          Return True
                                      End Function)
                    f.mnuFileOpenGroup.PerformClick()
                    Assert.True(a.Done)
                End Using
            End Using
            Assert.Equal({"Results"}, OpenTables.Select(Function(t) t.TableName).ToArray)
            Assert.Equal(1, Managed)
        Finally
            CloseGraph(f)
        End Try
    End Sub


    ''' <summary>Opens Tools > Manage Series on a graph of the given type, adds the station and PCode, runs Calc, closes, runs After
    ''' in the graph window; returns the calculated series.</summary>
    Private Shared Function Calculate(ByVal Type As enumGraphType, ByVal sta As String, ByVal pcode As String, ByVal Calc As Action(Of frmSeries), Optional ByVal After As Action(Of frmGraph) = Nothing) As clsSeries
        Dim tbl As clsTable = CsvTable(MakeCsv())
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            Assert.True(f.ChangeGraphType(Type))
            AlreadyPromptedAddScatter = True
            Using a As New Answer(Answer.Dialog(Of frmSeries)(Sub(s)
                                                                  s.lstFiles.SelectedIndex = 0
                                                                  s.lstStations.ClearSelected() : s.lstStations.SelectedItem = sta
                                                                  s.lstPCodes.ClearSelected() : s.lstPCodes.SelectedItem = pcode
                                                                  s.btnAddLeft.PerformClick()
                                                                  Calc(s)
                                                                  s.btnClose.PerformClick()
                                                              End Sub))
                f.mnuToolsManage.PerformClick()
                Assert.True(a.Done)
            End Using
            Assert.Equal(2, ActiveGraphTab.Series.Count)
            Assert.True(ActiveGraphTab.Series(1).IsCalc)
            If After IsNot Nothing Then After(f)
            Return ActiveGraphTab.Series(1)
        Finally
            CloseGraph(f)
        End Try
    End Function

    ''' <summary>Manage Series > Calculate > Constant: a line at the value typed across the series' time span.</summary>
    <Fact>
    Public Sub CalculatedConstantSeries()
        Dim c As clsSeries = Calculate(enumGraphType.TimeSeries, "S2", "DO", Sub(s)
                                                                              Using New Answer(Answer.Input("5"))
                                                                                  s.mnuCalcConst.PerformClick()
                                                                              End Using
                                                                          End Sub)
        Assert.Equal("(43831,5) (43833,5)", Pts(c.ZedCurve))
    End Sub

    ''' <summary>Manage Series > Calculate > Linear fit of a scatter of S1 DO on S1 TEMP: slope 1, intercept 6.333 - 11.</summary>
    <Fact>
    Public Sub ScatterLinearCurveFit()
        Dim c As clsSeries = Calculate(enumGraphType.Scatter, "S1", "DO", Sub(s)
                                                                             Dim ser As clsSeriesScatter = ActiveGraphTab.Series(0)
                                                                             ser.PCodeX = "TEMP" : ser.GetData()
                                                                             s.mnuCalcScatterLinear.PerformClick()
                                                                         End Sub)
        Assert.Contains("Slope = 1.000", c.StatsText)
        Assert.Contains("Intercept = -4.667", c.StatsText)
        Assert.Equal(10 - 4.6666667, c.ZedCurve.Points(0).Y, 5) 'the line at X = 10
    End Sub

    ''' <summary>Manage Series > Calculate > Normal probability fit of S2 DO (4, 6, 7.5, 9): mean 6.625, standard deviation 2.136.</summary>
    <Fact>
    Public Sub NormalProbabilityFit()
        Dim c As clsSeries = Calculate(enumGraphType.Probability, "S2", "DO", Sub(s) s.mnuCalcProbNormal.PerformClick())
        Assert.Contains("Mean = 6.625", c.StatsText)
        Assert.Contains("Std Dev = 2.136", c.StatsText)
    End Sub

    ''' <summary>A graph file holding a probability fit opens again without a message, the fit's curve as it was saved; View > Refresh keeps it.</summary>
    <Fact>
    Public Sub ProbabilityFitSavedAndOpened()
        Dim FileName As String = Path.Combine(Path.GetDirectoryName(MakeCsv()), "Fit.graph")
        Dim c As clsSeries = Calculate(enumGraphType.Probability, "S2", "DO", Sub(s) s.mnuCalcProbNormal.PerformClick(),
                                       Sub(g)
                                           GroupFileName = FileName
                                           g.mnuFileSaveGroup.PerformClick()
                                       End Sub)
        Dim f As New frmGraph With {.LoadFile = FileName}
        GraphForm = f
        Try
            Using d As New DialogDriver()
                f.Show()
                Application.DoEvents()
                Assert.Empty(d.Messages)
                Assert.Equal(Pts(c.ZedCurve), Pts(ActiveGraphTab.Series(1).ZedCurve))
                GraphViewJobsTests.ClickButton(f.mnuView.DropDown, f.mnuViewRefresh)
                Assert.Empty(d.Messages)
            End Using
            Assert.Equal(Pts(c.ZedCurve), Pts(ActiveGraphTab.Series(1).ZedCurve))
        Finally
            CloseGraph(f)
        End Try
    End Sub


    ''' <summary>File > Manage External Databases opens the connection manager (009); a table of a connection made there (an
    ''' outside MySQL table with its own column names, on the server of tests/DBProviders.Tests/mariadb-server.sh, mapped onto
    ''' the WRDB fields) opens as a graph table and is drawn, is read back from the section it saves, and is drawn again from the .graph file saved with it.</summary>
    <Fact>
    Public Sub ExternalConnectionTableDrawn()
        Dim dir As String = Path.GetDirectoryName(MakeCsv()), name As String = "wrdbgraph_" & Guid.NewGuid.ToString("N")
        Dim db = WRDB.DBProviders.clsDB.GetDataProvider(WRDB.DBProviders.clsDB.enumDBType.MySQL, "127.0.0.1", name, "wrdb", "wrdb-test")
        db.CreateDatabase(name)
        db.ExecuteNonQuery("CREATE TABLE Samples (Site VARCHAR(10), SampleTime DATETIME, Param VARCHAR(10), Value DOUBLE, Note VARCHAR(20));" &
                           "INSERT INTO Samples VALUES ('S1','2020-01-01 06:00:00','DO',6,NULL),('S1','2020-01-02 12:00:00','DO',5,'late'),('S2','2020-01-01 00:00:00','DO',7.5,NULL)")
        Dim Cfg As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", dir) 'the WRDB settings file of this test
        Dim f As frmGraph = ShowGraph()
        Dim GraphFile As String = Path.Combine(dir, "External.graph")
        Try
            Dim Ini As New WRDB.Project.clsWRDBIniFile
            Ini.ConnectionInfo("Lab") = New WRDB.Project.clsConnection("Lab", WRDB.DBProviders.clsDB.enumDBType.MySQL, "127.0.0.1", name, "wrdb", "wrdb-test")
            Dim m As New WRDB.Project.clsTableMapping("Res") With {.TableName = "Samples"}
            m.alFieldNames.AddRange({"Site", "Param", "SampleTime", "Value"})
            Ini.TableMappingInfo("Lab", "Res") = m
            Ini.Save()
            Dim Title As String = ""
            Using a As New Answer(Function(d As Form)
                                      If TypeOf d Is frmInfoMsg Then d.DialogResult = DialogResult.OK : Return False
                                      If Not d.GetType.FullName.StartsWith("WRDB.External") Then Return False
                                      Title = d.Text : d.Close()
                                      Return True
                                  End Function)
                f.mnuFileOpenExternal.PerformClick()
                Assert.True(a.Done)
            End Using
            Assert.Equal("Manage External Connections", Title)

            Dim tbl As New clsTable("", True)
            Assert.True(tbl.CreateExternalTable("Lab", "Res"))
            OpenTables.Add(tbl)
            Assert.Equal("(43831.25,6) (43832.5,5)", Pts(AddSeries(tbl, "S1", "DO").ZedCurve))
            Dim Section As New WRDB.IniFile.clsIniFile(Path.Combine(dir, "Table.ini"), True)
            tbl.SaveSettings(Section, "Table0")
            Dim tbl2 As New clsTable("", True)
            tbl2.LoadSettings(Section, "Table0") 'the table's own reader of the section it writes
            Assert.Equal(clsTable.enumTableType.External, tbl2.TableType)
            f.SaveSettings(GraphFile, False, False)
            CloseGraph(f)
            f = New frmGraph With {.LoadFile = GraphFile}
            GraphForm = f
            f.Show()
            Application.DoEvents()
            Assert.Equal(clsTable.enumTableType.External, OpenTables(0).TableType)
            Assert.Equal("(43831.25,6) (43832.5,5)", Pts(ActiveGraphTab.Series(0).ZedCurve))
        Finally
            CloseGraph(f)
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Cfg)
            db.ExecuteNonQuery("DROP DATABASE " & name)
        End Try
    End Sub


    ''' <summary>File > Open of a data file read by 003's readers (an LSPC weather .air file) drawn as a time series.</summary>
    <Fact>
    Public Sub OpenAirDataFile()
        Dim fn As String = Path.Combine(Path.GetDirectoryName(MakeCsv()), "gage1.air")
        File.WriteAllLines(fn, {"c LSPC weather", "c Label       Description", "c AIRTEMP                 deg F", "c PREC                    in", "",
                                "c DATE/TIME             VALUES", "c yr mo dy hr mi", "a 2002 01 01 01 00 10.5 0.1", "a 2002 01 01 24 00 12.5 0.0"})
        Dim tbl As New clsTable("", True)
        Assert.True(tbl.CreateWRDBDataTable(fn))
        Assert.Equal({"gage1"}, tbl.GetStationList("").ToArray)
        Dim f As frmGraph = ShowGraph(tbl)
        Try
            Assert.Equal(String.Format("({0:0.###},10.5) ({1},12.5)", #1/1/2002 1:00:00 AM#.ToOADate, #1/2/2002#.ToOADate), Pts(AddSeries(tbl, "gage1", "AIRTEMP").ZedCurve))
        Finally
            CloseGraph(f)
        End Try
    End Sub

End Class
