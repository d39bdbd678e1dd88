Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

    'Lists of the table last shown in Manage Series (frmSeries reuses them instead of querying the table again)
    Friend SeriesLists As structSeriesLists

    ''' <summary>
    ''' Enables the Graph menu items and toolbar buttons that apply to the active tab's graph type
    ''' and checks its type, plot-versus and time-window items.
    ''' </summary>
    Friend Sub EnableGraphMenus()
        Try
            If ActiveGraphTab() Is Nothing Then Exit Sub
            With ActiveGraphTab()
                Dim Profile As Boolean = (.GraphType = enumGraphType.LongProfile Or .GraphType = enumGraphType.Depth Or .GraphType = enumGraphType.Width)
                mnuGraphTimeRange.Enabled = (.GraphType = enumGraphType.TimeSeries)
                mnuGraphPlotVersus.Enabled = (.GraphType = enumGraphType.LongProfile)
                mnuGraphRMileRange.Enabled = (.GraphType = enumGraphType.LongProfile And .ProfileXPlot = clsGraphTab.enumProfileXPlot.RiverMile)
                mnuGraphDateTime.Enabled = Profile Or .GraphType = enumGraphType.Scatter
                mnuGraphTimeWindow.Enabled = Profile Or .GraphType = enumGraphType.Scatter
                mnuGraphIntervals.Enabled = (.GraphType = enumGraphType.Histogram)
                tbTimeRange.Enabled = mnuGraphTimeRange.Enabled
                tbPlotVersus.Enabled = mnuGraphPlotVersus.Enabled
                tbRMileRange.Enabled = mnuGraphRMileRange.Enabled
                tbDateTime.Enabled = mnuGraphDateTime.Enabled
                tbTimeWindow.Enabled = mnuGraphTimeWindow.Enabled
                tbIntervals.Enabled = mnuGraphIntervals.Enabled
                CheckDropDownItem(mnuGraphType, CInt(.GraphType))
                CheckDropDownItem(tbGraphType, CInt(.GraphType))
                CheckDropDownItem(mnuGraphPlotVersus, CInt(.ProfileXPlot))
                CheckDropDownItem(tbPlotVersus, CInt(.ProfileXPlot))
                CheckDropDownItem(mnuGraphTimeWindow, CInt(.AnimationInfo.TimeWindow))
                CheckDropDownItem(tbTimeWindow, CInt(.AnimationInfo.TimeWindow))
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the animation date range (and, for BMD time series, the last node) from the active tab's
    ''' series tables, keeps the animation date inside it and resets the slider step.
    ''' </summary>
    Friend Sub ResetAnimationLimits()
        Try
            If ActiveGraphTab() Is Nothing Then Exit Sub
            Dim MinDate As Date = Date.MaxValue, MaxDate As Date = Date.MinValue, MaxNode As Integer = 0
            For Each S As clsSeries In ActiveGraphTab.Series
                If S.IsCalc OrElse S.Table Is Nothing Then Continue For
                Dim dtMin, dtMax As Date
                If S.Table.GetDateRange(dtMin, dtMax) Then
                    If dtMin < MinDate Then MinDate = dtMin
                    If dtMax > MaxDate Then MaxDate = dtMax
                End If
                If S.StationList <> "" Then MaxNode = Math.Max(MaxNode, S.StationList.Split(";"c).Length - 1)
            Next
            With ActiveGraphTab.AnimationInfo
                If MinDate <= MaxDate Then
                    .MinDate = MinDate
                    .MaxDate = MaxDate
                End If
                .MaxNode = MaxNode
                If .DateTime < .MinDate Or .DateTime > .MaxDate Then .DateTime = .MinDate
            End With
            SetAnimationTimeStep(ActiveGraphTab.AnimationInfo.TimeStep)
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the animation time step (minutes) of the active tab; one slider step (SmallChange) then
    ''' moves the animation by that many minutes, or by one node for time series.
    ''' </summary>
    Friend Sub SetAnimationTimeStep(ByVal TimeStep As Integer)
        Try
            If ActiveGraphTab() Is Nothing Then Exit Sub
            With ActiveGraphTab.AnimationInfo
                .TimeStep = TimeStep
                Dim Steps As Double
                If ActiveGraphTab.GraphType = enumGraphType.TimeSeries Then
                    Steps = .MaxNode
                Else
                    Steps = .MaxDate.Subtract(.MinDate).TotalMinutes / Math.Max(TimeStep, 1)
                End If
                trkAnim.SmallChange = CInt(Math.Max(1, Math.Min(trkAnim.Maximum - trkAnim.Minimum, (trkAnim.Maximum - trkAnim.Minimum) / Math.Max(Steps, 1))))
                trkAnim.LargeChange = trkAnim.SmallChange
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each graph tab's tooltip names its graph type and lists its series.
    ''' </summary>
    Friend Sub SetTabTooltip()
        Try
            For i As Integer = 0 To TabGraph.TabCount - 2
                Dim GraphTab As clsGraphTab = TryCast(TabGraph.TabPages(i).Tag, clsGraphTab)
                If GraphTab Is Nothing Then Continue For
                Dim Tip As String = ""
                If CInt(GraphTab.GraphType) < mnuGraphType.DropDownItems.Count Then Tip = mnuGraphType.DropDownItems(CInt(GraphTab.GraphType)).Text.Replace("&", "")
                For Each S As clsSeries In GraphTab.Series
                    Tip &= vbCrLf & S.Label
                Next
                TabGraph.TabPages(i).ToolTipText = Tip
            Next
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the .graph file picked from the recent-files menu (as File | Open does for a .graph file).
    ''' </summary>
    Private Sub RecentFileHandler(ByVal number As Integer, ByVal filename As String)
        Try
            If _IsModified AndAlso Not PromptSave() Then Exit Sub
            If Not My.Computer.FileSystem.FileExists(filename) Then
                WarningMsg("The file {0} was not found and will be removed from the recent files list.", filename)
                mru.RemoveFile(number)
                Exit Sub
            End If
            GroupFileName = filename
            ResetTitleBar()
            LoadSettings(filename, False, CBool(GetSetting("WRDBGRAPH", "General", "ConfirmTables", False.ToString)))
            mru.AddFile(filename)
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the user's default graph formatting (Default.graph, saved by Options | Set as Default)
    ''' to the active tab, or the program defaults when there is none.
    ''' </summary>
    Friend Sub LoadSettings()
        Dim DefaultFile As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Default.graph"
        If My.Computer.FileSystem.FileExists(DefaultFile) Then
            LoadSettings(DefaultFile, True, False)
        ElseIf ActiveGraphTab() IsNot Nothing Then
            ActiveGraphTab.GraphOptions.Reset()
            ActiveGraphTab.Reset()
        End If
    End Sub

    ''' <summary>
    ''' View menu items (the toolbar's Copy, Refresh, Zoom, Gridlines, Legend, Table and Stats buttons
    ''' click them too). This event comes before a CheckOnClick item turns its check over, so the new
    ''' state of Animate, Gridlines and Legend is the opposite of Checked.
    ''' </summary>
    Private Sub mnuView_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuView.DropDownItemClicked
        Try
            If ActiveGraphTab() Is Nothing Then Exit Sub
            With ActiveGraphTab()
                If e.ClickedItem Is mnuViewCopy Then
                    ClipboardMetafileHelper.CopyToClip(.Zed.GraphPane)
                ElseIf e.ClickedItem Is mnuViewRefresh Then
                    .Refresh()
                ElseIf e.ClickedItem Is mnuViewZoomPrev Then
                    .ZoomPrevious()
                ElseIf e.ClickedItem Is mnuViewZoomLimits Then
                    .ZoomLimits()
                ElseIf e.ClickedItem Is mnuViewZoomAll Then
                    .ZoomExtents()
                ElseIf e.ClickedItem Is mnuViewAnimate Then
                    'show the animation toolbar and play or pause as its Play button does (set here, since
                    'Mono's PerformClick of a toolbar button does not raise the toolbar's ItemClicked)
                    If Not mnuViewAnimate.Checked Then tbAnim.Visible = True
                    AnimTimer.Enabled = Not mnuViewAnimate.Checked
                    tbAnimPlay.Checked = AnimTimer.Enabled
                    ToolTip.Active = Not AnimTimer.Enabled
                ElseIf e.ClickedItem Is mnuViewGridlines Then
                    'the check follows the graph (gridlines may have been set in its properties)
                    mnuViewGridlines.Checked = .Zed.GraphPane.YAxis.MajorGrid.IsVisible
                    For Each Axis As ZedGraph.Axis In New ZedGraph.Axis() {.Zed.GraphPane.XAxis, .Zed.GraphPane.YAxis, .Zed.GraphPane.Y2Axis}
                        Axis.MajorGrid.IsVisible = Not mnuViewGridlines.Checked
                        Axis.MinorGrid.IsVisible = Not mnuViewGridlines.Checked
                    Next
                    .Zed.Refresh()
                    _IsModified = True
                ElseIf e.ClickedItem Is mnuViewLegend Then
                    mnuViewLegend.Checked = .GraphOptions.LegendVisible
                    .GraphOptions.LegendVisible = Not mnuViewLegend.Checked
                    pgGraphOptions.Refresh()
                    .Zed.Refresh()
                    _IsModified = True
                ElseIf e.ClickedItem Is mnuViewData Then
                    If TableForm Is Nothing Then TableForm = New frmTable
                    TableForm.SetGraphTab(ActiveGraphTab)
                    TableForm.Show(Me)
                    TableForm.Refresh()
                ElseIf e.ClickedItem Is mnuViewStats Then
                    If StatsForm Is Nothing Then StatsForm = New frmStats
                    StatsForm.Show(Me)
                    StatsForm.Refresh()
                End If
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the animation as an uncompressed AVI movie: the slider is stepped from its start to its
    ''' end, and the graph drawn at each step is one frame, at the animation speed's frame rate.
    ''' </summary>
    Private Sub mnuFileMovie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileMovie.Click
        Dim Avi As AviFile.AviManager = Nothing
        Try
            If ActiveGraphTab() Is Nothing Then Exit Sub
            tbAnimPause.PerformClick()
            Dim FileName As String
            Using dlg As New SaveFileDialog
                dlg.AddExtension = True
                dlg.DefaultExt = ".avi"
                dlg.Filter = "AVI Movie Files (*.avi)|*.avi"
                dlg.InitialDirectory = GetSetting("WRDBGRAPH", "General", "LastOpenDir", AppDataPath)
                dlg.OverwritePrompt = True
                dlg.Title = "Save Animation Movie"
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                FileName = dlg.FileName
            End Using
            Avi = New AviFile.AviManager(FileName, False)
            Dim Video As AviFile.VideoStream = Nothing
            Dim Value As Integer = trkAnim.Minimum
            Do
                trkAnim.Value = Value
                Application.DoEvents()
                Using Frame As Bitmap = ActiveGraphTab.Zed.MasterPane.GetImage()
                    If Video Is Nothing Then
                        Video = Avi.AddVideoStream(False, 1000 / AnimTimer.Interval, Frame)
                    Else
                        Video.AddFrame(Frame)
                    End If
                End Using
                WriteProgress(Me, Value - trkAnim.Minimum, trkAnim.Maximum - trkAnim.Minimum, "Saving movie frame {0}...", Video.CountFrames)
                If Value >= trkAnim.Maximum Then Exit Do
                Value = Math.Min(trkAnim.Maximum, Value + trkAnim.SmallChange)
            Loop
        Catch ex As Exception
            ErrorMsg("Unable to save the animation movie.", ex)
        Finally
            If Avi IsNot Nothing Then Avi.Close()
            WriteProgress(Me)
        End Try
    End Sub

    ''' <summary>
    ''' The program pauses the animation with tbAnimPause.PerformClick(); under Mono that raises only the
    ''' button's Click, not tbAnim's ItemClicked, so the Pause code is reached from here too (pausing twice
    ''' after a mouse click changes nothing).
    ''' </summary>
    Private Sub tbAnimPause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbAnimPause.Click
        tbAnim_ItemClicked(tbAnim, New ToolStripItemClickedEventArgs(tbAnimPause))
    End Sub

End Class
