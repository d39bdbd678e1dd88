' Event handlers of the series-selection form that drives the graph window (GraphForm/Owner):
' opening and closing data tables, switching graph type, filling station and PCode lists per
' branch, and adding or removing series. Opened tables are kept in OpenTables and mirrored in
' lstFiles in the same order and by the same ToString text, which later handlers rely on to find
' the selected table. Adding and removing series keeps ActiveGraphTab.Series, its ZedGraph curves
' and the dgSeries grid rows in step, after which axes are reset and the owner's menus re-enabled.
' Most handlers catch every exception into ErrorMsg, and those with a Finally always restore the
' cursor and clear the progress text.
Option Strict Off
Option Explicit On

Imports WRDB
Imports WRDB.Common
Imports System.IO
Imports ZedGraph
Imports WRDB.Data
Imports WRDB.Graph.frmGraph
Imports WRDB.frmSelectTable

Partial Public Class frmSeries
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

#End Region

#Region "Properties and Methods"
#Region "Form-level Properties and Methods"
#Region "subs"

#End Region
#End Region

#Region "File Menu"
    ''' <summary>
    ''' Prompt the user to select on or more data tables to open and load them in memory.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileOpen.Click
        Try
            ' LastOpenType decides between the file dialog ("FILE", case-insensitive) and a
            ' database selection dialog; any other stored value is handed to frmSelectTable as its
            ' source.
            Dim s = GetSetting("WRDBGRAPH", "General", "LastOpenType", "File")
            Dim sDir = GetSetting("WRDBGRAPH", "General", "LastOpenDir", "")
            ' Tables are staged here first and only moved into OpenTables after the duplicate
            ' check, so an early Exit Sub leaves OpenTables unchanged.
            Dim tData As New List(Of clsTable)
            Dim t As clsTable

            If s.ToUpper = "FILE" Then
                'Show the file selection dialog
                Dim frm As New OpenFileDialog
                frm.Multiselect = True
                frm.Filter = "All Data File Formats|*.bmd;*.db;*.txt;*.csv;*.dbf;*.mdb;*.xls*;*.sdb;*.fdb;*.out;*.air|" & _
                    "Binary Modeling Data Files (*.bmd)|*.bmd|" & _
                    "Paradox Tables (*.db)|*.db|" & _
                    "Tab-delimited Text Files (*.txt)|*.txt|" & _
                    "Comma-separated Text Files (*.csv)|*.csv|" & _
                    "dBase Tables (*.dbf)|*.dbf|" & _
                    "Access Database Files (*.mdb)|*.mdb|" & _
                    "Excel Spreadsheet Files (*.xls*)|*.xls*|" & _
                    "Sqlite Database Files (*.sdb)|*.sdb|" & _
                    "Firebird Database Files (*.fdb)|*.fdb|" & _
                    "SQL Server CE Database Files (*.sdf)|*.sdf|" & _
                    "LSPC Output Files (*.out)|*.out|" & _
                    "LSPC Input Files (*.air)|*.air|" & _
                    "EFDC Output Files (*.out)|*.out"
                ' The remembered filter index is saved again after a successful pick, so the
                ' dialog reopens on the same file type.
                frm.FilterIndex = GetSetting("WRDBGRAPH", Me.Name, "FileFilter", 0)
                frm.InitialDirectory = sDir
                frm.CheckFileExists = True
                frm.Title = "Open Data File"
                If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    SaveSetting("WRDBGRAPH", Me.Name, "FileFilter", frm.FilterIndex)
                    ' Only the directory of the first selected name is remembered, even when
                    ' several files are chosen.
                    SaveSetting("WRDBGRAPH", "General", "LastOpenDir", Path.GetDirectoryName(frm.FileName))

                    ' Each pass adds one table for file i, so the last table in tData is the one
                    ' just added for file i.
                    For i = 0 To frm.FileNames.Length - 1
                        Me.Cursor = Cursors.WaitCursor
                        ' Progress text shows the short name; the full path in FileNames(i) is
                        ' what is actually loaded.
                        WriteProgress(GraphForm, "Loading {0}...", frm.SafeFileNames(i))

                        'Store table data
                        tData.Add(New clsTable(GroupFileName, ExpertMode))

                        'Either Create a BMD or WRDBData table
                        Select Case Path.GetExtension(frm.SafeFileNames(i).ToUpper)
                            Case ".BMD"
                                ' A failed BMD load exits the whole handler; any tables already
                                ' staged for earlier files are dropped, and the Finally block
                                ' still resets the cursor and table list.
                                If tData(tData.Count - 1).CreateBMDTable(frm.FileNames(i), "") = False Then
                                    Exit Sub
                                End If
                                ' BMD tables get the plain file name as their TableName, which
                                ' other branches do not set here.
                                tData(tData.Count - 1).TableName = frm.SafeFileNames(i)
                            Case ".OUT", ".AIR"
                                ' Output/input model files are only handled when they are the
                                ' first selection; if one appears later, its placeholder table is
                                ' removed and the loop stops. Example: picking a.bmd then b.out
                                ' loads a.bmd only, while b.out then c.csv loads both.
                                If i > 0 Then
                                    tData.RemoveAt(tData.Count - 1)
                                    Exit For
                                End If
                                ' Because this is only reached when i = 0, index i and
                                ' FileNames(0) both refer to the first file and its placeholder
                                ' table.
                                If tData(i).CreateWRDBDataTable(frm.FileNames(0), "") = False Then
                                    Exit Sub
                                End If
                            Case ".TXT", ".CSV", ".DBF", ".DB"
                                ' Flat-file formats are opened by folder plus file name rather
                                ' than by full path.
                                If tData(tData.Count - 1).CreateDatabaseTable(Path.GetDirectoryName(frm.FileNames(i)), frm.SafeFileNames(i), "") = False Then
                                    Exit Sub
                                End If
                            ' Container formats (Access, Excel, SQLite, Firebird, SQL Server CE
                            ' and others) hold several tables, so the user picks which ones to
                            ' load.
                            Case Else
                                'Show the table selection dialog
                                Dim frmSelect As New frmSelectTable(frm.FileNames(i), ExpertMode)
                                frmSelect.InitialDatabaseFile = frm.FileNames(i)
                                Dim tSelected As New List(Of clsTable)
                                If frmSelect.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                    tSelected = frmSelect.SelectedTables
                                End If
                                Call frmSelect.Dispose()
                                ' Cancelling or choosing nothing ends the whole open operation,
                                ' discarding tables staged for earlier files in the same
                                ' selection.
                                If tSelected.Count = 0 Then
                                    Exit Sub
                                End If
                                ' The placeholder created for this file is replaced by however
                                ' many tables the user picked, so tData may grow by more than one
                                ' entry per file.
                                tData.RemoveAt(tData.Count - 1)
                                tData.AddRange(tSelected)
                                frmSelect = Nothing
                        End Select
                    Next

                    For Each t In tData
                        'Error check:  Make sure this table has not been loaded yet
                        Dim bMatch As Boolean = False
                        ' Duplicates are detected with clsTable.Equals against every open table; a
                        ' match is disposed rather than added, and the warning is suppressed in
                        ' expert mode.
                        For Each tt In OpenTables
                            If tt.Equals(t) Then
                                Application.UseWaitCursor = False
                                If ExpertMode = False Then
                                    WarningMsg("You cannot add a given project or table more than once.")
                                End If
                                bMatch = True
                                Exit For
                            End If
                        Next
                        If bMatch = False Then
                            OpenTables.Add(t)
                            lstFiles.Items.Add(t.ToString)
                            ' Selecting the newest entry after each add leaves the last newly
                            ' added table selected once the loop ends.
                            lstFiles.SelectedIndex = lstFiles.Items.Count - 1
                        Else
                            t.Dispose()
                        End If
                    Next
                Else
                    'User clicked Cancel
                    Exit Sub
                End If
                frm = Nothing
            Else
                'The user selected a database of some sort
                Dim frmSelect As New frmSelectTable(s, ExpertMode)
                If frmSelect.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' SelectedTables replaces the empty staging list; if the dialog is cancelled
                    ' tData stays empty and the handler exits below.
                    tData = frmSelect.SelectedTables
                End If
                Call frmSelect.Dispose()
                If tData.Count = 0 Then
                    Exit Sub
                End If
                frmSelect = Nothing

                'Error check:  Make sure this table has not been loaded yet
                For Each t In tData
                    Dim bMatch As Boolean = False
                    For Each tt In OpenTables
                        If tt.Equals(t) Then
                            Application.UseWaitCursor = False
                            If ExpertMode = False Then
                                WarningMsg("You cannot add a given project or table more than once.")
                            End If
                            bMatch = True
                            Exit For
                        End If
                    Next
                    If bMatch = False Then
                        ' Unlike the file path, progress here is written per table, just before it
                        ' is added.
                        WriteProgress(GraphForm, "Loading {0}...", t.TableName)
                        OpenTables.Add(t)
                        lstFiles.Items.Add(t.ToString)
                    Else
                        t.Dispose()
                    End If
                Next
                ' Set once after the loop, so the last list entry is selected even when every
                ' staged table was a duplicate.
                lstFiles.SelectedIndex = lstFiles.Items.Count - 1
            End If

        Catch ex As Exception
            ErrorMsg("", ex)
        Finally
            ' Runs on every exit path, including the Exit Sub calls above, so the table list is
            ' refreshed whatever was loaded.
            Me.Cursor = Cursors.Default
            WriteProgress(GraphForm)
            Call UpdateTableList()
        End Try
    End Sub

    ''' <summary>
    ''' Close the selected table.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFileClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileClose.Click
        Try
            'Get the selected table
            For Each t In OpenTables
                ' The table to close is found by matching the list's text against each table's
                ' ToString, so those two strings must stay identical.
                If lstFiles.Text = t.ToString Then

                    'Remove any series with this table from each graph
                    For iTab = 0 To GraphForm.TabGraph.TabCount - 2
                        Dim Graph As clsGraphTab = GraphForm.TabGraph.TabPages(iTab).Tag
                        ' Walks backwards so RemoveAt does not shift the indexes of series not yet
                        ' visited; calculated series are kept because they have no source table to
                        ' compare.
                        For s As Integer = Graph.Series.Count - 1 To 0 Step -1
                            If Graph.Series(s).IsCalc = False AndAlso Graph.Series(s).Table.Equals(t) Then
                                Graph.Series(s).RemoveZedCurve()
                                Graph.Series.RemoveAt(s)
                            End If
                        Next
                        ' Y axes and scales are recomputed after removal so the graph no longer
                        ' reserves room for the removed curves.
                        Graph.ResetYAxes()
                        Graph.Zed.AxisChange()
                        Graph.Zed.Refresh()
                        Graph = Nothing
                    Next

                    'Dispose and remove this table
                    t.Dispose()
                    OpenTables.Remove(t)
                    ' Leaving the For Each right after Remove is required, since continuing to
                    ' enumerate a modified list would throw.
                    Exit For
                End If
            Next

            'Add add the validated OpenTables to the list
            lstFiles.Items.Clear()
            For Each t In OpenTables
                lstFiles.Items.Add(t.ToString)
            Next

            'Clear the table selection form
            dgSeries.Rows.Clear()
            ' The grid is refilled from the active tab so its rows match the series that survived
            ' the removal.
            For Each s As clsSeries In ActiveGraphTab.Series
                Call AddSeriesToGrid(s)
            Next
            cboBranch.Items.Clear()
            lstStations.Items.Clear()
            lstPCodes.Items.Clear()
            lstFiles.SelectedIndex = -1
            If lstFiles.Items.Count > 0 Then
                ' Selecting the first remaining table repopulates the branch, station and PCode
                ' lists cleared just above.
                lstFiles.SelectedIndex = 0
            End If
            Call UpdateTableList()
            GraphForm.FillSeriesList()
            Call GraphForm.SetAxisProperties()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' End the current graph session and close the application.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' IsClosing is raised after the status bar click; AddSeries checks it between branches to
        ' stop a long multi-branch add.
        GraphForm.Statusbar.PerformClick()
        IsClosing = True
        Call Me.Close()
    End Sub
#End Region

#Region "Select Series Group"
    ''' <summary>
    ''' Change the type of data that the user will be able to graph.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboGraphType_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGraphType.SelectionChangeCommitted
        Try
            ' When the graph window refuses the change, the combo is put back to the active tab's
            ' current type and nothing else is altered.
            If GraphForm.ChangeGraphType(cboGraphType.SelectedIndex) = False Then
                cboGraphType.SelectedIndex = ActiveGraphTab.GraphType
                Exit Sub
            End If
            GraphType = ActiveGraphTab.GraphType

            With dgSeries
                'Show the x and y values only for scatter data
                Select Case GraphType
                    Case enumGraphType.Scatter
                        ' Columns 0 and 1 hold the X station and PCode, which only a scatter
                        ' series needs.
                        .Columns(0).Visible = True
                        .Columns(1).Visible = True
                    Case Else
                        .Columns(0).Visible = False
                        .Columns(1).Visible = False
                End Select

                'Set the time-series period column visibility
                ActiveGraphTab.AnimationInfo.ToolbarVisible = False
                Select Case GraphType
                    Case enumGraphType.CellChannel, enumGraphType.Profile, enumGraphType.Duration
                        .Columns(4).Visible = True
                        .Columns(5).Visible = True
                        For Each t In OpenTables
                            If t.TableType = clsTable.enumTableType.BMD Then
                                ActiveGraphTab.AnimationInfo.ToolbarVisible = True
                                GraphForm.ResetAnimationLimits()
                                Exit For
                            End If
                        Next
                    Case enumGraphType.Scatter
                        .Columns(4).Visible = False
                        ' Scatter keeps column 5 but hides column 4, while the three animated
                        ' types show both.
                        .Columns(5).Visible = True
                    Case Else
                        .Columns(4).Visible = False
                        .Columns(5).Visible = False
                End Select

                'Change the labels on the table selection grid
                Dim sHeader1 As String = "Station ID"
                Dim sHeader2 As String = "PCode"
                Select Case GraphType
                    Case enumGraphType.CellChannel
                        sHeader1 = "Branch ID"
                    Case enumGraphType.Scatter
                        sHeader1 = "Station ID Y"
                        sHeader2 = "PCode Y"
                End Select
                .Columns(2).HeaderText = sHeader1
                .Columns(3).HeaderText = sHeader2
            End With

            'Filter the lists of stations and pcodes
            lstStations.Enabled = (GraphType <> enumGraphType.Profile)
            btnStationsSelect.Enabled = (GraphType <> enumGraphType.Profile)

            'Clear the series grid and reset the menu item enabling
            dgSeries.Rows.Clear()
            Call EnableSeriesButtons()
            With CType(Owner, frmGraph)
                .EnableMenus()
                .EnableGraphMenus()
            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Update the series list for the selected branch.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboBranch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBranch.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            WriteProgress(Owner, "Updating display...")

            ' With no table selected there is nothing to list; the Finally block still restores
            ' the cursor.
            If lstFiles.SelectedIndex = -1 Then
                Exit Sub
            End If
            ' The list index doubles as the OpenTables index, relying on both being kept in the
            ' same order.
            Dim t As clsTable = OpenTables(lstFiles.SelectedIndex)
            ' Add buttons are disabled until a station/PCode selection is made again in the
            ' refreshed lists.
            btnAddLeft.Enabled = False
            btnAddRight.Enabled = False

            'Clear the PCode list
            lstPCodes.Items.Clear()

            'Update the Station list
            lstStations.Items.Clear()
            ' For the active table on the default branch (index 0) the station list cached in
            ' GraphForm.SeriesLists is reused instead of querying the table.
            If lstFiles.Text = GraphForm.SeriesLists.TableName And cboBranch.SelectedIndex = 0 Then
                'If this table is the active table and this is the default branch, display the active table's series list
                lstStations.Items.AddRange(GraphForm.SeriesLists.Stations)
            Else
                'Otherwise, load the stations
                Dim lsStations As List(Of String) = t.GetStationList(cboBranch.Text)
                ' A Nothing station list ends the update with the station list empty and the add
                ' buttons still disabled.
                If lsStations Is Nothing Then
                    Exit Sub
                End If
                lstStations.Items.AddRange(lsStations.ToArray)
            End If
            If lstStations.Items.Count > 0 Then
                lstStations.SelectedIndex = 0
            End If
            If lstPCodes.Items.Count > 0 Then
                lstPCodes.SelectedIndex = 0
            End If

            ' Same profile rule as in the graph-type handler, reapplied because loading stations
            ' may run after it.
            btnStationsSelect.Enabled = (GraphType <> enumGraphType.Profile)
            btnPCodesSelect.Enabled = True
            t = Nothing
        Catch ex As Exception
            ErrorMsg("", ex)
        Finally
            Me.Cursor = Cursors.Default
            WriteProgress(Owner)
        End Try
    End Sub

    ''' <summary>
    ''' This adds the series using the currently selected table options to the graph,
    ''' calls ShowGraph, and handles the AxisLists array values.
    ''' </summary>
    ''' <param name="IsLeftAxis"></param>
    ''' <remarks></remarks>
    Private Sub AddSeries(ByVal IsLeftAxis As Boolean, ByVal AutoYAxisIndex As Boolean)
        Try
            Me.Cursor = Cursors.WaitCursor
            WriteProgress(Owner, "Adding series...")

            'See if we are in profile and the multi-reach rivers selection is turned ON (has more than one branch)
            If GraphType = enumGraphType.Profile And cboBranch.SelectedIndex = 0 And cboBranch.Items.Count > 1 Then
                'Get the initially selected pcodes 
                Dim selectedIndexes As New List(Of Integer)
                ' The PCode selection is saved by text because changing cboBranch below runs
                ' cboBranch_SelectedIndexChanged, which clears and reloads lstPCodes.
                Dim selectedItems As New List(Of String)
                For Each i As Integer In lstPCodes.SelectedIndices
                    selectedIndexes.Add(i)
                    selectedItems.Add(lstPCodes.Items.Item(i))
                Next

                'Add initial branch series
                For y = 1 To cboBranch.Items.Count - 1
                    cboBranch.SelectedIndex = y
                    ' The previous selection is cleared before re-selecting the saved PCode texts
                    ' in the reloaded list for this branch.
                    lstPCodes.SelectedIndices.Clear()
                    For Each pc In selectedItems
                        lstPCodes.SelectedItems.Add(pc)
                    Next
                    Call AddSeriesToGraph(IsLeftAxis, AutoYAxisIndex)
                    WriteProgress(Owner, y, cboBranch.Items.Count - 1, "Adding series...")
                    ' Stops between branches if the form began closing during the previous add.
                    If IsClosing Then
                        Exit Sub
                    End If
                Next

                'Last Return to the inital selections
                cboBranch.SelectedIndex = 0
                lstPCodes.SelectedIndices.Clear()
                For Each i In selectedIndexes
                    lstPCodes.SelectedIndices.Add(i)
                Next
            Else
                Call AddSeriesToGraph(IsLeftAxis, AutoYAxisIndex)
            End If

            If GraphType = enumGraphType.Profile Then
                ' Profile scales are reset after all branch series are in place so they cover
                ' every added branch.
                ActiveGraphTab.ResetProfileScales()
            End If
            With CType(Owner, frmGraph)
                .EnableMenus()
                .ResetAnimationLimits()
                .EnableGraphMenus()
            End With

            'Inform the user of rules they may not have considered
            If GraphType = enumGraphType.Scatter And AlreadyPromptedAddScatter = False Then
                frmInfoMsg.ShowInfoMsg("New Scatter Series", "This scatter series was initially assigned the same Station ID and PCode for both the X and Y axes " & _
                                        "(resulting in a one-to-one match on the scatter plot). Reselect the values for the X or Y axes in the series grid below " & _
                                        "to obtain the scatter graph you desire.\n\nThis message will not be repeated this session.")
                AlreadyPromptedAddScatter = True
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
        Finally
            Me.Cursor = Cursors.Default
            WriteProgress(Owner)
        End Try
    End Sub

#End Region

#Region "Graph Menu"
    Private Sub btnBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuild.Click
        With btnBuild
            ' Pops up the build menu centred on the button.
            mnuBuild.Show(btnBuild, .Width / 2, .Height / 2)
        End With
    End Sub

    Private Sub btnCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculate.Click
        Try
            With btnCalculate
                ' Every calculation item is hidden first, so only the items listed for the current
                ' graph type end up visible.
                mnuCalcConst.Visible = False
                mnuCalcMovingAvg.Visible = False
                mnuCalcDailyAvg.Visible = False
                mnuCalcSine.Visible = False

                mnuCalcSepAdd.Visible = False
                mnuCalcAdd.Visible = False
                mnuCalcSubtract.Visible = False
                mnuCalcSepAdjust.Visible = False
                mnuCalcAdjust.Visible = False

                mnuCalcScatterLinear.Visible = False
                mnuCalcScatterPower.Visible = False
                mnuCalcScatterExponential.Visible = False

                mnuCalcProbNormal.Visible = False
                mnuCalcProbLogNormal.Visible = False
                mnuCalcProbLogPearson.Visible = False

                Select Case GraphType
                    Case enumGraphType.TimeSeries
                        mnuCalcSepAdd.Visible = True
                        mnuCalcAdd.Visible = True
                        mnuCalcSubtract.Visible = True
                        ' Add and Subtract combine existing series, so they are only enabled once
                        ' the active tab holds at least two.
                        mnuCalcAdd.Enabled = (ActiveGraphTab.Series.Count >= 2)
                        mnuCalcSubtract.Enabled = (ActiveGraphTab.Series.Count >= 2)
                        mnuCalcSepAdjust.Visible = True
                        mnuCalcAdjust.Visible = True
                        mnuCalcConst.Visible = True
                        mnuCalcDailyAvg.Visible = True
                        mnuCalcMovingAvg.Visible = True
                        mnuCalcSine.Visible = True
                    Case enumGraphType.Profile, enumGraphType.CellChannel, enumGraphType.Duration
                        mnuCalcSepAdd.Visible = True
                        mnuCalcAdd.Visible = True
                        mnuCalcSubtract.Visible = True
                        mnuCalcAdd.Enabled = (ActiveGraphTab.Series.Count >= 2)
                        mnuCalcSubtract.Enabled = (ActiveGraphTab.Series.Count >= 2)
                        mnuCalcSepAdjust.Visible = True
                        mnuCalcAdjust.Visible = True
                        mnuCalcConst.Visible = True
                    Case enumGraphType.Scatter
                        mnuCalcScatterLinear.Visible = True
                        mnuCalcScatterPower.Visible = True
                        mnuCalcScatterExponential.Visible = True
                    Case enumGraphType.XY
                        'Nothing available
                    Case enumGraphType.Probability
                        mnuCalcProbNormal.Visible = True
                        mnuCalcProbLogNormal.Visible = True
                        mnuCalcProbLogPearson.Visible = True
                    Case enumGraphType.MultiProfile
                        'Nothing available
                End Select
                ' Shown centred on the button, like the build menu.
                mnuCalc.Show(btnCalculate, .Width / 2, .Height / 2)
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub
#End Region
#End Region

#Region "Select Series Tab"
    ''' <summary>
    ''' Add the selected stations to the stations selection list
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnStationsSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStationsSelect.Click
        Try
            With lstStations
                .SelectedItems.Clear()
                For i = 0 To .Items.Count - 1
                    ' Tag reads "Busy" while each item except the last is selected, and is empty
                    ' for the final addition.
                    .Tag = IIf(i < .Items.Count - 1, "Busy", "")
                    .SelectedItems.Add(.Items(i))
                Next
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Add the selected pcodes to the pcode selection list
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPCodesSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCodesSelect.Click
        Try
            With lstPCodes
                .SelectedItems.Clear()
                ' Selects every PCode in the list, replacing any current selection.
                For i = 0 To .Items.Count - 1
                    .SelectedItems.Add(.Items(i))
                Next
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub
#End Region

#Region "Selected Series Tab"
    ''' <summary>
    ''' Select all series in the series selection grid by including all row indexes
    ''' in the .SelectedRows array.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSeriesSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeriesSelect.Click
        Try
            ' Row-header selection mode is set first so that setting Selected marks whole rows.
            dgSeries.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            For i = 0 To dgSeries.RowCount - 1
                dgSeries.Rows(i).Selected = True
            Next
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Remove the selected series from the graph and reset the Y axes.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSeriesRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeriesRemove.Click
        Try
            'Create a shortcut to the zedgraph pane object
            Dim Pane As GraphPane = ActiveGraphTab.Zed.GraphPane

            'Figure out which rows will be removed (the row headers are currently selected via the
            'ClearSelection() and SelectAll() methods executed in SelectedCellsChanged Event)
            Dim iRemove As New List(Of Integer)
            ' Selected cells are reduced to their distinct row indexes, since several cells of one
            ' row may be selected.
            For Each c As DataGridViewCell In dgSeries.SelectedCells
                If Not iRemove.Contains(c.RowIndex) Then
                    iRemove.Add(c.RowIndex)
                End If
            Next

            'Remove the selected series from the grid, ActiveGraphTab.Series, and the pane
            For i = dgSeries.RowCount - 1 To 0 Step -1
                If iRemove.Contains(i) Then

                    'Removes the selected row
                    dgSeries.Rows.RemoveAt(i)

                    'Remove the zedcurve
                    Dim s As clsSeries = ActiveGraphTab.Series(i)
                    s.RemoveZedCurve()

                    'Remove the series from the graph's list
                    ActiveGraphTab.Series.Remove(s)
                End If
            Next
            ' Scroll offset is reset so the grid is not left scrolled past its remaining columns.
            dgSeries.HorizontalScrollingOffset = 0

            'If we just removed the last row, then turn off all the Y axes
            If dgSeries.RowCount = 0 Then
                ' With no series left, extra Y and Y2 axes 1 to 4 are hidden and only the primary
                ' left Y axis stays visible.
                For i = 1 To 4
                    Pane.YAxisList(i).IsVisible = False
                    Pane.Y2AxisList(i).IsVisible = False
                Next
                Pane.YAxis.IsVisible = True
                Pane.Y2Axis.IsVisible = False
            End If

            'CleanUp
            Pane = Nothing
            ' Title, Y axes and the ZedGraph scale are recomputed for whatever series remain, then
            ' the control is redrawn.
            With ActiveGraphTab
                .SetGraphTitle()
                .ResetYAxes()
                .Zed.AxisChange()
                .Zed.Refresh()
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub
#End Region
End Class
