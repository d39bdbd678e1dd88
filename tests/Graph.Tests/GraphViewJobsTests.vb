Imports System.IO
Imports Xunit
Imports WRDB.Graph

''' <summary>View, tab, draw, animation and graph-file jobs of the graph window, on a data file made here.</summary>
Public Class GraphViewJobsTests

    ''' <summary>A folder with Data.csv: DO at S1 (3 values) and S2 (4 values).</summary>
    Friend Shared Function MakeDataFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbview_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllLines(Path.Combine(dir, "Data.csv"), {
            "Station_ID,PCode,Date_Time,Result,RCode",
            "S1,DO,2020-01-01 06:00,6,", "S1,DO,2020-01-01 18:00,8,", "S1,DO,2020-01-02 12:00,5,",
            "S2,DO,2020-01-01 00:00,7.5,", "S2,DO,2020-01-02 00:00,6,", "S2,DO,2020-01-02 12:00,4,", "S2,DO,2020-01-03 00:00,9,"})
        Return dir
    End Function

    ''' <summary>Opens the graph window with Data.csv and S1, S2 DO drawn as a time series in the active tab.</summary>
    Friend Shared Function ShowGraph(ByVal dir As String) As frmGraph
        Dim tbl As New clsTable("", True)
        Assert.True(tbl.CreateDatabaseTable(dir & "\", "Data.csv"))
        Dim f As New frmGraph
        GraphForm = f
        f.Show()
        Application.DoEvents()
        OpenTables.Add(tbl)
        For Each sta As String In {"S1", "S2"}
            Assert.True(ActiveGraphTab.AddSeries(tbl, sta, "DO", Nothing, enumTimeWindow.All, sta, "DO", "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True))
        Next
        ActiveGraphTab.Refresh()
        f.EnableMenus() 'as Manage Series does
        Return f
    End Function

    ''' <summary>Label, point count and last Y of each curve in the active tab.</summary>
    Friend Shared Function Curves() As String
        Return String.Join(";", ActiveGraphTab.Zed.GraphPane.CurveList.Select(Function(c) String.Format("{0}:{1}:{2}", c.Label.Text, c.NPts, If(c.NPts > 0, c.Points(c.NPts - 1).Y, 0))))
    End Function

    Friend Shared Sub CloseGraph(ByVal f As frmGraph)
        OpenTables.Clear()
        f.Dispose()
        GraphForm = Nothing
    End Sub

    ''' <summary>File > Save writes the .graph file and opening it in a new window brings back the tables, series and points.</summary>
    <Fact>
    Public Sub SaveAndOpenGraphFile()
        Dim dir As String = MakeDataFolder()
        Dim FileName As String = Path.Combine(dir, "Test.graph")
        Dim f As frmGraph = ShowGraph(dir), Saved As String
        Try
            ActiveGraphTab.GraphOptions.GraphTitle = "My DO"
            Saved = Curves()
            GroupFileName = FileName
            f.mnuFileSaveGroup.PerformClick()
            Assert.True(File.Exists(FileName))
        Finally
            CloseGraph(f)
        End Try
        f = New frmGraph
        GraphForm = f
        Try
            f.LoadFile = FileName
            f.Show()
            Application.DoEvents()
            Assert.Equal(1, OpenTables.Count)
            Assert.Equal(2, ActiveGraphTab.Series.Count)
            Assert.Equal("My DO", ActiveGraphTab.GraphOptions.GraphTitle)
            Assert.Equal(Saved, Curves())
            Assert.Contains("DO at S2:4:9", Saved)
        Finally
            CloseGraph(f)
        End Try
    End Sub

End Class
