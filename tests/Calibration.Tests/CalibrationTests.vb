Imports System.IO
Imports System.Reflection
Imports Xunit
Imports WRDB.Graph

''' <summary>Calibration jobs of the graph program on measured and simulated tables made here.</summary>
Public Class CalibrationTests

    ''' <summary>
    ''' Measured.csv: DO at M1 at depths 1 and 5; Sim.csv: DO at S1; EFDC.csv: DO at the bottom and
    ''' surface of cells I=2..4 J=5 and I=3 J=6 (the names EFDC writes).
    ''' </summary>
    Friend Shared Function MakeDataFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbcalib_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllLines(Path.Combine(dir, "Measured.csv"), {
            "Station_ID,PCode,Date_Time,Result,RCode,Depth_M,LEW_Pct,CCode,LCode,SCode,QCode",
            "M1,DO,2020-01-01 06:00,6,,1,,,,,", "M1,DO,2020-01-01 18:00,8,,1,,,,,", "M1,DO,2020-01-02 12:00,5,,1,,,,,",
            "M1,DO,2020-01-02 12:00,3,,5,,,,,", "M1,DO,2020-01-04 09:00,7,,1,,,,,"})
        File.WriteAllLines(Path.Combine(dir, "Sim.csv"), {
            "Station_ID,PCode,Date_Time,Result,RCode",
            "S1,DO,2020-01-01 00:00,7.5,", "S1,DO,2020-01-02 00:00,6,", "S1,DO,2020-01-02 12:00,4,", "S1,DO,2020-01-03 00:00,9,",
            "S1,DO,2020-01-04 00:00,8,", "S1,DO,2020-01-05 00:00,6.5,", "S1,DO,2020-01-06 00:00,7,", "S1,DO,2020-01-07 00:00,5.5,",
            "S1,DO,2020-01-08 00:00,6,", "S1,DO,2020-01-09 00:00,8.5,"})
        Dim Lines As New List(Of String) From {"Station_ID,PCode,Date_Time,Result,RCode"}
        For Each Cell As String In {"I=  2 J=  5", "I=  4 J=  5", "I=  3 J=  5", "I=  3 J=  6"}
            For Each PCode As String In {"Bot DO", "Surf DO"}
                Lines.Add(String.Format("{0},{1},2020-01-01 00:00,{2},", Cell, PCode, If(PCode.StartsWith("Bot"), 5, 8)))
            Next
        Next
        File.WriteAllLines(Path.Combine(dir, "EFDC.csv"), Lines)
        Return dir
    End Function

    Friend Shared Function OpenTable(ByVal dir As String, ByVal FileName As String) As clsTable
        If OpenTables Is Nothing Then OpenTables = New List(Of clsTable)
        Dim tbl As New clsTable("", True)
        Assert.True(tbl.CreateDatabaseTable(dir & "\", FileName))
        Return tbl
    End Function

    ''' <summary>Branch "Main", station "Site" with parameter "DO" from M1 (depth 0 to 2) and S1, daily means, January 2020.</summary>
    Private Shared Function MakeCalibration(ByVal Meas As clsTable, ByVal Sim As clsTable) As clsCalibration
        Dim c As New clsCalibration("Calib A")
        c.tblMeasured = Meas : c.tblSimulated = Sim
        c.MinDate = #1/1/2020# : c.MaxDate = #1/31/2020#
        c.TimeAggregation = clsCalibration.enumTimeAgg._1_Day
        Dim p As New clsParameter("DO")
        p.lstStationsMeas.Add("M1") : p.lstParametersMeas.Add("DO")
        p.lstStationsSim.Add("S1") : p.lstParametersSim.Add("DO")
        p.MinDepth = 0 : p.MaxDepth = 2
        Dim sta As New clsStation("Site") : sta.Length = 1.5 : sta.dictParameters.Add(p.Name, p)
        Dim br As New clsBranch("Main") : br.dictStations.Add(sta.Name, sta)
        c.dictBranches.Add(br.Name, br)
        Return c
    End Function

    Private Shared Sub Raise(ByVal f As Object, ByVal Handler As String)
        f.GetType.GetMethod(Handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {f, EventArgs.Empty})
    End Sub

    ''' <summary>A dataset made in the manager is written to the .graph file and comes back when it is opened.</summary>
    <Fact>
    Public Sub DatasetSavedWithGraphFileAndReopened()
        Dim dir As String = MakeDataFolder()
        Dim f As New frmGraph
        Try
            GraphForm = f : OpenTables = f._OpenTables 'as the program's start and the window's Activated event do
            f.Show() : Application.DoEvents()
            Dim Meas As clsTable = OpenTable(dir, "Measured.csv"), Sim As clsTable = OpenTable(dir, "Sim.csv")
            OpenTables.Add(Meas) : OpenTables.Add(Sim)
            Dim Cal As New clsTable
            Assert.True(Cal.CreateCalibrationTable(MakeCalibration(Meas, Sim)))
            OpenTables.Add(Cal)
            'a series of the measured table, so that reopening the file shows no Manage Series dialog
            Assert.True(ActiveGraphTab.AddSeries(Meas, "M1", "DO", Nothing, enumTimeWindow.All, "M1", "DO", "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True))
            Dim GraphFile As String = Path.Combine(dir, "calib.graph")
            f.SaveSettings(GraphFile)
            OpenTables.Clear()

            f.LoadSettings(GraphFile)
            Dim c As clsCalibration = CalibrationTable("Calib A").Calibration
            Assert.Equal("[Measured#csv]", c.tblMeasured.TableName)
            Assert.Equal(#1/31/2020#, c.MaxDate)
            Assert.Equal(clsCalibration.enumTimeAgg._1_Day, c.TimeAggregation)
            Dim p As clsParameter = c.dictBranches("Main").dictStations("Site").dictParameters("DO")
            Assert.Equal({"M1"}, p.lstStationsMeas.ToArray)
            Assert.Equal({"S1"}, p.lstStationsSim.ToArray)
            Assert.Equal(2.0, p.MaxDepth)
            Assert.Equal(1.5, c.dictBranches("Main").dictStations("Site").Length)
        Finally
            OpenTables.Clear()
            f.Dispose()
            GraphForm = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' A calibration graph as Tools > Build Calibration Graphs adds it (a time series of the
    ''' calibration table's station and parameter). Daily means of the measured results at depths
    ''' 0 to 2: 1/1 (6+8)/2 = 7, 1/2 5, 1/4 7, mean 6.333; of the simulated: 1/1 7.5, 1/2 (6+4)/2 = 5,
    ''' then 9, 8, 6.5, 7, 5.5, 6, 8.5, mean 63/9 = 7. Percentiles at p(n+1)/100 of the sorted values:
    ''' simulated 10th at 1.0 = 5, 90th at 9.0 = 9; measured (3 values) 10th at 0.4 and 90th at 3.6
    ''' fall outside, 0.
    ''' </summary>
    <Fact>
    Public Sub CalibrationGraphStatistics()
        Dim dir As String = MakeDataFolder()
        Dim f As New frmGraph
        Try
            GraphForm = f : OpenTables = f._OpenTables
            f.Show() : Application.DoEvents()
            Dim Meas As clsTable = OpenTable(dir, "Measured.csv"), Sim As clsTable = OpenTable(dir, "Sim.csv")
            OpenTables.Add(Meas) : OpenTables.Add(Sim)
            Dim Cal As New clsTable
            Assert.True(Cal.CreateCalibrationTable(MakeCalibration(Meas, Sim)))
            OpenTables.Add(Cal)
            Assert.Equal({"Site"}, Cal.GetStationListByPCode("DO").ToArray)
            Dim tab As clsGraphTab = ActiveGraphTab()
            Assert.True(tab.AddSeries(Cal, "Site", "DO", Nothing, enumTimeWindow.All, "Site", "DO", "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True))
            tab.Refresh()
            Dim Stats As String = tab.Series(0).StatsText
            Assert.Contains("----Simulated Data----\nCount: 9\nMean Value: 7.000\n10th %tile: 5.000\n90th %tile: 9.000", Stats)
            Assert.Contains("----Measured Data----\nCount: 3\nMean Value: 6.333\n10th %tile: 0.000\n90th %tile: 0.000", Stats)
        Finally
            OpenTables.Clear()
            f.Dispose()
            GraphForm = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The report of Manage Calibration Datasets > Display Calibration Statistics, for the data of
    ''' CalibrationGraphStatistics: counts 3 and 9, unpaired days 0 and 6, means, preferred
    ''' percentiles; pairs 1/1 (7, 7.5), 1/2 (5, 5), 1/4 (7, 8): errors 0.5, 0, 1, mean 0.5, RMS
    ''' sqrt(1.25/3) = 0.645, relative 1.5/19 = 7.9%.
    ''' </summary>
    <Fact>
    Public Sub CalibrationReportShowsNumbers()
        Dim dir As String = MakeDataFolder()
        Dim Meas As clsTable = OpenTable(dir, "Measured.csv"), Sim As clsTable = OpenTable(dir, "Sim.csv")
        OpenTables.Add(Meas) : OpenTables.Add(Sim)
        Dim Cal As New clsTable
        Assert.True(Cal.CreateCalibrationTable(MakeCalibration(Meas, Sim)))
        OpenTables.Add(Cal)
        Dim f As New frmCalibrationRpt
        Try
            f.DefaultCalibration = "Calib A"
            f.Show() : Application.DoEvents()
            Assert.Equal({"Main", "Site", "DO"}, {f.cboBranch.Text, f.cboStation.Text, f.cboParameter.Text})
            'Mono's WebBrowser has no engine here and keeps no text, so the report is made as the form makes it
            Dim html As String = Cal.Calibration.CreateReport(f.cboStation.Text, f.cboParameter.Text, HTMLBuilder.clsHTMLBuilder.enumFontSize.Normal)
            For Each Row As String() In {({"Count", "3", "9"}), ({"Unpaired", "0", "6"}), ({"Mean", "6.333", "7.000"}),
                                        ({"10th Percentile", "0.000", "5.000"}), ({"90th Percentile", "0.000", "9.000"}),
                                        ({"Mean Error", "0.500"}), ({"RMS Error", "0.645"}), ({"Relative Error (%)", "7.9"})}
                Assert.Contains("<td>" & String.Join("</td><td align=""right"">", Row) & "</td>", html)
            Next
            'the long report of all stations holds the station's table
            f.cboStation.SelectedIndex = 0
            Assert.Equal("(All Stations--Long Report)", f.cboStation.Text)
            Assert.Contains("<td>Unpaired</td><td align=""right"">0</td><td align=""right"">6</td>", Cal.Calibration.CreateReport(f.cboStation.Text, f.cboParameter.Text, HTMLBuilder.clsHTMLBuilder.enumFontSize.Normal))
        Finally
            OpenTables.Clear()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>Display Calibration Statistics in the manager opens the report on the dataset selected there.</summary>
    <Fact>
    Public Sub StatisticsOpenOnSelectedDataset()
        Dim dir As String = MakeDataFolder()
        Dim Meas As clsTable = OpenTable(dir, "Measured.csv"), Sim As clsTable = OpenTable(dir, "Sim.csv")
        For Each Name As String In {"Calib A", "Calib B"}
            Dim c As clsCalibration = MakeCalibration(Meas, Sim) : c.Name = Name
            Dim Cal As New clsTable
            Assert.True(Cal.CreateCalibrationTable(c))
            OpenTables.Add(Cal)
        Next
        Dim f As New frmCalibrationMgr, Shown As String = ""
        Try
            f.Show() : Application.DoEvents()
            f.cboCalibrationName.SelectedIndex = 1
            Using d As New DialogDriver(Function(x)
                                            If Not TypeOf x Is frmCalibrationRpt Then Return False
                                            Shown = CType(x, frmCalibrationRpt).cboCalibration.Text
                                            x.Close()
                                            Return True
                                        End Function)
                f.btnStats.PerformClick()
                Assert.True(d.Done)
            End Using
            Assert.Equal("Calib B", Shown)
        Finally
            OpenTables.Clear()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>File > Page Setup shows a layout cell that holds calibration statistics as the combo's calibration entry.</summary>
    <Fact>
    Public Sub PageSetupShowsCalibrationCell()
        Dim f As New frmGraph
        Try
            GraphForm = f : OpenTables = f._OpenTables
            f.Show() : Application.DoEvents()
            Dim Layout As New clsLayout("Calib")
            Layout.PageContents(0)(0, 1) = clsCalibration.GetCalibrationString("Calib A", "Main", "Site", "DO")
            Layouts(Layout.Name) = Layout
            Using dlg As New frmLayout With {.DefaultLayoutName = Layout.Name}
                dlg.Show(f)
                Assert.Equal("Calibration Stats...", dlg.cboC0R1.Text)
            End Using
        Finally
            Layouts.Remove("Calib")
            f.Dispose()
            GraphForm = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The editor writes dates and depth limits back when their boxes are left (an empty depth box
    ''' is no limit); the split buttons' main part adds a station or parameter as their menus do.
    ''' </summary>
    <Fact>
    Public Sub EditorWritesDatesAndDepthsBack()
        Dim dir As String = MakeDataFolder()
        Dim Meas As clsTable = OpenTable(dir, "Measured.csv"), Sim As clsTable = OpenTable(dir, "Sim.csv")
        OpenTables.Add(Meas) : OpenTables.Add(Sim)
        Dim f As New frmCalibration(MakeCalibration(Meas, Sim))
        Try
            f.Show() : Application.DoEvents()
            Assert.Equal("DO", f.lstParmsAgg.Text)
            Assert.Equal("0", f.txtMinDepth.Text)
            f.dtMinDate.Value = #1/2/2020#
            Raise(f, "dtMinDate_Validated")
            f.dtMaxDate.Value = #1/3/2020#
            Raise(f, "dtMaxDate_Validated")
            f.txtMinDepth.Text = "0.5"
            Raise(f, "txtMinDepth_Validated")
            f.txtMaxDepth.Text = ""
            Raise(f, "txtMaxDepth_Validated")
            Dim p As clsParameter = f.Calibration.dictBranches("Main").dictStations("Site").dictParameters("DO")
            Assert.Equal(#1/2/2020#, f.Calibration.MinDate)
            Assert.Equal(#1/3/2020#, f.Calibration.MaxDate)
            Assert.Equal(0.5, p.MinDepth)
            Assert.Equal(Double.MaxValue, p.MaxDepth)
            'shown again as the parameter is reselected: an empty box for no limit
            f.lstParmsAgg.SelectedIndex = -1 : f.lstParmsAgg.SelectedIndex = 0
            Assert.Equal({"0.5", ""}, {f.txtMinDepth.Text, f.txtMaxDepth.Text})
        Finally
            OpenTables.Clear()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>Switching the simulated table from an EFDC grid table back to a plain one brings back the general lists.</summary>
    <Fact>
    Public Sub SimulatedTableBackFromEfdc()
        Dim dir As String = MakeDataFolder()
        Dim Meas As clsTable = OpenTable(dir, "Measured.csv"), Sim As clsTable = OpenTable(dir, "Sim.csv"), Efdc As clsTable = OpenTable(dir, "EFDC.csv")
        OpenTables.Add(Meas) : OpenTables.Add(Sim) : OpenTables.Add(Efdc)
        Dim c As New clsCalibration("EFDC")
        c.tblMeasured = Meas : c.tblSimulated = Efdc
        Dim f As New frmCalibration(c)
        Try
            f.Show() : Application.DoEvents()
            f.tabMain.SelectedTab = f.TabPage2 : Application.DoEvents()
            Assert.True(f.tabSim.Visible)
            f.cboTableSim.Text = Sim.TableName
            Assert.Equal({"S1"}, f.chkStationsSim.Items.Cast(Of String).ToArray)
            Assert.True(f.tblSimGeneral.Visible)
        Finally
            OpenTables.Clear()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>New Parameter on a branch that has no station yet does nothing (as New Station does with no branch).</summary>
    <Fact>
    Public Sub NewParameterWithoutStation()
        Dim dir As String = MakeDataFolder()
        Dim Meas As clsTable = OpenTable(dir, "Measured.csv"), Sim As clsTable = OpenTable(dir, "Sim.csv")
        OpenTables.Add(Meas) : OpenTables.Add(Sim)
        Dim c As clsCalibration = MakeCalibration(Meas, Sim)
        c.dictBranches("Main").dictStations.Clear()
        Dim f As New frmCalibration(c)
        Try
            f.Show() : Application.DoEvents()
            Using d As New DialogDriver(DialogDriver.Input("TP"))
                f.btnParmsAgg.PerformClick()
                Assert.Empty(d.Messages)
            End Using
            Assert.Empty(f.lstParmsAgg.Items)
        Finally
            OpenTables.Clear()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Build New Branches on an EFDC simulation: one longitudinal branch per J, its cells in order
    ''' of I with lengths from the cell sizes, each with the listed parameter at the checked depth.
    ''' </summary>
    <Fact>
    Public Sub EfdcBuildBranches()
        Dim dir As String = MakeDataFolder()
        Dim Meas As clsTable = OpenTable(dir, "Measured.csv"), Sim As clsTable = OpenTable(dir, "EFDC.csv")
        OpenTables.Add(Meas) : OpenTables.Add(Sim)
        Dim c As New clsCalibration("EFDC")
        c.tblMeasured = Meas : c.tblSimulated = Sim
        Dim f As New frmCalibration(c)
        Try
            f.Show() : Application.DoEvents()
            Assert.True(f.IsEfdc)
            Assert.Equal({"Bot", "Surf"}, f.chkEFDCDepth.Items.Cast(Of String).ToArray)
            f.chkEFDCDepth.SetItemChecked(0, True)
            f.dgEFDC.Rows(0).SetValues("2", "5", "100", "50")
            f.dgEFDC.Rows(1).SetValues("3", "5", "200", "50")
            f.dgEFDC.Rows(2).SetValues("4", "5", "300", "50")
            f.cboEfdcBranchType.SelectedIndex = 0
            f.txtEfdcIndices.Text = "5, 6"
            f.txtEfdcParmList.Text = "do"
            f.tabMain.SelectedTab = f.TabPage2 : f.tabSim.SelectedTab = f.tpTools : Application.DoEvents()
            f.btnEfdcBuildBranches.Focus()
            f.btnEfdcBuildBranches.PerformClick()

            Assert.Equal({"J=5", "J=6"}, c.dictBranches.Keys.ToArray)
            Dim br As clsBranch = c.dictBranches("J=5")
            Assert.Equal({"I=  2 J=  5", "I=  3 J=  5", "I=  4 J=  5"}, br.dictStations.Keys.ToArray)
            Assert.Equal({50.0, 200.0, 450.0}, br.dictStations.Values.Select(Function(s) s.Length).ToArray)
            Dim p As clsParameter = br.dictStations("I=  3 J=  5").dictParameters("DO")
            Assert.Equal({"I=  3 J=  5"}, p.lstStationsSim.ToArray)
            Assert.Equal({"Bot DO"}, p.lstParametersSim.ToArray)
            Assert.Equal({"DO"}, p.lstParametersMeas.ToArray)
            Assert.Equal("J=6", f.cboBranch.Text)
            Assert.Equal(1, f.lstStationsAgg.Items.Count)
            'the cell range picked for the active station's parameters (GetCheckedStations): I 2 to 3 at J 5
            f.cboEFDCMinI.SelectedIndex = 0 : f.cboEFDCMaxI.SelectedIndex = 1
            f.cboEFDCMinJ.SelectedIndex = 0 : f.cboEFDCMaxJ.SelectedIndex = 0
            Raise(f, "cboEFDC_SelectedIndexCommitted")
            Assert.Equal({"I=  2 J=  5", "I=  3 J=  5"}, c.dictBranches("J=6").dictStations("I=  3 J=  6").dictParameters("DO").lstStationsSim.ToArray)
        Finally
            OpenTables.Clear()
            f.Dispose()
        End Try
    End Sub

End Class
