' Maps the standard WRDB fields (Station_ID, PCode, Date_Time, Result and others) onto the columns
' of an external source and lets the user limit the import to chosen stations, parameters and a
' date range. The source is either an opened data file (clsData) or a named database connection
' (clsDB), and each constructor fixes which one through DataType. The Load handler fills the table
' combo, then loads or creates the clsTableMapping stored under ConnectionName and
' TableConnectionName, and then calls FillGrids. FillGrids builds the field grid and calls
' FillStationGrid and FillPCodeGrid, which gather distinct values through UpdateStationsList and
' UpdatePCodeList. OK copies the grid, the list checks, the dates and the bypass flag back into
' the mapping and saves it to the ini file, and UpdateOKButton re-checks after most edits whether
' that save is allowed.
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports WRDB.Data
Imports WRDB.DBProviders
Imports WRDB.GlobalCollections
Imports WRDB.DataSource
Imports WRDB.Project
Imports WRDB.Controls
Imports WRDB

Public Class frmTableMapping

    'Declarations
    Enum enumDataType
        WRDBDataSource
        Database
    End Enum
    ''' <summary>
    ''' Chooses between the file source (DataSource) and the database source (DB). Nearly every
    ''' method below branches on it, and only the matching one of those two fields is set.
    ''' </summary>
    Private DataType As enumDataType
    ''' <summary>
    ''' Set only by the file constructor, so it is Nothing in database mode.
    ''' </summary>
    Private DataSource As clsData
    ''' <summary>
    ''' The ini connection section that the mapping is stored under. For file sources it is always
    ''' the fixed name "DataFiles".
    ''' </summary>
    Private ConnectionName As String
    ''' <summary>
    ''' Name of the mapping entry within ConnectionName. When it is still empty at OK, the user is
    ''' asked for one before anything is saved.
    ''' </summary>
    Friend TableConnectionName As String
    ''' <summary>
    ''' Built by the database constructor from the stored connection settings, and left Nothing in
    ''' file mode.
    ''' </summary>
    Friend DB As clsDB
    ''' <summary>
    ''' Wraps dgFields. Column 0 holds the WRDB field name and column 1 holds the mapped source
    ''' column, or a fixed value.
    ''' </summary>
    Private dgvFields As DGVEditor
    ''' <summary>
    ''' Row order of the field grid: index i here is row i in dgFields. btnOK relies on this, as do
    ''' FillStationGrid (row 0 is Station_ID) and FillPCodeGrid (row 1 is PCode).
    ''' </summary>
    Private alWRDBFields As New ArrayList
    ''' <summary>
    ''' Fixed column-1 values for source types whose fields are hard-wired, indexed by grid row.
    ''' Only the first four are non-empty, and those four are also the columns tested when a
    ''' database table is picked.
    ''' </summary>
    Private arStandardFields() As String = New String() {"Station_ID", "PCode", "Date_Time", "Result", _
                "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Rebuilt on OK as WRDB field name to mapped column, with an empty string for a blank cell. It
    ''' is Friend, so the caller can read it after the dialog closes.
    ''' </summary>
    Friend dictFieldMap As New Dictionary(Of String, String)
    Private IniFile As clsWRDBIniFile
    Private TableMapping As clsTableMapping
    ''' <summary>
    ''' Set in CellEndEdit and consumed in Validated, so the station and parameter lists rebuild
    ''' once when focus leaves the grid, not on every cell edit.
    ''' </summary>
    Private StationFieldUpdated As Boolean = False
    Private PCodeFieldUpdated As Boolean = False

    'Initialization
    <CLSCompliant(False)> Public Sub New(ByRef WRDBIniFile As clsWRDBIniFile, ByVal _DataSource As clsData)
        MyBase.New()

        'Call the default Sub New
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent call
        IniFile = WRDBIniFile
        ' File mode: TableConnectionName stays empty unless a caller assigns it before Load, so OK
        ' will prompt for a name.
        DataSource = _DataSource
        DataType = enumDataType.WRDBDataSource
        ConnectionName = "DataFiles"

    End Sub

    ''' <summary>
    ''' Database mode: ExternalConnection must be a connection listed in the ini file, whose stored
    ''' type, server, database and credentials build the provider. TableConnection may be empty when
    ''' a new mapping is being created.
    ''' </summary>
    <CLSCompliant(False)> Public Sub New(ByRef WRDBIniFile As clsWRDBIniFile, ByVal ExternalConnection As String, ByVal TableConnection As String)
        MyBase.New()

        'Call the default Sub New
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent call
        IniFile = WRDBIniFile

        'Figure out if it is a database
        If IniFile.GetConnectionNames.Contains(ExternalConnection) Then
            ConnectionName = ExternalConnection
            Dim ConnInfo As clsConnection = IniFile.ConnectionInfo(ExternalConnection)
            DB = clsDB.GetDataProvider(ConnInfo.DatabaseType, ConnInfo.ServerAddress, ConnInfo.DatabaseName, ConnInfo.UserName, ConnInfo.Password, 300)
            ConnInfo = Nothing
            DataType = enumDataType.Database
            TableConnectionName = TableConnection
        Else
            Debug.Assert(False)
        End If

    End Sub

    ''' <summary>
    ''' Writes the form state into TableMapping in a fixed order: fields, stations, parameters,
    ''' dates, then the bypass flag. It saves only after a mapping name is known, and any exception
    ''' leaves the dialog open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            'Load tableMapping object
            dictFieldMap.Clear()
            TableMapping.TableName = cboTableName.Text
            TableMapping.alFieldNames.Clear()

            'Build the Dictionary
            For I As Integer = 0 To alWRDBFields.Count - 1
                ' Grid rows are read by the same index as alWRDBFields. A blank cell in row 2
                ' (Date_Time) stores "" in the dictionary but "(None)" in alFieldNames. Clearing
                ' the dictionary first matters because Add throws on a repeated key.
                dictFieldMap.Add(CStr(alWRDBFields(I)), TestNull(dgFields(1, I).Value, ""))
                TableMapping.alFieldNames.Add(TestNull(dgFields(1, I).Value, "(None)"))
            Next


            'Load station and parameter lists
            Dim clb As CheckedListBox

            ' A typed station wins and is stored as the only entry. Otherwise checked items are
            ' stored only when not all are checked, so an empty list means all stations. With 5
            ' stations and all 5 checked the list stays empty; with 3 checked it holds those 3.
            ' FillStationGrid reads an empty list back as everything checked.
            TableMapping.alSelectedStations.Clear()
            clb = lstStations
            If txtStations.Text <> "" Then
                TableMapping.alSelectedStations.Add(txtStations.Text)
            ElseIf clb.CheckedItems.Count <> clb.Items.Count Then
                For I As Integer = 0 To clb.CheckedItems.Count - 1
                    TableMapping.alSelectedStations.Add(clb.CheckedItems(I))
                Next I
            End If
            clb = Nothing

            ' Same rule as stations: typed text, else the checked subset, else an empty list
            ' meaning all parameters.
            TableMapping.alSelectedParameters.Clear()
            clb = lstPCodes
            If txtPCodes.Text <> "" Then
                TableMapping.alSelectedParameters.Add(txtPCodes.Text)
            ElseIf clb.CheckedItems.Count <> clb.Items.Count Then
                For I As Integer = 0 To clb.CheckedItems.Count - 1
                    TableMapping.alSelectedParameters.Add(clb.CheckedItems(I))
                Next I
            End If
            clb = Nothing

            'Load dates
            TableMapping.MinDate = dtMinDate.Value
            TableMapping.MaxDate = dtMaxDate.Value
            ' The bypass flag is saved in file mode too. There chkBypassMapping is not shown, and
            ' the Load handler only sets its Checked state for database mode.
            TableMapping.BypassMapping = chkBypassMapping.Checked

            'Save permanent flag
            If Me.chkPermanent.Visible Then SaveSetting("EXTDATA", Me.Name, "Permanent", CStr(chkPermanent.Checked))

            'Get the connection name if necessary
            If TableConnectionName = "" Then
                ' Cancelling the prompt or entering nothing returns "". In that case the handler
                ' returns before saving and the dialog stays open with the mapping half-updated in
                ' memory.
                Dim TempName As String = InputBox("Enter the name that will be used to identify the new table connection:", "New Table Connection", cboTableName.Text)
                If TempName = "" Then Return
                TableConnectionName = TempName
            End If

            'Save stuff
            IniFile.TableMappingInfo(ConnectionName, TableConnectionName) = TableMapping
            ' The mapping is placed into the ini object under connection and name before Save
            ' writes the file, so a repeated name replaces the earlier mapping.
            IniFile.Save()

            'Close form
            Me.DialogResult() = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            'Bug:638 Unhandled Exceptions
            ErrorMsg("", ex)
        End Try


    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult() = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs after both OK and Cancel. It stores one Val-converted check state per lstPCodes item,
    ''' separated by spaces, under the "lstParameters" key.
    ''' </summary>
    Private Sub frmOpenDataFile_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'Save relevant settings
        Dim str As String = ""
        For I As Integer = 0 To lstPCodes.Items.Count - 1
            str &= Val(lstPCodes.GetItemChecked(I)) & " "
        Next I
        SaveSetting("EXTDATA", Me.Name, "lstParameters", str)

    End Sub

    ''' <summary>
    ''' The order matters here. The grid and the WRDB field list must exist before the combo is
    ''' filled, because the database branch appends extra rows. The mapping must be loaded before
    ''' FillGrids reads its saved field names and selections.
    ''' </summary>
    Private Sub frmOpenDataFile_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim TableName As String

        Try

            'Standard WRDB grid
            dgvFields = New DGVEditor(dgFields)
            ' Two column captions: the WRDB field name, and the source column it maps to.
            dgvFields.SetHeadings("WRDB Field~Data Column", False, 0, False)
            dgvFields.DataGridView.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgvFields.DataGridView.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            dgvFields.DataGridView.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgvFields.DataGridView.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            'Standard WRDB fields
            alWRDBFields.AddRange(New String() {"Station_ID", "PCode", "Date_Time", "Result", _
                                              "RCode", "CCode", "Agency", "LEW_Pct", "Depth_M"})


            'Fill the Columns list based on the WRDB product
            With cboTableName
                ' In file mode the combo is shown only for Text, DAT and dBase sources; other file
                ' types hide it, and FillGrids then skips the table switch. For a DAT file with
                ' tables A and B, A is selected first.
                Select Case DataType
                    Case enumDataType.WRDBDataSource
                        Select Case DataSource.DataType
                            Case clsData.enumDataType.Text, clsData.enumDataType.DAT, clsData.enumDataType.dBase
                                .Items.AddRange(DataSource.TableNames.ToArray)
                                If .Items.Count > 0 Then .SelectedIndex = 0
                                lblTableName.Visible = True
                                .Visible = True
                                Select Case DataSource.DataType
                                    Case clsData.enumDataType.Text, clsData.enumDataType.dBase
                                        lblTableName.Text = "Select Dataset:"
                                        ' "(All)" is appended after index 0 was already chosen, so
                                        ' the first dataset stays selected. FillGrids treats
                                        ' "(All)" as a request to do nothing.
                                        .Items.Add("(All)")
                                    Case clsData.enumDataType.DAT
                                        lblTableName.Text = "Select Table:"
                                End Select
                            Case Else
                                lblTableName.Visible = False
                                .Visible = False
                        End Select

                    ' Database mode always shows the combo and the preview button. For the two
                    ' DBQD provider types, four extra date and time rows are appended, making 13
                    ' grid rows instead of 9.
                    Case enumDataType.Database
                        Select Case DB.DatabaseType
                            Case clsDB.enumDBType.Access_DBQD, clsDB.enumDBType.MSSQL_DBQD
                                'Add the FieldList to the WRDB fields list expected
                                alWRDBFields.AddRange(New String() {"Date", "Year_Month (YYYYMM)", "Day", "Time (HH:MM)"})
                        End Select
                        ' Tables are listed first, then views, all in one combo, so a view can be
                        ' mapped like a table.
                        For Each TableName In DB.GetTableList
                            .Items.Add(TableName)
                        Next TableName
                        For Each TableName In DB.GetViewList
                            .Items.Add(TableName)
                        Next TableName
                        lblTableName.Visible = True
                        .Visible = True
                        lblTableName.Text = "Select Table:"
                        btnViewTable.Visible = True
                End Select
            End With

            'Get the tableMapping object
            If IniFile.GetConnectionNames.Contains(ConnectionName) AndAlso _
                IniFile.GetMappingTables(ConnectionName).Contains(TableConnectionName) Then

                ' An existing mapping is reloaded. The bypass checkbox is shown and honoured only
                ' for databases, so a stored bypass flag has no effect on file sources.
                TableMapping = IniFile.TableMappingInfo(ConnectionName, TableConnectionName)
                Me.cboTableName.Text = TableMapping.TableName
                chkBypassMapping.Visible = Me.DataType = enumDataType.Database
                chkBypassMapping.Checked = ((Me.DataType = enumDataType.Database) And TableMapping.BypassMapping)

            Else
                ' No saved entry was found, so a fresh mapping is named after TableConnectionName,
                ' which may be empty at this point.
                TableMapping = New clsTableMapping(TableConnectionName)
            End If

            'Fill the grids based on TableMapping
            FillGrids()
            ' With no stored setting, the default string "False" leaves the box unchecked.
            chkPermanent.Checked = CBool(GetSetting("EXTDATA", Me.Name, "Permanent", CStr(False)))

            'Select last table name
            If Me.TableConnectionName = "" Then
                ' Setting the combo from code does not raise SelectionChangeCommitted, so these
                ' assignments do not re-run FillGrids and the grid stays as just built.
                cboTableName.SelectedIndex = -1
            ElseIf Me.TableConnectionName = "" Then
                cboTableName.SelectedIndex = -1
            Else
                ' The saved table is restored only when it is still offered by the source.
                TableName = IniFile.TableMappingInfo(ConnectionName, TableConnectionName).TableName
                If cboTableName.Items.Contains(TableName) Then cboTableName.Text = TableName
            End If

            'Set up okButton
            UpdateOKButton()


            'Name the Form
            Select Case Me.DataType
                Case enumDataType.WRDBDataSource
                    Me.Text = "Open Data File - " & System.IO.Path.GetFileName(Me.DataSource.FileName)
                Case enumDataType.Database
                    ' For connection Conn1 and mapping Table1 the caption ends with
                    ' "Conn1:Table1". For a new mapping it ends with just the connection name.
                    Me.Text = "Open External Database - " & Me.ConnectionName & _
                        CType(IIf(Me.TableConnectionName = "", "", ":" & Me.TableConnectionName), String)
            End Select


        Catch ex As Exception
            'Bug:638 Unhandled Exceptions
            ErrorMsg("", ex)
        End Try

    End Sub

    'Fill the DGV grids with the mapping information
    Private Sub FillGrids()
        Dim fieldName As String
        Dim WRDBField As String

        ' Rebuilds the field grid for the selected table, then refreshes the station and parameter
        ' lists and the dates. Saved choices in TableMapping are applied over the automatic
        ' matches.
        Try

            'Update progress
            WriteProgress("Querying table...")

            'Select the table
            If cboTableName.Visible Then
                ' Returning here leaves the previous grid rows untouched. The Finally block still
                ' hides the progress label.
                If cboTableName.Text = "(All)" Then Return
                'Get the new Data Table
                If Me.DataType = enumDataType.WRDBDataSource Then
                    ' The active table is switched before FieldNames, StationIDs and PCodes are
                    ' read below.
                    Me.DataSource.ActiveTable = cboTableName.Text
                End If
            End If

            'Fill the fields and add the data file columns
            With dgvFields
                ' SourceFields always starts with "(None)", so every row can be left unmapped.
                .DataGridView.Rows.Clear()
                Dim SourceFields As New List(Of String)
                SourceFields.Add("(None)")

                Select Case Me.DataType
                    Case enumDataType.WRDBDataSource
                        'Add the standard fields
                        Select Case DataSource.DataType
                            ' For these source types column 1 is never turned into a drop-down.
                            ' Each row gets its fixed value from arStandardFields and the column
                            ' is read-only.
                            Case clsData.enumDataType.None, clsData.enumDataType.Text, clsData.enumDataType.dBase, clsData.enumDataType.DBF, clsData.enumDataType.SqlDB, clsData.enumDataType.Project
                                'Do nothing
                            Case Else
                                SourceFields.AddRange(Me.DataSource.FieldNames.ToArray)
                                .SetColumnFormat(DGVEditor.enumColumnTypes.ComboBox, 1, SourceFields)
                        End Select

                        'Fill
                        For I As Integer = 0 To alWRDBFields.Count - 1
                            Select Case Me.DataSource.DataType
                                Case clsData.enumDataType.None, clsData.enumDataType.Text, clsData.enumDataType.dBase, clsData.enumDataType.DBF, clsData.enumDataType.SqlDB, clsData.enumDataType.Project
                                    'Add one item
                                    .AddRowItems(alWRDBFields(I), arStandardFields(I))
                                    .ReadOnlyColumn(1) = True
                                    lblFields.Text = "Fields are hardwired for this datasource type:"
                                Case Else
                                    'Add one item
                                    .AddRowItems(alWRDBFields(I), "(None)")
                                    'Look for last file mapping
                                    For Each fieldName In Me.DataSource.FieldNames
                                        ' The remembered mapping is kept per file extension: a
                                        ' .csv file reads section "Column_Mapping_.CSV", keyed by
                                        ' WRDB field, defaulting to the field's own name. A
                                        ' remembered match sets the cell but keeps scanning; a
                                        ' case-insensitive name match sets it and stops. With
                                        ' fields [SiteCode, Station_ID] and a remembered SiteCode,
                                        ' the later Station_ID overwrites it.
                                        If String.Equals(fieldName, GetSetting("EXTDATA", "Column_Mapping_" & System.IO.Path.GetExtension(Me.DataSource.FileName).ToUpper, CStr(alWRDBFields(I)), CStr(alWRDBFields(I))), StringComparison.OrdinalIgnoreCase) Then
                                            .DataGridView.Item(1, I).Value = fieldName
                                        ElseIf String.Equals(CStr(alWRDBFields(I)), fieldName, StringComparison.OrdinalIgnoreCase) Then
                                            .DataGridView.Item(1, I).Value = fieldName
                                            Exit For
                                        End If
                                    Next fieldName
                            End Select
                        Next I

                        'Fill the stations and parameters
                        FillStationGrid()
                        FillPCodeGrid()

                        'Set Date Range
                        Me.btnSelectAllDates.PerformClick()

                    Case enumDataType.Database
                        'Add the standard fields
                        If Me.cboTableName.SelectedIndex <> -1 Then
                            ' Brackets are stripped so that column names can be compared with the
                            ' upper-cased WRDB names in the loop below.
                            For Each fieldName In Me.DB.GetColumnList(Me.cboTableName.Text)
                                SourceFields.Add(DB.RemoveBrackets(fieldName))
                            Next fieldName
                        End If
                        .SetColumnFormat(DGVEditor.enumColumnTypes.ComboBox, 1, SourceFields)

                        'Fill
                        If Me.cboTableName.SelectedIndex = -1 Then Exit Sub
                        ' With no table selected the grid stays empty and the date pickers are
                        ' left as they were, because Exit Sub skips the date code below.
                        For I As Integer = 0 To alWRDBFields.Count - 1
                            'Fill
                            WRDBField = CStr(IIf(SourceFields.Contains(alWRDBFields(I).ToUpper), alWRDBFields(I).ToUpper, "(None)"))
                            ' The automatic match is case-sensitive after upper-casing the WRDB
                            ' name. A column named STATION_ID is matched, but one named Station_ID
                            ' is not, and that row gets "(None)".
                            .AddRowItems(alWRDBFields(I), WRDBField)

                            ' When row 0 or row 1 has no matching column and exactly one value was
                            ' saved, that value goes into the text box as a fixed station or
                            ' parameter.
                            If I = 0 AndAlso WRDBField = "(None)" AndAlso TableMapping.alSelectedStations.Count = 1 Then txtStations.Text = TableMapping.alSelectedStations(0)
                            If I = 1 AndAlso WRDBField = "(None)" AndAlso TableMapping.alSelectedParameters.Count = 1 Then txtPCodes.Text = TableMapping.alSelectedParameters(0)

                            If TableMapping.alFieldNames IsNot Nothing Then
                                ' Saved values override the automatic match by row index. Rows
                                ' beyond the saved count keep the automatic value, for example
                                ' rows 9 to 12 when 9 names were saved and 13 rows exist.
                                If I <= TableMapping.alFieldNames.Count - 1 Then .DataGridView.Item(1, I).Value = TableMapping.alFieldNames(I)
                            End If

                        Next I

                        'Fill the stations and parameters
                        FillStationGrid()
                        FillPCodeGrid()

                End Select

                'Now fill the dates
                dtMinDate.Value = CDate(IIf(TableMapping.MinDate = Nothing, dtMinDate.MinDate, TableMapping.MinDate))
                ' Saved dates replace the full range set just above. A MinDate of Nothing
                ' (Date.MinValue) or a MaxDate of Date.MaxValue shows as a picker limit instead.
                dtMaxDate.Value = CDate(IIf(TableMapping.MaxDate = Date.MaxValue, dtMinDate.MaxDate, TableMapping.MaxDate))

            End With
        Catch ex As Exception
            'Bug:638 Unhandled Exceptions
            ErrorMsg("", ex)
        Finally
            ' Runs even after the early returns above, so the progress label never stays visible.
            WriteProgress()
        End Try

    End Sub

    'Fill the Station Grid
    Private Sub FillStationGrid()
        ' In database mode the cached alAvailStations list is queried only when empty. It is
        ' cleared on a table change or a Station_ID column edit, which avoids repeating slow
        ' queries. In file mode the list is always re-read from the source.
        Dim xfield As String
        Dim I As Integer

        'Fill the stations and parameters
        If Me.DataType = enumDataType.Database Then
            'This approach works better for databases with long query times
            If Me.TableMapping.alAvailStations.Count = 0 Then UpdateStationsList()
            Me.lstStations.Items.Clear()
            Me.lstStations.Items.AddRange(Me.TableMapping.alAvailStations.ToArray)
        Else
            UpdateStationsList()
        End If

        For I = 0 To Me.lstStations.Items.Count - 1
            ' An empty saved selection checks every station; otherwise only saved stations are
            ' checked. Items are never unchecked here.
            If Me.TableMapping.alSelectedStations.Count = 0 Or Me.TableMapping.alSelectedStations.Contains(Me.lstStations.Items(I)) Then Me.lstStations.SetItemChecked(I, True)
        Next I

        'Show or hide these selectors
        xfield = TestNull(dgFields(1, 0).Value, "")
        ' "(None)" in row 0 means there is no station column, so the user types one station ID
        ' instead. A blank cell does not count as "(None)" and keeps the list. Clearing the text
        ' box when the list is shown matters because btnOK prefers typed text over checked items.
        If xfield = "(None)" Then
            lstStations.Visible = False
            btnSelectAllStations.Visible = False
            btnSelectNoneStations.Visible = False
            btnRefreshStations.Visible = False
            lblStations.Visible = True
            txtStations.Visible = True
        Else
            lstStations.Visible = True
            btnSelectAllStations.Visible = True
            btnSelectNoneStations.Visible = True
            btnRefreshStations.Visible = True
            lblStations.Visible = False
            txtStations.Visible = False
            txtStations.Text = ""
        End If

        UpdateOKButton()
    End Sub

    ''' <summary>
    ''' Works like FillStationGrid but for parameters. It reads grid row 1 and uses the cached
    ''' alAvailParameters list in database mode.
    ''' </summary>
    Private Sub FillPCodeGrid()
        Dim xfield As String
        Dim I As Integer

        'Fill the stations and parameters
        If Me.DataType = enumDataType.Database Then
            'This approach works better for databases with long query times
            If Me.TableMapping.alAvailParameters.Count = 0 Then UpdatePCodeList()
            Me.lstPCodes.Items.Clear()
            Me.lstPCodes.Items.AddRange(Me.TableMapping.alAvailParameters.ToArray)
        Else
            UpdatePCodeList()
        End If

        For I = 0 To Me.lstPCodes.Items.Count - 1
            If Me.TableMapping.alSelectedParameters.Count = 0 Or Me.TableMapping.alSelectedParameters.Contains(Me.lstPCodes.Items(I)) Then Me.lstPCodes.SetItemChecked(I, True)
        Next I

        'Show or hide these selectors
        xfield = TestNull(dgFields(1, 1).Value, "")
        If xfield = "(None)" Then
            lstPCodes.Visible = False
            btnSelectAllPCodes.Visible = False
            btnSelectNonePCodes.Visible = False
            btnRefreshPCodes.Visible = False
            lblPCodes.Visible = True
            txtPCodes.Visible = True
        Else
            lstPCodes.Visible = True
            btnSelectAllPCodes.Visible = True
            btnSelectNonePCodes.Visible = True
            btnRefreshPCodes.Visible = True
            lblPCodes.Visible = False
            txtPCodes.Visible = False
            txtPCodes.Text = ""
        End If

        UpdateOKButton()
    End Sub

    'Fill and update the Stations List
    Private Sub UpdateStationsList()
        Dim xfield As String
        Dim tabs As TabControl.TabPageCollection

        'Fill the stations and parameters
        Try
            WriteProgress("Acquiring unique stations from external table...")
            tabs = Me.TabControl1.TabPages
            Select Case Me.DataType
                Case enumDataType.WRDBDataSource
                    If Me.DataSource.StationIDs.Count = 0 Then
                        If tabs.Contains(tpStations) Then tabs.Remove(tpStations)
                    Else
                        If Not tabs.Contains(tpStations) Then tabs.Add(tpStations)
                        Me.lstStations.Items.Clear()
                        Me.lstStations.Items.AddRange(Me.DataSource.StationIDs.ToArray)
                    End If
                    Me.TableMapping.alAvailStations.Clear()
                    Me.TableMapping.alAvailStations.AddRange(Me.DataSource.StationIDs.ToArray)

                Case enumDataType.Database
                    If Not tabs.Contains(tpStations) Then tabs.Add(tpStations)
                    xfield = TestNull(dgFields(1, 0).Value, "")
                    If xfield <> "(None)" AndAlso Me.DB.GetColumnList((cboTableName.Text)).Contains(xfield) Then
                        Me.TableMapping.alAvailStations.Clear()
                        Me.TableMapping.alAvailStations.AddRange(Me.DB.GetRecordList(cboTableName.Text, xfield, "").ToArray)
                    End If
            End Select
            tabs = Nothing

        Catch ex As Exception
            'Bug:638 Unhandled Exceptions
            ErrorMsg("", ex)
        Finally
            WriteProgress()
        End Try

    End Sub

    ''' <summary>
    ''' Works like UpdateStationsList for parameters, using grid row 1 and the Parameters tab.
    ''' </summary>
    Private Sub UpdatePCodeList()
        Dim xfield As String
        Dim tabs As TabControl.TabPageCollection

        'Fill the stations and parameters
        Try
            WriteProgress("Acquiring unique parameters from external table...")
            tabs = Me.TabControl1.TabPages
            Select Case Me.DataType
                Case enumDataType.WRDBDataSource
                    If Me.DataSource.PCodes.Count = 0 Then
                        If tabs.Contains(tpPCodes) Then tabs.Remove(tpPCodes)
                    Else
                        If Not tabs.Contains(tpPCodes) Then tabs.Add(tpPCodes)
                        Me.lstPCodes.Items.Clear()
                        Me.lstPCodes.Items.AddRange(Me.DataSource.PCodes.ToArray)
                    End If
                    Me.TableMapping.alAvailParameters.Clear()
                    Me.TableMapping.alAvailParameters.AddRange(Me.DataSource.PCodes.ToArray)

                Case enumDataType.Database
                    If Not tabs.Contains(tpPCodes) Then tabs.Add(tpPCodes)
                    xfield = TestNull(dgFields(1, 1).Value, "")
                    If xfield <> "(None)" AndAlso Me.DB.GetColumnList((cboTableName.Text)).Contains(xfield) Then
                        Me.TableMapping.alAvailParameters.Clear()
                        Me.TableMapping.alAvailParameters.AddRange(Me.DB.GetRecordList(cboTableName.Text, xfield, "").ToArray)
                    End If
            End Select
            tabs = Nothing

        Catch ex As Exception
            'Bug:638 Unhandled Exceptions
            ErrorMsg("", ex)
        Finally
            WriteProgress()
        End Try


    End Sub

    'Fill dgFields if the table has changed
    Private Sub cboTableName_SelectedIndexCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cboTableName.SelectionChangeCommitted
        ' Clears both caches before FillGrids so the station and parameter lists are queried from
        ' the new table, not reused from the old one.
        Dim FieldList As List(Of String)
        Dim bAllFieldsPresent As Boolean
        Dim I As Integer

        'Remove existing station and parameter lists
        Me.TableMapping.alAvailStations.Clear()
        Me.TableMapping.alAvailParameters.Clear()

        'Clear out both grids
        FillGrids()

        'If this is an external database, see if the new table has all the predefined columns
        If Me.DataType = enumDataType.Database Then
            'Get the list of fields
            FieldList = Me.DB.GetColumnList(Me.cboTableName.Text)
            bAllFieldsPresent = True
            ' Only the first four standard fields are tested, in upper case, either plain or in
            ' brackets. A table with STATION_ID, PCODE, DATE_TIME and RESULT passes; lower-case
            ' names do not.
            For I = 0 To 3
                If Not (FieldList.Contains(arStandardFields(I).ToUpper) Or FieldList.Contains("[" & arStandardFields(I).ToUpper & "]")) Then
                    bAllFieldsPresent = False
                End If
            Next I
            ' AndAlso ensures the question is asked only when all four columns were found.
            If bAllFieldsPresent AndAlso _
                WarningMsg("All standard WRDB fields were found in the external table or view; for the best performance, do you want to bypass field mapping at this time?", "", Nothing, False, "WRDB Warning") = Windows.Forms.DialogResult.OK Then
                ' Setting the box raises CheckedChanged, which disables the tabs and hides the
                ' grid.
                chkBypassMapping.Checked = True
            End If

            'Update the okButton
            UpdateOKButton()

        End If

    End Sub

    'Make this function a toggle of all items
    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        ' The menu is shared by both checked lists, and SourceControl tells which list it was
        ' opened on. The Check All item checks everything; any other item unchecks everything.
        Dim clb As CheckedListBox
        clb = CType(CType(sender, ContextMenuStrip).SourceControl, CheckedListBox)
        For I As Integer = 0 To clb.Items.Count - 1
            clb.SetItemChecked(I, e.ClickedItem Is CheckAllToolStripMenuItem)
        Next I
        clb = Nothing
        UpdateOKButton()
    End Sub

    Private Sub lst_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStations.SelectedValueChanged, lstPCodes.SelectedValueChanged, txtStations.TextChanged, txtPCodes.TextChanged
        UpdateOKButton()
    End Sub

    Private Sub UpdateOKButton()
        Dim b As Button = Me.btnOK
        ' OK is enabled when only one tab page is left or mapping is bypassed. Otherwise it needs
        ' a station and a parameter, each either checked or typed. For example, with two stations
        ' checked but no parameter checked or typed, OK stays disabled.
        b.Enabled = CBool(IIf(Me.TabControl1.TabPages.Count = 1 OrElse Me.chkBypassMapping.Checked, True, _
            CBool(IIf((lstStations.CheckedItems.Count > 0 Or Me.txtStations.Text <> "") And (Me.lstPCodes.CheckedItems.Count > 0 Or Me.txtPCodes.Text <> ""), True, False))))
    End Sub

    ''' <summary>
    ''' Records only which list needs rebuilding, comparing the row's WRDB name in column 0.
    ''' </summary>
    Private Sub dgFields_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgFields.CellEndEdit
        'Figure out what field was changed
        If Me.dgFields(0, e.RowIndex).Value = "Station_ID" Then
            Me.StationFieldUpdated = True
        ElseIf Me.dgFields(0, e.RowIndex).Value = "PCode" Then
            Me.PCodeFieldUpdated = True
        End If
    End Sub

    ''' <summary>
    ''' Clearing the cache first makes FillStationGrid and FillPCodeGrid query again using the newly
    ''' chosen column in database mode.
    ''' </summary>
    Private Sub dgFields_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgFields.Validated
        'Update lists if necessary
        If Me.StationFieldUpdated Then
            If Me.TableMapping IsNot Nothing Then Me.TableMapping.alAvailStations.Clear()
            FillStationGrid()
            Me.StationFieldUpdated = False
        End If
        If Me.PCodeFieldUpdated Then
            If Me.TableMapping IsNot Nothing Then Me.TableMapping.alAvailParameters.Clear()
            FillPCodeGrid()
            Me.PCodeFieldUpdated = False
        End If
    End Sub

    ''' <summary>
    ''' A single handler serves all four buttons, and the sender decides both the target list and
    ''' whether items are checked or unchecked.
    ''' </summary>
    Private Sub btnSelectAllStations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAllStations.Click, btnSelectNoneStations.Click, btnSelectAllPCodes.Click, btnSelectNonePCodes.Click
        Dim clb As CheckedListBox
        If sender Is Me.btnSelectAllStations Or sender Is Me.btnSelectNoneStations Then
            clb = Me.lstStations
        Else
            clb = Me.lstPCodes
        End If
        With clb
            For I As Integer = 0 To .Items.Count - 1
                .SetItemChecked(I, sender Is Me.btnSelectAllStations Or sender Is Me.btnSelectAllPCodes)
            Next I
        End With
        UpdateOKButton()

    End Sub

    ''' <summary>
    ''' Sets both pickers to their limits, which FillGrids treats as no date filter.
    ''' </summary>
    Private Sub btnSelectAllDates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAllDates.Click
        dtMinDate.Value = dtMinDate.MinDate
        dtMaxDate.Value = dtMaxDate.MaxDate

    End Sub

    ''' <summary>
    ''' In file mode FillStationGrid calls UpdateStationsList again, so the source is read twice. In
    ''' database mode the cache just filled is reused.
    ''' </summary>
    Private Sub btnRefreshStations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshStations.Click
        UpdateStationsList()
        FillStationGrid()
    End Sub


    Private Sub btnRefreshPCodes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefreshPCodes.Click
        UpdatePCodeList()
        FillPCodeGrid()
    End Sub


    ''' <summary>
    ''' An empty text hides the label, which is how every Finally block clears it.
    ''' </summary>
    Private Sub WriteProgress(Optional ByVal StatusText As String = "")
        If StatusText = "" Then
            lblProgress.Visible = False
        Else
            lblProgress.Text = StatusText
            lblProgress.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Bypass hides the grid and locks the tabs. Unchecking returns to the first tab before
    ''' re-enabling, and the OK rule then changes.
    ''' </summary>
    Private Sub chkBypassMapping_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkBypassMapping.CheckedChanged
        Dim t As TabControl = Me.TabControl1
        If chkBypassMapping.Checked Then
            t.Enabled = False
            dgFields.Visible = False
        Else
            t.SelectedIndex = 0
            t.Enabled = True
            dgFields.Visible = True
        End If
        t = Nothing
        UpdateOKButton()

    End Sub

    ''' <summary>
    ''' Shows at most 5000 rows of the selected table in a modal viewer. The row limit is written in
    ''' each provider's own SQL form.
    ''' </summary>
    Private Sub btnViewTable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnViewTable.Click
        Dim TableName As String = Me.cboTableName.Text
        Dim dt As DataTable = Nothing
        Dim RowCount As Integer = Me.DB.GetRecordCount(TableName, 10)
        Dim strSQL As String

        WriteProgress(String.Format("Getting data for {0}", TableName))

        Dim DataViewer As New frmTableViewer
        With DataViewer.dgTable
            .DefaultCellStyle.NullValue = "<Null>"

            'Add to the data grid
            Select Case DB.DatabaseType
                Case clsDB.enumDBType.FireBirdSQL, clsDB.enumDBType.InterBase
                    strSQL = String.Format("SELECT FIRST {1} * from {0}", DB.FullTableName(TableName), 5000)
                Case clsDB.enumDBType.MySQL, clsDB.enumDBType.SQLite
                    strSQL = String.Format("SELECT * from {0} LIMIT {1}", DB.FullTableName(TableName), 5000)
                Case clsDB.enumDBType.Oracle
                    ' For Oracle this gives "SELECT * from T WHERE CAST(ROWNUM AS INTEGER)<=5000"
                    ' for the full table name T.
                    strSQL = String.Format("SELECT * from {0} WHERE CAST(ROWNUM AS INTEGER)<={1}", DB.FullTableName(TableName), 5000)
                Case Else
                    strSQL = String.Format("SELECT TOP {1} * from {0}", DB.FullTableName(TableName), 5000)
            End Select
            DB.AddTable(dt, strSQL)
            .DataSource = dt

            ' An Object_Value column, when present, is hidden in the preview.
            If .Columns.Contains("Object_Value") Then .Columns("Object_Value").Visible = False
            .AutoSize = True

        End With
        ' For a table with 12000 rows the caption reads "First 5000 of 12000 records"; for 300
        ' rows, "First 300 of 300 records".
        DataViewer.Text = String.Format("WRDB Table Viewer: {0} (First {1} of {2} records)", TableName, Min(RowCount, 5000), RowCount)
        WriteProgress()
        ' The viewer is modal, so it and the table are disposed only after the user closes it.
        DataViewer.ShowDialog(Me)
        DataViewer.Dispose()

        dt.Dispose()
        DataViewer = Nothing
    End Sub
End Class
