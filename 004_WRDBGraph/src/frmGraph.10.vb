' Handles the graph form's property grids, axis selection, series removal and the menu commands
' that build graph tabs in bulk from one table's stations and parameters and then annotate them. A
' build starts in GetTable, which picks the source table, then a dialog narrows the stations and
' PCodes, and then loops over PCodes and stations, creating tabs with AddGraphTab and filling
' whichever tab ActiveGraphTab returns. Calibration builds also add probability and scatter tabs
' and record each group of tabs as a 2x2 page of the "Calibration" layout. The form-level flags
' _IsModified, _IsLoadCancelled and _IsBuildCancelled are shared across handlers: a status bar
' click sets the cancel flags, and the build loop polls them. The annotation loops visit every tab
' page except the last one in TabGraph.
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Threading

Imports ZedGraph
Imports WRDB
Imports WRDB.Common
Imports WRDB.Controls
Imports WRDB.Project

Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Axis wrapper shown in pgAxes. SetAxisProperties replaces it whenever the axis or axis index
    ''' selection changes, so grid edits always act on the axis currently chosen in the two combos.
    ''' </summary>
    Private _Axis As clsAxis

    ''' <summary>
    ''' One handler serves the series, graph-option and axis grids. After any edit, AxisChange
    ''' recomputes the scales before Refresh redraws, so new ranges or scale types take effect. The
    ''' grid that raised the event is refreshed so that values derived from the edit show their new
    ''' state.
    ''' </summary>
    Private Sub pg_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgSeries.PropertyValueChanged, pgGraphOptions.PropertyValueChanged, pgAxes.PropertyValueChanged
        Try
            With ActiveGraphTab.Zed
                .AxisChange()
                .Refresh()
            End With
            CType(s, PropertyGrid).Refresh()
            _IsModified = True
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub tabProperties_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabProperties.Resize
        ' Stops the properties tab from shrinking to nothing: a resize that leaves it at 0 pixels
        ' wide resets it to 10.
        If tabProperties.Width = 0 Then tabProperties.Width = 10
    End Sub

    Private Sub Statusbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Statusbar.Click
        ' A status bar click is the cancel gesture. Both flags are set because either a load or a
        ' build may be running. mnuToolsBuild_Click checks _IsBuildCancelled after each station
        ' and after each PCode.
        _IsLoadCancelled = True
        _IsBuildCancelled = True
    End Sub

    ''' <summary>
    ''' Picks the source table. With no tables open, the user selects some first, and Cancel returns
    ''' Nothing. A lone open table is returned at once unless CalibrationOnly is set. Otherwise the
    ''' eligible tables (calibration tables only, when requested) are listed. One candidate is
    ''' returned without a dialog, none gives a warning and Nothing, and several open a
    ''' single-selection picker.
    ''' </summary>
    Private Function GetTable(Optional ByVal CalibrationOnly As Boolean = False) As clsTable
        If OpenTables.Count = 0 Then
            Dim F As New frmSelectTable("", ExpertMode)
            If F.ShowDialog(Me) = DialogResult.OK Then
                For Each T As clsTable In F.SelectedTables
                    OpenTables.Add(T)
                Next
            Else
                Return Nothing
            End If
            F = Nothing
        End If
        ' With CalibrationOnly set, even a single open table goes through the type filter below,
        ' so a non-calibration table is never returned for a calibration build.
        If OpenTables.Count = 1 AndAlso Not CalibrationOnly Then Return OpenTables(0)
        Dim L As New frmClose
        L.Text = "Select Table"
        L.btnSelectAll.Enabled = False
        L.lstTables.SelectionMode = SelectionMode.One
        Dim dt As clsTable = Nothing
        For Each T As clsTable In OpenTables
            If CalibrationOnly AndAlso T.TableType <> clsTable.enumTableType.Calibration Then Continue For
            L.lstTables.Items.Add(T.ToString)
            ' dt ends up as the last eligible table, which is the only one when just one item was
            ' listed, so the next test can return it without showing the dialog.
            dt = T
        Next
        If L.lstTables.Items.Count = 1 Then Return dt
        If L.lstTables.Items.Count = 0 Then
            WarningMsg("No calibration datasets have been defined yet. Using menu items on the ""Files | Data Files and Tables"" menu please follow this procedure:\n\n\t\b Open existing data tables or files (usually a WRDB table for measured data and BMD file for simulated)\n\n\t\b Select Manage Calibration Datasets menu to create a new dataset and then proceed to map stations and parameters from each existing table\n\n\t\b Return to this menu to build tabs and layouts\n\nSee the Help manual for more information.")
            Return Nothing
        End If
        If L.ShowDialog(Me) = DialogResult.OK Then
            For Each T As clsTable In OpenTables
                If CalibrationOnly AndAlso T.TableType <> clsTable.enumTableType.Calibration Then Continue For
                ' The chosen item is matched back by display text; if two eligible tables share
                ' the same ToString, the first one in OpenTables is returned.
                If T.ToString = L.lstTables.Text Then Return T
            Next
        Else
            Return Nothing
        End If
        Return Nothing
    End Function
    
    ''' <summary>
    ''' The menu item that raised the event decides the layout. Single puts every series in one new
    ''' tab, MultiP makes one tab per PCode, and MultiSP makes one tab per station/PCode pair. Calib
    ''' makes a time-series, a probability and a scatter tab per pair, plus one page in the
    ''' Calibration layout. Calibration builds only accept calibration tables.
    ''' </summary>
    Private Sub mnuToolsBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuToolsBuildSingle.Click, mnuToolsBuildMultiP.Click, mnuToolsBuildMultiSP.Click, _
                mnuToolsBuildCalib.Click
        Try
            Dim Table As clsTable = GetTable(sender Is mnuToolsBuildCalib)
            If Table Is Nothing Then Return
            WriteProgress(GraphForm, "Getting lists of stations and pcodes...")
            Dim StationIDs As List(Of String) = Table.GetStationList("")
            ' A null station list ends the build quietly. The PCode list is used without that
            ' check.
            If StationIDs Is Nothing Then Return
            Dim PCodes As List(Of String) = Table.GetPCodeList("")
            Dim F As New frmSelectStaPCode
            With F.chkStation
                ' Every station and parameter starts checked, so accepting the dialog unchanged
                ' builds for all of them.
                .Items.AddRange(StationIDs.ToArray())
                For i As Integer = 0 To .Items.Count - 1
                    .SetItemChecked(i, True)
                Next
            End With
            With F.chkParameter
                .Items.AddRange(PCodes.ToArray())
                For i As Integer = 0 To .Items.Count - 1
                    .SetItemChecked(i, True)
                Next
            End With
            Dim TitlePrefix As String
            Dim IncludeTitle, IncludeStats, IncludeLimits As Boolean
            If F.ShowDialog(Me) = DialogResult.OK Then
                StationIDs.Clear()
                For Each StationID As String In F.chkStation.CheckedItems
                    StationIDs.Add(StationID)
                Next
                PCodes.Clear()
                For Each PCode As String In F.chkParameter.CheckedItems
                    PCodes.Add(PCode)
                Next
                IncludeTitle = F.chkTitle.Checked
                IncludeStats = F.chkStats.Checked
                IncludeLimits = F.chkPCodeLimits.Checked
                TitlePrefix = F.txtTitle.Text
                ' The title template is saved so the Annotate Titles command offers it as its
                ' default next time.
                SaveSetting("WRDBGRAPH", Me.Name, "TitlePrefix", TitlePrefix)
                F.Dispose()
            Else
                F.Dispose()
                Return
            End If
            F = Nothing
            ' Count is the expected number of series, used in the confirmation prompt and as the
            ' progress total. It counts the selected stations under each selected PCode. A
            ' calibration build triples it for the three tabs per pair, so 4 matching pairs give
            ' 12. Pairs skipped later for missing data still count.
            Dim Count As Integer = 0
            For Each PCode As String In PCodes
                For Each StationID As String In Table.GetStationListByPCode(PCode)
                    If StationIDs.Contains(StationID) Then Count += 1
                Next
            Next
            If sender Is mnuToolsBuildCalib Then Count *= 3
            WriteProgress(GraphForm)
            If Not ExpertMode Then
                If WarningMsg("You are about to add {0} series to one or more tabs; do you want to continue?", Count) = Windows.Forms.DialogResult.Cancel Then Return
            End If
            ' Single mode creates its one tab here, and every series below lands in it; the other
            ' modes create tabs inside the loops.
            If sender Is mnuToolsBuildSingle Then AddGraphTab()
            Dim SeriesCount As Integer = 0
            _IsBuildCancelled = False
            ' The tab control stays hidden while tabs are added. The Finally block shows it again
            ' on every exit, including errors.
            TabGraph.Visible = False
            Dim L As clsLayout = Nothing
            If sender Is mnuToolsBuildCalib Then
                ' The Calibration layout is created if missing and then reset. Its old pages are
                ' cleared, and it becomes a portrait 2x2 grid with borders. AutoAssign is off
                ' because each page's cells are filled explicitly below.
                If Not Layouts.TryGetValue("Calibration", L) Then Layouts.Add("Calibration", New clsLayout("Calibration"))
                L = Layouts("Calibration")
                With L
                    .PageContents.Clear()
                    .NumCols = 2
                    .NumRows = 2
                    .Landscape = False
                    .DrawBorders = True
                    .AutoAssign = False
                End With
            End If
            For Each PCode As String In PCodes
                If sender Is mnuToolsBuildMultiP Then AddGraphTab()
                For Each StationID As String In Table.GetStationListByPCode(PCode)
                    If StationIDs.Contains(StationID) Then
                        ' Only the part before the first " - " is used as the code, so an entry
                        ' like "X1 - text" gives "X1". That short code feeds AddSeries, the tab
                        ' names and the calibration lookup.
                        Dim Loc As String = StringSplit(PCode, " - ", False)(0)
                        Dim Site As String = StringSplit(StationID, " - ", False)(0)
                        If sender Is mnuToolsBuildCalib Then
                            ' In calibration mode a pair is skipped unless both its measured and
                            ' its simulated data have rows. A skipped pair adds no tabs and no
                            ' page.
                            If Table.Calibration.GetData(Site, Loc, clsCalibration.enumDataType.Measured).Rows.Count = 0 OrElse _
                                Table.Calibration.GetData(Site, Loc, clsCalibration.enumDataType.Simulated).Rows.Count = 0 Then _
                                Continue For
                        End If
                        Dim Page As New clsPaneContents
                        ' MultiSP and Calib open a new tab per pair. MultiP opened its tab per
                        ' PCode above, and Single reuses its one tab.
                        If sender Is mnuToolsBuildMultiSP Or sender Is mnuToolsBuildCalib Then AddGraphTab()
                        With ActiveGraphTab()
                            ' The series is added for the whole time window on the first left Y
                            ' axis, with site and code as both the data keys and the label parts.
                            .AddSeries(Table, Site, Loc, Nothing, enumTimeWindow.All, Site, Loc, "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True, Nothing)
                            If sender Is mnuToolsBuildMultiP Then
                                .Name = Loc
                                .GraphOptions.GraphTitle = .Name
                            ElseIf sender Is mnuToolsBuildMultiSP Or sender Is mnuToolsBuildCalib Then
                                .Name = Loc & " at " & Site
                                .GraphOptions.GraphTitle = .Name
                            End If
                            .ZoomExtents(Nothing, Nothing)
                            ' The calibration page is filled by cell. Cell (0,0) holds the
                            ' time-series tab, (1,0) the probability tab, (1,1) the scatter tab,
                            ' and (0,1) the calibration string, so all four cells of the 2x2 grid
                            ' are used.
                            If sender Is mnuToolsBuildCalib Then Page(0, 0) = ActiveGraphTab.Name
                        End With
                        SeriesCount += 1
                        WriteProgress(GraphForm, SeriesCount, Count, "Adding series for {0} at {1} (click status bar to cancel)...", PCode, StationID)
                        If sender Is mnuToolsBuildCalib Then
                            ' Probability and scatter tabs use a window mapped from the
                            ' calibration's time aggregation setting. Any value not listed keeps
                            ' the All default.
                            Dim W As enumTimeWindow = enumTimeWindow.All
                            Select Case Table.Calibration.TimeAggregation
                                Case clsCalibration.enumTimeAgg.All
                                    W = enumTimeWindow.All
                                Case clsCalibration.enumTimeAgg._1_Hr
                                    W = enumTimeWindow._1_Hour
                                Case clsCalibration.enumTimeAgg._1_Day
                                    W = enumTimeWindow._1_Day
                                Case clsCalibration.enumTimeAgg._1_Wk
                                    W = enumTimeWindow._1_Week
                                Case clsCalibration.enumTimeAgg._1_Mo
                                    W = enumTimeWindow._1_Month
                            End Select
                            With L
                                AddGraphTab()
                                SeriesCount += 1
                                WriteProgress(GraphForm, SeriesCount, Count, "Adding probability series for {0} at {1} (click status bar to cancel)...", PCode, StationID)
                                With ActiveGraphTab
                                    .Name = String.Format("Prob {0} at {1}", Loc, Site)
                                    .GraphType = enumGraphType.Probability
                                    .AddSeries(Table, Site, Loc, Nothing, W, Site, Loc, "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True, Nothing)
                                    .Reset()
                                    .SetGraphTitle()
                                    .Zed.AxisChange()
                                    .Zed.Refresh()
                                    ' ZoomExtents runs only when the new tab holds just this one
                                    ' series.
                                    If .Series.Count = 1 Then ActiveGraphTab.ZoomExtents(Nothing, Nothing)
                                    Page(1, 0) = .Name
                                End With
                                AddGraphTab()
                                SeriesCount += 1
                                WriteProgress(GraphForm, SeriesCount, Count, "Adding scatter series for {0} at {1} (click status bar to cancel)...", PCode, StationID)
                                With ActiveGraphTab
                                    .Name = String.Format("Scatter {0} at {1}", Loc, Site)
                                    .GraphType = enumGraphType.Scatter
                                    .AnimationInfo.TimeWindow = W
                                    .AddSeries(Table, Site, Loc, Nothing, W, Site, Loc, "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True, Nothing)
                                    ' The scatter tab gets a linear fit curve placed on the same
                                    ' axes and visibility as its first series. ComputeScatterFit
                                    ' fills the curve's points and R. AddSeries then attaches the
                                    ' curve and R to that source series.
                                    If .Series.Count > 0 Then
                                        Dim S As clsSeries = .Series(0)
                                        Dim Linear = New LineItem(S.Label, New PointPairList, Drawing.Color.Fuchsia, SymbolType.None, 1)
                                        Dim R As String = ""
                                        Linear.IsVisible = S.ZedCurve.IsVisible
                                        Linear.IsX2Axis = S.ZedCurve.IsX2Axis
                                        Linear.IsY2Axis = S.ZedCurve.IsY2Axis
                                        Linear.YAxisIndex = S.ZedCurve.YAxisIndex
                                        frmSeries.ComputeScatterFit(enumCurveFit.Linear, S.ZedCurve, Linear, R)
                                        Linear.Label.Text &= " - Linear Fit"
                                        .AddSeries(S, Linear, R)
                                    End If
                                    .Reset()
                                    .SetGraphTitle()
                                    .Zed.AxisChange()
                                    .Zed.Refresh()
                                    If .Series.Count = 1 Then ActiveGraphTab.ZoomExtents(Nothing, Nothing)
                                    Page(1, 1) = .Name
                                End With
                                ' The remaining cell gets the calibration identifier built from
                                ' the calibration name, "Default", the site and the code, and the
                                ' finished page is appended to the layout.
                                Page(0, 1) = clsCalibration.GetCalibrationString(Table.Calibration.Name, "Default", Site, Loc)
                                .PageContents.Add(Page)
                            End With
                        End If
                        ' A cancel is checked after each station and again after each PCode. Both
                        ' jumps go to BuildCleanup, so tabs already built are still annotated.
                        If _IsBuildCancelled Then GoTo BuildCleanup
                    End If
                Next
                If _IsBuildCancelled Then GoTo BuildCleanup
            Next
' Annotation runs after both complete and cancelled builds. Stats and limits reuse their menu
' handlers through PerformClick, so they act on every tab, not only the new ones.
BuildCleanup:
            WriteProgress(GraphForm, "Annotating graphs...")
            If IncludeTitle Then AnnotateTitles(TitlePrefix)
            If IncludeStats Then mnuToolsAnnotateStats.PerformClick()
            If IncludeLimits Then mnuToolsAnnotateLimits.PerformClick()
        Catch ex As Exception
            ErrorMsg("", ex)
        Finally
            ' The Finally block also runs on the early returns after dialogs are cancelled. The
            ' progress text is cleared, menus are re-enabled, and the form is marked modified even
            ' when no tab was added.
            WriteProgress(GraphForm)
            EnableMenus()
            _IsModified = True
            TabGraph.Visible = True
        End Try
    End Sub

    Private Sub mnuViewProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewProperties.Click
        ' Toggles the properties panel; splitMain_SplitterMoved keeps the menu check mark matching
        ' the collapsed state.
        splitMain.ToggleState()
    End Sub

    Private Sub splitMain_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitMain.SplitterMoved
        mnuViewProperties.Checked = Not splitMain.IsCollapsed
    End Sub

    ''' <summary>
    ''' Index 0 (X axis) offers one axis instance, and indexes 1 and 2 (Y and Y2) offer five.
    ''' Setting SelectedIndex to 0 after Clear raises cboAxisIndex_SelectedIndexChanged, which
    ''' rebuilds the axis grid through SetAxisProperties.
    ''' </summary>
    Private Sub cboAxis_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAxis.SelectionChangeCommitted
        Try
            With cboAxisIndex
                .Items.Clear()
                Select Case cboAxis.SelectedIndex
                    Case 0
                        .Items.Add("1")
                        clsGraphTab.CurrentAxisType = enumAxisType.XAxis
                    Case 1, 2
                        .Items.AddRange(New String() {"1", "2", "3", "4", "5"})
                        clsGraphTab.CurrentAxisType = enumAxisType.YAxis
                End Select
                .SelectedIndex = 0
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub cboAxisIndex_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAxisIndex.SelectedIndexChanged
        SetAxisProperties()
    End Sub

    ''' <summary>
    ''' Maps the axis combo to the clsAxis enumeration and to the shared CurrentAxisType; Y and Y2
    ''' both count as YAxis. The chosen axis of the active tab's ZedGraph control is then wrapped,
    ''' with the tab's font scale, in a new clsAxis shown in pgAxes. Any other combo index leaves A
    ''' at its default value.
    ''' </summary>
    Friend Sub SetAxisProperties()
        Try
            Dim A As clsAxis.enumAxis
            Select Case cboAxis.SelectedIndex
                Case 0
                    A = clsAxis.enumAxis.XAxis
                    clsGraphTab.CurrentAxisType = enumAxisType.XAxis
                Case 1
                    A = clsAxis.enumAxis.YAxis
                    clsGraphTab.CurrentAxisType = enumAxisType.YAxis
                Case 2
                    A = clsAxis.enumAxis.Y2Axis
                    clsGraphTab.CurrentAxisType = enumAxisType.YAxis
            End Select
            _GraphType = ActiveGraphTab.GraphType 'ConvAxisType offers the scale types of this graph type, as frmOptions sets it
            ' The axis index is the zero-based combo position, so the entry "1" selects index 0.
            _Axis = New clsAxis(ActiveGraphTab.Zed, A, cboAxisIndex.SelectedIndex, ActiveGraphTab.GraphOptions.FontScaleFactor)
            pgAxes.SelectedObject = _Axis
            ActiveGraphTab.Zed.AxisChange()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub btnManage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnManage.Click
        mnuToolsManage.PerformClick()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            With ActiveGraphTab()
                ' The lstSeries index is used directly as the Series index, so the list must
                ' follow Series order; FillSeriesList rebuilds it afterwards. The ZedGraph curve
                ' is detached before the series is dropped, and then the title and Y axes are
                ' recomputed.
                Dim S As clsSeries = .Series(lstSeries.SelectedIndex)
                S.RemoveZedCurve()
                .Series.Remove(S)
                .SetGraphTitle()
                .ResetYAxes()
                .Zed.AxisChange()
                .Zed.Refresh()
            End With
            FillSeriesList()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub mnuCustomize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCustomize.Click
        Dim F As New frmToolbar(tbMain)
        F.ShowDialog(Me)
        F.Dispose()
        F = Nothing
        ' The graph menus are re-enabled after the toolbar dialog closes and is disposed.
        EnableGraphMenus()
    End Sub

    ''' <summary>
    ''' The template must split into exactly two parts on "~", which means one tilde: "Branch ID: ~"
    ''' passes, while "~~" or no tilde gets a warning. For each tab, the first series from a WRDB or
    ''' Null table whose station has one non-blank Branch_ID supplies the ID. Tabs without such a
    ''' series keep their current title.
    ''' </summary>
    Private Sub AnnotateTitles(ByVal TitlePrefix As String)
        Dim S As String = TitlePrefix
        If S.Split(New Char() {"~"c}).Length <> 2 Then
            WarningMsg("The title template must contain exactly one tilde placeholder (~) where the Branch ID will be inserted.")
            Return
        End If
        SaveSetting("WRDBGRAPH", Me.Name, "TitlePrefix", TitlePrefix)
        ' The upper bound TabCount - 2 leaves out the last tab page.
        For TabCount As Integer = 0 To TabGraph.TabCount - 2
            With ActiveGraphTab(TabCount)
                Dim BranchID As String = ""
                For Each Ser As clsSeries In .Series
                    With Ser
                        If Not .Table Is Nothing AndAlso (.Table.TableType = clsTable.enumTableType.WRDB Or _
                                                         .Table.TableType = clsTable.enumTableType.Null) Then
                            With .Table.WRDBProject
                                ' Single quotes in the station ID are doubled to keep the SQL
                                ' literal intact, so A'B is looked up as 'A''B'.
                                Dim A As List(Of String) = .DB.GetRecordList("Stations", "Branch_ID", String.Format("WHERE Station_ID='{0}'", Replace(Ser.StationID, "'", "''")))
                                If A.Count = 1 AndAlso Not String.IsNullOrEmpty(A(0)) Then
                                    BranchID = A(0)
                                    ' This Exit For leaves the series loop, so later series on the
                                    ' same tab are not queried.
                                    Exit For
                                End If
                            End With
                        End If
                    End With
                Next
                If BranchID <> "" Then .GraphOptions.GraphTitle = TitlePrefix.Replace("~", BranchID)
            End With
        Next
    End Sub

    Private Sub mnuToolsAnnotate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuToolsAnnotateTitles.Click, mnuToolsAnnotateLimits.Click, mnuToolsAnnotateStats.Click
        Try
            If sender Is mnuToolsAnnotateTitles Then
                ' The saved template is offered, or "Branch ID: ~" if none is saved. An empty
                ' reply, which InputBox also returns on Cancel, ends the command.
                Dim TitlePrefix As String = GetSetting("WRDBGRAPH", Me.Name, "TitlePrefix", "Branch ID: ~")
                TitlePrefix = InputBox("This routine will reset the graph title for each tab using the first referenced Branch ID in any series in the graph. That Branch ID will be inserted at the location of a tilde (~) placeholder in a template that you specify:", _
                                        "Annotate Titles", TitlePrefix)
                If TitlePrefix = "" Then Return
                AnnotateTitles(TitlePrefix)
            ElseIf sender Is mnuToolsAnnotateStats Then
                ' For each tab, the tab is selected and the stats form is given focus. Its
                ' "Summary for All Series" node is chosen if present, otherwise its first node,
                ' and then its notes command runs. Tabs whose stats tree is empty are passed over,
                ' and the stats form is closed at the end.
                If StatsForm Is Nothing Then StatsForm = New frmStats
                StatsForm.Show()
                For TabCount As Integer = 0 To TabGraph.TabCount - 2
                    TabGraph.SelectedIndex = TabCount
                    ' Sleep blocks the UI thread for half a second per tab after the tab selection
                    ' changes.
                    Thread.Sleep(500)
                    StatsForm.Focus()
                    With StatsForm.tvStats
                        If .Nodes.Count = 0 Then
                            'it don't make no nevermind
                        Else
                            If .Nodes.Count = 1 Then
                                .SelectedNode = .Nodes(0)
                            Else
                                .SelectedNode = .Nodes(0)
                                For Each N As TreeNode In .Nodes
                                    If N.Text = "Summary for All Series" Then
                                        .SelectedNode = N
                                        Exit For
                                    End If
                                Next
                            End If
                            .Focus()
                            StatsForm.mnuNotes.PerformClick()
                        End If
                    End With
                Next
                StatsForm.Close()
            ElseIf sender Is mnuToolsAnnotateLimits Then
                ' Only the first series of each tab is examined, and tabs with no series are
                ' skipped. The limit curve copies that series' axes and visibility. A criteria
                ' object built from the series' project and table drives ComputeLimits and is
                ' disposed after each tab.
                frmInfoMsg.ShowInfoMsg("Annotate PCode Limits", "This tool will add calculated PCode limit series to each graph tab. " & _
                    "Note that only the first series on each graph will be examined, so if you have graphs with multiple " & _
                    "PCodes or which may have Criteria Overrides for one or more series, you will need to manually add " & _
                    "additional limit lines.")
                For TabCount As Integer = 0 To TabGraph.TabCount - 2
                    With ActiveGraphTab(TabCount)
                        If .Series.Count = 0 Then Continue For
                        Dim S As clsSeries = .Series(0)
                        Dim Limits = New LineItem(S.Label, New PointPairList, Drawing.Color.Fuchsia, SymbolType.None, 1)
                        Dim R As String = ""
                        Limits.IsVisible = S.ZedCurve.IsVisible
                        Limits.IsX2Axis = S.ZedCurve.IsX2Axis
                        Limits.IsY2Axis = S.ZedCurve.IsY2Axis
                        Limits.YAxisIndex = S.ZedCurve.YAxisIndex
                        Dim crit As New clsCriteria(S.Table.WRDBProject, S.Table.TableName)
                        frmSeries.ComputeLimits(crit, S.StationID, S.PCode, S.DateTime, S.ZedCurve, Limits, R)
                        .AddSeries(S, Limits, R)
                        .Zed.AxisChange()
                        .Zed.Refresh()
                        crit.Dispose()
                    End With
                Next
            End If
            ' All three branches end with a redraw of whichever tab is active, since the loops
            ' above may have changed the selected tab.
            ActiveGraphTab.Zed.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub mnuFileCalibration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileCalibration.Click
        Dim F As New frmCalibrationMgr
        F.ShowDialog(Me)
        F.Dispose()
        ' After the calibration manager closes, the view is refreshed and the form is marked
        ' modified, whatever was done in the dialog.
        mnuViewRefresh.PerformClick()
        _IsModified = True
        F = Nothing
    End Sub

End Class
