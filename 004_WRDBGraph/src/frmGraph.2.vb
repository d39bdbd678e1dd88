' Runs the graph window's lifecycle and keeps its menus and toolbar in step with the active graph
' tab. Load hides the form (Opacity 0), restores saved settings and the recent-files list, builds
' the "Default" layout and the first graph tab, then may reopen a graph; Shown restores the
' splitter positions and makes the form visible. Activated points the shared GraphForm and
' OpenTables at this form's own objects. FormClosing can cancel the close when there are unsaved
' changes. FormClosed saves the last graph and settings, disposes the tables and closes the
' related forms.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports WRDB.Table
Imports System.Threading

Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuFileOpenTable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileReplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileOpenExternal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileCalibration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbCalib As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsBuildCalib As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbTabs As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents sep12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsGIS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbGIS As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbExtData As System.Windows.Forms.ToolStripButton

#Region " Animation "

    ''' <summary>
    ''' Advances the animation slider one SmallChange per tick (every 201 ms, set in Load), stopping
    ''' exactly on Maximum before wrapping. With Maximum 1000000, Value 999990 and SmallChange 100,
    ''' Min gives 1000000, and the next tick resets it to Minimum.
    ''' </summary>
    Private Sub AnimTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AnimTimer.Tick
        With trkAnim
            If .Value = .Maximum Then
                .Value = .Minimum
            Else
                .Value = Math.Min(.Maximum, .Value + .SmallChange)
            End If
        End With
    End Sub

    ''' <summary>
    ''' ts is late-bound, so this works for a menu item or a drop-down button. Every entry in
    ''' DropDownItems must be a ToolStripMenuItem, or CType throws. An Index that matches no item
    ''' leaves every entry unchecked.
    ''' </summary>
    Private Sub CheckDropDownItem(ByRef ts As Object, ByVal Index As Integer)
        Dim i As Integer
        For i = 0 To ts.DropDownItems.Count - 1
            CType(ts.DropDownItems(i), ToolStripMenuItem).Checked = (i = Index)
        Next i
    End Sub

    ''' <summary>
    ''' Does nothing until a graph tab is active. Graph is true only when the active tab has series,
    ''' so most view and output commands stay disabled on an empty graph. Saving is also allowed
    ''' when _IsModified is set, even with no series. Exceptions are shown through ErrorMsg rather
    ''' than raised.
    ''' </summary>
    Friend Sub EnableMenus()
        Try
            If ActiveGraphTab Is Nothing Then Exit Sub
            Dim Swap As Boolean
            Dim Graph As Boolean
            Swap = (OpenTables.Count > 0)
            Graph = (ActiveGraphTab.Series.Count > 0)
            mnuFileClose.Enabled = Swap
            mnuFileSaveGroup.Enabled = (Graph Or _IsModified)
            mnuFileSaveGroupAs.Enabled = (Graph Or _IsModified)
            mnuFileExcel.Enabled = Graph
            mnuFileImage.Enabled = Graph
            mnuFilePrint.Enabled = Graph
            mnuViewCopy.Enabled = Graph
            mnuViewZoomPrev.Enabled = Graph
            mnuViewZoomLimits.Enabled = Graph
            mnuViewZoomAll.Enabled = Graph
            mnuViewZoomMode.Enabled = Graph
            mnuViewAnimate.Enabled = Graph
            mnuViewAnimateSpeed.Enabled = Graph
            mnuViewGridlines.Enabled = Graph
            mnuViewLegend.Enabled = Graph
            ' The gridline and legend check marks follow the pane and options even when these
            ' items are disabled.
            mnuViewGridlines.Checked = ActiveGraphTab.Zed.GraphPane.YAxis.MajorGrid.IsVisible
            mnuViewLegend.Checked = ActiveGraphTab.GraphOptions.LegendVisible
            mnuViewData.Enabled = Graph
            mnuViewStats.Enabled = Graph
            ' Toolbar buttons copy the Enabled state of their menu items, so the menus must be set
            ' above first. Items not set here, such as Open Last, Movie and Archive, pass on
            ' whatever state they were given elsewhere.
            tbClose.Enabled = mnuFileClose.Enabled
            tbSave.Enabled = mnuFileSaveGroup.Enabled
            tbSaveAs.Enabled = mnuFileSaveGroupAs.Enabled
            tbOpenLast.Enabled = mnuFileOpenLast.Enabled
            tbMovie.Enabled = mnuFileMovie.Enabled
            tbArchive.Enabled = mnuFileArchive.Enabled
            tbGridlines.Enabled = mnuViewGridlines.Enabled
            tbLegend.Enabled = mnuViewLegend.Enabled
            tbAnimAvi.Enabled = mnuViewAnimate.Enabled
            tbCopy.Enabled = mnuViewCopy.Enabled
            tbImage.Enabled = mnuFileImage.Enabled
            tbPageSetup.Enabled = mnuFilePrintSetup.Enabled
            tbPrint.Enabled = mnuFilePrint.Enabled
            tbExcel.Enabled = mnuFileExcel.Enabled
            tbZoomPrev.Enabled = mnuViewZoomPrev.Enabled
            tbZoomLimits.Enabled = mnuViewZoomAll.Enabled
            tbZoomAll.Enabled = mnuViewZoomAll.Enabled
            tbTable.Enabled = mnuViewData.Enabled
            tbAnim.Visible = ActiveGraphTab.AnimationInfo.ToolbarVisible
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

#End Region

#Region " Menus/Toolbars "

    ''' <summary>
    ''' Shared code works through GraphForm and OpenTables, so each activation makes them refer to
    ''' this form and its own table list.
    ''' </summary>
    Private Sub frmGraph_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Static F As Boolean = True
        GraphForm = Me
        OpenTables = _OpenTables
    End Sub

    Private Sub frmGraph_FormClosed(ByVal sender As System.Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            WriteProgress(Me, "Saving graph...")
            AnimTimer.Stop()
            ' Saves the current graph to LastGraph.Graph in the user's application data folder,
            ' but only when tables are open. This runs before the tables are disposed below, and
            ' it gives Open Last and AutoLoad in Load a file to reopen.
            If OpenTables.Count > 0 Then SaveSettings(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\LastGraph.Graph", False, False)
            For Each Tab As clsTable In _OpenTables
                Tab.Dispose()
            Next Tab
            _OpenTables.Clear()
            mru.SaveToRegistry()
            SaveWindowPos("WRDBGRAPH", Me)
            SaveSetting("WRDBGRAPH", Me.Name, "tbMainVisible", mnuToolbarMain.Checked)
            SaveSetting("WRDBGRAPH", Me.Name, "tbMainText", mnuToolbarText.Checked)
            SaveSetting("WRDBGRAPH", Me.Name, "tbStatusVisible", mnuToolbarStatus.Checked)
            SaveSetting("WRDBGRAPH", Me.Name, "tbAnimVisible", mnuToolbarAnim.Checked)
            SaveSetting("WRDBGRAPH", Me.Name, "splitMainCollapsed", splitMain.IsCollapsed)
            SaveSetting("WRDBGRAPH", Me.Name, "splitMainDistance", splitMain.ExpandedDistance)
            SaveSetting("WRDBGRAPH", Me.Name, "splitPropDistance", splitProperties.SplitterDistance)
            ' When OpenTables still refers to _OpenTables, as Activated and Load set it, that list
            ' was already emptied above and this loop finds nothing.
            If OpenTables IsNot Nothing Then
                For Each T As clsTable In OpenTables
                    T.Dispose()
                Next T
                OpenTables.Clear()
            End If
            OpenTables = Nothing
            If TableForm IsNot Nothing Then
                TableForm.Close()
                TableForm = Nothing
            End If
            If StatsForm IsNot Nothing Then
                StatsForm.Close()
                StatsForm = Nothing
            End If
            If GraphForm IsNot Nothing Then
                GraphForm.Dispose()
                GraphForm = Nothing
            End If
            GC.Collect()
            ' Runs the shutdown command line once cleanup is done, if one was given.
            If ShutdownCommandline <> "" Then Process.Start(ShutdownCommandline)
        Catch ex As System.Exception
            ErrorMsg("", ex)
        Finally
            WriteProgress(Me)
        End Try
    End Sub

    ''' <summary>
    ''' The close goes ahead only if PromptSave returns True; otherwise e.Cancel stops it, and
    ''' FormClosed does not run.
    ''' </summary>
    Private Sub frmGraph_FormClosing(ByVal sender As System.Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' 2007.12.19 Wasn't prompting for changes on an Excel import.
        If _IsModified Then e.Cancel = Not PromptSave()
    End Sub

#End Region

#Region " Tab Control "

    Private Sub frmGraph_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Keeps the form invisible while it is built. Shown sets Opacity back to 100, and the
            ' Catch below does the same, so an error does not leave a hidden window.
            Me.Opacity = 0
            With ilTabGraph.Images
                .Clear()
                .Add(My.Resources.graphhs)
                .Add(My.Resources.NewDocumentHS)
                .Add(My.Resources.graphgray)
            End With
            GetWindowPos("WRDBGRAPH", Me)
            splitMain.IsCollapsed = True
            frmToolbar.GetToolbarSettings(tbMain)
            ' The recent-files menu keeps at most 9 entries under this registry key.
            mru = New clsMruStripMenu(mnuFileRecent, AddressOf RecentFileHandler, "Software\VB and VBA Program Settings\WRDBGRAPH\Graph Files", 9)
            With mru
                .MaxShortenPathLength = 30
                .LoadFromRegistry()
                Dim I As Integer
                ' Walks backwards so that RemoveFile does not shift entries that have not been
                ' checked yet. The trimmed list is then saved back.
                For I = .NumEntries - 1 To 0 Step -1
                    If Not My.Computer.FileSystem.FileExists(.GetFileAt(I)) Then .RemoveFile(I)
                Next I
                .SaveToRegistry()
            End With
            mnuToolbarMain.Checked = CBool(GetSetting("WRDBGRAPH", Me.Name, "tbMainVisible", CStr(True)))
            mnuToolbarText.Checked = CBool(GetSetting("WRDBGRAPH", Me.Name, "tbMainText", CStr(True)))
            mnuToolbarStatus.Checked = CBool(GetSetting("WRDBGRAPH", Me.Name, "tbStatusVisible", CStr(True)))
            mnuToolbarAnim.Checked = CBool(GetSetting("WRDBGRAPH", Me.Name, "tbAnimVisible", CStr(False)))
            ' The mnuTb items repeat the mnuToolbar choices, so both menus start out with the same
            ' checks.
            mnuTbMain.Checked = mnuToolbarMain.Checked
            mnuTbText.Checked = mnuToolbarText.Checked
            mnuTbStatus.Checked = mnuToolbarStatus.Checked
            mnuTbAnim.Checked = mnuToolbarAnim.Checked
            tbAnim.Visible = mnuToolbarAnim.Checked
            ' A slider range of 0 to 1,000,000 gives fine animation steps. TickFrequency is
            ' 1000000 / 10 = 100000, so there are 10 tick intervals. Ticks are turned off while
            ' the range changes and turned on again afterwards.
            With Me.trkAnim
                .TickStyle = TickStyle.None
                .Minimum = 0
                .Maximum = 1000000
                .TickFrequency = CInt(.Maximum / 10)
                .TickStyle = TickStyle.BottomRight
            End With
            AnimTimer.Interval = 201
            If Not My.Computer.FileSystem.DirectoryExists(AppDataPath) Then My.Computer.FileSystem.CreateDirectory(AppDataPath)
            ' Rebuilds Layouts with a single one-page, one-cell "Default" layout.
            Layouts.Clear()
            Layouts.Add("Default", New clsLayout("Default"))
            With Layouts("Default")
                .Landscape = True
                .AutoAssign = True
                .NumCols = 1
                .NumRows = 1
                .DrawBorders = False
            End With
            ' The first graph tab must exist before the calls below, which read ActiveGraphTab.
            TabGraph.TabPages.Insert(0, New TabPage)
            AddGraphTab(TabGraph.TabPages.Item(0))
            OpenTables = _OpenTables
            ' The enum value is used as the item index, so the order of items in each drop-down
            ' must match the order of GraphType and ProfileXPlot values.
            CheckDropDownItem(mnuGraphType, CInt(ActiveGraphTab.GraphType))
            CheckDropDownItem(tbGraphType, CInt(ActiveGraphTab.GraphType))
            CheckDropDownItem(mnuGraphPlotVersus, CInt(ActiveGraphTab.ProfileXPlot))
            CheckDropDownItem(tbPlotVersus, CInt(ActiveGraphTab.ProfileXPlot))
            ' Animation speed starts on the third entry (index 2) of both speed lists.
            CheckDropDownItem(mnuViewAnimateSpeed, 2)
            CheckDropDownItem(tbAnimSpeed, 2)
            EnableMenus()
            EnableGraphMenus()
            Reset()
            pgGraphOptions.SelectedObject = ActiveGraphTab.GraphOptions
            tabProperties.SelectedIndex = 1

            ExpertMode = CBool(GetSetting("WRDBGRAPH", "General", "ExpertMode", "False"))

            ' FormIsLoaded is set before the combo selections below, which raise their
            ' SelectedIndexChanged handlers.
            FormIsLoaded = True
            cboAxis.SelectedIndex = 0
            cboAxisIndex.SelectedIndex = 0
            ' Reopening the last graph takes precedence. It happens when LoadLast is set or the
            ' AutoLoad setting is true, and only otherwise is LoadFile opened, if it exists.
            If LoadLast Or CBool(GetSetting("WRDBGRAPH", "General", "AutoLoad", "False")) Then
                mnuFileOpenLast.PerformClick()
            Else
                If LoadFile <> "" AndAlso My.Computer.FileSystem.FileExists(LoadFile) Then LoadSettings(LoadFile, False, False)
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
            Me.Opacity = 100
        End Try
    End Sub

    Private Sub frmGraph_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            'Done to make sure that the form is visible
            Application.DoEvents()

            With splitMain
                Try
                    .SuspendLayout()
                    ' The minimum panel sizes are set before the saved distance is restored. By
                    ' default the distance is the form width minus 150, which leaves the second
                    ' panel at its minimum. A failure here is only written to debug output, and
                    ' ResumeLayout always runs.
                    .Panel1MinSize = 150
                    .Panel2MinSize = 150
                    .IsCollapsed = CBool(GetSetting("WRDBGRAPH", Me.Name, "SplitMainCollapsed", CStr(True)))
                    .ExpandedDistance = CInt(GetSetting("WRDBGRAPH", Me.Name, "SplitMainDistance", CStr(Me.Width - .Panel2MinSize)))
                Catch ex As Exception
                    Debug.Print(ex.ToString)
                Finally
                    .ResumeLayout()
                End Try
                mnuViewProperties.Checked = Not .IsCollapsed
            End With

            Try
                Dim I As Integer
                ' An unreadable or out-of-range saved distance is ignored, so the splitter keeps
                ' its current distance.
                I = CInt(GetSetting("WRDBGRAPH", Me.Name, "SplitPropDistance", CStr(200)))
                splitProperties.SplitterDistance = CInt(GetSetting("WRDBGRAPH", Me.Name, "SplitPropDistance", CStr(200)))
            Catch ex As Exception
            End Try

            ResetTitleBar()
            mnuFileExit.Text = "E&xit " & FormCaption
            mnuHelpAbout.Text = "&About " & FormCaption
            ' Makes the form visible only after the title and layout are final.
            Me.Opacity = 100
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub
#End Region


End Class
