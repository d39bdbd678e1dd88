Option Explicit On
Imports System.Threading
Imports ZedGraph
Imports WRDB.IniFile
Imports WRDB.Graph.clsGraphSeriesGeoProc
Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbAnimEnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbAnimNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbAnimPlay As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbAnimPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbAnimPrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbAnimBeg As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Replaces fnt with a font read from the settings file. Missing keys fall back to the current
    ''' font's values, or to Tahoma 10 regular when LegacyFonts is set.
    ''' </summary>
    Private Sub LoadFont(ByRef fnt As Font, ByVal ini As clsIniFile, ByVal Section As String, ByVal KeyPrefix As String, Optional ByVal LegacyFonts As Boolean = False)
        Dim FontName As String = ini.GetKeyText(Section, KeyPrefix & "FontFamily", CStr(IIf(LegacyFonts, "Tahoma", fnt.FontFamily.Name)))
        ' CSng keeps fractional sizes, so a stored 8.25 loads as 8.25.
        Dim FontSize As Single = CSng(ini.GetKeyText(Section, KeyPrefix & "FontSize", CStr(IIf(LegacyFonts, 10, fnt.Size))))
        Dim Bold As Boolean = CBool(ini.GetKeyText(Section, KeyPrefix & "FontIsBold", CStr(IIf(LegacyFonts, False, fnt.Bold))))
        Dim Italic As Boolean = CBool(ini.GetKeyText(Section, KeyPrefix & "FontIsItalic", CStr(IIf(LegacyFonts, False, fnt.Italic))))
        Dim Underline As Boolean = CBool(ini.GetKeyText(Section, KeyPrefix & "FontIsUnderline", CStr(IIf(LegacyFonts, False, fnt.Underline))))
        ' Bold, Italic and Underline are distinct bit flags (1, 2, 4), so adding them equals
        ' combining them. Bold with underline gives 5.
        fnt = New Font(FontName, FontSize, CInt(CInt(IIf(Bold, FontStyle.Bold, 0)) + CInt(IIf(Italic, FontStyle.Italic, 0)) + CInt(IIf(Underline, FontStyle.Underline, 0))), GraphicsUnit.Point)
    End Sub

    ''' <summary>
    ''' The defaults passed here are the same values LoadFont uses when LegacyFonts is set.
    ''' </summary>
    Private Sub SaveFont(ByVal fnt As Font, ByVal ini As clsIniFile, ByVal Section As String, ByVal KeyPrefix As String)
        With fnt
            Call ini.SetKeyText(Section, KeyPrefix & "FontFamily", .FontFamily.Name, "Tahoma")
            Call ini.SetKeyText(Section, KeyPrefix & "FontSize", CStr(.Size), CStr(10))
            Call ini.SetKeyText(Section, KeyPrefix & "FontIsBold", CStr(.Bold), CStr(False))
            Call ini.SetKeyText(Section, KeyPrefix & "FontIsItalic", CStr(.Italic), CStr(False))
            Call ini.SetKeyText(Section, KeyPrefix & "FontIsUnderline", CStr(.Underline), CStr(False))
        End With
    End Sub

    Public Sub AddSeries(ByVal StationID As String, ByVal PCode As String)
        Try
            With ActiveGraphTab(0)
                Call .AddSeries(OpenTables(0), StationID, PCode, Date.MinValue, enumTimeWindow.All, StationID, PCode, "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, False, Nothing)
                ' AxisChange rescales the axes to the new data; without it Refresh draws with the
                ' old scale.
                Call .Zed.AxisChange()
                Call .Zed.Refresh()
            End With
        Catch ex As Exception
            ' Errors are reported to the user and not rethrown, so the caller cannot tell whether
            ' the series was added.
            Call ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a tab only when there is no active graph or the active graph already has series, so
    ''' repeated clicks don't pile up empty tabs. Series.Count is used as a Boolean, where any
    ''' nonzero count counts as true.
    ''' </summary>
    Public Sub AddGraphTab()
        Try
            If ActiveGraphTab() Is Nothing OrElse ActiveGraphTab.Series.Count Then
                With TabGraph
                    ' Both arguments are evaluated before the insert, so the name uses the old
                    ' count. The private AddGraphTab then renames the page from the new count.
                    .TabPages.Insert(.TabCount - 1, "Graph " & (.TabCount - 1))
                    Call AddGraphTab(.TabPages(.TabCount - 2))
                    .SelectedIndex = .TabCount - 2
                    .TabPages(.TabCount - 2).ImageIndex = 0
                    Call ResetAnimationLimits()
                    Call LoadSettings()
                    Call SetTabTooltip()
                End With
            End If
        Catch ex As Exception
            Call ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up a page that the caller has already inserted just before the "New..." placeholder, so
    ''' index TabCount - 2 is always NewTab. The page's Text is overwritten with a numbered name
    ''' here, so callers that want another name must set it afterwards.
    ''' </summary>
    Private Sub AddGraphTab(ByVal NewTab As TabPage)
        Try
            Dim DefaultFile As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Default.graph"
            Dim NewGraphControl As New ZedGraphControlMono
            With NewGraphControl
                .Dock = DockStyle.Fill
            End With
            Call HelpProvider1.SetHelpString(NewGraphControl, "Add series to this graph and control their formats using Tools | Manage Series or the Series toolbar button. General properties are set by clicking Tools | Options or clicking the Options toolbar button. Use the left mouse button or wheel to zoom; hold the wheel button to pan. Right-click for more options. See the online help for more information on this control.")
            Call HelpProvider1.SetShowHelp(NewGraphControl, True)
            With NewTab
                ' Selecting the page fires SelectedIndexChanged before Tag is set below. That
                ' handler exits early on a Nothing Tag. A page inserted at the selected index is
                ' deselected first, or Mono keeps showing the page that was there.
                If TabGraph.SelectedIndex = TabGraph.TabCount - 2 Then TabGraph.SelectedIndex = -1
                TabGraph.SelectedIndex = TabGraph.TabCount - 2
                .ImageIndex = 0
                .Controls.Add(NewGraphControl)
                .Tag = New clsGraphTab(NewGraphControl)
                .Text = "Graph " & (TabGraph.TabCount - 1)
                ActiveGraphTab.Name = .Text
                ' While settings are being loaded, the loader supplies each tab's settings itself.
                If Not LoadingSettings Then
                    Call GraphForm.LoadSettings()
                End If
            End With
        Catch ex As Exception
            Call ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The point must be in TabGraph client coordinates. Returns Nothing when the point is not over
    ''' a tab header.
    ''' </summary>
    Private Function GetTabPageByTab(ByVal pt As Point) As TabPage
        With TabGraph
            For i As Integer = 0 To .TabCount - 1
                If .GetTabRect(i).Contains(pt) Then
                    Return .TabPages(i)
                End If
            Next
        End With
        Return Nothing
    End Function

    Private Sub TabGraph_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles TabGraph.ControlRemoved
        Call UpdateTabDropdown()
    End Sub

    Private Sub TabGraph_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles TabGraph.ControlAdded
        With TabGraph
            ' The last tab is the placeholder and keeps its own image; image 0 marks the selected
            ' graph, 2 the others.
            For i As Integer = 0 To .TabCount - 2
                .TabPages(i).ImageIndex = CInt(IIf(i = .SelectedIndex, 0, 2))
            Next
        End With
        Call UpdateTabDropdown()
    End Sub

    ''' <summary>
    ''' Items follow the tab order exactly, "New..." included, so an item's index equals its tab
    ''' index.
    ''' </summary>
    Private Sub UpdateTabDropdown()
        tbTabs.DropDownItems.Clear()
        With TabGraph
            For i As Integer = 0 To .TabCount - 1
                tbTabs.DropDownItems.Add(.TabPages(i).Text)
            Next
        End With
    End Sub

    Private Sub tbTabs_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tbTabs.DropDownItemClicked
        With TabGraph
            If e.ClickedItem.Text = "New..." Then
                If LoadingSettings Then
                    .TabPages.Insert(.TabCount - 1, "")
                    Call AddGraphTab(.TabPages(.TabCount - 2))
                Else
                    If Not PromptNewTab() Then
                        .SelectedIndex = .TabCount - 2
                    End If
                End If
            Else
                .SelectedIndex = tbTabs.DropDownItems.IndexOf(e.ClickedItem)
            End If
        End With
    End Sub

    Private Sub TabGraph_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TabGraph.DragOver
        Try
            Dim pt As New Point(e.X, e.Y)
            pt = TabGraph.PointToClient(pt)
            Dim HoverTab As TabPage = GetTabPageByTab(pt)
            If Not HoverTab Is Nothing Then
                If e.Data.GetDataPresent(GetType(TabPage)) Then
                    e.Effect = DragDropEffects.Move
                    Dim DraggedTab As TabPage = DirectCast(e.Data.GetData(GetType(TabPage)), TabPage)
                    Dim SourceIndex As Integer = TabGraph.TabPages.IndexOf(DraggedTab)
                    Dim DestIndex As Integer = TabGraph.TabPages.IndexOf(HoverTab)
                    ' Dropping onto the last tab is refused so the "New..." placeholder always
                    ' stays at the end.
                    If SourceIndex <> DestIndex And DestIndex <> TabGraph.TabCount - 1 Then
                        ' Tabs are reordered live while dragging. With [A, B, C, New...] and A
                        ' dragged over C, the list without A is [B, C, New...], and inserting at 2
                        ' gives [B, C, A, New...].
                        Dim NewPages As New ArrayList()
                        For i As Integer = 0 To TabGraph.TabPages.Count - 1
                            If i <> SourceIndex Then NewPages.Add(TabGraph.TabPages(i))
                        Next
                        NewPages.Insert(DestIndex, DraggedTab)
                        ' Clearing and re-adding raises ControlRemoved and ControlAdded, which
                        ' rebuild the tab dropdown and the tab images.
                        TabGraph.TabPages.Clear()
                        TabGraph.TabPages.AddRange(DirectCast(NewPages.ToArray(GetType(TabPage)), TabPage()))
                        TabGraph.SelectedTab = DraggedTab
                    End If
                End If
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            Call ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub TabGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabGraph.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If e.Clicks = 1 Then
                    With TabGraph
                        Dim HoverTab As TabPage = GetTabPageByTab(e.Location)
                        If Not HoverTab Is Nothing Then
                            If HoverTab.Text = "New..." Then
                                ' While settings load, a blank tab is added without asking;
                                ' AddGraphTab names it.
                                If LoadingSettings Then
                                    .TabPages.Insert(.TabCount - 1, "")
                                    Call AddGraphTab(.TabPages(.TabCount - 2))
                                Else
                                    ' If the user cancels, selection returns to the last graph tab
                                    ' instead of staying on the placeholder.
                                    If Not PromptNewTab() Then
                                        TabGraph.SelectedIndex = TabGraph.TabCount - 2
                                    End If
                                End If
                            Else
                                ' A single left click on a graph tab starts a drag; a plain click
                                ' ends the drag at once with the tab unchanged.
                                Call Me.DoDragDrop(HoverTab, DragDropEffects.All)
                            End If
                        End If
                    End With
                Else
                    ' Any left click with a click count above one (a double-click) renames the
                    ' clicked tab.
                    Call mnuTabGraphRename.PerformClick()
                End If
            End If
        Catch ex As Exception
            Call ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub TabGraph_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabGraph.MouseUp
        Try
            Dim HoverTab As TabPage = GetTabPageByTab(e.Location)
            With TabGraph
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    If Not HoverTab Is Nothing AndAlso HoverTab.Text <> "New..." Then
                        ' The tab is selected first so the context menu acts on the tab that was
                        ' right-clicked.
                        .SelectTab(HoverTab)
                        mnuTabGraph.Show(TabGraph, e.Location)
                    End If
                End If
            End With
        Catch ex As Exception
            Call ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub TabGraph_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabGraph.SelectedIndexChanged
        Try
            With TabGraph
                If .SelectedTab Is Nothing Then Exit Sub
                ' Any running animation stops when the tab changes, because its limits belong to
                ' the previous graph.
                AnimTimer.Enabled = False
                Call ResetAnimationLimits()
                If .SelectedTab.Text = "New..." Then
                    ' The "New..." placeholder is never left selected; this jumps back to the last
                    ' graph tab and re-enters this handler.
                    If .TabCount >= 2 Then .SelectedIndex = .TabCount - 2
                    Exit Sub
                End If
                ' A Nothing Tag means the page's graph is not attached yet (see AddGraphTab).
                If .SelectedTab.Tag Is Nothing Then Exit Sub
                For i As Integer = 0 To .TabCount - 2
                    .TabPages(i).ImageIndex = CInt(IIf(i = .SelectedIndex, 0, 2))
                Next
                Call EnableMenus()
                Call EnableGraphMenus()
                If Not TableForm Is Nothing Then Call TableForm.Refresh()
                If Not StatsForm Is Nothing Then Call StatsForm.Refresh()
                Call FillSeriesList()
                Call SetAxisProperties()
                TabGraph.Select()
            End With
        Catch ex As Exception
            Call ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Item i always matches series i, which SetItemChecked relies on.
    ''' </summary>
    Friend Sub FillSeriesList()
        Try
            With lstSeries.Items
                .Clear()
                For i As Integer = 0 To ActiveGraphTab.Series.Count - 1
                    Dim srs As clsSeries = ActiveGraphTab.Series(i)
                    ' Series from calibration tables are listed by calibration name instead of
                    ' their label.
                    If Not srs.Table Is Nothing AndAlso srs.Table.TableType = clsTable.enumTableType.Calibration Then
                        Call .Add(srs.Table.Calibration.Name)
                    Else
                        Call .Add(srs.Label)
                    End If
                    Call lstSeries.SetItemChecked(i, srs.Visible)
                Next
            End With
            If lstSeries.Items.Count > 0 Then
                lstSeries.SelectedIndex = 0
            End If
        Catch ex As Exception
            Call ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog was accepted and the tab was created.
    ''' </summary>
    Private Function PromptNewTab() As Boolean
        Try
            Dim frm As New frmGraphType
            With frm
                ' The name is taken before the insert, so with [Graph 1, Graph 2, New...] it
                ' proposes "Graph 3".
                .txtName.Text = "Graph " & TabGraph.TabCount
                Call .txtName.SelectAll()
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    TabGraph.TabPages.Insert(TabGraph.TabCount - 1, .txtName.Text)
                    Call AddGraphTab(TabGraph.TabPages(TabGraph.TabCount - 2))
                    ActiveGraphTab.GraphType = .GraphType
                    Call ChangeGraphType(.GraphType)
                    ' Set after AddGraphTab because AddGraphTab replaces the text with a numbered
                    ' name.
                    ActiveGraphTab.Name = .txtName.Text
                    TabGraph.TabPages(TabGraph.TabCount - 2).Text = .txtName.Text
                    trkAnim.Value = 0
                    Dim frmSrs As New frmSeries
                    Call frmSrs.ShowDialog(Me)
                    Call ResetAnimationLimits()
                    Call SetTabTooltip()
                    If Not TableForm Is Nothing Then Call TableForm.Refresh()
                    If Not StatsForm Is Nothing Then Call StatsForm.Refresh()
                    Call frmSrs.Dispose()
                    frmSrs = Nothing
                    _IsModified = True
                    Call SetAxisProperties()
                    Call FillSeriesList()
                    ' Profile graphs are the ones that animate, so their toolbar is shown.
                    If .GraphType = enumGraphType.Profile Then
                        tbAnim.Visible = True
                    End If

                    Call UpdateTabDropdown()
                    Call .Dispose()
                    Return True
                Else
                    Call .Dispose()
                    Return False
                End If
            End With
        Catch ex As Exception
            Call ErrorMsg("", ex)
            Return False
        End Try
    End Function

    Private Sub tbAnim_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tbAnim.ItemClicked
        Try
            If Not CheckAnimationBMDSeries() Then Exit Sub
            With trkAnim
                If e.ClickedItem Is tbAnimBeg Then
                    ' Stepping pauses playback first so the timer does not move the frame at the
                    ' same time.
                    Call tbAnimPause.PerformClick()
                    .Value = .Minimum
                    Call ActiveGraphTab.Zed.AxisChange()
                ElseIf e.ClickedItem Is tbAnimEnd Then
                    Call tbAnimPause.PerformClick()
                    .Value = .Maximum
                    Call ActiveGraphTab.Zed.AxisChange()
                ElseIf e.ClickedItem Is tbAnimNext Then
                    Call tbAnimPause.PerformClick()
                    ' Next wraps from the last frame to the first, and Prev wraps from the first
                    ' to the last.
                    If .Value + .SmallChange > .Maximum Then
                        .Value = .Minimum
                    Else
                        .Value += .SmallChange
                    End If
                ElseIf e.ClickedItem Is tbAnimPrev Then
                    Call tbAnimPause.PerformClick()
                    If .Value - .SmallChange < .Minimum Then
                        .Value = .Maximum
                    Else
                        .Value -= .SmallChange
                    End If
                ElseIf e.ClickedItem Is tbAnimPause Then
                    AnimTimer.Enabled = False
                    tbAnimPlay.Checked = False
                    mnuViewAnimate.Checked = False
                ElseIf e.ClickedItem Is tbAnimPlay Then
                    AnimTimer.Enabled = Not tbAnimPlay.Checked
                    mnuViewAnimate.Checked = tbAnimPlay.Checked
                ElseIf e.ClickedItem Is tbAnimAvi Then
                    Call mnuFileMovie.PerformClick()
                ElseIf e.ClickedItem Is tbAnimClose Then
                    Call tbAnimPause.PerformClick()
                    tbAnim.Visible = False
                End If
            End With
            ' Tooltips are off while the animation plays.
            ToolTip.Active = Not AnimTimer.Enabled
        Catch ex As Exception
            Call ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the track bar drawn above the toolbar it sits on.
    ''' </summary>
    Private Sub tbAnim_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles tbAnim.Paint
        With trkAnim
            Call .BringToFront()
        End With
    End Sub

    Private Sub tbAnim_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbAnim.VisibleChanged
        If ActiveGraphTab() IsNot Nothing Then
            ' Toolbar visibility is stored per graph, so each tab restores its own state.
            ActiveGraphTab.AnimationInfo.ToolbarVisible = tbAnim.Visible
        End If
        trkAnim.Visible = tbAnim.Visible
        'the slider lies on the toolbar up to its buttons (Mono leaves a hidden anchored control where it was)
        If tbAnim.Visible Then trkAnim.SetBounds(0, tbAnim.Top, tbAnimBeg.Bounds.Left, tbAnim.Height)
        mnuToolbarAnim.Checked = tbAnim.Visible
        mnuTbAnim.Checked = tbAnim.Visible
    End Sub

    Private Function CheckAnimationBMDSeries() As Boolean
        Try
            Return True
        Catch ex As Exception
            Call ErrorMsg("", ex)
        End Try
    End Function

    ''' <summary>
    ''' Serves both the toolbar and the menu dropdown; sender is late-bound because the two have
    ''' different types.
    ''' </summary>
    Private Sub tbAnimSpeed_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tbAnimSpeed.DropDownItemClicked, mnuViewAnimateSpeed.DropDownItemClicked
        Dim index As Integer = sender.DropDownItems.IndexOf(e.ClickedItem)
        ActiveGraphTab.AnimationInfo.Speed = index + 1
        ' Index 0 (slowest) gives 401 ms and index 4 gives 1 ms, a 100 ms step between them. Speed
        ' is stored 1-based, so 1 to 5.
        AnimTimer.Interval = 1 + (4 - index) * 100
        ' Both lists are checked alike so the menu and the toolbar always agree.
        Me.CheckDropDownItem(mnuViewAnimateSpeed, index)
        Me.CheckDropDownItem(tbAnimSpeed, index)
    End Sub

End Class
