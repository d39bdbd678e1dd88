Imports System.IO
Imports Xunit
Imports WRDB.Graph
Imports WRDB.Project
Imports WRDB.DBProviders

''' <summary>Graph jobs that act on a WRDB project table: More Criteria (frmSeriesCriteria) and Annotate Titles.</summary>
Public Class GraphProjectJobsTests

    ''' <summary>A temporary SQLite project: table Data (S1 DO at depths 0, 2 and 5 m, CCodes A/B), Stations (S1 on branch Main), PCodes (DO).</summary>
    Private Shared Function ProjectTable() As clsTable
        ' Each call makes its own temporary folder and SQLite project, so tests never share data.
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbprjg_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim prj As New clsProject("Test", True, "")
        Assert.True(prj.CreateTempProject(clsDB.enumDBType.SQLite, Path.Combine(dir, "Project.sqlite")))
        prj.CreateTable("Data")
        ' S and D are short aliases for the column types used in the two CreateTable calls.
        Dim S As clsDB.enumColType = clsDB.enumColType.String, D As clsDB.enumColType = clsDB.enumColType.Double
        With prj.DB
            .CreateTable("PCodes", {"PCode", "Anal_Name", "Units", "Det_Limit", "Min_Criteria", "Max_Criteria"}, {S, S, S, D, D, D})
            .ExecuteNonQuery("INSERT INTO PCodes VALUES ('DO', 'Dissolved Oxygen', 'mg/L', 0.1, 5, 8)")
            .CreateTable("Stations", {"Station_ID", "Station_Name", "Branch_ID", "River_Mile"}, {S, S, S, D})
            ' Station S1 is on branch Main at river mile 10, and the LongProfile test uses that
            ' mile as X.
            .ExecuteNonQuery("INSERT INTO Stations VALUES ('S1', 'Upper', 'Main', 10)")
        End With
        Dim dt As New clsDataTable(prj, "Data")
        ' The depths 0.0, 2.0 and 5.0 m go with results 8 and 6 on 1/1 at 06:00 and 4 on 1/2 at
        ' 06:00.
        dt.InsertRecordFast(New clsDataRecord("S1", #1/1/2020 6:00:00 AM#, "DO", "8", "A", "", Nothing, 0.0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
        dt.InsertRecordFast(New clsDataRecord("S1", #1/1/2020 6:00:00 AM#, "DO", "6", "B", "", Nothing, 2.0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
        dt.InsertRecordFast(New clsDataRecord("S1", #1/2/2020 6:00:00 AM#, "DO", "4", "A", "", Nothing, 5.0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
        ' The inserts are committed, so the clsTable opened next can read the rows.
        dt.Close(clsDataTable.enumEndTransaction.Commit, False)
        Dim tbl As New clsTable("", True)
        Assert.True(tbl.CreateWRDB5Table(prj))
        ' The clsTable is set to read the Data table of the project.
        tbl.TableName = "Data"
        Return tbl
    End Function

    Private Shared Function ShowGraph(ByVal tbl As clsTable) As frmGraph
        Dim f As New frmGraph
        GraphForm = f
        f.Show()
        Application.DoEvents()
        ' ShowGraph turns ExpertMode on and CloseGraph turns it off, so each test must call
        ' CloseGraph in Finally.
        ExpertMode = True
        OpenTables.Add(tbl)
        f.EnableMenus()
        Return f
    End Function

    Private Shared Sub CloseGraph(ByVal f As frmGraph)
        OpenTables.Clear()
        f.Dispose()
        GraphForm = Nothing
        ExpertMode = False
    End Sub

    ''' <summary>Runs the steps in turn on the topmost visible modal form, from a timer (a step returns False to wait).</summary>
    Private Shared Function Answering(ByVal ParamArray Steps() As Func(Of Form, Boolean)) As Timer
        Dim q As New Queue(Of Func(Of Form, Boolean))(Steps)
        Dim tmr As New Timer With {.Interval = 150}
        AddHandler tmr.Tick, Sub()
                                 ' The modal form opened last is taken as the one the user would
                                 ' see on top.
                                 Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                                 ' A tick does nothing while no modal form is shown, while the
                                 ' queue is empty, or while the top form is still loading.
                                 If top Is Nothing OrElse q.Count = 0 OrElse DialogDriver.Loading(top) Then Exit Sub
                                 ' The step is dequeued before it runs, so when a step opens a
                                 ' nested modal dialog, this timer's later ticks find the queue
                                 ' empty and leave that dialog to an inner Answering.
                                 Dim s = q.Dequeue
                                 ' A step that returns False is put back at the front, so the
                                 ' order is kept and the step is retried on the next tick.
                                 If Not s(top) Then q = New Queue(Of Func(Of Form, Boolean))({s}.Concat(q))
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    Private Shared Function Pts(ByVal crv As ZedGraph.CurveItem) As String
        ' X is written as an OLE date, so 2020-01-01 06:00 shows as 43831.25; both values use up
        ' to three decimals.
        Return String.Join(" ", Enumerable.Range(0, crv.NPts).Select(Function(i) String.Format("({0:0.###},{1:0.###})", crv.Points(i).X, crv.Points(i).Y)))
    End Function

    ''' <summary>Manage Series > More Criteria on a project table: depths 0 to 2 m keep the two 6:00 values of S1 DO and drop the 5 m one.</summary>
    <Fact>
    Public Sub MoreCriteriaFiltersSeriesByDepth()
        Dim f As frmGraph = ShowGraph(ProjectTable())
        Dim CritShown As String = ""
        Try
            Using Answering(Function(d As Form)
                                If Not TypeOf d Is frmSeries Then Return False
                                Dim s As frmSeries = d
                                s.lstFiles.SelectedIndex = 0
                                ' DoEvents lets the station and PCode lists fill from the chosen
                                ' file before items are picked there.
                                Application.DoEvents()
                                s.lstStations.ClearSelected() : s.lstStations.SelectedIndex = 0
                                s.lstPCodes.ClearSelected() : s.lstPCodes.SelectedItem = "DO"
                                Using Answering(Function(c As Form)
                                                    If Not TypeOf c Is frmSeriesCriteria Then Return False
                                                    Dim sc As frmSeriesCriteria = c
                                                    ' The depth range shown on opening is recorded and
                                                    ' must be the data's own 0 to 5 m.
                                                    CritShown = sc.txtDepthMin.Text & "-" & sc.txtDepthMax.Text
                                                    ' A maximum of 2 m keeps the rows at 0 and 2 m and
                                                    ' drops the 5 m row.
                                                    sc.txtDepthMax.Text = "2"
                                                    sc.btnOK.PerformClick()
                                                    Return True
                                                End Function)
                                    s.btnCriteria.PerformClick()
                                End Using
                                s.btnAddLeft.PerformClick()
                                s.btnClose.PerformClick()
                                Return True
                            End Function)
                f.mnuToolsManage.PerformClick()
            End Using
            Assert.Equal("0-5", CritShown)
            Assert.Equal("Depths: -9999-2", ActiveGraphTab.Series(0).MoreCriteriaText)
            Assert.Equal(1, ActiveGraphTab.Series.Count)
            ' Both kept points share the time 1/1 06:00, with the values 8 and 6.
            Assert.Equal("(43831.25,8) (43831.25,6)", Pts(ActiveGraphTab.Series(0).ZedCurve))
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>Tools > Annotate Titles: the tab's title becomes the template with the Branch ID of the series' station from the project's Stations table.</summary>
    <Fact>
    Public Sub AnnotateTitlesFromStationsBranch()
        Dim f As frmGraph = ShowGraph(ProjectTable())
        Try
            Assert.True(ActiveGraphTab.AddSeries(OpenTables(0), "S1", "DO", Nothing, enumTimeWindow.All, "S1", "DO", "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True))
            Using Answering(Function(d As Form)
                                ' The prompt is found by its TextBox rather than by its type, and
                                ' a form without one makes the step wait.
                                Dim tb As TextBox = d.Controls.OfType(Of TextBox).FirstOrDefault
                                If tb Is Nothing Then Return False
                                ' Setting DialogResult closes the modal prompt; the "~" in the
                                ' template is replaced by the station's Branch ID, giving "Branch
                                ' Main DO".
                                tb.Text = "Branch ~ DO" : d.DialogResult = DialogResult.OK
                                Return True
                            End Function)
                f.mnuToolsAnnotateTitles.PerformClick()
            End Using
            Assert.Equal("Branch Main DO", ActiveGraphTab.GraphOptions.GraphTitle)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>A graph file of a project query (a SqlString with WHERE and TableName TMP_Query) opens again once the
    ''' query's table is gone: the table is made anew from the query.</summary>
    <Fact>
    Public Sub GraphFileOfProjectQueryOpens()
        Dim prj As clsProject = ProjectTable().WRDBProject
        Dim Cfg As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        ' Pointing XDG_CONFIG_HOME at the project folder makes clsWRDBIniFile read and write this
        ' test's settings file, and the old value is restored in Finally.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", prj.WorkingDir) 'the WRDB settings file of this test
        Dim ini As New clsWRDBIniFile
        ' The project "Test" is registered as tab-separated fields, so that the table below can be
        ' opened by project name.
        ini.SetKeyText("Projects", "Test", String.Join(vbTab, "SQLite", Path.Combine(prj.WorkingDir, "Project.sqlite"), "", "", ""))
        ini.Save()
        Dim tbl As New clsTable("", True)
        Assert.True(tbl.CreateWRDB5Table("Test"))
        tbl.SqlString = "SELECT * FROM Data WHERE Depth_M <= 2"
        ' The query's result is stored as TMP_Query, the table that the graph file will name.
        prj.DB.ExecuteNonQuery("CREATE TABLE TMP_Query AS " & tbl.SqlString) 'as the query left it
        tbl.TableName = "TMP_Query"
        Dim f As frmGraph = ShowGraph(tbl)
        GroupFileName = Path.Combine(prj.WorkingDir, "Query.graph")
        Try
            Assert.True(ActiveGraphTab.AddSeries(tbl, "S1", "DO", Nothing, enumTimeWindow.All, "S1", "DO", "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True))
            f.EnableMenus()
            f.mnuFileSaveGroup.PerformClick()
            CloseGraph(f)
            ' The table is dropped after the save, so the reopen has to build it again from
            ' SqlString.
            prj.DB.DropTable("TMP_Query")
            ' With LoadFile set before Show, the saved graph file opens while the form is shown.
            f = New frmGraph With {.LoadFile = GroupFileName}
            GraphForm = f
            Using d As New DialogDriver()
                f.Show()
                Application.DoEvents()
                Assert.Empty(d.Messages)
            End Using
            Assert.Equal("TMP_Query", OpenTables(0).TableName)
            Assert.Equal("(43831.25,8) (43831.25,6)", Pts(ActiveGraphTab.Series(0).ZedCurve))
        Finally
            CloseGraph(f)
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Cfg)
        End Try
    End Sub

    ''' <summary>A longitudinal profile of a project table: the branch's results at the date, at the river miles of the project's Stations.</summary>
    <Fact>
    Public Sub LongProfileOfProjectTable()
        Dim f As frmGraph = ShowGraph(ProjectTable())
        Try
            Assert.True(f.ChangeGraphType(enumGraphType.LongProfile))
            ' The series is named by the branch, Main, and fixed at a date rather than a time
            ' window.
            Assert.True(ActiveGraphTab.AddSeries(OpenTables(0), "Main", "DO", #1/1/2020 6:00:00 AM#, enumTimeWindow.None, "Main", "DO", "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True))
            ' X is S1's river mile, 10, and Y is the two results at 1/1 06:00; the 1/2 value does
            ' not appear.
            Assert.Equal("(10,8) (10,6)", Pts(ActiveGraphTab.Series(0).ZedCurve))
        Finally
            CloseGraph(f)
        End Try
    End Sub

End Class
