' Builds the series-editing grid of the graph settings form and keeps its source lists in step. On
' load it reads the active graph type and uses it to shape the grid's headings, tooltips, frozen
' and visible columns. It fills the file list from OpenTables and copies the resulting branch,
' station and PCode lists into GraphForm.SeriesLists, then adds a row for each existing series.
' Later file and station selections reuse that snapshot when the same table, first branch and a
' lone first station are chosen, and query the table otherwise. PCode selections update a count of
' the series that would be added.
Imports System.IO
Imports WRDB.Data
Imports WRDB.Controls
Imports MapWinGeoProc

Partial Class frmSeries
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' GraphType must be set before the headings are built, because the station and PCode headings,
	''' tooltips and visible columns all depend on it.
	''' </summary>
	Private Sub frmSeries_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim HeadArray() As String
		Dim I As Integer
		Dim oSeries As clsTable
		Dim oSeries2 As clsSeries
		Dim PCStr As String
		Dim StationStr As String
		Dim Cols As enumCol

		Try
			GetWindowPos("WRDBGRAPH", Me)
			' The saved splitter position is restored, falling back to the current distance when
			' no setting exists.
			SplitContainer1.SplitterDistance = GetSetting("WRDBGRAPH", Name, "SplitterDistance", SplitContainer1.SplitterDistance)

			GraphType = ActiveGraphTab.GraphType
			' The grid is hidden behind a refreshing label while it is rebuilt, and DoEvents lets
			' the label paint before the slow work starts.
			lblRefreshing.Visible = True
			dgSeries.Visible = False
			Application.DoEvents()

			dgvSeries = New DGVEditor(dgSeries)

			' Set up the column headers
			StationStr = "Station ID"
			PCStr = "PCode"
			' A profile graph relabels the third column as a branch; a scatter graph marks the
			' third and fourth columns as the Y pair.
			Select Case GraphType
				Case enumGraphType.Profile : StationStr = "Branch ID"
				Case enumGraphType.Scatter : StationStr = "Station ID Y" : PCStr = "PCode Y"
			End Select
			With dgvSeries
				' The seventeen names are split on "~" and must stay in enumCol order, since every
				' later column access goes by enum value.
				.SetHeadings(String.Format("Station ID X~PCode X~{0}~{1}~Date-Time~Time Win~Table Name~Show?~Y Axis~Axis #~Color~Line~Width~Symbol~Size~Fill?~Series Label", StationStr, PCStr), False, 0, False)
				.AllowRowChange = False
				.DataGridView.RowHeadersVisible = True
				.DataGridView.ShowRowErrors = False
				.DataGridView.Columns(enumCol.Units).ValueType = GetType(String)
				.DataGridView.Columns(enumCol.Table).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
				.DataGridView.Columns(enumCol.Units).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.StationID, Nothing)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.PCode, Nothing)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.BranchID, Nothing)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.PCodeY, Nothing)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.Time, Nothing)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.DataWindow, Nothing)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.Table, Nothing)
				.SetColumnFormat(DGVEditor.enumColumnTypes.CheckBox, enumCol.Show, Nothing)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.Axis, AxisList)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.AxisIndex, IndexList)
				.SetColumnFormat(DGVEditor.enumColumnTypes.Color, enumCol.Color, Nothing)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.LineStyle, StyleList)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.LineWidth, WidthList)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.Symbol, SymbolList)
				.SetColumnFormat(DGVEditor.enumColumnTypes.List, enumCol.Size, SizeList)

				' Add tooltip for column headers.
				HeadArray = New String() {"The station identifier for the X axis of the scatter plot.", _
										  "The parameter code for the X axis of the scatter plot.", _
										  IIf(GraphType = enumGraphType.Profile, "The branch number for the profile series.", "The station identifier or name for the time series or depth profile graph."), _
										  "The parameter code associated with the series.", _
										  "The date & time from which the profile data are taken.", _
										  "The size of the time window.", _
										  "This column shows the data table or file from which the data were taken.", _
										  "If checked, the series is visible; you can also control series\nvisiblility by right-clicking on a series data point on the graph.", _
										  "Select whether you want the series plotted against the left or right y axis.", _
										  "Select which of to up to five y axes on each of the right and left the series\nshould be assigned to; when the series is initially created, the axis number can be\nautomatically selected so that previously added series axes are reused.", _
										  "This is the line and symbol color associated with the series;\nby default unique colors are assigned to new series.", _
										  "This is the line type associated with the series; by default\nnew series are assigned solid line types.", _
										  "This is the line width associated with the series; by default\nnew series are assigned 0 widths.", _
										  "This is the type of symbol associated with the series; by\ndefault unique symbols are assigned to new series.", _
										  "This is the size of the symbol associated with the series; by default\nnew series are assigned a size of 6.", _
										  "Is the symbol filled?", _
										  "The label that appears in the legend, if visible; when the series is\ninitially created, it defaults to the Station ID and PCode."}
				' HeadArray needs one entry per grid column, or the index throws and the Catch
				' reports it. The literal "\n" text is replaced with vbCr because VB strings do
				' not treat it as an escape.
				For I = 0 To .DataGridView.ColumnCount - 1
					.DataGridView.Columns(I).HeaderCell.ToolTipText = HeadArray(I).Replace("\n", vbCr)
				Next
				' The identifying columns are frozen so they stay in view while the styling
				' columns scroll.
				.DataGridView.Columns(enumCol.StationID).Frozen = True
				.DataGridView.Columns(enumCol.PCode).Frozen = True
				.DataGridView.Columns(enumCol.BranchID).Frozen = True
				.DataGridView.Columns(enumCol.PCodeY).Frozen = True
				.DataGridView.Columns(enumCol.Time).Frozen = True
				.DataGridView.Columns(enumCol.DataWindow).Frozen = True
			End With

			' Action buttons start disabled; the selection handlers and EnableSeriesButtons turn
			' them back on once a valid selection exists.
			btnFileClose.Enabled = False
			btnStationsSelect.Enabled = False
			btnPCodesSelect.Enabled = False
			btnAddLeft.Enabled = False
			btnAddRight.Enabled = False
			btnSeriesSelect.Enabled = False
			btnSeriesRemove.Enabled = False
			btnCalculate.Enabled = False
			' Profile graphs pick a branch rather than stations, so station selection is turned
			' off for them.
			lstStations.Enabled = GraphType <> enumGraphType.Profile
			btnStationsSelect.Enabled = GraphType <> enumGraphType.Profile

			lstFiles.Items.Clear()
			For Each oSeries In OpenTables
				lstFiles.Items.Add(oSeries.ToString)
			Next
			' Selecting the first file raises lstFiles_SelectedIndexChanged, which refills the
			' branch list before the snapshot below is taken.
			If lstFiles.Items.Count > 0 Then lstFiles.SelectedIndex = 0

			With GraphForm
				.SeriesLists.TableName = lstFiles.Text
				' Each array is sized to its list's count so CopyTo fits exactly; an empty list
				' yields an empty array. These copies let later selections of the same table skip
				' a query.
				ReDim .SeriesLists.Branches(cboBranch.Items.Count - 1)
				cboBranch.Items.CopyTo(.SeriesLists.Branches, 0)
				ReDim .SeriesLists.Stations(lstStations.Items.Count - 1)
				lstStations.Items.CopyTo(.SeriesLists.Stations, 0)
				ReDim .SeriesLists.PCodes(lstPCodes.Items.Count - 1)
				lstPCodes.Items.CopyTo(.SeriesLists.PCodes, 0)

				' Rows are cleared first so that each series of the active tab appears exactly
				' once.
				dgSeries.Rows.Clear()

				For Each oSeries2 In ActiveGraphTab.Series
					AddSeriesToGrid(oSeries2)
				Next
				With dgvSeries
					' Columns given sample text get a width fitting that text, which is about the
					' widest expected value; all other columns size to their content.
					For Cols = 0 To .DataGridView.ColumnCount - 1
						Select Case Cols
							Case enumCol.Time : .SetColumnWidth(Cols, "XX/XX/XX XX:XX_X")
							Case enumCol.DataWindow : .SetColumnWidth(Cols, "Time WinXXX")
							Case enumCol.Axis : .SetColumnWidth(Cols, "RightXXXX")
							Case enumCol.Color : .SetColumnWidth(Cols, "DarkMagentaXXX")
							Case enumCol.LineStyle : .SetColumnWidth(Cols, "XXXXXXXXXX")
							Case enumCol.Symbol : .SetColumnWidth(Cols, "DiamondXXXX")
							Case Else : .DataGridView.Columns(Cols).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
						End Select
					Next
				End With
				With dgSeries
					' All four time and X columns are hidden first and then shown per type; any
					' graph type not listed keeps all four hidden.
					.Columns(enumCol.StationID).Visible = False
					.Columns(enumCol.PCode).Visible = False
					.Columns(enumCol.Time).Visible = False
					.Columns(enumCol.DataWindow).Visible = False
					Select Case GraphType
						Case enumGraphType.Scatter
							.Columns(enumCol.StationID).Visible = True
							.Columns(enumCol.PCode).Visible = True
							.Columns(enumCol.DataWindow).Visible = True
						Case enumGraphType.Profile, enumGraphType.TimeSeries, enumGraphType.Hodograph
							.Columns(enumCol.Time).Visible = True
							.Columns(enumCol.DataWindow).Visible = True
					End Select
					' Focus goes to the branch or station cell of the first row, but only when
					' there is a row to land on.
					If dgSeries.Rows.Count > 0 Then .CurrentCell = dgSeries.Item(enumCol.BranchID, 0)
				End With
			End With

			UpdateTableList()
			EnableSeriesButtons()
			Application.DoEvents()

			' The combo index is set straight from the enum value, so its items must be ordered
			' like enumGraphType.
			cboGraphType.SelectedIndex = GraphType

			lblRefreshing.Visible = False
			dgSeries.Visible = True

			' If there are no files, make them open some.
			If lstFiles.Items.Count = 0 Or ShowOpen Then btnFileOpen.PerformClick()
		Catch ex As Exception
			ErrorMsg("", ex)
		End Try
	End Sub

	''' <summary>
	''' Refreshes the branch list and the path tooltip for the chosen table, and warns when the
	''' refresh is slow.
	''' </summary>
	Private Sub lstFiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFiles.SelectedIndexChanged
		Dim dStart As Date
		Dim dEnd As Date
		Dim oSeries As clsTable
		Dim ts As TimeSpan

		Try
			' The criteria button is hidden before the early exit, so it stays hidden with no
			' selection and reappears only for WRDB5 tables.
			btnCriteria.Visible = False
			If lstFiles.SelectedIndex = -1 Then Exit Sub

			Cursor = Cursors.WaitCursor
			WriteProgress(Owner, "Updating display...")
			dStart = Now

			' OpenTables is indexed by list position, which holds because the list was filled from
			' it in the same order.
			oSeries = OpenTables(lstFiles.SelectedIndex)
			btnCriteria.Visible = oSeries.TableType = clsTable.enumTableType.WRDB5

			cboBranch.Items.Clear()
			' A matching table name reuses the branch snapshot taken at load instead of querying
			' the table again.
			If lstFiles.Text = GraphForm.SeriesLists.TableName Then
				cboBranch.Items.AddRange(GraphForm.SeriesLists.Branches)
			Else
				cboBranch.Items.AddRange(oSeries.GetBranchList.ToArray)
			End If
			If cboBranch.Items.Count > 0 Then cboBranch.SelectedIndex = 0

			ToolTip1.SetToolTip(lstFiles, "")
			Select Case oSeries.TableType
				Case clsTable.enumTableType.WRDB5, clsTable.enumTableType.ODBC, clsTable.enumTableType.ADO
					' For converted databases the tooltip shows the folder of the original
					' database rather than the current data source.
					ToolTip1.SetToolTip(lstFiles, "Currently selected table path:" & vbCr & If(oSeries.IsConvertedDB, Path.GetDirectoryName(oSeries.OriginalDBName), oSeries.DataSource))
				Case Else
			End Select

			dEnd = Now
			ts = dEnd.Subtract(dStart)
			' Only refreshes longer than 15 seconds trigger the advice; for example, 20 seconds
			' shows it and 10 does not.
			If ts.TotalSeconds > 15 Then frmInfoMsg.ShowInfoMsg("Query Data Table Contents", "It took a long time to extract unique Station IDs and PCodes for this data table. If it is a WRDB table, it will be helpful to add indices on at least these two fields using File | Explore Database | Manage Indices.")
			oSeries = Nothing
		Catch ex As Exception
			ErrorMsg("", ex)
		Finally
			' The close button state and progress display are reset here so they recover even
			' after an error.
			btnFileClose.Enabled = lstFiles.Items.Count > 0
			WriteProgress(Owner)
			Cursor = Cursors.Default
		End Try
	End Sub

	Private Sub lstPCodes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPCodes.DoubleClick
		btnAddLeft.PerformClick()
	End Sub

	Private Sub lstPCodes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPCodes.SelectedIndexChanged
		' For profiles the count is branches times PCodes. With the first branch selected, all
		' branches but one are counted, at least one. For example, 5 branch items and 2 PCodes
		' give 4 × 2 = 8; other graphs multiply stations by PCodes.
		lblSeries.Text = String.Format("{0} Series Selected", IIf(GraphType = enumGraphType.Profile, IIf(cboBranch.SelectedIndex = 0, Math.Max(1, cboBranch.Items.Count - 1), 1), lstStations.SelectedItems.Count) * lstPCodes.SelectedItems.Count)
		Dim Enable As Boolean = lstPCodes.Items.Count > 0 And lstPCodes.SelectedIndex <> -1
		btnPCodesSelect.Enabled = Enable
		btnAddLeft.Enabled = Enable
		btnAddRight.Enabled = Enable
	End Sub

	Private Sub lstStations_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStations.SelectedIndexChanged
		Dim StartPCode As String
		Dim StationList As List(Of String)
		Dim Station As String
		Dim StationIndex As Integer

		Try
			' A "Busy" tag suppresses reloading while the station list is being changed elsewhere.
			If lstStations.SelectedIndex = -1 Or lstStations.Tag = "Busy" Then Exit Sub

			' The previous PCode is kept so it can be reselected if the new list still contains
			' it.
			StartPCode = lstPCodes.Text
			lstPCodes.Items.Clear()

			' Re-use the list copied from the Graph Form to save time if the selected file was the Graph Form table,
			' the first branch is selected and only the first station is selected
			If lstFiles.Text = GraphForm.SeriesLists.TableName And _
			   cboBranch.SelectedIndex = 0 And _
			   lstStations.SelectedIndex = 0 And _
			   lstStations.SelectedItems.Count = 1 Then
				lstPCodes.Items.AddRange(GraphForm.SeriesLists.PCodes)
			Else
				StationList = New List(Of String)
				For Each Station In lstStations.SelectedItems
					' Only the text before " - " is kept, which is the part passed to
					' GetPCodeList.
					StationList.Add(StringSplit(Station, " - ", False)(0))
				Next
				lstPCodes.Items.AddRange(OpenTables(lstFiles.SelectedIndex).GetPCodeList(StationList.ToArray).ToArray)
			End If

			' The first PCode is selected by default; if the earlier PCode is found, ClearSelected
			' drops that default so only the earlier one stays selected in the multi-select list.
			If lstPCodes.Items.Count > 0 Then lstPCodes.SelectedIndex = 0

			For StationIndex = 0 To lstPCodes.Items.Count - 1
				If lstPCodes.Items(StationIndex) = StartPCode Then
					lstPCodes.ClearSelected()
					lstPCodes.SelectedIndex = StationIndex
					Exit For
				End If
			Next

			lblSeries.Text = String.Format("{0} Series Selected", lstStations.SelectedItems.Count * lstPCodes.SelectedItems.Count)
			btnStationsSelect.Enabled = lstStations.Items.Count > 0 And GraphType <> enumGraphType.Profile
		Catch ex As Exception
			ErrorMsg("", ex)
		End Try
	End Sub

	Private Sub mnuOpenFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOpenFile.Click, mnuOpenTable.Click
		' Both menu items share this handler; the saved "File" or "Table" choice is recorded
		' before the open button runs.
		SaveSetting("WRDBGRAPH", "General", "LastOpenType", IIf(sender Is mnuOpenFile, "File", "Table"))
		btnFileOpen.PerformClick()
	End Sub

End Class
