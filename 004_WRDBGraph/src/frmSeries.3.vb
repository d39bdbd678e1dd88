' Adds the station and parameter-code combinations picked in the form's lists as series on the
' active graph tab, and mirrors each added series as an editable row in the series grid.
' AddSeriesToGraph builds semicolon lists of every listed station or branch and p-code, looks up
' the available dates in the selected open table, and calls the tab's AddSeries. For each success
' it calls AddSeriesToGrid to fill a new row. Afterwards it resets the axis scale to automatic
' when the new series has its axis to itself, then redraws. Both add buttons share one handler
' that picks the axis from the sender.
Imports ZedGraph 'to support mods to existing zedgraph control
Imports System.Drawing 'of form / control
Imports System.Text.RegularExpressions 'to verify integers
Imports WRDB.Controls.Enums

Partial Public Class frmSeries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used by AddSeriesToGrid to set the per-row cell format lists for each new row; declared
    ''' WithEvents so its events can be handled in this class.
    ''' </summary>
    Private WithEvents dgvSeries As WRDB.Controls.DGVEditor 'Settings for grid related to charts/PowerPoint

#Region " Add / Edit Series on Graph/Grid "
    ''' <summary>Add selected station/p-code combinations as new series to the chart and grid</summary> 
    ''' <param name="IsLeftAxis">Indicates if series being added are on left or right axis</param>
    ''' <param name="AutoYAxisIndex">Indicates if series being added should be assigned the next available y-axis subscript or the default, first subscript</param>
    ''' <remarks>If more than one p-code is selected in the list, then this sub is recursively run so each combination of station and p-code is added to the graph
    ''' at a time intead of a group of p-codes within one station.</remarks>
    Private Sub AddSeriesToGraph(ByVal IsLeftAxis As Boolean, ByVal AutoYAxisIndex As Boolean)
        Try
            ' The selected file index is used below to index modGraph.OpenTables, so with nothing
            ' selected there is nothing to add.
            If lstFiles.SelectedIndex = -1 Then Exit Sub

            Dim GraphTab As clsGraphTab = modGraph.ActiveGraphTab
            'hide the zedgraph.  Buggy, when changing data and zooming, otherwise
            GraphTab.Zed.Visible = False
            dgSeries.Visible = False 'Also helps speed up graphics when loading a lot of items
            ' Holds every item in the station or branch list, not only the selected ones, and is
            ' passed unchanged to each AddSeries call.
            Dim StationList As String = ""

            Dim PCodeList As String = ""
            ' Joins every listed p-code, selected or not, with ";", so items DO and TEMP give
            ' "DO;TEMP".
            For i As Integer = 0 To lstPCodes.Items.Count - 1
                PCodeList &= IIf(PCodeList = "", "", ";") & lstPCodes.Items(i)
            Next
            ' NewDate is only reassigned when a date list is found, so it stays Nothing, or keeps
            ' the previous iteration's date, when EndDates is empty.
            Dim NewDate As Date = Nothing
            Dim EndDates As String = ""
            Dim TimeWindow As modGraph.enumTimeWindow = GraphTab.AnimationInfo.TimeWindow
            ' Profile graphs work on branches rather than stations: one series is added per
            ' selected p-code, all for the branch in cboBranch.Text.
            If GraphTab.GraphType = modGraph.enumGraphType.Profile Then
                'Add each p-code distinct combo selected as a series to the graph
                Dim cbo As ComboBox = cboBranch
                Dim sbBranchList As New System.Text.StringBuilder
                For i As Integer = 0 To cbo.Items.Count - 1
                    sbBranchList.Append(IIf(i = 0, "", ";") & cbo.Items(i))
                Next
                StationList = sbBranchList.ToString
                For i As Integer = 0 To lstPCodes.SelectedItems.Count - 1
                    With modGraph.OpenTables(lstFiles.SelectedIndex)
                        ' Dates are gathered across all stations of the branch, not for a single
                        ' station.
                        EndDates = ListToString(.GetDateList(.GetStationList(cboBranch.Text).ToArray))
                    End With
                    ' The first date in the semicolon list becomes the series date.
                    If EndDates <> "" Then NewDate = CDate(EndDates.Split(";")(0))
                    ' AddSeries returns True only when a series was appended, so the last series
                    ' in the tab is the new one that is copied to the grid.
                    If GraphTab.AddSeries(modGraph.OpenTables(lstFiles.SelectedIndex), cboBranch.Text, lstPCodes.SelectedItems(i), NewDate, TimeWindow, StationList, PCodeList, EndDates, IIf(IsLeftAxis, clsSeries.enumYAxis.Left, clsSeries.enumYAxis.Right), clsSeries.enumYAxisIndex.Axis_1, AutoYAxisIndex, Nothing) = True Then
                        AddSeriesToGrid(GraphTab.Series(modGraph.ActiveGraphTab.Series.Count - 1))
                        Me.Cursor = Cursors.WaitCursor
                        WriteProgress(Me.Owner, i, lstPCodes.SelectedItems.Count - 1, "Adding series...")
                    End If
                    ' Checked on every pass so that closing the form stops the loop; the Finally
                    ' block still restores the controls.
                    If IsClosing Then Exit Sub
                Next
            Else

                'Add each station/p-code combination selected as a series to the graph
                Dim lstStation As ListBox = lstStations
                'sbStationList will be a distinct list of all station IDs selected
                Dim sbStationList As New System.Text.StringBuilder
                For i As Integer = 0 To lstStation.Items.Count - 1
                    ' Station items read "ID - description", and only the text before the first "
                    ' - " is kept, so "A1 - River" gives "A1".
                    sbStationList.Append(IIf(i = 0, "", ";") & StringSplit(lstStation.Items(i), " - ")(0))
                Next
                StationList = sbStationList.ToString
                Dim Cnt As Integer = 0
                ' One progress step per combination, for example 3 stations × 2 p-codes = 6 steps.
                Dim TotalSeries As Integer = lstStations.SelectedItems.Count * lstPCodes.SelectedItems.Count
                For i As Integer = 0 To lstStations.SelectedItems.Count - 1
                    For p As Integer = 0 To lstPCodes.SelectedItems.Count - 1

                        Dim SelectedStationID As String = StringSplit(lstStations.SelectedItems(i), " - ")(0)
                        Dim SelectedPCode As String = lstPCodes.SelectedItems(p)

                        ' Dates are looked up only for these graph types. For any other type
                        ' EndDates stays empty and NewDate stays Nothing.
                        Select Case GraphTab.GraphType
                            Case modGraph.enumGraphType.Single, modGraph.enumGraphType.Multiparameter, modGraph.enumGraphType.MultiStation, modGraph.enumGraphType.Calibration
                                With modGraph.OpenTables(lstFiles.SelectedIndex)
                                    EndDates = ListToString(.GetDateList(SelectedStationID, SelectedPCode))
                                End With
                        End Select

                        If EndDates <> "" Then NewDate = CDate(EndDates.Split(";")(0))
                        If GraphTab.AddSeries(modGraph.OpenTables(lstFiles.SelectedIndex), SelectedStationID, SelectedPCode, NewDate, TimeWindow, StationList, PCodeList, EndDates, IIf(IsLeftAxis, clsSeries.enumYAxis.Left, clsSeries.enumYAxis.Right), clsSeries.enumYAxisIndex.Axis_1, AutoYAxisIndex, MoreCriteria) = True Then
                            AddSeriesToGrid(GraphTab.Series(modGraph.ActiveGraphTab.Series.Count - 1))
                            Cnt += 1
                            WriteProgress(Me.Owner, Cnt, TotalSeries, "Adding series...")
                        End If
                        If IsClosing Then Exit Sub
                    Next
                Next
            End If
            ' If nothing was added, leave now; the Finally block still makes the graph and grid
            ' visible again.
            If GraphTab.Series.Count = 0 Then Exit Sub
            ' Only the most recently added series is checked for sharing an axis with an earlier
            ' series.
            With GraphTab.Series(GraphTab.Series.Count - 1)
                Dim SameAxisExists As Boolean = False
                For i As Integer = 0 To GraphTab.Series.Count - 2
                    ' The test also requires IsLeftAxis, so when adding to the right axis
                    ' SameAxisExists stays False and that axis's scale is always set back to auto.
                    If GraphTab.Series(i).YAxis = .YAxis And IsLeftAxis And GraphTab.Series(i).YAxisIndex = .YAxisIndex Then
                        SameAxisExists = True
                        Exit For
                    End If
                Next
                If SameAxisExists = False Then
                    If .YAxis = clsSeries.enumYAxis.Left Then
                        'Set scale to auto manually since auto of drawing graph and zedgraph.AxisChange won't
                        With GraphTab.Zed.GraphPane.YAxisList(CInt(.YAxisIndex)).Scale
                            .MinAuto = True
                            .MaxAuto = True
                        End With
                    Else
                        With GraphTab.Zed.GraphPane.Y2AxisList(CInt(.YAxisIndex)).Scale
                            .MinAuto = True
                            .MaxAuto = True
                        End With
                    End If
                End If
            End With
            GraphTab.SetGraphTitle()
            GraphTab.Zed.AxisChange()
            GraphTab.Zed.Refresh()

            ' The first series on a tab triggers a zoom to the data extents.
            If GraphTab.Series.Count = 1 Then modGraph.ActiveGraphTab.ZoomExtents(Nothing, Nothing)

            'Move to new row for editing
            If dgSeries.RowCount > 0 Then
                ' Column 2 holds the station ID, so the cursor lands on the station cell of the
                ' last row.
                dgSeries.CurrentCell = dgSeries.Item(2, dgSeries.RowCount - 1)
                dgSeries.HorizontalScrollingOffset = 0
            End If

        Catch ex As Exception
            ErrorMsg("", ex)
        Finally
            ' Runs on every exit path, including the early Exit Sub statements and errors, so the
            ' hidden graph and grid always reappear and the progress display is cleared.
            modGraph.ActiveGraphTab.Zed.Visible = True
            dgSeries.Visible = True
            EnableSeriesButtons()
            Me.Cursor = Cursors.Default
            WriteProgress(Me.Owner)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one grid row for a series and fills columns 0–16 with its X station and p-code,
    ''' station, p-code, date, time window, source, visibility, axis settings, line and symbol
    ''' styling, and label.
    ''' </summary>
    Private Sub AddSeriesToGrid(ByVal ser As clsSeries)
        Try
            Dim StationIDX As String = ""
            Dim PCodeX As String = ""
            Dim PCodeListX As String = ""
            ' Only scatter series carry X-side station and p-code values; for other graph types
            ' these cells are left empty.
            If GraphType = modGraph.enumGraphType.Scatter Then
                With CType(ser, clsSeriesScatter)
                    StationIDX = .StationIDX
                    PCodeX = .PCodeX
                    PCodeListX = .PCodeListX
                End With
            End If
            Dim FilterString As String = ""
            ' Builds the time-window choices from the enum names, with underscores turned into
            ' spaces, using the same conversion as column 5 so the cell value matches one of the
            ' choices.
            For Each s As String In [Enum].GetNames(GetType(modGraph.enumTimeWindow))
                FilterString &= IIf(FilterString = "", "", ";") & s.Replace("_", " ").Trim
            Next
            With ser
                If Not .Table Is Nothing Then
                    Select Case .Table.TableType
                        ' Water budget and sediment results tables are forced to no time window
                        ' before column 5 is written.
                        Case clsTable.enumTableType.Water_Budget, clsTable.enumTableType.Sediment_Results
                            .TimeWindow = modGraph.enumTimeWindow.None
                    End Select
                End If
                Dim ix As Integer
                ' Raising RowCount appends one empty row, and ix is its index.
                dgSeries.RowCount += 1
                ix = dgSeries.Rows.Count - 1
                Dim sDate As String = .DateTime
                Dim IsNewDate As Boolean = True
                If .DateList IsNot Nothing Then
                    ' The series date is appended to DateList only when it is absent, so the row's
                    ' date list always includes its current value: "1/1/2000" plus date "2/1/2000"
                    ' gives "1/1/2000;2/1/2000".
                    If Array.IndexOf(.DateList.Split(";"c), sDate) <> -1 Then
                        IsNewDate = False
                    End If
                End If
                If IsNewDate = True Then .DateList &= ";" & sDate
                dgvSeries.SetCellFormatList(ix, .StationList, PCodeListX, .StationList, .PCodeList, .DateList, FilterString)
                dgSeries(0, ix).Value = StationIDX
                dgSeries(1, ix).Value = PCodeX
                dgSeries(2, ix).Value = .StationID
                dgSeries(3, ix).Value = .PCode
                dgSeries(4, ix).Value = sDate
                dgSeries(5, ix).Value = [Enum].GetName(GetType(modGraph.enumTimeWindow), .TimeWindow).Replace("_", " ").Trim
                ' Calculated series show their label as the source; all others show the table's
                ' text, which requires .Table to be set.
                If .IsCalc Then
                    dgSeries(6, ix).Value = "Calculated: " & .Label 'This should be changed in ScatterForm too
                Else
                    dgSeries(6, ix).Value = .Table.ToString
                End If
                dgSeries(7, ix).Value = .Visible
                dgSeries(8, ix).Value = AxisList(.YAxis)
                dgSeries(9, ix).Value = IndexList(.YAxisIndex)
                dgSeries(10, ix).Value = .LineColor.Name
                ' LineType and SymbolType are shifted by one when they index their display lists.
                dgSeries(11, ix).Value = StyleList(.LineType + 1)
                dgSeries(12, ix).Value = CStr(.LineWidth)
                dgSeries(13, ix).Value = SymbolList(.SymbolType + 1)
                dgSeries(14, ix).Value = CStr(CInt(.SymbolSize))
                dgSeries(15, ix).Value = .SymbolFill
                dgSeries(16, ix).Value = .Label
            End With
            dgSeries.CurrentCell = dgSeries.Item(2, dgSeries.Rows.Count - 1)
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddLeft.Click, btnAddRight.Click
        ' The sender decides the axis. AutoYAxisIndex is True only when more than one p-code is
        ' selected, so each of those series can take the next free y-axis subscript instead of the
        ' first one.
        AddSeries((sender Is btnAddLeft), (lstPCodes.SelectedIndices.Count > 1))
    End Sub

#End Region

End Class
