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

    ''' <summary>What a mouse click on a toolbar button raises (Mono's PerformClick raises only the button's Click).</summary>
    Friend Shared Sub ClickButton(ByVal Strip As ToolStrip, ByVal Item As ToolStripItem)
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Strip, {New ToolStripItemClickedEventArgs(Item)})
        Item.PerformClick()
    End Sub

    Friend Shared Sub CloseGraph(ByVal f As frmGraph)
        If OpenTables IsNot Nothing Then OpenTables.Clear()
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

    ''' <summary>View > Data Table lists each series' dates and values; View > Summary Statistics has their counts and means.</summary>
    <Fact>
    Public Sub DataTableAndStatistics()
        Dim f As frmGraph = ShowGraph(MakeDataFolder())
        Try
            f.mnuViewData.PerformClick()
            Application.DoEvents()
            Dim dg As DataGridView = TableForm.dgTable
            Assert.Equal(4, dg.ColumnCount)
            Assert.Equal({6.0, 8.0, 5.0}, Enumerable.Range(0, 3).Select(Function(r) CDbl(dg.Rows(r).Cells(1).Value)).ToArray)
            Assert.Equal(9.0, CDbl(dg.Rows(3).Cells(3).Value))
            f.mnuViewStats.PerformClick()
            Application.DoEvents()
            Dim Lines As New List(Of String)
            For Each n As TreeNode In StatsForm.tvStats.Nodes
                Lines.Add(n.Text)
                For Each c As TreeNode In n.Nodes
                    Lines.Add(n.Text & "|" & c.Text)
                Next
            Next
            Assert.Contains("Summary for All Series|Count: 7", Lines)
            Assert.Contains("Summary for All Series|Mean Value: 6.500", Lines) '45.5 / 7
            Assert.Contains("Summary for All Series|Min Value: 4.000", Lines)
        Finally
            If TableForm IsNot Nothing Then TableForm.Close()
            If StatsForm IsNot Nothing Then StatsForm.Close()
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>View > Gridlines and Legend turn them over; the zoom items go back to the whole data.</summary>
    <Fact>
    Public Sub GridlinesLegendAndZoom()
        Dim f As frmGraph = ShowGraph(MakeDataFolder())
        Try
            Dim Pane As ZedGraph.GraphPane = ActiveGraphTab.Zed.GraphPane
            Dim Grid As Boolean = Pane.YAxis.MajorGrid.IsVisible
            f.mnuViewGridlines.PerformClick()
            Assert.Equal(Not Grid, Pane.YAxis.MajorGrid.IsVisible)
            Dim Legend As Boolean = Pane.Legend.IsVisible
            f.mnuViewLegend.PerformClick()
            Assert.Equal(Not Legend, Pane.Legend.IsVisible)
            Dim Max As Double = Pane.YAxis.Scale.Max
            Pane.ZoomStack.Push(Pane, ZedGraph.ZoomState.StateType.Zoom)
            Pane.YAxis.Scale.Max = 6 : Pane.YAxis.Scale.MaxAuto = False
            f.mnuViewZoomPrev.PerformClick()
            Assert.Equal(Max, Pane.YAxis.Scale.Max)
            Pane.YAxis.Scale.Max = 6 : Pane.YAxis.Scale.MaxAuto = False
            f.mnuViewZoomAll.PerformClick()
            Assert.True(Pane.YAxis.Scale.Max >= 9)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>Tabs: copy (same curves), move to first, rename, remove all but this, remove all.</summary>
    <Fact>
    Public Sub TabJobs()
        Dim f As frmGraph = ShowGraph(MakeDataFolder())
        ExpertMode = True 'no "are you sure" prompts
        Try
            Dim Saved As String = Curves()
            f.mnuTabCopy.PerformClick()
            Assert.Equal(3, f.TabGraph.TabCount)
            Assert.Equal(1, f.TabGraph.SelectedIndex)
            Assert.Equal("Copy of Graph 1", f.TabGraph.SelectedTab.Text)
            Assert.Equal(Saved, Curves())
            f.mnuTabMove.DropDownItems(0).PerformClick()
            Assert.Equal("Copy of Graph 1", f.TabGraph.TabPages(0).Text)
            Assert.Same(ActiveGraphTab, f.TabGraph.TabPages(0).Tag)
            Using New DialogDriver(DialogDriver.Input("Renamed"))
                f.mnuTabRename.PerformClick()
            End Using
            Assert.Equal("Renamed", f.TabGraph.TabPages(0).Text)
            Assert.Equal("Renamed", ActiveGraphTab.Name)
            f.mnuTabRemoveAllButThis.PerformClick()
            Assert.Equal(2, f.TabGraph.TabCount)
            Assert.Equal("Renamed", f.TabGraph.TabPages(0).Text)
            f.mnuTabRemoveAll.PerformClick()
            Assert.Equal(2, f.TabGraph.TabCount)
            Assert.Equal(0, ActiveGraphTab.Series.Count)
        Finally
            ExpertMode = False
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>Draw > Delete/Hide/Show All act on the drawn objects; Delete keeps the ones the program places (Tag set).</summary>
    <Fact>
    Public Sub DrawHideShowDelete()
        Dim f As frmGraph = ShowGraph(MakeDataFolder())
        Try
            Dim Objs As ZedGraph.GraphObjList = ActiveGraphTab.Zed.GraphPane.GraphObjList
            Objs.Clear()
            Objs.Add(New ZedGraph.BoxObj(0, 0, 1, 1))
            Objs.Add(New ZedGraph.TextObj("note", 0, 0) With {.Tag = "Note"})
            f.mnuDrawHideAll.PerformClick()
            Assert.All(Objs, Sub(o) Assert.False(o.IsVisible))
            f.mnuDrawShowAll.PerformClick()
            Assert.All(Objs, Sub(o) Assert.True(o.IsVisible))
            f.mnuDrawDeleteAll.PerformClick()
            Assert.Equal(1, Objs.Count)
            Assert.Equal("Note", Objs(0).Tag)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>File > Movie writes an AVI with one frame per slider step, each the size of the graph, at the Fastest speed's 1000 frames a second.</summary>
    <Fact>
    Public Sub MovieToAvi()
        Dim dir As String = MakeDataFolder()
        Dim f As frmGraph = ShowGraph(dir)
        Try
            f.Size = New Size(1200, 900) 'a frame of over 2 MB: over 2 GB a second
            f.mnuViewAnimateSpeed.DropDownItems(4).PerformClick() 'Fastest
            f.tbAnim.Visible = True
            Application.DoEvents()
            f.trkAnim.SmallChange = 250000 'five steps
            Dim AviName As String = Path.Combine(dir, "Movie.avi")
            Using New DialogDriver(DialogDriver.SaveAs(AviName))
                f.mnuFileMovie.PerformClick()
            End Using
            Dim b() As Byte = File.ReadAllBytes(AviName)
            Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(b, 0, 4))
            Assert.Equal("AVI ", Text.Encoding.ASCII.GetString(b, 8, 4))
            'main header: "avih", size, then microseconds per frame ... total frames at +16, width +32, height +36
            Dim h As Integer = Text.Encoding.ASCII.GetString(b).IndexOf("avih") + 8
            Dim Frames As Integer = 5
            Assert.Equal(1000, BitConverter.ToInt32(b, h)) 'microseconds per frame
            Assert.Equal(Frames, BitConverter.ToInt32(b, h + 16))
            Assert.Equal(ActiveGraphTab.Zed.Width, BitConverter.ToInt32(b, h + 32))
            Assert.Equal(ActiveGraphTab.Zed.Height, BitConverter.ToInt32(b, h + 36))
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>View > Animate plays (the timer runs and the slider moves); Pause stops it; Next steps once; Speed sets the timer.</summary>
    <Fact>
    Public Sub AnimatePlayPauseStep()
        Dim f As frmGraph = ShowGraph(MakeDataFolder())
        Try
            f.mnuViewAnimate.PerformClick()
            Assert.True(f.tbAnim.Visible)
            Assert.True(f.tbAnimPlay.Checked)
            Assert.True(f.mnuViewAnimate.Checked)
            Dim v As Integer = f.trkAnim.Value
            Assert.True(WaitFor(Function() f.trkAnim.Value <> v, 5))
            f.tbAnimPause.PerformClick()
            Assert.False(f.tbAnimPlay.Checked)
            Assert.False(f.mnuViewAnimate.Checked)
            v = f.trkAnim.Value
            Assert.False(WaitFor(Function() f.trkAnim.Value <> v, 1))
            f.trkAnim.Value = f.trkAnim.Minimum
            ClickButton(f.tbAnim, f.tbAnimNext)
            Assert.Equal(f.trkAnim.Minimum + f.trkAnim.SmallChange, f.trkAnim.Value)
            ClickButton(f.tbAnim, f.tbAnimNext) 'past the end it wraps to the start
            Assert.Equal(f.trkAnim.Minimum, f.trkAnim.Value)
            f.mnuViewAnimateSpeed.DropDownItems(4).PerformClick()
            Assert.Equal(5, ActiveGraphTab.AnimationInfo.Speed)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    Private Shared Function Answer(ByVal r As DialogResult, ByVal MessageBox As Boolean) As Func(Of Form, Boolean)
        Return Function(m As Form)
                   If m.GetType.Name.Contains("MessageBox") <> MessageBox Then Return False
                   m.DialogResult = r
                   Return True
               End Function
    End Function

    ''' <summary>File > New asks to save a changed graph; No clears tables and tabs (the template dialog cancelled).</summary>
    <Fact>
    Public Sub NewAsksToSaveThenClears()
        Dim f As frmGraph = ShowGraph(MakeDataFolder())
        Try
            f.mnuViewLegend.PerformClick() 'a change
            Dim d As New DialogDriver(Answer(DialogResult.No, True), Answer(DialogResult.Cancel, False))
            Using d
                f.mnuFileNew.PerformClick()
            End Using
            Assert.True(d.Done)
            Assert.Equal(1, d.Messages.Count)
            Assert.Equal(0, OpenTables.Count)
            Assert.Equal(2, f.TabGraph.TabCount)
            Assert.Equal(0, ActiveGraphTab.Series.Count)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>File > Exit of a changed graph asks to save; Cancel keeps the window open.</summary>
    <Fact>
    Public Sub ExitAsksToSave()
        Dim f As frmGraph = ShowGraph(MakeDataFolder())
        Try
            f.mnuViewLegend.PerformClick()
            Dim d As New DialogDriver(Answer(DialogResult.Cancel, True))
            Using d
                f.mnuFileExit.PerformClick()
            End Using
            Assert.True(d.Done)
            Assert.False(f.IsDisposed)
            Assert.True(f.Visible)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>View > Series &amp; Graph Properties (F4) opens and closes the properties panel; showing a toolbar leaves it as it is.</summary>
    <Fact>
    Public Sub PropertiesPanel()
        Dim f As frmGraph = ShowGraph(MakeDataFolder())
        Try
            Dim Start As Boolean = f.splitMain.IsCollapsed
            f.mnuViewProperties.PerformClick()
            Application.DoEvents()
            Assert.Equal(Not Start, f.splitMain.IsCollapsed)
            f.mnuViewProperties.PerformClick()
            Application.DoEvents()
            Assert.Equal(Start, f.splitMain.IsCollapsed)
            If Not Start Then f.mnuViewProperties.PerformClick()
            f.tbAnim.Visible = True 'the panel's height changes
            Application.DoEvents()
            Assert.True(f.splitMain.IsCollapsed)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>View > Copy puts the graph's image on the clipboard.</summary>
    <Fact>
    Public Sub CopyGraphToClipboard()
        Dim f As frmGraph = ShowGraph(MakeDataFolder())
        Try
            Clipboard.Clear()
            Dim d As New DialogDriver()
            Using d
                f.mnuViewCopy.PerformClick()
                Application.DoEvents()
            End Using
            Assert.Empty(d.Messages)
            Assert.True(Clipboard.ContainsImage) '(Mono's X11 clipboard does not give it back to the same program)
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>An open-file dialog: type the full path and press Open.</summary>
    Private Shared Function OpenFile(ByVal FileName As String) As Func(Of Form, Boolean)
        Return Function(m As Form)
                   Dim open As Button = DialogDriver.AllControls(m).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open")
                   If open Is Nothing Then Return False
                   DialogDriver.AllControls(m).OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = FileName
                   open.PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>File > Save As names the file; after File > New, Open Last and the Recent Files list bring the graph back.</summary>
    <Fact>
    Public Sub SaveAsOpenLastAndRecent()
        Dim dir As String = MakeDataFolder()
        Dim FileName As String = Path.Combine(dir, "Saved.graph")
        Dim f As frmGraph = ShowGraph(dir)
        Try
            Dim Saved As String = Curves()
            Using New DialogDriver(DialogDriver.SaveAs(FileName))
                f.mnuFileSaveGroupAs.PerformClick()
            End Using
            Assert.True(File.Exists(FileName))
            Assert.Equal(FileName, GroupFileName)
            Assert.StartsWith("Saved.graph - ", f.Text)
            For Each Reopen As Action In {Sub() f.mnuFileOpenLast.PerformClick(), Sub() f.mnuFileRecent.DropDownItems(0).PerformClick()}
                'No to a save prompt if one comes (Open Last marks the graph changed), then no template
                Using New DialogDriver(Function(m As Form)
                                           m.DialogResult = If(m.GetType.Name.Contains("MessageBox"), DialogResult.No, DialogResult.Cancel)
                                           Return m.DialogResult = DialogResult.Cancel
                                       End Function)
                    f.mnuFileNew.PerformClick()
                End Using
                Assert.Equal(0, ActiveGraphTab.Series.Count)
                Assert.Equal("", GroupFileName)
                Reopen()
                Assert.Equal(FileName, GroupFileName)
                Assert.Equal(1, OpenTables.Count)
                Assert.Equal(Saved, Curves())
            Next
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>File > Open of a .graph file loads it.</summary>
    <Fact>
    Public Sub OpenGraphFile()
        Dim dir As String = MakeDataFolder()
        Dim FileName As String = Path.Combine(dir, "Opened.graph")
        Dim f As frmGraph = ShowGraph(dir), Saved As String = Curves()
        f.SaveSettings(FileName)
        CloseGraph(f)
        f = New frmGraph
        GraphForm = f
        Try
            f.Show()
            Application.DoEvents()
            Using New DialogDriver(OpenFile(FileName))
                f.mnuFileOpenGroup.PerformClick()
            End Using
            Assert.Equal(FileName, GroupFileName)
            Assert.Equal(Saved, Curves())
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>File > Send to Archive zips the graph file with the data file it uses.</summary>
    <Fact>
    Public Sub ArchiveGraphAndData()
        Dim dir As String = MakeDataFolder()
        Dim ZipName As String = Path.Combine(dir, "Archive.zip")
        Dim f As frmGraph = ShowGraph(dir)
        Try
            GroupFileName = Path.Combine(dir, "Test.graph")
            f.mnuFileSaveGroup.PerformClick()
            Dim d As New DialogDriver(DialogDriver.SaveAs(ZipName), Answer(DialogResult.OK, False))
            Using d
                f.mnuFileArchive.PerformClick()
            End Using
            Assert.True(d.Done)
            Using z As New ICSharpCode.SharpZipLib.Zip.ZipFile(ZipName)
                Dim Names As List(Of String) = z.Cast(Of ICSharpCode.SharpZipLib.Zip.ZipEntry).Select(Function(en) Path.GetFileName(en.Name)).ToList
                Assert.Equal({"Data.csv", "Test.graph"}, Names.OrderBy(Function(n) n).ToArray)
            End Using
        Finally
            CloseGraph(f)
        End Try
    End Sub

    ''' <summary>File > Exit of a changed graph: Yes saves it before the window closes.</summary>
    <Fact>
    Public Sub ExitSavesOnYes()
        Dim dir As String = MakeDataFolder()
        Dim f As frmGraph = ShowGraph(dir)
        Try
            GroupFileName = Path.Combine(dir, "Exit.graph")
            f.mnuViewLegend.PerformClick()
            Using New DialogDriver(Answer(DialogResult.Yes, True))
                f.mnuFileExit.PerformClick()
            End Using
            Assert.True(File.Exists(GroupFileName))
            Assert.False(f.Visible)
        Finally
            CloseGraph(f)
        End Try
    End Sub

End Class
