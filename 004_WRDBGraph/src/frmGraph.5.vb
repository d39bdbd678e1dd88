' Restores a saved graph session from an INI-style .Graph file into the main graph form: page
' layouts, the open data tables and, for each graph tab, its options, series, axes, drawn objects
' and animation settings. LoadSettings has two paths. The format-only path copies graph,
' default-series and axis formatting onto the selected tab. The full path removes every graph tab,
' reopens each table listed in the file, can let the user re-point tables through a verification
' dialog, then rebuilds the tabs and matches each saved series to an opened table. A dictionary
' maps each saved project/table key to the table actually opened, so series follow a re-pointed
' table. The LoadingSettings flag is raised while tabs are rebuilt and cleared in the Finally
' block, which also refreshes the cursor, animation limits, tooltips and property panels however
' the load ends.
Imports System.Drawing.Printing
Imports System.IO
Imports AviFile
Imports Dotnetrix.TabControl
Imports WRDB.Controls
Imports WRDB.Excel
Imports WRDB.Graph.clsGraphTab
Imports WRDB.IniFile
Imports ZedGraph

Partial Public Class frmGraph
	Inherits Form

	''' <summary>
	''' FormatOnly applies only formatting from the file to the selected tab and leaves tables and
	''' series alone. NewFromTemplate sends the saved table list through the verification dialog;
	''' when the file lists no tables it takes the format-only path as well. Cancelling through the
	''' status bar or the dialog leaves the method early, and the Finally block still runs.
	''' </summary>
	Friend Sub LoadSettings(ByVal FileName As String, Optional ByVal FormatOnly As Boolean = False, Optional ByVal NewFromTemplate As Boolean = False)

		Try

			'Clear the cancel flag
			_IsLoadCancelled = False

			' The status bar gets an arrow cursor because the progress messages invite a click
			' there to cancel; the Finally block puts the default cursor back.
			statusMain.Cursor = Cursors.Arrow
			If FormatOnly = False Then WriteProgress(Me, "Loading from {0}...", FileName)

			' Every read below passes its own default, which is what a missing key yields, so
			' older or partial .Graph files still load.
			Dim ini As New clsIniFile(FileName, True)
			Dim strSectionName As String
			Dim i As Integer

			If FormatOnly = False Then
				'Read layouts
				ActiveLayoutName = ini.GetKeyText("Layouts", "ActiveLayoutName", "Default")

				' Layouts live in sections Layout0 to Layout(N-1); with NumLayouts missing or 0
				' none are read and the existing layouts stay as they are.
				Dim iLayouts As Integer = ini.GetKeyText("Layouts", "NumLayouts", 0)
				For i = 0 To iLayouts - 1
					strSectionName = "Layout" & i
					Dim strLayoutName As String = ini.GetKeyText(strSectionName, "Name", "")
					Dim Layout As New clsLayout(strLayoutName)
					With Layout

						' Each property falls back to the value the new clsLayout already holds,
						' so a missing key keeps the constructor default.
						.NumRows = ini.GetKeyText(strSectionName, "NumRows", .NumRows)
						.NumCols = ini.GetKeyText(strSectionName, "NumCols", .NumCols)
						.AutoAssign = ini.GetKeyText(strSectionName, "AutoAssign", .AutoAssign)
						.Landscape = ini.GetKeyText(strSectionName, "Landscape", .Landscape)
						.Margins.Left = ini.GetKeyText(strSectionName, "Margin_Left", .Margins.Left)
						.Margins.Right = ini.GetKeyText(strSectionName, "Margin_Right", .Margins.Right)
						.Margins.Top = ini.GetKeyText(strSectionName, "Margin_Top", .Margins.Top)
						.Margins.Bottom = ini.GetKeyText(strSectionName, "Margin_Bottom", .Margins.Bottom)
						.RowColMargin = ini.GetKeyText(strSectionName, "Margin_RowCol", .RowColMargin)
						.DrawBorders = ini.GetKeyText(strSectionName, "DrawBorders", .DrawBorders)
						Dim iPages As Integer = ini.GetKeyText(strSectionName, "NumPages", 1)
						' The constructor's pages are dropped so the page count comes only from
						' NumPages, which defaults to one page.
						.PageContents.Clear()
						For iPageNum As Integer = 0 To iPages - 1

							.PageContents.Add(New clsPaneContents)
							' Each page stores a fixed grid of 2 columns by 3 rows whatever
							' NumRows and NumCols say; page 1, column 0, row 2 reads key
							' Page1_Pane_C0R2, and a missing pane reads "None".
							For iRow As Integer = 0 To 2
								For iCol As Integer = 0 To 1

									.PageContents(iPageNum)(iCol, iRow) = ini.GetKeyText(strSectionName, _
										String.Format("Page{0}_Pane_C{1}R{2}", iPageNum, iCol, iRow), "None")
								Next
							Next

						Next

					End With

					' A name already present is replaced instead of added, since Dictionary.Add
					' would throw on a duplicate key; two sections with the same Name leave the
					' later one.
					If Layouts.ContainsKey(strLayoutName) Then
						Layouts(strLayoutName) = Layout
					Else
						Layouts.Add(strLayoutName, Layout)
					End If

				Next
			End If

			'Get Apply To All setting (must be done before loading tables due to table combo boxes having
			'different settings, which would cause the graph Apply To All setting to change,
			'which would cause the series not to be added to each tab because their table combo set
			'to a table that is not present on the other tabs.  This affected the Apply To All
			'setting for the first tab (re-applied from one of the other 2 saved settings).
			Dim dictTableMapping As New Dictionary(Of String, String)
			ApplyToAllTabs = CBool(ini.GetKeyText("Graphs", "ApplyToAll", ApplyToAllTabs))
			' The menu check mirrors the flag so the menu and the setting agree before any tab is
			' touched.
			mnuTabGraphApplyAll.Checked = ApplyToAllTabs

			'Get # of tables
			Dim iNumTables As Integer = CInt(ini.GetKeyText("Tables", "NumTables", 0))

			'Load tables
			If FormatOnly Or (NewFromTemplate And iNumTables = 0) Then

				'If we are only loading the graph properties, then ensure we don't change anything but the
				'graph properties for the active tab

				Dim iNumGraphs As Integer = ini.GetKeyText("Graphs", "NumGraphs", 1)
				' Each saved graph section is applied to the same selected tab, so when the file
				' has several graphs the last one's settings are what remain.
				For iGraph As Integer = 0 To iNumGraphs - 1

					With TabGraph
						With ActiveGraphTab(TabGraph.SelectedIndex)
							strSectionName = "Graph" & iGraph

							'Get Show Point Values setting
							.Zed.IsShowPointValues = ini.GetKeyText(strSectionName, "ShowPointValues", True)
							'Get Profile X Plot setting
							.ProfileXPlot = ini.GetKeyText(strSectionName, "ProfileXPlot", 0)

							' Menus are re-enabled after Reset so they match the tab's reset
							' state.
							.Reset()
							EnableMenus()
							EnableGraphMenus()

							.ProfileXPlot = ini.GetKeyText(strSectionName, "ProfileXPlot", 0)
							' TimeStep, 60 when missing, later selects the series time window by
							' lookup in TimeWindow.
							.AnimationInfo.TimeStep = ini.GetKeyText(strSectionName, "TimeStep", 60)

							With .GraphOptions

								.GraphTitle = ini.GetKeyText(strSectionName, "Title", "")
								.AutoGraphTitle = ini.GetKeyText(strSectionName, "AutoTitle", True)
								LoadFont(.TitleFont, ini, strSectionName, "Title", False)
								' A missing UseFontScaleFactor gives True on this path but False
								' on the full-load path, so the same file can scale fonts
								' differently depending on how it is opened.
								.UseFontScaleFactor = ini.GetKeyText(strSectionName, "UseFontScaleFactor", True)

								.LegendPos = ini.GetKeyText(strSectionName, "LegendPosition", 10)
								.LegendVisible = ini.GetKeyText(strSectionName, "LegendVisible", True)
								.LegendBorder = ini.GetKeyText(strSectionName, "LegendBorder", True)
								LoadFont(.LegendFont, ini, strSectionName, "Legend", False)

								.NoteText = ini.GetKeyText(strSectionName, "Notes", "")
								.NoteVisible = ini.GetKeyText(strSectionName, "NoteVisible", True)
								.NotePosition = ini.GetKeyText(strSectionName, "NotePosition", 2)
								.NoteAlignment = ini.GetKeyText(strSectionName, "NoteAlignment", 1)
								.NoteBorder = ini.GetKeyText(strSectionName, "NoteBorder", True)
								LoadFont(.NoteFont, ini, strSectionName, "Note", False)

								' Colors are stored by name; without a saved background the tab
								' uses the name of the system Info color.
								.FillColor = ColorFromName(ini.GetKeyText(strSectionName, "BackgroundColor", SystemColors.Info.Name))
								.ZoomOption = ini.GetKeyText(strSectionName, "ZoomOption", 4)
								.ScrollBars = ini.GetKeyText(strSectionName, "ScrollBars", False)
								.ShowPoints = ini.GetKeyText(strSectionName, "ShowPoints", True)

								' The default formats are rebuilt entirely from the file, one per
								' Graph{n}-Series{m} section; a missing section is skipped, so the
								' list can be shorter than NumSeries.
								.DefaultSeriesFormats.Clear()

								Dim iNumDefaultSeries As Integer = ini.GetKeyText(strSectionName, "NumSeries", 0)
								For iGraphSeries As Integer = 0 To iNumDefaultSeries - 1

									' strSectionName now names the series section; the axis
									' sections below build their own names, so nothing later in
									' this pass reads the graph section through it.
									strSectionName = "Graph" & iGraph & "-Series" & iGraphSeries
									If ini.GetSectionNames.Contains(strSectionName) Then

										' The series only carries format values and is tied to the
										' tab's chart control.
										Dim Series As New clsSeriesTimeSeries(._Zed)
										With Series
											.SmoothCurve = ini.GetKeyText(strSectionName, "SmoothCurve", False)
											' LineColor falls back to the new series' own color,
											' and the symbol colors fall back to the line color
											' just read, so a file with LineColor Red and no
											' SymbolBorderColor gets a red border.
											.LineColor = ColorFromName(ini.GetKeyText(strSectionName, "LineColor", .LineColor.Name))
											.LineType = ini.GetKeyText(strSectionName, "LineType", 0)
											.LineWidth = ini.GetKeyText(strSectionName, "LineWidth", 1)

											.SymbolFill = ini.GetKeyText(strSectionName, "SymbolFill", False)
											.SymbolType = ini.GetKeyText(strSectionName, "SymbolType", .SymbolType)
											.SymbolBorderColor = ColorFromName(ini.GetKeyText(strSectionName, _
												"SymbolBorderColor", .LineColor.Name))
											.SymbolFillColor = ColorFromName(ini.GetKeyText(strSectionName, _
												"SymbolFillColor", .LineColor.Name))
											.SymbolSize = ini.GetKeyText(strSectionName, "SymbolSize", 6)

										End With

										.DefaultSeriesFormats.Add(Series)

									End If

								Next

							End With

							'Apply the default series formats to the existing series
							With ActiveGraphTab()
								' Formats are copied onto existing series by position and only for
								' time-series graphs; with 5 series and 3 saved formats, series 0
								' to 2 are restyled and 3 and 4 keep their look.
								If .GraphType = enumGraphType.TimeSeries Then
									For k As Integer = 0 To Math.Min(.Series.Count, .GraphOptions.DefaultSeriesFormats.Count) - 1

										Dim Series As clsSeriesTimeSeries = .GraphOptions.DefaultSeriesFormats(k)
										With .Series(k)
											.SmoothCurve = Series.SmoothCurve
											.LineColor = Series.LineColor
											.LineType = Series.LineType
											.LineWidth = Series.LineWidth
											.SymbolFill = Series.SymbolFill
											.SymbolType = Series.SymbolType
											.SymbolSize = Series.SymbolSize
											.SymbolBorderColor = Series.SymbolBorderColor
											.SymbolFillColor = Series.SymbolFillColor

										End With
									Next
								End If
							End With

							'Add X axes
							For iXAxis As Integer = 1 To 2

								' Choose returns its first choice for 1 and its second for 2, so
								' pass 1 loads the X axis and Y axes 0 to 4 and pass 2 loads X2
								' and Y2 axes 0 to 4, from sections such as Graph0-XAxis2 and
								' Graph0-YAxis2_3.
								Dim Axis As New clsAxis(.Zed, Choose(iXAxis, clsAxis.enumAxis.XAxis, clsAxis.enumAxis.X2Axis), _
									0, ActiveGraphTab.GraphOptions.FontScaleFactor)
								LoadAxis(Axis, ini, String.Format("Graph{0}-XAxis{1}", iGraph, iXAxis), True, False)

								'Add Y axes
								For iYAxis As Integer = 0 To 4

									Axis = New clsAxis(.Zed, Choose(iXAxis, clsAxis.enumAxis.YAxis, _
										clsAxis.enumAxis.Y2Axis), iYAxis, ActiveGraphTab.GraphOptions.FontScaleFactor)
									LoadAxis(Axis, ini, String.Format("Graph{0}-YAxis{1}_{2}", iGraph, iXAxis, iYAxis), True, False)
								Next

							Next

							'Set the default time window
							Dim iTW As Integer = -1
							' The saved TimeStep is matched to the first TimeWindow entry within
							' 0.1 of it, and that entry's index is passed on; a TimeStep of 60
							' picks whichever index holds 60, and with no match index 60 is used.
							For k As Integer = 0 To TimeWindow.Length - 1
								If Math.Abs((TimeWindow(k) - .AnimationInfo.TimeStep)) < 0.1 Then iTW = k : Exit For
							Next
							If iTW = -1 Then iTW = 60
							.SetSeriesTimeWindow(iTW)

							ResetAnimationLimits()
							EnableMenus()
							EnableGraphMenus()

							' Profile scales are reset before AxisChange so ZedGraph recalculates
							' the axes from them before the repaint.
							If .GraphType = enumGraphType.Profile Then .ResetProfileScales()
							.Zed.AxisChange()
							.Zed.Refresh()

						End With
					End With

				Next

			Else

' The GoTo further down returns here when the user chooses to browse for missing tables; the tabs
' and tables opened by the earlier pass are removed again and the table sections are re-read from
' the file.
TryAgain:
				'Open tables
				LoadingSettings = True

				'Remove all graph tabs
				For iIndex As Integer = TabGraph.TabCount - 2 To 0 Step -1
					' The loop starts at TabCount - 2 and runs backwards, so the last page stays
					' and removals don't shift indexes not yet visited; each graph tab is disposed
					' before its page is removed.
					ActiveGraphTab(iIndex).Dispose()
					TabGraph.TabPages.RemoveAt(iIndex)
				Next

				For i = 0 To OpenTables.Count - 1
					With OpenTables(i)

					End With
				Next
				'Clear the array
				OpenTables.Clear()

				'Do this to clean up memory
				System.GC.Collect()

				' Failed sources are joined with a literal "\n" marker that becomes a line break
				' only when the warning is shown.
				Dim strFilesNotFound As String = ""
				' The per-table arrays are indexed by table number; with zero tables VB creates
				' empty arrays and the loops below don't run.
				Dim iTableTypes(iNumTables - 1) As clsTable.enumTableType
				Dim strRelPaths(iNumTables - 1) As String
				Dim strDataSources(iNumTables - 1) As String
				Dim strTableNames(iNumTables - 1) As String
				Dim strTableFiles(iNumTables - 1) As String
				Dim strSqlStrings(iNumTables - 1) As String
				Dim strProjectNames(iNumTables - 1) As String
				Dim strProjectTableNames(iNumTables - 1) As String
				Dim Calibrations(iNumTables - 1) As clsCalibration
				' If any table lacks a saved project name, every series is matched by table name
				' alone further down.
				Dim bOneProjectName As Boolean = False 'if Project Name was not saved for any table 
				For iTableNum = 0 To iNumTables - 1

					strSectionName = "Table" & iTableNum
					iTableTypes(iTableNum) = ini.GetKeyText(strSectionName, "TableType", 2)
					strRelPaths(iTableNum) = ini.GetKeyText(strSectionName, "RelativePath", "")
					' DataSource falls back to RelativePath when the file doesn't hold it.
					strDataSources(iTableNum) = ini.GetKeyText(strSectionName, "DataSource", strRelPaths(iTableNum))
					strTableNames(iTableNum) = ini.GetKeyText(strSectionName, "TableName")
					strTableFiles(iTableNum) = ini.GetKeyText(strSectionName, "TableFile")
					strSqlStrings(iTableNum) = ini.GetKeyText(strSectionName, "SqlString")
					strProjectNames(iTableNum) = ini.GetKeyText(strSectionName, "ProjectName", "")
					Calibrations(iTableNum) = New clsCalibration("")
					' Only calibration tables read their own settings; every other table gets an
					' empty clsCalibration so the array holds no Nothing entries.
					If iTableTypes(iTableNum) = clsTable.enumTableType.Calibration Then
						Calibrations(iTableNum).LoadSettings(ini, strSectionName)
					End If

					' The lookup key is the table name alone when no project is saved, otherwise
					' project and table joined by a tab, e.g. Lake and Results give "Lake" & vbTab
					' & "Results".
					If strProjectNames(iTableNum) = "" Then
						strProjectTableNames(iTableNum) = strTableNames(iTableNum)
						bOneProjectName = True
					Else
						strProjectTableNames(iTableNum) = strProjectNames(iTableNum) & vbTab & strTableNames(iTableNum)
					End If
				Next

				' The dialog appears only for a template or after the user chose to browse, and
				' only when tables exist.
				If NewFromTemplate And iNumTables > 0 Then

					'Ask user which tables are in the project
					Dim frm As New frmVerifyTables

					With frm

						'Initialize column heading headers, formats and read only properties
						Dim Editor As New DGVEditor(.dgTables, Nothing, 0, Nothing)

						' The ten column headings are passed as one tilde-joined string, in the
						' order of the row values added below.
						Editor.SetHeadings("Table Type~" & _
							"Rel Path~" & _
							"DataSource~" & _
							"Table Name~" & _
							"Table File~" & _
							"Proj Name~" & _
							"Directory or Database Name~" & _
							"Table Name~" & _
							"Found~" & _
							"Browse...", False, 0, False)
						' Column 8 is the Found check box and column 9 the browse split button.
						Editor.SetColumnFormat(DGVEditor.enumColumnTypes.CheckBox, 8, Nothing)
						Editor.SetColumnFormat(DGVEditor.enumColumnTypes.SplitButtonColumn, 9, Nothing)

						' Columns 0 to 5 are hidden; they hold the saved values that are read back
						' after OK, while 6 and 7 show the location and table name to the user.
						For iCol As Integer = 0 To 5
							frm.dgTables.Columns(iCol).Visible = False
						Next
						' The location column takes the free width so long paths stay readable.
						frm.dgTables.Columns(6).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
						frm.dgTables.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

						frm.dgTables.Columns(7).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
						frm.dgTables.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

						' Found is read-only, so it only reports whether each source was located.
						frm.dgTables.Columns(8).ValueType = GetType(Boolean)
						frm.dgTables.Columns(8).ReadOnly = True
						frm.dgTables.Columns(8).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
						frm.dgTables.Columns(9).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

						'Add rows to verify user tables
						With frm.dgTables
							'Add table names and info to Verify Tables dialog
							For iTableNum = 0 To iNumTables - 1
								' Calibration tables get no grid row, so grid rows and table
								' numbers drift apart; the read-back below keeps its own row
								' counter for this.
								If iTableTypes(iTableNum) <> clsTable.enumTableType.Calibration Then
									.Rows.Add(iTableTypes(iTableNum), strRelPaths(iTableNum), strDataSources(iTableNum), _
										strTableNames(iTableNum), strTableFiles(iTableNum), strProjectNames(iTableNum))
								End If

								' Per type, the visible columns show where the data lives and
								' Found reports whether it exists: a project database for WRDB
								' tables, a folder plus file for dBase, a file for MDB and BMD, a
								' folder for WRDBData.
								Select Case iTableTypes(iTableNum)
									Case clsTable.enumTableType.WRDB4, clsTable.enumTableType.WRDB5

										.Item(6, .RowCount - 1).Value = strProjectNames(iTableNum)
										.Item(7, .RowCount - 1).Value = strTableNames(iTableNum)

										'Determine whether the table exists in the project
										Dim wrdbTable As New clsTable
										' A temporary table is opened on the project only to ask
										' its database whether the saved table name exists.
										If iTableTypes(iTableNum) = clsTable.enumTableType.WRDB5 Then
											wrdbTable.CreateWRDB5Table(strProjectNames(iTableNum))
										Else
											wrdbTable.CreateWRDB4Table(strProjectNames(iTableNum))
										End If

										.Item(8, .RowCount - 1).Value = (Not wrdbTable Is Nothing AndAlso _
													wrdbTable.WRDBProject.DB.TableExists(strTableNames(iTableNum)))

									Case clsTable.enumTableType.dBase
										.Item(6, .RowCount - 1).Value = strDataSources(iTableNum)
										.Item(7, .RowCount - 1).Value = strTableFiles(iTableNum)
										' dBase sources are split into folder and file, so
										' DataSource "Data" and TableFile "flow.dbf" check
										' "Data\flow.dbf".
										.Item(8, .RowCount - 1).Value = My.Computer.FileSystem.FileExists( _
											strDataSources(iTableNum) & "\" & strTableFiles(iTableNum))

									Case clsTable.enumTableType.MDB
										.Item(6, .RowCount - 1).Value = strDataSources(iTableNum)
										.Item(7, .RowCount - 1).Value = strTableFiles(iTableNum)
										.Item(8, .RowCount - 1).Value = My.Computer.FileSystem.FileExists( _
											strDataSources(iTableNum))

									Case clsTable.enumTableType.WRDBData
										.Item(6, .RowCount - 1).Value = strDataSources(iTableNum)
										.Item(7, .RowCount - 1).Value = "(All Files)"
										.Item(8, .RowCount - 1).Value = My.Computer.FileSystem.DirectoryExists( _
											strDataSources(iTableNum))

									Case clsTable.enumTableType.BMD
										' BMD keeps the full file path in DataSource, so it is
										' split into folder and name for display.
										.Item(6, .RowCount - 1).Value = Path.GetDirectoryName(strDataSources(iTableNum))
										.Item(7, .RowCount - 1).Value = Path.GetFileName(strDataSources(iTableNum))
										.Item(8, .RowCount - 1).Value = My.Computer.FileSystem.FileExists( _
											strDataSources(iTableNum))

									Case clsTable.enumTableType.Calibration 'Fix for 5.0.4407.28533
										'Do nothing - don't display calibration records

								End Select
							Next
						End With

						' Calling WriteProgress without text clears the status bar before the
						' modal dialog opens.
						WriteProgress(Me)

						' After OK the hidden columns are read back, since the browse button may
						' have changed them, and every re-verified table's saved SQL string is
						' emptied.
						If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

							'New tables might have been filled in and combo boxes might have been altered
							With frm.dgTables

								' iIndex counts grid rows separately; for tables [WRDB5,
								' Calibration, MDB], rows 0 and 1 map back to tables 0 and 2.
								Dim iIndex As Integer = 0
								For iTableNum = 0 To iNumTables - 1
									If iTableTypes(iTableNum) <> clsTable.enumTableType.Calibration Then
										iTableTypes(iTableNum) = .Item(0, iIndex).Value
										strRelPaths(iTableNum) = .Item(1, iIndex).Value
										strDataSources(iTableNum) = .Item(2, iIndex).Value
										strTableNames(iTableNum) = .Item(3, iIndex).Value
										strTableFiles(iTableNum) = .Item(4, iIndex).Value
										strProjectNames(iTableNum) = .Item(5, iIndex).Value
										strSqlStrings(iTableNum) = ""
										iIndex += 1
									End If
								Next
							End With

						Else

							'If the user cancelled, then remove all graph tabs
							With TabGraph
								' On cancel the form is left with one fresh, empty graph tab in
								' front of the kept last page; the tables were already cleared
								' above.
								For iIndex As Integer = .TabCount - 2 To 0 Step -1

									.TabPages.RemoveAt(iIndex)

								Next

								.TabPages.Insert(0, "")

								'Add new tab and select it to kick off the Selected Index change event,
								'for the new tab
								AddGraphTab(.TabPages(0))

								' Selecting index 0 raises the selection change for the new tab.
								.SelectedIndex = 0

							End With

							' The dialog is disposed here because Exit Sub skips the disposal
							' below; the Finally block still runs.
							frm.Dispose()
							Exit Sub

						End If

						frm.Dispose()
						frm = Nothing

					End With

				End If

				For iTableNum = 0 To iNumTables - 1

					strSectionName = "Table" & iTableNum
					' Each table is built with the form's GroupFileName and ExpertMode.
					Dim table As New clsTable(GroupFileName, ExpertMode)
					With table

						'Load table settings
						WriteProgress(Me, iTableNum, iNumTables - 1, "Loading table: {0} (click status bar to cancel)...", _
							strTableNames(iTableNum))

						'Exit if the Cancel button was clicked in the status bar
						If _IsLoadCancelled Then Exit Sub

						' Each Create call returns False when the source can't be opened; Continue
						' For then skips the rest of this pass, so the table is never added to
						' OpenTables and its source joins the not-found list. A failed Excel table
						' is skipped without a message, and an unknown type throws into the outer
						' Catch.
						Select Case iTableTypes(iTableNum)

							Case clsTable.enumTableType.WRDB5
								If .CreateWRDB5Table(strProjectNames(iTableNum)) = False Then
									strFilesNotFound &= strProjectNames(iTableNum) & "\n"
									Continue For
								End If

							Case clsTable.enumTableType.WRDB4
								If .CreateWRDB4Table(strProjectNames(iTableNum)) = False Then
									strFilesNotFound &= strProjectNames(iTableNum) & "\n"
									Continue For
								End If

							Case clsTable.enumTableType.BMD
								Dim strFileName As String = strDataSources(iTableNum)
								If .CreateBMDTable(strFileName, strRelPaths(iTableNum)) = False Then
									strFilesNotFound &= strFileName & "\n"
									Continue For
								End If

							Case clsTable.enumTableType.WRDBData
								Dim strFileName As String = strDataSources(iTableNum)
								If .CreateWRDBDataTable(strFileName, strRelPaths(iTableNum)) = False Then
									strFilesNotFound &= strFileName & "\n"
									Continue For
								End If

							Case clsTable.enumTableType.MDB
								If .CreateDatabaseTable(strDataSources(iTableNum), strTableFiles(iTableNum), _
									strRelPaths(iTableNum)) = False Then

									strFilesNotFound &= strDataSources(iTableNum) & strTableFiles(iTableNum) & "\n"
									Continue For
								End If

							Case clsTable.enumTableType.dBase
								If .CreateDatabaseTable(strDataSources(iTableNum), strTableFiles(iTableNum), _
									strRelPaths(iTableNum)) = False Then

									strFilesNotFound &= strDataSources(iTableNum) & strTableFiles(iTableNum) & "\n"
									Continue For
								End If

							Case clsTable.enumTableType.Calibration
								If .CreateCalibrationTable(Calibrations(iTableNum)) = False Then
									strFilesNotFound &= Calibrations(iTableNum).Name & "\n"
									Continue For
								End If

							Case clsTable.enumTableType.Excel

								If .CreateExternalTable(strDataSources(iTableNum), strTableFiles(iTableNum)) = False Then
									Continue For
								End If

							Case Else
								Throw New ApplicationException("Invalid TableType encountered: " & iTableTypes(iTableNum))

						End Select

						' A project query's table is made before TableName compiles its criteria from it
						' (TableName reads TableFile until it is set).
						.SqlString = strSqlStrings(iTableNum)
						If .TableType = clsTable.enumTableType.WRDB5 Then .TableFile = strTableNames(iTableNum) : .CreateTempData()
						.TableName = strTableNames(iTableNum)
						' Converted databases get a bracketed name built from the table file, so
						' TableFile "flow.txt" becomes "[flow#TXT]".
						If .IsConvertedDB Then _
										.TableName = "[" & Path.GetFileNameWithoutExtension(.TableFile) & "#TXT]"

						'If a key does not exist for [Project name & table name], [Table name] or
						'[Project name & table name] then add it
						If dictTableMapping.ContainsKey(strProjectTableNames(iTableNum)) = False Then

							' The saved key maps to the project and table actually opened; when
							' two tables share a key the first one opened is kept. Series matching
							' and the modified check at the end both use this map.
							dictTableMapping.Add(strProjectTableNames(iTableNum), .ProjectName & vbTab & .TableName)

						End If

					End With

					'Add the table to the .OpenTables collection
					OpenTables.Add(table)

				Next

				WriteProgress(Me)

				' Marker replacement runs before backslashes become slashes, so "\n" is turned
				' into a line break instead of "/n". OK switches to template mode and goes back to
				' TryAgain so the dialog can re-point the tables; Cancel carries on without them.
				If strFilesNotFound <> "" Then
					If WarningMsg("One or more data tables or WRDB Projects identified in the .Graph file could " & _
						"not be loaded:\n\n{0}\nDo you want to browse to select the missing data tables?\n\n" & _
						"If you click 'Cancel', all series associated with the missing tables will be omitted.", _
						strFilesNotFound.Replace("#", ".").Replace("\n", vbCr).Replace("\", "/")) = Windows.Forms.DialogResult.OK Then

						NewFromTemplate = True
						GoTo TryAgain

					End If
				End If

				' After the tear-down only the last page remains, so for graph 0 TabCount is 1 and
				' 0 > -1 creates a tab; each later graph likewise finds itself one tab short and
				' creates its own.
				Dim iNumGraphs As Integer = ini.GetKeyText("Graphs", "NumGraphs", 1)
				For iGraph As Integer = 0 To iNumGraphs - 1

					With TabGraph

						Dim GraphTab As clsGraphTab
						If iGraph > .TabCount - 2 Then 'If tab for graph was not created, then create
							LoadingSettings = True
							.TabPages.Insert(.TabCount - 1, "Graph " & .TabCount - 1)
							' The new page is selected so ActiveGraphTab without an index refers
							' to it for the Reset below.
							AddGraphTab(.TabPages(.TabCount - 2)) : .SelectedIndex = .TabCount - 2
							.TabPages(.TabCount - 2).ImageIndex = 0
							ResetAnimationLimits()
							ActiveGraphTab.Reset()
							SetTabTooltip()
						End If

						'Load into active graph tab
						GraphTab = ActiveGraphTab(iGraph)
						strSectionName = "Graph" & iGraph
						' Without a saved name, graph index 0 is called "Graph 1"; the selected
						' page is the one just created, so it takes the name.
						GraphTab.Name = ini.GetKeyText(strSectionName, "Name", "Graph " & iGraph + 1)
						TabGraph.SelectedTab.Text = GraphTab.Name

						' GraphType is assigned before Reset, along with the other tab-level
						' values; ProfileXPlot is assigned again after the options.
						GraphTab.GraphType = ini.GetKeyText(strSectionName, "GraphType", 0)
						GraphTab.Zed.IsShowPointValues = ini.GetKeyText(strSectionName, "ShowPointValues", True)
						GraphTab.ProfileXPlot = ini.GetKeyText(strSectionName, "ProfileXPlot", 0)

						GraphTab.Reset()
						EnableMenus()
						EnableGraphMenus()

						With GraphTab.GraphOptions
							.GraphTitle = ini.GetKeyText(strSectionName, "Title", "")
							.AutoGraphTitle = ini.GetKeyText(strSectionName, "AutoTitle", True)
							LoadFont(.TitleFont, ini, strSectionName, "Title", True)
							.UseFontScaleFactor = ini.GetKeyText(strSectionName, "UseFontScaleFactor", False)

							.LegendPos = ini.GetKeyText(strSectionName, "LegendPosition", 10)
							.LegendVisible = ini.GetKeyText(strSectionName, "LegendVisible", True)
							.LegendBorder = ini.GetKeyText(strSectionName, "LegendBorder", True)
							LoadFont(.LegendFont, ini, strSectionName, "Legend", True)

							.NoteText = ini.GetKeyText(strSectionName, "Notes", "")
							.NoteVisible = ini.GetKeyText(strSectionName, "NoteVisible", True)
							.NotePosition = ini.GetKeyText(strSectionName, "NotePosition", 2)
							.NoteAlignment = ini.GetKeyText(strSectionName, "NoteAlignment", 1)
							.NoteBorder = ini.GetKeyText(strSectionName, "NoteBorder", True)
							LoadFont(.NoteFont, ini, strSectionName, "Note", True)

							.FillColor = ColorFromName(ini.GetKeyText(strSectionName, "BackgroundColor", SystemColors.Info.Name))
							.ZoomOption = ini.GetKeyText(strSectionName, "ZoomOption", 4)
							.ScrollBars = ini.GetKeyText(strSectionName, "ScrollBars", False)
							.ShowPoints = ini.GetKeyText(strSectionName, "ShowPoints", True)

						End With

						GraphTab.ProfileXPlot = ini.GetKeyText(strSectionName, "ProfileXPlot", 0)
						GraphTab.AnimationInfo.TimeStep = ini.GetKeyText(strSectionName, "TimeStep", 60)


						' Each series section describes either a calculated series, which carries
						' its own points, or a table series, which is re-queried from an opened
						' table through AddSeries.
						Dim iNumSeries As Integer = ini.GetKeyText(strSectionName, "NumSeries", 0)
						Dim strSeriesNotFound As String = ""
						For iGraphSeries As Integer = 0 To iNumSeries - 1 'The problem that Apply to All is turned off must be from the series having
							' different tables so not all series can be added

							Dim bIsCalc As Boolean
							Dim strPCode As String
							Dim strStation As String
							Dim strDateTime As String
							Dim strUnits As String
							Dim eTW As enumTimeWindow
							Dim strStationList As String
							Dim strPCodeList As String
							Dim strDateList As String
							Dim YAxis As clsSeries.enumYAxis
							Dim YAxisIndex As clsSeries.enumYAxisIndex
							Dim strStatsText As String
							Dim StatsPosition As enumNotePosition
							Dim StatsAlignment As enumNoteAlignment
							Dim StatsVisible As Boolean
							Dim StatsAddDataSourceName As Boolean
							Dim StatsFont As Font
							Dim strProfXPlot As String
							Dim strProbOption As String
							Dim strStationIDX As String
							Dim strPCodeX As String
							Dim strPCodeListX As String

							strSectionName = "Graph" & iGraph & "-Series" & iGraphSeries
							If ini.GetSectionNames.Contains(strSectionName) Then

								strStation = ini.GetKeyText(strSectionName, "StationID", "")
								strPCode = ini.GetKeyText(strSectionName, "PCode", "")
								' Without a saved DateTime the current time is used, and the value
								' is later parsed with CDate.
								strDateTime = ini.GetKeyText(strSectionName, "DateTime", Now)
								eTW = ini.GetKeyText(strSectionName, "TimeWindow", 0)
								strUnits = ini.GetKeyText(strSectionName, "Units", "")
								strStationList = ini.GetKeyText(strSectionName, "StationList", "")
								strPCodeList = ini.GetKeyText(strSectionName, "PCodeList", "")
								strDateList = ini.GetKeyText(strSectionName, "DateList", "")
								bIsCalc = ini.GetKeyText(strSectionName, "IsCalc", "False")
								YAxis = ini.GetKeyText(strSectionName, "YAxis", 0)
								YAxisIndex = ini.GetKeyText(strSectionName, "YAxisIndex", 0)
								strStatsText = ini.GetKeyText(strSectionName, "StatsText", "")
								StatsPosition = ini.GetKeyText(strSectionName, "StatsPosition", 2)
								StatsAlignment = ini.GetKeyText(strSectionName, "StatsAlignment", 1)
								StatsVisible = ini.GetKeyText(strSectionName, "StatsVisible", False)
								StatsAddDataSourceName = ini.GetKeyText(strSectionName, "StatsBorder", True)
								' Stats text starts as Tahoma 8 pt and is replaced by any font
								' saved under the Stats keys.
								StatsFont = New Font("Tahoma", 8, FontStyle.Regular, GraphicsUnit.Point)
								LoadFont(StatsFont, ini, strSectionName, "Stats", True)
								strProfXPlot = ini.GetKeyText(strSectionName, "ProfXPlot", 0)
								strProbOption = ini.GetKeyText(strSectionName, "ProbOption", 0)
								strStationIDX = ini.GetKeyText(strSectionName, "StationIDX", "")
								strPCodeX = ini.GetKeyText(strSectionName, "PCodeX", "")
								strPCodeListX = ini.GetKeyText(strSectionName, "PCodeListX", "")

								' A calculated series gets the series class that matches the tab's
								' graph type; the points are then rebuilt from the file, not from
								' a table.
								If bIsCalc Then

									Select Case GraphTab.GraphType
										Case enumGraphType.TimeSeries
											GraphTab.Series.Add(New clsSeriesTimeSeries(GraphTab.Zed))
										Case enumGraphType.Profile
											GraphTab.Series.Add(New clsSeriesLongProfile(GraphTab.Zed))
										Case enumGraphType.DepthProfile
											GraphTab.Series.Add(New clsSeriesDepthProfile(GraphTab.Zed))
										Case enumGraphType.WidthProfile
											GraphTab.Series.Add(New clsSeriesWidthProfile(GraphTab.Zed))
										Case enumGraphType.Scatter
											GraphTab.Series.Add(New clsSeriesScatter(GraphTab.Zed))
										Case enumGraphType.Probability
											GraphTab.Series.Add(New clsSeriesProbability(GraphTab.Zed))
										Case enumGraphType.Histogram
											GraphTab.Series.Add(New clsSeriesHistogram(GraphTab.Zed))
										Case enumGraphType.FlowDuration
											GraphTab.Series.Add(New clsSeriesFlowDuration(GraphTab.Zed))
									End Select

									' This check keeps the With below from indexing Series(-1)
									' when the tab has no series at all.
									If GraphTab.Series.Count = 0 Then Continue For
									With GraphTab.Series(GraphTab.Series.Count - 1)
										.StationID = strStation
										.PCode = strPCode
										.DateTime = strDateTime
										.TimeWindow = eTW
										.StationList = strStationList
										.PCodeList = strPCodeList
										.DateList = strDateList
										.YAxis = YAxis
										.YAxisIndex = YAxisIndex
										.StatsAlignment = StatsAlignment
										.StatsBorder = StatsAddDataSourceName
										.StatsFont = StatsFont
										.StatsPosition = StatsPosition
										.StatsText = strStatsText
										.StatsVisible = StatsVisible
										.IsCalc = bIsCalc

										' X and Y points are parallel comma lists paired by
										' position, so "1,2,3" and "5,6,7" add (1,5), (2,6) and
										' (3,7).
										Dim strPointsX() As String = ini.GetKeyText(strSectionName, "CalcPointsX").Split(",")
										Dim strPointsY() As String = ini.GetKeyText(strSectionName, "CalcPointsY").Split(",")
										For iPoint As Integer = 0 To strPointsX.Length - 1

											.ZedCurve.AddPoint(strPointsX(iPoint), strPointsY(iPoint))

										Next

										.Label = ini.GetKeyText(strSectionName, "Label", .Label)
										.XAxis = ini.GetKeyText(strSectionName, "XAxis", 0)

										.SmoothCurve = ini.GetKeyText(strSectionName, "SmoothCurve", False)
										.LineColor = ColorFromName(ini.GetKeyText(strSectionName, "LineColor", .LineColor.Name))
										.LineType = ini.GetKeyText(strSectionName, "LineType", 0)
										.LineWidth = ini.GetKeyText(strSectionName, "LineWidth", 1)

										.SymbolFill = ini.GetKeyText(strSectionName, "SymbolFill", False)
										.SymbolType = ini.GetKeyText(strSectionName, "SymbolType", .SymbolType)
										.SymbolBorderColor = ColorFromName(ini.GetKeyText(strSectionName, _
											"SymbolBorderColor", .SymbolBorderColor.Name))
										.SymbolFillColor = ColorFromName(ini.GetKeyText(strSectionName, _
											"SymbolFillColor", .SymbolFillColor.Name))
										.SymbolSize = ini.GetKeyText(strSectionName, "SymbolSize", 6)
										.Visible = ini.GetKeyText(strSectionName, "Visible", "True")

									End With
								Else

									Dim strProjectName As String = ini.GetKeyText(strSectionName, "ProjectName", "")
									Dim strTableName As String = ini.GetKeyText(strSectionName, "TableName")
									Dim strProjectTableName As String = strProjectName & vbTab & strTableName

									' The key is built by the same rule as during table loading,
									' so it finds the same dictionary entry.
									If bOneProjectName Or strProjectName = "" Then
										strProjectTableName = strTableName
									Else
										strProjectTableName = strProjectName & vbTab & strTableName
									End If

									'If the Project Name/Table Name does not exist in the table mapping collection, check
									'for the Table Name alone.  This handles when a saved project has the same table names as
									'multiple projects

									If dictTableMapping.ContainsKey(strProjectTableName) Then
										' The mapping moves the series to the table actually
										' opened; a saved "Lake" & vbTab & "Results" mapped to
										' "Lake2" & vbTab & "Results" makes the series look for
										' project Lake2.
										strProjectName = (dictTableMapping.Item(strProjectTableName)).Split(vbTab)(0)
										strTableName = (dictTableMapping.Item(strProjectTableName)).Split(vbTab)(1)
									End If

									'Get the appropriate table other than the calibration table
									For Each table As clsTable In OpenTables

										' A table matches when the project names agree and either
										' the names agree after bracket removal with "#" read as
										' ".", or the opened name upper-cased without "#TXT"
										' equals the saved name upper-cased.
										If table.ProjectName = strProjectName _
												And (RemoveBrackets(table.TableName.Replace("#", ".")) = RemoveBrackets(strTableName.Replace("#", ".")) _
												Or table.TableName.ToUpper.Replace("#TXT", "") = strTableName.ToUpper) Then

											' AddSeries appends the series on success, so the last
											' item is the one just made; its saved formats are
											' applied next, and the first matching table that
											' accepts the series ends the search.
											If GraphTab.AddSeries(table, strStation, strPCode, CDate(strDateTime), eTW, _
													strStationList, strPCodeList, strDateList, YAxis, YAxisIndex, _
													False, Nothing) Then

												Dim NewSeries As clsSeries = GraphTab.Series(GraphTab.Series.Count - 1)
												With NewSeries

													.Label = ini.GetKeyText(strSectionName, "Label", .Label)
													.XAxis = ini.GetKeyText(strSectionName, "XAxis", 0)

													.SmoothCurve = ini.GetKeyText(strSectionName, "SmoothCurve", False)
													.LineColor = ColorFromName(ini.GetKeyText(strSectionName, "LineColor", .LineColor.Name))
													.LineType = ini.GetKeyText(strSectionName, "LineType", 0)
													.LineWidth = ini.GetKeyText(strSectionName, "LineWidth", 1)

													.SymbolFill = ini.GetKeyText(strSectionName, "SymbolFill", False)
													.SymbolType = ini.GetKeyText(strSectionName, "SymbolType", .SymbolType)
													.SymbolBorderColor = ColorFromName(ini.GetKeyText(strSectionName, _
														"SymbolBorderColor", .SymbolBorderColor.Name))
													.SymbolFillColor = ColorFromName(ini.GetKeyText(strSectionName, _
														"SymbolFillColor", .SymbolFillColor.Name))
													.SymbolSize = ini.GetKeyText(strSectionName, "SymbolSize", 6)
													.Visible = ini.GetKeyText(strSectionName, "Visible", "True")

													.StatsAlignment = StatsAlignment
													.StatsBorder = StatsAddDataSourceName
													.StatsFont = StatsFont
													.StatsPosition = StatsPosition
													.StatsText = strStatsText
													.StatsVisible = StatsVisible
													.IsCalc = bIsCalc

													' ActiveGraphTab is the tab just created here; the
													' type-specific option is set on the subclass before
													' GetData fetches data with it.
													Select Case ActiveGraphTab.GraphType
														Case enumGraphType.Profile 'Long profile
															DirectCast(NewSeries, clsSeriesLongProfile).ProfXPlot = CInt(strProfXPlot)
															.GetData()
														Case enumGraphType.Probability
															DirectCast(NewSeries, clsSeriesProbability).ProbOption = CInt(strProbOption)
															.GetData()
														Case enumGraphType.Scatter
															DirectCast(NewSeries, clsSeriesScatter).StationIDX = strStationIDX
															DirectCast(NewSeries, clsSeriesScatter).PCodeX = strPCodeX
															DirectCast(NewSeries, clsSeriesScatter).PCodeListX = strPCodeListX
															.GetData()
													End Select
												End With

												Exit For

											Else

												' A table that matches but refuses the series is
												' recorded here, and the search goes on to the next
												' table.
												strSeriesNotFound &= String.Format( _
														"Table: {0}; Station ID: {1}; PCode: {2}\n", _
														table.ToString, strStation, strPCode)

											End If

										End If

									Next

								End If

							End If

						Next

						If strSeriesNotFound <> "" Then
							WarningMsg("Unable to load series because table is missing or has changed, or one or " & _
								"more series reference missing Station IDs or PCodes. The following affected series " & _
								"were removed:\n\n{0}", strSeriesNotFound)
						End If

						' The extents are set before the saved axis settings are loaded below.
						GraphTab.ZoomExtents(Nothing, Nothing)

						'Set X-Axis min, max, major and minor tick values
						For iXAxis As Integer = 1 To 2
							Dim Axis As New clsAxis(GraphTab.Zed, Choose(iXAxis, clsAxis.enumAxis.XAxis, clsAxis.enumAxis.X2Axis), _
								0, ActiveGraphTab.GraphOptions.FontScaleFactor)
							LoadAxis(Axis, ini, String.Format("Graph{0}-XAxis{1}", iGraph, iXAxis), FormatOnly, True)

							'Add Y axes
							For iYAxis As Integer = 0 To 4

								Axis = New clsAxis(GraphTab.Zed, Choose(iXAxis, clsAxis.enumAxis.YAxis, _
									clsAxis.enumAxis.Y2Axis), iYAxis, ActiveGraphTab.GraphOptions.FontScaleFactor)
								LoadAxis(Axis, ini, String.Format("Graph{0}-YAxis{1}_{2}", iGraph, iXAxis, iYAxis), FormatOnly, True)

							Next

						Next

						'Recalculate the boxes and whicker data after the axes have been set
						If GraphTab.GraphType = enumGraphType.Profile Then

							For Each Series As clsSeries In GraphTab.Series

								' Only box-and-whisker series on profile graphs are fetched again.
								If Series.SymbolType = clsSeries.enumSymbolType.Box_Whisker Then Series.GetData()

							Next

						End If

						'Apply graph objects
						strSectionName = "Graph" & iGraph
						' Each drawn object stores a type, two corner points and a color name;
						' types are matched case-insensitively.
						Dim iNumGraphObjects As Integer = ini.GetKeyText(strSectionName, "NumGraphObjects", "0")
						For iGraphObj As Integer = 0 To iNumGraphObjects - 1

							strSectionName = "Graph" & iGraph & "-GraphObj" & iGraphObj
							Dim strType As String = ini.GetKeyText(strSectionName, "Type")
							Dim dblX1 As Double = ini.GetKeyText(strSectionName, "X1")
							Dim dblY1 As Double = ini.GetKeyText(strSectionName, "Y1")
							Dim dblX2 As Double = ini.GetKeyText(strSectionName, "X2")
							Dim dblY2 As Double = ini.GetKeyText(strSectionName, "Y2")
							Dim objColor As Color = ColorFromName(ini.GetKeyText(strSectionName, "Color", "Black"))
							Dim GraphObjs As GraphObjList = GraphTab.Zed.GraphPane.GraphObjList
							Dim GraphObj As GraphObj = Nothing
							Select Case strType.ToUpper
								Case "ARROW"
									GraphObj = New ZedGraph.ArrowObj(objColor, 12, dblX1, dblY1, dblX2, dblY2)
								Case "LINE"
									GraphObj = New ZedGraph.LineObj(objColor, dblX1, dblY1, dblX2, dblY2)
								Case "ELLIPSE"
									' Ellipses and boxes take width and height from the corners,
									' so X1 0.1 and X2 0.4 give a width of 0.3; both are drawn
									' unfilled.
									GraphObj = New ZedGraph.EllipseObj(dblX1, dblY1, dblX2 - dblX1, dblY2 - dblY1, objColor, Color.Transparent)
								Case "BOX"
									GraphObj = New ZedGraph.BoxObj(dblX1, dblY1, dblX2 - dblX1, dblY2 - dblY1, objColor, Color.Transparent)

								Case "TEXTBOX"
									' A literal "\n" in saved text becomes a real line break.
									GraphObj = New ZedGraph.TextObj(ini.GetKeyText(strSectionName, "Text").Replace("\n", vbCrLf), dblX1, dblY1, _
										CoordType.ChartFraction, AlignH.Center, AlignV.Center)

							End Select
							' Every object is placed in chart-fraction coordinates, so the saved
							' values are fractions of the chart area, not data values.
							GraphObj.Location.CoordinateFrame = CoordType.ChartFraction
							GraphObjs.Add(GraphObj)

						Next
						' Progress is reported as graph iGraph of iNumGraphs - 1, and DoEvents
						' lets a status-bar click register before the cancel check.
						WriteProgress(Me, iGraph, iNumGraphs - 1, "Loading graph tab: {0} (click status bar to cancel)...", GraphTab.Name)
						'Must refresh to display any text after load
						Application.DoEvents()

						'Exit if the Cancel button was clicked in the status bar
						If _IsLoadCancelled Then Exit Sub

						'Get animation information
						With GraphTab.AnimationInfo

							strSectionName = "Graph" & iGraph
							' The animation toolbar is hidden by default and the speed defaults to
							' 3.
							.ToolbarVisible = ini.GetKeyText(strSectionName, "AnimToolbar", False)
							.Speed = ini.GetKeyText(strSectionName, "AnimSpeed", 3)

						End With

						' The same TimeWindow lookup as on the format-only path, with the same
						' fallback to index 60.
						Dim iTW As Integer = -1
						For k As Integer = 0 To TimeWindow.Length - 1
							If Math.Abs((TimeWindow(k) - GraphTab.AnimationInfo.TimeStep)) < 0.1 Then iTW = k : Exit For
						Next
						If iTW = -1 Then iTW = 60

						'Reset the animation timer, animation slider and time slider
						ResetAnimationLimits()
						EnableMenus()
						EnableGraphMenus()

						' Y axes are reset only when the file lists series for this graph.
						If iNumSeries > 0 Then GraphTab.ResetYAxes()
						If GraphTab.GraphType = enumGraphType.Profile Then GraphTab.ResetProfileScales()

						GraphTab.Zed.AxisChange()
						GraphTab.Zed.Refresh()

					End With

				Next iGraph

				'Select the first tab by default after loading the settings
				TabGraph.SelectedIndex = 0

				'Show "Manage Data" dialog if user selected "New from Template"
				If OpenTables.Count > 0 And ActiveGraphTab.Series.Count = 0 Then mnuToolsManage.PerformClick()
				' The session counts as modified when any table was opened under a key other than
				' its saved one, so a changed source is noticed before closing.
				_IsModified = False
				For Each kvp As KeyValuePair(Of String, String) In dictTableMapping
					If kvp.Key <> kvp.Value Then
						_IsModified = True
						Exit For
					End If
				Next

			End If

			' The ini object is released once all reads are done.
			ini = Nothing

		Catch ex As Exception

			' Any exception, including an unknown table type, ends the load with an error message;
			' tabs built so far stay as they are and the Finally block still runs.
			ErrorMsg("An error occurred while trying to read the .Graph file.", ex)
			Exit Sub

		Finally
			' This block runs after success, cancel, early exit and error alike, so the cursor,
			' animation state, tooltips and tab dropdown always match whatever tabs now exist.
			statusMain.Cursor = Cursors.Default
			ResetAnimationLimits()
			' The animation step follows the active tab's TimeStep when a tab exists.
			If ActiveGraphTab IsNot Nothing Then SetAnimationTimeStep(ActiveGraphTab.AnimationInfo.TimeStep)
			SetTabTooltip()
			UpdateTabDropdown()

			' The series list and axis panels are refreshed only after a full load that left an
			' active tab.
			If Not FormatOnly And ActiveGraphTab() IsNot Nothing Then
				FillSeriesList()
				SetAxisProperties()
				tabProperties.SelectedIndex = 0
			End If
			If FormatOnly = False Then WriteProgress(Me)
			' LoadingSettings is cleared last, after all the refresh calls above have run.
			LoadingSettings = False
		End Try

	End Sub

End Class
