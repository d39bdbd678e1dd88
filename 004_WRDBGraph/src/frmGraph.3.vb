' Handles the graph form's File menu and printing: closing, replacing and opening data tables,
' starting a new graph from an optional template, sending tabs to Excel, and drawing graph tabs
' onto printed pages. The loaded tables live in OpenTables and are shared by every graph tab.
' Whenever a table is closed or replaced, each graph tab's series are scanned, and those bound to
' that table are removed or rebound before the tab's Y axes and ZedGraph control are refreshed.
' Tabs are indexed from 0 to TabCount - 2 throughout, so the last tab page is not treated as a
' graph tab. Printing is driven by the PrintPage handler, which splits each page into a grid from
' the active layout and calls PrintGraphPane per cell, carrying CurrentPageNum across calls until
' HasMorePages is false.
Imports WRDB.Database
Imports windows = WRDB.Controls.Windows
Imports Microsoft.Win32
Imports System.IO
Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

#Region "Class Level Declarations"

    ''' <summary>
    ''' Recent-file list; each .graph file opened through mnuFileOpenGroup is added to it.
    ''' </summary>
    Friend mru As clsMruStripMenu

#End Region

#Region "Menu Handling"

#Region "File Menu"

    ''' <summary>
    ''' Lists every open table in a frmClose dialog and, on OK, matches each selected entry back to
    ''' OpenTables by its ToString text; the matched table's series are dropped from all graph tabs
    ''' before the table is disposed and removed.
    ''' </summary>
    Private Sub mnuFileClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileClose.Click
        'This routine allow the user to remove tables from the series list.
        Dim table As clsTable
        Dim tmpClose As frmClose

        Try
            tmpClose = New frmClose
            For Each table In OpenTables
                tmpClose.lstTables.Items.Add(table.ToString)
            Next

            If tmpClose.ShowDialog(Me) = DialogResult.OK Then
                Dim tab As clsGraphTab
                For i As Integer = 0 To tmpClose.lstTables.SelectedItems.Count - 1
                    For Each table In OpenTables
                        ' Matching is by display text, so the table closed is the first one in
                        ' OpenTables whose ToString equals the selected entry.
                        If table.ToString = tmpClose.lstTables.SelectedItems.Item(i) Then
                            For iTab As Integer = 0 To TabGraph.TabCount - 2
                                tab = ActiveGraphTab(iTab)
                                ' Walks backward so RemoveAt does not shift a series not yet
                                ' visited; with three series where 0 and 2 match, index 2 goes
                                ' first and index 0 is still at 0 afterwards.
                                For iSeries As Integer = tab.Series.Count - 1 To 0 Step -1
                                    ' Series with no table are skipped rather than compared.
                                    If (tab.Series(iSeries).Table IsNot Nothing AndAlso tab.Series(iSeries).Table.Equals(table)) Then
                                        ' The curve is detached from the ZedGraph pane first, so
                                        ' the chart does not keep drawing a series that is no
                                        ' longer in tab.Series.
                                        tab.Series(iSeries).RemoveZedCurve()
                                        tab.Series.RemoveAt(iSeries)
                                    End If
                                Next
                                ' Axes are rebuilt and the control redrawn once per tab, after all
                                ' of its matching series are gone, so AxisChange recomputes the
                                ' scale ranges from the remaining curves.
                                tab.ResetYAxes()
                                tab.Zed.AxisChange()
                                tab.Zed.Refresh()
                                tab = Nothing
                            Next
                            table.Dispose()
                            OpenTables.Remove(table)
                            ' Leaves the OpenTables loop as soon as the matched table is removed,
                            ' so enumeration does not continue over the changed collection; the
                            ' next selected entry starts a fresh loop.
                            Exit For
                        End If
                    Next
                Next
                ' Menus are updated only when the dialog returned OK; on cancel nothing changes.
                Call EnableMenus()
            End If
            tmpClose = Nothing
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps one loaded table for another across all graph tabs: the user picks the old table
    ''' (automatically when only one is loaded), then a new one through frmSelectTable, and every
    ''' series bound to the old table is handed to ReplaceTable before the old table is removed and
    ''' disposed.
    ''' </summary>
    Private Sub mnuFileReplace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileReplace.Click
        Dim oldTable As clsTable = Nothing
        Dim newTable As clsTable = Nothing
        Dim deleteTable As String
        Dim graphTab As clsGraphTab
        Dim iSeries As Integer
        Dim iTab As Integer

        Try
            'Show warning message
            If Not ExpertMode AndAlso WarningMsg("This routine will replace an loaded data table or file with a new one that you select. Each series on all tabs will be examined and have its assigned data table/file replaced if appropriate, the selected StationID and PCode will be retained if possible, however if they are not found in the new data table/file, they will be reset without warning. Therefore, you should select a 'compatible' data file to retain series assignments.\n\nDo you want to continue?") = DialogResult.Cancel Then Exit Sub

            'Get the table to replace
            Select Case OpenTables.Count
                ' With no tables loaded there is nothing to replace, so the routine stops here.
                Case 0
                    WarningMsg("No tables have been loaded for this graph, so you cannot replace anything.")
                    Exit Sub
                Case 1
                    If ExpertMode = False Then WarningMsg("The only loaded table ({0}) has been automatically selected for replacement.", OpenTables(0).ToString)
                    ' With exactly one table it is chosen without a dialog; the notice is shown
                    ' only outside ExpertMode.
                    deleteTable = OpenTables(0).ToString
                Case Else
                    ' For two or more tables the close dialog is reused in single-selection mode
                    ' with Select All disabled, so exactly one table name comes back in
                    ' lstTables.Text.
                    Dim tmpTable As New frmClose
                    tmpTable.Text = "Replace Table or File"
                    tmpTable.btnSelectAll.Enabled = False
                    tmpTable.lstTables.SelectionMode = SelectionMode.One

                    'Fill listbox
                    For Each table As clsTable In OpenTables
                        tmpTable.lstTables.Items.Add(table.ToString)
                    Next
                    If tmpTable.ShowDialog(Me) = DialogResult.OK Then
                        deleteTable = tmpTable.lstTables.Text
                    Else
                        Exit Sub
                    End If
                    tmpTable = Nothing
            End Select

            ' deleteTable is a display string, so the old table is recovered as the first
            ' OpenTables entry with the same ToString.
            For Each table As clsTable In OpenTables
                If table.ToString = deleteTable Then
                    oldTable = table
                    Exit For
                End If
            Next

            Dim tmpSelectTable As New frmSelectTable("", ExpertMode)
            tmpSelectTable.Text = "Replace " & deleteTable & " With Table or File"
            If tmpSelectTable.ShowDialog(Me) = DialogResult.OK Then
                ' Only the first selected table is used, even if the dialog returned several.
                newTable = tmpSelectTable.SelectedTables(0)
            Else
                Exit Sub
            End If
            tmpSelectTable = Nothing

            ' The comparison is by display text, not object identity, so a different object
            ' showing the same name is also refused.
            If String.Equals(oldTable.ToString, newTable.ToString) Then
                WarningMsg("You cannot replace a table with itself.")
                Exit Sub
            End If

            ' The new table joins OpenTables only if it is not already there, so choosing a table
            ' that is already loaded just rebinds the old table's series to it.
            If OpenTables.Contains(newTable) = False Then OpenTables.Add(newTable)

            For iTab = 0 To TabGraph.TabCount - 2
                graphTab = ActiveGraphTab(iTab)
                ' Same backward walk as the close routine, but here series are rebound in place
                ' rather than removed.
                For iSeries = graphTab.Series.Count - 1 To 0 Step -1
                    If (graphTab.Series(iSeries).Table IsNot Nothing AndAlso graphTab.Series(iSeries).Table.Equals(oldTable)) Then
                        graphTab.Series(iSeries).ReplaceTable(newTable)
                    End If
                Next
                graphTab.ResetYAxes()
                graphTab.Zed.AxisChange()
                graphTab.Zed.Refresh()
                ' ZoomExtents runs only when the tab holds exactly one series.
                If graphTab.Series.Count = 1 Then ActiveGraphTab().ZoomExtents(Nothing, Nothing)
                graphTab = Nothing
            Next

            ' The old table is dropped from OpenTables and then disposed, once no series points at
            ' it any more.
            OpenTables.Remove(oldTable)
            oldTable.Dispose()
            EnableMenus()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exports through each tab's SendToExcel: every graph tab when ApplyToAllTabs is set,
    ''' otherwise only the selected tab, with tabStart equal to tabEnd.
    ''' </summary>
    Private Sub mnuFileExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExcel.Click
        'Sends the graph data to excel
        Dim tabStart As Integer
        Dim tabEnd As Integer
        Dim iTab As Integer
        Try
            If ApplyToAllTabs Then
                tabStart = 0
                tabEnd = TabGraph.TabCount - 2
            Else
                tabStart = TabGraph.SelectedIndex
                tabEnd = tabStart
            End If

            For iTab = tabStart To tabEnd
                ActiveGraphTab(iTab).SendToExcel()
            Next
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        'Exit the application
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resets the form to a single empty graph tab with no tables, then optionally loads a .graph
    ''' file as a template; cancelling the file dialog leaves the default empty graph.
    ''' </summary>
    Private Sub mnuFileNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        Dim fd As OpenFileDialog
        Dim table As clsTable
        Dim tabs As TabControl
        Dim iTab As Integer

        'Creates a new graph with no data attached
        Try

            'Check for modification
            If _IsModified AndAlso Not PromptSave() Then Exit Sub

            'Delete all tabs
            tabs = TabGraph
            ' Removes graph tabs from the highest index down so each RemoveAt leaves lower indexes
            ' unchanged; the last tab page survives, and the blank page inserted at index 0
            ' becomes the only graph tab.
            For iTab = tabs.TabCount - 2 To 0 Step -1
                tabs.TabPages.RemoveAt(iTab)
            Next
            tabs.TabPages.Insert(0, "")
            AddGraphTab(tabs.TabPages(0))
            tabs.SelectedIndex = 0
            tabs = Nothing

            'Delete all series and data tables
            For Each table In OpenTables
                ' Dispose is called on each table before OpenTables is cleared, because after
                ' clearing the form holds no reference to call it on.
                table.Dispose()
            Next
            OpenTables.Clear()

            'Look for template file
            fd = New OpenFileDialog
            fd.CheckFileExists = True
            fd.DefaultExt = ".graph"
            fd.Filter = "Graph Settings Files (*.graph)|*.graph"
            ' The dialog starts in the folder remembered under LastOpenDir, or in the user's
            ' application data folder on first use.
            fd.InitialDirectory = GetSetting("WRDBGRAPH", "General", "LastOpenDir", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData)
            fd.Multiselect = False
            fd.ReadOnlyChecked = True
            fd.Title = "Select Template File or Cancel for Default"

            If fd.ShowDialog(Me) = DialogResult.OK Then
                ' A loaded template marks the graph as modified, so the unsaved-changes prompt
                ' applies to it; its folder is remembered for the next dialog.
                Call LoadSettings(fd.FileName, False, True)
                _IsModified = True
                SaveSetting("WRDBGRAPH", "General", "LastOpenDir", Path.GetDirectoryName(fd.FileName))
            End If
            fd = Nothing

            'Reset any flags and form elements
            GroupFileName = ""
            ' GroupFileName was cleared just before, so the title shows only the caption even when
            ' a template was loaded.
            Call ResetTitleBar()
            Call EnableMenus()
            Call EnableGraphMenus()
            ' The table and statistics forms are refreshed only if they exist.
            If Not TableForm Is Nothing Then TableForm.Refresh()
            If Not StatsForm Is Nothing Then StatsForm.Refresh()
            TabGraph.Select()

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the Open File and Open Table items: the sender decides whether 'File' or 'Table'
    ''' is stored as LastOpenType before ManageSeries(True) is called.
    ''' </summary>
    Private Sub mnuFileOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click, mnuFileOpenTable.Click
        'Routines to open data files or change options
        Try
            SaveSetting("WRDBGRAPH", "General", "LastOpenType", CStr(IIf(sender Is mnuFileOpen, "File", "Table")))
            Call ManageSeries(True)
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens either a .graph settings file, which replaces the whole graph through LoadSettings, or
    ''' a data file, which becomes one or more new tables in OpenTables. File types with a known
    ''' layout are built directly on a new clsTable; the others go through frmSelectTable, where the
    ''' user picks tables inside the file.
    ''' </summary>
    Private Sub mnuFileOpenGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenGroup.Click
        Dim frmImport As frmSelectTable
        Dim fd As OpenFileDialog
        Dim Extension As String
        Dim Filter As Integer
        Dim ErrorSource As String
        Dim ConfirmTables As Boolean
        Dim FileName As String = ""
        Dim newTables As List(Of clsTable)
        Dim tmpTable As clsTable
        Dim newTable As clsTable
        Dim AlreadyLoaded As Boolean
        Dim groupTable As clsTable

        Try
            FileName = ""
            Extension = ""
            ' ConfirmTables comes from the stored setting and defaults to False.
            ConfirmTables = CBool(GetSetting("WRDBGRAPH", "General", "ConfirmTables", False.ToString))
            fd = New OpenFileDialog
            fd.AddExtension = True
            fd.CheckFileExists = True
            fd.CheckPathExists = True
            fd.DefaultExt = ".graph"
            fd.Filter = "All Supported Formats|*.graph;*.bmd;*.db;*.xls*;*.txt;*.csv;*.dbf;*.dss;*.wdm;*.out;*.air;*.mdb;*.sdb;*.fdb;*.sdf" & _
                "|Graph Settings Files|*.graph" & _
                "|Graph Settings Files--Confirm Tables|*.graph" & _
                "|Binary Modeling Data Files|*.bmd" & _
                "|Paradox (WRDB) Tables|*.db" & _
                "|Excel Spreadsheet Files|*.xls*" & _
                "|Tab-delimited Text Files|*.txt" & _
                "|Comma-separated Text Files|*.csv" & _
                "|dBase Tables|*.dbf" & _
                "|COE Data Storage System Files (*.dss)|*.dss" & _
                "|Watershed Data Management Files (*.wdm)|*.wdm" & _
                "|LSPC/EFDC Output Files (*.out)|*.out" & _
                "|LSPC Input Files (*.air)|*.air" & _
                "|Access Database Files|*.mdb" & _
                "|Sqlite Database Files|*.sdb" & _
                "|Firebird Database Files|*.fdb" & _
                "|SQL Server CE Files|*.sdf"
            fd.FilterIndex = CInt(GetSetting("WRDBGRAPH", "General", "FileFilter", CStr(0))) 'Default to show all formats
            fd.InitialDirectory = GetSetting("WRDBGRAPH", "General", "LastOpenDir", AppDataPath)
            fd.Title = "Open Graph or Data File"

            If fd.ShowDialog(Me) = DialogResult.OK Then
                SaveSetting("WRDBGRAPH", Me.Name, "FileFilter", fd.FilterIndex.ToString)
                If Not My.Computer.FileSystem.FileExists(fd.FileName) Then
                    fd.Dispose()
                    Exit Sub
                Else
                    FileName = fd.FileName
                    Filter = fd.FilterIndex
                    ' FilterIndex is 1-based, so 3 is the 'Graph Settings Files--Confirm Tables'
                    ' entry; picking it forces table confirmation for this load regardless of the
                    ' stored setting.
                    If Filter = 3 Then ConfirmTables = True
                    ' The extension is upper-cased so the Select Case below matches regardless of
                    ' how the file name is cased.
                    Extension = Path.GetExtension(FileName).ToUpper
                    ErrorSource = ""
                    SaveSetting("WRDBGRAPH", "General", "LastOpenDir", System.IO.Path.GetDirectoryName(FileName))
                    SaveSetting("WRDBGRAPH", "General", "FileFilter", fd.FilterIndex.ToString)
                End If
            Else
                fd.Dispose()
                Exit Sub
            End If
            fd = Nothing

            If Extension = ".GRAPH" Then
                ' A .graph file replaces the current graph, so unsaved changes are offered for
                ' saving first, and declining aborts the open.
                If _IsModified AndAlso Not PromptSave() Then Exit Sub

                ' The main controls are disabled during the load and re-enabled in Finally whether
                ' or not LoadSettings throws; an exception there is caught and ignored, so the
                ' file is still added to the recent list.
                TabGraph.Enabled = False
                splitMain.Enabled = False
                tbMain.Enabled = False
                mnuMain.Enabled = False
                GroupFileName = FileName
                Try
                    Call ResetTitleBar()
                    Call LoadSettings(FileName, False, ConfirmTables)
                Catch ex As Exception
                Finally
                    TabGraph.Enabled = True
                    splitMain.Enabled = True
                    tbMain.Enabled = True
                    mnuMain.Enabled = True
                End Try
                SaveSetting("WRDBGRAPH", Me.Name, "GroupDir", System.IO.Path.GetDirectoryName(GroupFileName))
                mru.AddFile(GroupFileName)
                SaveSetting("WRDBGRAPH", "General", "LastOpenDir", System.IO.Path.GetDirectoryName(FileName))
            Else
                SaveSetting("WRDBGRAPH", "General", "LastOpenDir", System.IO.Path.GetDirectoryName(FileName))
                newTables = New List(Of clsTable)
                ' A blank table is prepared for the directly supported types, built from
                ' GroupFileName as it currently stands.
                newTables.Add(New clsTable(GroupFileName, ExpertMode))
                Select Case Extension
                    Case ".BMD"
                        ' A failed create returns without adding anything; for .BMD the table name
                        ' is then set to the full path.
                        If Not newTables(0).CreateBMDTable(FileName, "") Then
                            Exit Sub
                        Else
                            newTables(0).TableName = FileName
                        End If
                    Case ".TXT", ".CSV", ".DBF", ".DB"
                        ' Text, dBase and Paradox files are opened by folder and file name.
                        If Not newTables(0).CreateDatabaseTable(Path.GetDirectoryName(FileName), Path.GetFileName(FileName), "") Then Exit Sub
                    Case ".OUT", ".AIR"
                        If Not newTables(0).CreateWRDBDataTable(FileName, "") Then Exit Sub
                    Case Else
                        ' Every other extension, such as Excel or database files, opens
                        ' frmSelectTable on the chosen file.
                        frmImport = New frmSelectTable(FileName, ExpertMode)
                        frmImport.InitialDatabaseFile = FileName
                        If frmImport.ShowDialog(Me) = DialogResult.OK Then
                            ' The selected tables replace the blank one made above for the other file types.
                            newTables.Clear()
                            For Each tmpTable In frmImport.SelectedTables
                                newTables.Add(tmpTable)
                            Next
                        Else
                            newTables.Clear()
                        End If
                        frmImport.Dispose()
                        ' A cancelled dialog, or one with nothing selected, ends the routine with
                        ' no tables added.
                        If newTables.Count = 0 Then Exit Sub
                        frmImport = Nothing
                End Select


                'Replace data tables
                For Each newTable In newTables
                    ' Each new table is checked with Equals against every open table; a duplicate
                    ' is skipped, with a warning outside ExpertMode.
                    AlreadyLoaded = False
                    For Each groupTable In OpenTables
                        If groupTable.Equals(newTable) Then
                            ' The wait cursor is turned off first so the warning is shown with a
                            ' normal cursor.
                            Application.UseWaitCursor = False
                            If Not ExpertMode Then WarningMsg("You cannot add a given data file more than once.")
                            AlreadyLoaded = True
                            Exit For
                        End If
                    Next
                    If Not AlreadyLoaded Then
                        OpenTables.Add(newTable)
                        ' Each added table opens the series manager through its menu item.
                        mnuToolsManage.PerformClick()
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Example: with a GroupFileName ending in flows.graph, the title becomes 'flows.graph - '
    ''' followed by FormCaption.
    ''' </summary>
    Private Sub ResetTitleBar()
        'Resets the title bar on the form
        If GroupFileName = "" Then
            Me.Text = FormCaption
        Else
            Me.Text = Path.GetFileName(GroupFileName) & " - " & FormCaption
        End If
    End Sub

    ''' <summary>
    ''' Reopens the most recent entry by clicking the first item of the Recent submenu; with an
    ''' empty list it does nothing.
    ''' </summary>
    Private Sub mnuFileOpenLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenLast.Click
        Try
            If mnuFileRecent.DropDownItems.Count > 0 Then
                Me.mnuFileRecent.DropDownItems(0).PerformClick()
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prints one page per call, filling a grid of NumRows by NumCols cells from the active layout.
    ''' With AutoAssign, CurrentPageNum counts graph tabs and advances per cell, so consecutive tabs
    ''' fill the grid; otherwise it counts layout pages, and each cell's PageContents entry names a
    ''' tab, a calibration report or None. CurrentPageNum and MaxPageNum are set outside this
    ''' handler and carried between calls.
    ''' </summary>
    Private Sub PrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDoc.PrintPage
        'Prints the contents of the graph to the print object
        Dim Layout As clsLayout
        Dim RowColMargin As Double
        Dim UsedWidth As Double
        Dim UsedHeight As Double
        Dim pageSettings As System.Drawing.Printing.PageSettings

        Dim i As Integer
        Dim j As Integer

        Dim CellFontScaleFactor As Double
        Dim CellWidth As Double
        Dim CellHeight As Double
        Dim CellLeft As Double
        Dim CellTop As Double

        Dim CalSeries As String
        Dim CalTable As String
        Dim PCode As String
        Dim StationID As String
        Dim Report As String
        Dim iTab As Integer

        Try
            'Get the coordinates to print to
            pageSettings = PrintDoc.DefaultPageSettings
            With pageSettings
                ' Paper size and margins are in hundredths of an inch, so dividing by 100 gives
                ' inches, and landscape swaps the paper sides. Example: Letter portrait at 850 by
                ' 1100 with margins of 100 all round gives 6.5 by 9 inches.
                UsedWidth = (IIf(.Landscape, .PaperSize.Height, .PaperSize.Width) - .Margins.Left - .Margins.Right) / 100
                UsedHeight = (IIf(.Landscape, .PaperSize.Width, .PaperSize.Height) - .Margins.Top - .Margins.Bottom) / 100
            End With

            'Get the page layout
            Layout = Nothing
            ' Without a layout under ActiveLayoutName nothing is printed and HasMorePages stays
            ' false.
            If Not Layouts.TryGetValue(ActiveLayoutName, Layout) Then Exit Sub
            RowColMargin = Layout.RowColMargin

            'Draw any graph panes after this layout
            For i = 0 To Layout.NumRows - 1
                For j = 0 To Layout.NumCols - 1
                    'Set Margins
                    CellFontScaleFactor = UsedWidth

                    ' Cell size subtracts the gaps between cells and splits the rest evenly, and
                    ' the full used width becomes every cell's font base. Example: 6.5 inches
                    ' across 2 columns with RowColMargin 0.25 gives (6.5 - 0.25) / 2 = 3.125, and
                    ' column 1 starts at 3.125 + 0.25 = 3.375.
                    CellWidth = ((UsedWidth) - (RowColMargin * (Layout.NumCols - 1))) / Layout.NumCols
                    CellHeight = ((UsedHeight) - (RowColMargin * (Layout.NumRows - 1))) / Layout.NumRows
                    CellLeft = (j * CellWidth) + (RowColMargin * j)
                    CellTop = (i * CellHeight) + (RowColMargin * i)

                    If Layout.AutoAssign Then
                        'Print if active
                        Call PrintGraphPane(ActiveGraphTab(CurrentPageNum - 1), CellFontScaleFactor, CellWidth, CellHeight, CellLeft, CellTop, e.Graphics)
                        CurrentPageNum += 1
                        ' Once the last graph is printed the job ends at once, even in mid-grid,
                        ' leaving the remaining cells blank.
                        If CurrentPageNum > MaxPageNum Then
                            e.HasMorePages = False
                            Exit Sub
                        End If
                    Else
                        'Print based on assigned contents
                        If CurrentPageNum <= Layout.PageContents.Count Then
                            CalTable = ""
                            CalSeries = ""
                            PCode = ""
                            StationID = ""
                            ' PageContents is indexed by column and then row, as in Item(j, i).
                            If Layout.PageContents(CurrentPageNum - 1).Item(j, i) = "None" Then
                                'Do nothing
                            ElseIf clsCalibration.TryParseCalibrationString(Layout.PageContents(CurrentPageNum - 1).Item(j, i), CalTable, CalSeries, PCode, StationID) Then
                                'Create a report and print it
                                Report = CalibrationTable(CalTable).Calibration.CreateReport(PCode, StationID, HTMLBuilder.clsHTMLBuilder.enumFontSize._4)
                                ' When the cell text parses as a calibration entry, a report from
                                ' that calibration table is printed in the cell instead of a
                                ' graph.
                                Call PrintGraphPane(Report, CellFontScaleFactor, CellWidth, CellHeight, CellLeft, CellTop, e.Graphics)
                            Else
                                'Loop through each open graph tab until we get a hit
                                For iTab = 0 To Me.TabGraph.TabCount - 1
                                    ' Otherwise the text is compared with each tab page caption
                                    ' and the first match is printed; no match leaves the cell
                                    ' empty.
                                    If TabGraph.TabPages(iTab).Text = Layout.PageContents(CurrentPageNum - 1).Item(j, i) Then
                                        Call PrintGraphPane(ActiveGraphTab(iTab), CellFontScaleFactor, CellWidth, CellHeight, CellLeft, CellTop, e.Graphics)
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            Next

            'Update the current page to print next time (with AutoAssign it already moved once per cell)
            If Not Layout.AutoAssign Then CurrentPageNum += 1

            'Update the print document about further pages
            If Layout.AutoAssign Then
                e.HasMorePages = CurrentPageNum <= MaxPageNum
            Else
                ' Printing stops when the layout's assigned pages run out or MaxPageNum is passed,
                ' whichever comes first.
                e.HasMorePages = (CurrentPageNum <= Layout.PageContents.Count) And (CurrentPageNum <= MaxPageNum)
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Renders one graph tab into a print cell by temporarily resizing its ZedGraph control to the
    ''' cell's size at printer resolution, capturing an image, and drawing that image at the cell's
    ''' position; docking, scaling and visibility are set back for screen use afterwards.
    ''' BaseDimension sets the pane's font base, so text scales with the page width passed in.
    ''' </summary>
    Private Sub PrintGraphPane(ByVal GraphTab As clsGraphTab, ByVal BaseDimension As Double, ByVal PrintWidth As Double, ByVal PrintHeight As Double, ByVal XOffset As Double, ByVal YOffset As Double, ByVal g As System.Drawing.Graphics)
        Dim drawingScale As Integer
        Dim printingScale As Integer
        Dim PageSetup As Printing.PageSettings
        Dim PrintedImage As Image
        Dim CurFontFactor As Double

        Using ScreenGraphics As Graphics = Me.CreateGraphics()
            drawingScale = CInt(ScreenGraphics.DpiX)
        End Using
        printingScale = CInt(g.DpiX)
        PageSetup = PrintDoc.DefaultPageSettings

        With GraphTab
            'Hide the graph and configure the component ot draw to the print page
            .Zed.Visible = False
            ' Font and pen scaling are turned on so text and lines grow with the larger pixel size
            ' of the print image.
            .Zed.GraphPane.IsFontsScaled = True
            .Zed.GraphPane.IsPenWidthScaled = True
            .Zed.GraphPane.Border.IsVisible = Layouts(ActiveLayoutName).DrawBorders

            'Set the component to drock fill the print page and set scaling to 100%
            .Zed.Dock = DockStyle.None
            CurFontFactor = .GraphOptions.FontScaleFactor
            ' The tab's own font scale factor is saved and set to 1 for printing, then restored at
            ' the end.
            .GraphOptions.FontScaleFactor = 1

            'Resize the fonts
            .Zed.GraphPane.BaseDimension = CSng(BaseDimension)

            'Resize the image to be printed
            .Zed.Width = CInt(PrintWidth * printingScale)
            ' Width and height are cell inches times printer DPI; a 3.125-inch cell at 600 DPI
            ' becomes 1875 pixels.
            .Zed.Height = CInt(PrintHeight * printingScale)
            ' The image is then drawn in hundredths of an inch, offset by margin minus
            ' PrintableArea because the printer Graphics origin sits at the printable area.
            ' Example: margin 100, PrintableArea.X 25 and XOffset 3.375 give 75 + 337.5 = 412.5,
            ' rounded by CInt.
            .Zed.Refresh()

            'Create the image
            PrintedImage = .Zed.GraphPane.GetImage(.Zed.Width, .Zed.Height, printingScale)

            'Draw to the print page
            ' The size is given in hundredths of an inch too: Mono draws an image's pixels as page units, not by its DPI.
            g.DrawImage(PrintedImage, New Rectangle(CInt(PageSetup.Margins.Left - PageSetup.PrintableArea.X + (XOffset * 100)), CInt(PageSetup.Margins.Top - PageSetup.PrintableArea.Y + (YOffset * 100)), CInt(PrintWidth * 100), CInt(PrintHeight * 100)))

            'Return to the previous state
            .GraphOptions.FontScaleFactor = CurFontFactor
            ' Docking returns to Fill and font and pen scaling are switched off before the control
            ' is shown again.
            .Zed.Dock = DockStyle.Fill
            .Zed.GraphPane.IsFontsScaled = False
            .Zed.GraphPane.IsPenWidthScaled = False
            .Zed.Visible = True
        End With
    End Sub

#End Region

#End Region

End Class
