' Pulls water-quality records from an external database connection or from a WRDB data-file source
' into a WRDB project table, or links to them through a SQL Server view. A caller builds the
' object with one of three constructors, optionally runs one of the dialog methods to choose the
' connection, table or dataset, and then calls GetData. GetData asks GetSQLType which strategy
' applies and branches on it: importing rows read through BuildSQL's query, reading the data
' source record by record, creating a view, or pointing at the external table directly. Progress
' is reported through the Progress event, and CancelProgress sets a flag that the reading loops
' check between records.
Imports System.Windows.Forms
Imports WRDB.Project
Imports WRDB.DBProviders
Imports WRDB.DataSource

Public Class clsExternalData
    ''' <summary>
    ''' Raised during GetData. While reading, the value is -1 with a maximum of 100 and only the
    ''' text changes; the last event raised always carries 100 of 100 with empty text. DB is Nothing
    ''' when the import comes from a data source, because no external connection is opened then.
    ''' </summary>
    Public Event Progress(ByRef DB As clsDB, ByVal Value As Integer, ByVal MaxValue As Integer, ByVal ProgressText As String)
    ''' <summary>
    ''' Key into the ini file's connection list; it selects the connection info and, together with
    ''' TableConnectionName, the table mapping used by every method below.
    ''' </summary>
    Public Property ConnectionName As String
    Public Property TableConnectionName As String
    ''' <summary>
    ''' When True, GetData writes to a table without the temporary data prefix, asks before
    ''' overwriting, and GetSQLType never picks a view while mapping is in use.
    ''' </summary>
    Public Property CreatePermanent As Boolean

    ''' <summary>
    ''' Only sets the flag; the import loops in GetData check it after each record and then cancel
    ''' the table's transaction and return False.
    ''' </summary>
    Public Sub CancelProgress()
        IsCancelled = True
    End Sub

    Private IniFile As clsWRDBIniFile
    Private ActiveProject As clsProject = Nothing
    Private ActiveDataSource As clsData = Nothing

    ''' <summary>
    ''' Reset to False by GetData just before reading starts, so a cancel requested before that
    ''' point does not stop the next import.
    ''' </summary>
    Private IsCancelled As Boolean = False
    ''' <summary>
    ''' Dataset name chosen in ShowTableMapping; the text "(All)" makes GetData import every table
    ''' the data source lists.
    ''' </summary>
    Private SelectedDataset As String = ""

    ''' <summary>
    ''' Project-only form: ConnectionName and TableConnectionName must be set afterwards, normally
    ''' by ShowSelectTable, before GetSQLType, BuildSQL or GetData can look up the mapping.
    ''' </summary>
    Public Sub New(ByRef WRDBIniFile As clsWRDBIniFile, ByRef Project As clsProject)
        IniFile = WRDBIniFile
        ActiveProject = Project
    End Sub

    ''' <summary>
    ''' Form for a connection and table already chosen, so no dialog is needed before GetData.
    ''' </summary>
    Public Sub New(ByRef WRDBIniFile As clsWRDBIniFile, ByVal Project As clsProject, ByVal ExistingConnectionName As String, ByVal ExistingTableConnection As String, Optional CreatePermanentTable As Boolean = False)
        IniFile = WRDBIniFile
        ActiveProject = Project
        ConnectionName = ExistingConnectionName
        TableConnectionName = ExistingTableConnection
        CreatePermanent = CreatePermanentTable
    End Sub

    ''' <summary>
    ''' Data-source form: because ActiveDataSource is set, GetSQLType always returns
    ''' ImportDatasource, and the mapping is looked up under the fixed connection name "DataFiles".
    ''' </summary>
    Public Sub New(ByRef WRDBIniFile As clsWRDBIniFile, ByVal Project As clsProject, ByVal DataSource As clsData, ByVal CreatePermanentTable As Boolean)
        IniFile = WRDBIniFile
        ActiveProject = Project
        ActiveDataSource = DataSource
        CreatePermanent = CreatePermanentTable
        ConnectionName = "DataFiles"
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog closes with OK; only then are the chosen connection, table
    ''' and permanent flag copied into this object, so a cancel leaves the earlier values in place.
    ''' </summary>
    Public Function ShowSelectTable(ByVal Owner As Windows.Forms.Form, ByVal ShowCreatePermanent As Boolean) As Boolean
        Using frm As New frmConnect(IniFile, Me)
            With frm
                .Text = "Open External Table"
                .chkPermanent.Visible = ShowCreatePermanent
                If .ShowDialog(Owner) = DialogResult.OK Then
                    ConnectionName = .cboConnectionName.Text
                    TableConnectionName = .cboTables.Text
                    Me.CreatePermanent = .chkPermanent.Checked
                    Return True
                Else
                    Return False
                End If
            End With
        End Using
    End Function

    ''' <summary>
    ''' Needs ActiveDataSource, because the mapping key is taken from its file name. For example, a
    ''' source file "folder\samples.csv" gives TableConnectionName "samples.csv".
    ''' </summary>
    Public Function ShowTableMapping(ByVal Owner As Windows.Forms.Form) As Boolean
        Using frm As New frmTableMapping(IniFile, ActiveDataSource)
            With frm
                .Text = "Open External Data Source"
                .chkBypassMapping.Visible = False
                TableConnectionName = System.IO.Path.GetFileName(ActiveDataSource.FileName)
                ' The dialog receives the key before it is shown, so it edits the mapping stored
                ' under that name.
                .TableConnectionName = TableConnectionName
                If .ShowDialog(Owner) = DialogResult.OK Then
                    ' Only the chosen dataset name is kept; an OK returns True and a cancel
                    ' returns False without changing SelectedDataset.
                    SelectedDataset = .cboTableName.Text
                    Return True
                Else
                    Return False
                End If
            End With
        End Using
    End Function

    ''' <summary>
    ''' Reuses the connect dialog as a plain editor: the permanent check box and Cancel are hidden
    ''' and OK is relabelled Close, so the dialog result is ignored and nothing is copied back.
    ''' </summary>
    Public Sub ShowManageConnections(ByVal Owner As Windows.Forms.Form, Optional ByVal DefaultConnectionName As String = "")
        Using frm As New frmConnect(IniFile, Me)
            With frm
                .Text = "Manage External Connections"
                .chkPermanent.Visible = False
                .btnOK.Text = "Close"
                .btnCancel.Visible = False
                If DefaultConnectionName <> "" Then .cboConnectionName.Text = DefaultConnectionName
                .ShowDialog(Owner)
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Strategy chosen by GetSQLType; GetData and BuildSQL both branch on it, so a new member needs
    ''' a case in each.
    ''' </summary>
    Public Enum enumSQLType
        Direct = 0
        ViewMapped = 1          'CREATE VIEW; SQL Server to SQL Server
        ViewBypass = 2
        Import = 3
        ImportBypass = 4
        ImportDatasource = 5    'Create new table and insert records from a WRDB data source
    End Enum

    ''' <summary>
    ''' Decision order: a data source wins outright; otherwise the mapping's bypass flag and the
    ''' presence of a project decide. A view (ViewMapped) is chosen only when the external
    ''' connection and the project's database are the same type and that type is SSCEServer or
    ''' SQLServer; e.g. a SQLServer connection with a SQLServer project and no permanent table gives
    ''' ViewMapped, while a SQLServer connection with a SQLite project gives Import.
    ''' </summary>
    Public Function GetSQLType() As enumSQLType
        Dim DBType As DBProviders.clsDB.enumDBType
        Dim CIType As DBProviders.clsDB.enumDBType
        ' The mapping is fetched before the data-source test, so ConnectionName and
        ' TableConnectionName must already be set even on the data-source path.
        Dim Mapping As clsTableMapping = IniFile.TableMappingInfo(ConnectionName, TableConnectionName)

        If Not ActiveDataSource Is Nothing Then
            Return enumSQLType.ImportDatasource
        End If

        If Mapping.BypassMapping = False Then
            If Not ActiveProject Is Nothing Then
                If CreatePermanent = True Then
                    Return enumSQLType.Import                    'Can't create views to permanent tables
                Else
                    ' Import is the default result here and is replaced only when the view
                    ' condition below holds.
                    GetSQLType = enumSQLType.Import
                    CIType = IniFile.ConnectionInfo(ConnectionName).DatabaseType
                    Select Case CIType
                        Case clsDB.enumDBType.SSCEServer, clsDB.enumDBType.SQLServer
                            If ActiveProject.DB.DatabaseType = CIType Then
                                Return enumSQLType.ViewMapped
                            End If
                    End Select
                    Return GetSQLType
                End If
            Else
                'No active project
                'We could create a view to a new project, but this would require the user to set up the connection twice
                Return enumSQLType.Import
            End If
        Else
            If Not ActiveProject Is Nothing Then
                ' With bypassed mapping the columns are read as they stand, so the fallback is
                ' ImportBypass rather than Import.
                GetSQLType = enumSQLType.ImportBypass
                DBType = IniFile.ConnectionInfo(ConnectionName).DatabaseType
                Select Case DBType
                    Case clsDB.enumDBType.SSCEServer, clsDB.enumDBType.SQLServer
                        If ActiveProject.DB.DatabaseType = DBType Then
                            Return enumSQLType.ViewMapped
                        End If
                End Select
                Return GetSQLType
            Else
                ' Without a project and with mapping bypassed, the external table is used in place
                ' through a temporary project (see the Direct case in GetData).
                Return enumSQLType.Direct
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the query for the strategy GetSQLType returns. The inner SELECT renames mapped
    ''' external columns to WRDB field names, casts typed ones with the provider's CastAs, and fills
    ''' unmapped ones with constants or NULL; the outer SELECT then lists OtherFields in a fixed
    ''' order, which GetData relies on when it reads the first nine columns by position. Returns ""
    ''' when the mapping has no field list or when a time is mapped without a date.
    ''' </summary>
    Public Function BuildSQL(ByVal DB As clsDB, ByVal NewTableName As String) As String
        Dim DBName As String = IniFile.ConnectionInfo(ConnectionName).DatabaseName
        Dim Mapping As clsTableMapping = IniFile.TableMappingInfo(ConnectionName, TableConnectionName)
        Dim dctMappedFields As New Dictionary(Of String, String)
        ' Position i here must match position i of the mapping's alFieldNames; slots 9 to 12 are
        ' the date parts that are folded into Date_Time rather than output on their own.
        Dim WRDB_Fields() As String = {"Station_ID", "PCode", "Date_Time", "Result", "RCode", "CCode", "Agency", _
        "LEW_Pct", "Depth_M", "Date", "Year_Month (YYYYMM)", "Day of Month", "Time (HH:MM)", "LCode", "SCode", "QCode", _
        "Validated", "Create_Update", "Track_ID"}
        Dim SelectClause As String
        Dim WhereClause As String
        Dim SQL As String
        Dim OtherFields As String
        Dim fldTime As String
        Dim fldDate As String
        Dim fldYearMonth As String
        Dim fldDay As String
        Dim CastType As clsDB.enumCastType
        Dim StationSQL As String
        Dim ParameterSQL As String
        Dim DateSQL As String

        ' No field list means no mapping has been saved, so there is nothing to select.
        If Mapping.alFieldNames Is Nothing Then Return ""

        SelectClause = ""
        ' "(None)" is the mapping's marker for an unmapped slot, and these start unmapped until
        ' the loop reaches their slots.
        fldDate = "(None)"
        fldYearMonth = "(None)"
        fldDay = "(None)"

        ' The loop runs in index order, so the Date, Year_Month and Day slots (9 to 11) are
        ' recorded before the Time slot (12) needs them; reordering WRDB_Fields would break that
        ' composition.
        For i As Integer = 0 To WRDB_Fields.Length - 1
            ' Slots past the end of a short mapping list are treated as unmapped.
            If i <= Mapping.alFieldNames.Count - 1 AndAlso Mapping.alFieldNames(i) <> "(None)" Then
                CastType = clsDB.enumCastType.None
                Select Case WRDB_Fields(i)
                    Case "Date_Time", "Create_Update"
                        CastType = clsDB.enumCastType.DateTime
                    Case "Result", "LEW_Pct", "Depth_M"
                        CastType = clsDB.enumCastType.Double
                    Case "Validated"
                        CastType = clsDB.enumCastType.Bit
                    Case "Track_ID"
                        CastType = clsDB.enumCastType.Int
                    Case "Date"
                        fldDate = Mapping.alFieldNames(i)
                        ' Date parts are only remembered here; they enter the query solely through
                        ' the Time slot's expression.
                        GoTo SkipToNext
                    Case "Year_Month (YYYYMM)"
                        fldYearMonth = Mapping.alFieldNames(i)
                        GoTo SkipToNext
                    Case "Day of Month"
                        fldDay = Mapping.alFieldNames(i)
                        GoTo SkipToNext
                    Case "Time (HH:MM)"
                        fldTime = Mapping.alFieldNames(i)
                        ' The time must be exactly five characters with numeric hours at positions
                        ' 1 to 2 and minutes at 4 to 5. For "14:05", 14 hours and 5 minutes are
                        ' added to the date built from Year_Month plus Day, which is parsed with
                        ' style 112 (yyyymmdd); any other time text gives NULL.
                        If fldYearMonth <> "(None)" And fldDay <> "(None)" Then
                            'If the day and year and month were also mapped, then concatenate them all together
                            Mapping.alFieldNames(i) = String.Format("CONVERT(DATETIME, CASE WHEN ISNUMERIC(SUBSTRING({0},1,2))=1 AND ISNUMERIC(SUBSTRING({0},4,2))=1 AND LEN({0})=5 AND ISNUMERIC({2})=1 THEN DATEADD(HOUR,  CONVERT(INT,SUBSTRING({0},1,2)), DATEADD(MINUTE,CONVERT(INT,SUBSTRING({0},4,2)), CONVERT(DATETIME,{1}+RIGHT('00'+CONVERT(CHAR(2),{2}),2),112))) ELSE NULL END)", fldTime, fldYearMonth, fldDay)
                        ElseIf fldDate <> "(None)" Then
                            'If the date was also mapped, then concatenate those
                            Mapping.alFieldNames(i) = String.Format("CONVERT(DATETIME, CASE WHEN ISNUMERIC(SUBSTRING({0},1,2))=1 AND ISNUMERIC(SUBSTRING({0},4,2))=1 AND LEN({0})=5 THEN DATEADD(HOUR,  CONVERT(INT,SUBSTRING({0},1,2)), DATEADD(MINUTE,CONVERT(INT,SUBSTRING({0},4,2)), {1})) ELSE {1} END)", fldTime, fldDate)
                        Else
                            'If only the time was mapped from the set, then we can't produce a Date_Time field, so throw a warning
                            WarningMsg("If you select a field for the time, you must also select a field for the date.", "", Nothing, False, "WRDB Warning")
                            Return ""
                        End If
                        ' The composed expression is output as Date_Time (WRDB_Fields(2)), and
                        ' Date_Time is recorded as mapped so the date filter and station checks
                        ' below see it.
                        SelectClause &= String.Format("{0} {1} AS {2}", IIf(SelectClause = "", "", ", "), Mapping.alFieldNames(i), WRDB_Fields(2))
                        dctMappedFields.Add(WRDB_Fields(2), Mapping.alFieldNames(i))
                        GoTo SkipToNext
                End Select
                ' Fields with no cast case above get enumCastType.None and are passed to CastAs
                ' that way.
                SelectClause &= String.Format("{0} {1} AS {2}", IIf(SelectClause = "", "", ", "), DB.CastAs(Mapping.alFieldNames(i), CastType), WRDB_Fields(i))
                dctMappedFields.Add(WRDB_Fields(i), Mapping.alFieldNames(i))
            Else
                ' An unmapped Station_ID or PCode is filled with a constant: the first selected
                ' station or parameter, or an empty string if none is selected, with single quotes
                ' doubled so the literal stays valid SQL.
                If (i = 0 Or i = 1) AndAlso i <= Mapping.alFieldNames.Count - 1 AndAlso Mapping.alFieldNames(i) = "(None)" AndAlso Mapping.BypassMapping = False Then
                    Dim PCode As String = ""
                    If i = 0 AndAlso Mapping.alSelectedStations.Count > 0 Then
                        PCode = Mapping.alSelectedStations(0)
                    ElseIf i = 1 AndAlso Mapping.alSelectedParameters.Count > 0 Then
                        PCode = Mapping.alSelectedParameters(0)
                    End If
                    SelectClause &= String.Format("{0} '{1}' AS {2}", IIf(SelectClause = "", "", ", "), Replace(PCode, "'", "''"), WRDB_Fields(i))
                ElseIf Not ItemIn(i, 2, 9, 10, 11, 12) Then
                    SelectClause &= String.Format("{0} NULL AS {1}", IIf(SelectClause = "", "", ", "), WRDB_Fields(i))
                End If
            End If
SkipToNext:
        Next

        StationSQL = ""
        ' Station filtering is applied only when Station_ID comes from a real column; a constant
        ' station needs no filter.
        If dctMappedFields.ContainsKey(WRDB_Fields(0)) AndAlso Mapping.alSelectedStations.Count > 0 Then
            For i As Integer = 0 To Mapping.alSelectedStations.Count - 1
                ' Each station becomes a quoted literal with embedded quotes doubled, e.g.
                ' stations A and O'B give 'A','O''B'.
                StationSQL &= IIf(StationSQL = "", "", ",") & "'" & Replace(CStr(Mapping.alSelectedStations(i)), "'", "''") & "'"
            Next
            StationSQL = String.Format("Dta.{0} IN ({1})", WRDB_Fields(0), StationSQL)
        End If

        ParameterSQL = ""
        If dctMappedFields.ContainsKey(WRDB_Fields(1)) AndAlso Mapping.alSelectedParameters.Count > 0 Then
            For i As Integer = 0 To Mapping.alSelectedParameters.Count - 1
                ParameterSQL &= IIf(ParameterSQL = "", "", ",") & "'" & Replace(CStr(Mapping.alSelectedParameters(i)), "'", "''") & "'"
            Next
            ParameterSQL = String.Format("Dta.{0} IN ({1})", WRDB_Fields(1), ParameterSQL)
        End If

        DateSQL = ""
        ' A date range is applied only when both limits differ from the extreme Date values that
        ' mean "no limit"; setting just one limit gives no date filter at all.
        If Mapping.MinDate <> Date.MinValue And Mapping.MaxDate <> Date.MaxValue Then
            ' The filters refer to the alias Dta and the renamed WRDB columns, so they work the
            ' same against any of the inner SELECTs below.
            DateSQL = String.Format("Dta.{0} BETWEEN {1} AND {2}", WRDB_Fields(2), DB.DateTime(Mapping.MinDate), DB.DateTime(Mapping.MaxDate))
        End If

        WhereClause = ""
        If StationSQL <> "" Then WhereClause &= IIf(WhereClause = "", "", " AND ") & StationSQL
        If ParameterSQL <> "" Then WhereClause &= IIf(WhereClause = "", "", " AND ") & ParameterSQL
        If DateSQL <> "" Then WhereClause &= IIf(WhereClause = "", "", " AND ") & DateSQL
        If WhereClause <> "" Then WhereClause = "WHERE " & WhereClause

        SQL = ""
        ' Order matters: GetData copies columns 0 to 8 of this list into Station_ID through
        ' Depth_M by position.
        OtherFields = "Station_ID, PCode, Date_Time, Result, RCode, CCode, Agency, LEW_Pct, Depth_M, LCode, SCode, QCode, Validated, Create_Update, Track_ID"
        Select Case GetSQLType()
            Case enumSQLType.ViewMapped
                Dim Inner As String = ""

                If Mapping.BypassMapping Then
                    ' With bypassed mapping the external table is assumed to already use WRDB
                    ' column names, so every row is passed through and only filtered.
                    Inner = String.Format("SELECT {0} FROM (SELECT * FROM {1}.dbo.{2}) AS Dta {3}", OtherFields, DB.AddBrackets(DBName), DB.AddBrackets(Mapping.TableName), WhereClause)
                Else
                    Inner = String.Format("SELECT {0} FROM (SELECT {1} FROM {2}.dbo.{3}) AS Dta {4}", OtherFields, SelectClause, DB.AddBrackets(DBName), DB.AddBrackets(Mapping.TableName), WhereClause)
                End If
                ' NewTableName is inserted as given, without AddBrackets, so it must already be a
                ' valid view name; GetData passes the name it has already made valid.
                SQL = String.Format("CREATE VIEW {0} AS {1}", NewTableName, Inner)
            Case enumSQLType.Import
                SQL = String.Format("SELECT {0} FROM (SELECT {1} FROM {2}) Dta {3}", OtherFields, SelectClause, DB.AddBrackets(Mapping.TableName), WhereClause)
            Case enumSQLType.ImportBypass
                ' Bypassed import reads the WRDB columns straight from the external table with no
                ' WHERE clause.
                SQL = String.Format("SELECT {0} FROM {1}", OtherFields, DB.AddBrackets(Mapping.TableName))
            Case enumSQLType.ViewBypass
                SQL = String.Format("SELECT * FROM {0}.dbo.{1}", DB.AddBrackets(DBName), DB.AddBrackets(Mapping.TableName))
            Case enumSQLType.Direct
                ' Direct reads all columns but still applies the station, parameter and date
                ' filter.
                SQL = String.Format("SELECT * FROM {0} {1}", DB.AddBrackets(Mapping.TableName), WhereClause)
            Case enumSQLType.ImportDatasource
                ' No SQL exists for this strategy; GetData reads data sources record by record
                ' instead, so SQL stays "".
                Debug.Assert(False)
        End Select

        Return SQL
    End Function

    ''' <summary>
    ''' Opens a provider for the current connection; the stored database type text must match an
    ''' enumDBType name, or Enum.Parse throws.
    ''' </summary>
    Public Function GetDB() As clsDB
        Dim ConInfo As clsConnection = IniFile.ConnectionInfo(ConnectionName)
        Return clsDB.GetDataProvider(CType(System.Enum.Parse(GetType(clsDB.enumDBType), ConInfo.DatabaseType), clsDB.enumDBType), ConInfo.ServerAddress, ConInfo.DatabaseName, ConInfo.UserName, ConInfo.Password, 0)
    End Function

    ''' <summary>
    ''' Main entry point. On success returns True with NewProject and Tablename set to where the
    ''' data can be found: a new or existing project table for imports, a view for ViewMapped, a
    ''' three-part name for ViewBypass, or the external table itself for Direct. Returns False on
    ''' cancel, user refusal or any failure, with the error shown to the user.
    ''' </summary>
    Public Function GetData(ByRef NewProject As clsProject, ByRef Tablename As String) As Boolean
        Dim DataReader As System.Data.Common.DbDataReader = Nothing
        Dim DataTable As clsDataTable = Nothing
        Dim DB As clsDB = Nothing
        Dim ExternalTable As String
        Dim PreTableName As String
        Dim i As Integer

        ' An external connection is opened only for database sources; data-file sources leave DB
        ' as Nothing.
        If ActiveDataSource Is Nothing Then DB = GetDB()
        Try
            PreTableName = IIf(Not CreatePermanent, clsProject.DataPrefix, "")
            ' For example, connection "Lab" and table "Samples" give "Lab_Samples", preceded by
            ' the temporary data prefix unless a permanent table was requested.
            Tablename = PreTableName & ConnectionName & "_" & TableConnectionName

            ExternalTable = IniFile.TableMappingInfo(ConnectionName, TableConnectionName).TableName
            Select Case GetSQLType()
                Case enumSQLType.Import, enumSQLType.ImportBypass, enumSQLType.ImportDatasource
                    If CreatePermanent = True Then
                        ' Repeats until the user accepts overwriting or supplies a name not in
                        ' use; each new name is tested again, and an empty name or Cancel stops
                        ' the import.
                        Do While ActiveProject.DB.TableExists(Tablename)
                            Select Case MessageBox.Show(String.Format("The table named {0} already exists; do you want to overwrite it?", Tablename), "Open Data File", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                                Case DialogResult.Yes
                                    Exit Do 'overwrites the existing table
                                Case DialogResult.No
                                    Tablename = InputBox("Enter new name for table:", "Open Data File", Tablename)
                                    If Tablename = "" Then Return False
                                Case DialogResult.Cancel
                                    Return False
                            End Select
                        Loop
                    End If

                    'Now set up the new project to import into
                    If ActiveProject Is Nothing Then
                        NewProject = New clsProject("External", True, "")
                        ' Without a project, the records go into a temporary SQLite file (.sdb),
                        ' External.sdb, under clsProject.TempPath.
                        If Not NewProject.CreateTempProject(clsDB.enumDBType.SQLite, clsProject.TempPath & "\External.sdb") Then
                            WarningMsg("Unable to create temporary WRDB project to hold external data.", "", Nothing, False, "WRDB Warning")
                            Return False
                        End If
                    Else
                        NewProject = ActiveProject
                        ' The name is made valid for the project's database with spaces turned
                        ' into underscores, and any existing table of that name is dropped so the
                        ' import starts empty.
                        Tablename = ActiveProject.DB.GetValidTableName(Tablename).Replace(" ", "_")
                        ActiveProject.DB.DropTable(Tablename)
                    End If

                    RaiseEvent Progress(DB, -1, 100, "Acquiring data from " & ExternalTable & "...")
                    IsCancelled = False

                    ' i counts records read and drives the progress text for both reading loops.
                    i = 0
                    DataTable = New clsDataTable(NewProject, Tablename)

                    Select Case GetSQLType()
                        Case enumSQLType.Import, enumSQLType.ImportBypass
                            Try
                                ' The query is rebuilt inside the handler only to show it in the
                                ' warning, so the user sees the SQL that failed.
                                DataReader = DB.ExecuteReader(BuildSQL(DB, Tablename), System.Data.CommandBehavior.Default)
                            Catch ex As Exception
                                WarningMsg("WRDB was unable to acquire the data from the external database; please verify that the external database and mapped table are available and that security requirements have not changed.", BuildSQL(DB, Tablename), Nothing, False, "WRDB Warning")
                                Return False
                            End Try
                            Do While DataReader IsNot Nothing AndAlso DataReader.Read()
                                Dim drNewRecord As New clsDataRecord
                                ' Only the first nine query columns are copied; the later
                                ' OtherFields columns are read by the query but not stored in the
                                ' record.
                                For j As Integer = 0 To 8
                                    Select Case j
                                        Case 0 : drNewRecord.StationID = DataReader.GetValue(j)
                                        Case 1 : drNewRecord.PCode = DataReader.GetValue(j)
                                        Case 2 : drNewRecord.DateTime = DataReader.GetValue(j)
                                        Case 3 : drNewRecord.Result = DataReader.GetValue(j)
                                        Case 4 : drNewRecord.RCode = DataReader.GetValue(j)
                                        Case 5 : drNewRecord.CCode = DataReader.GetValue(j)
                                        Case 6 : drNewRecord.Agency = DataReader.GetValue(j)
                                        Case 7 : drNewRecord.LEWPct = DataReader.GetValue(j)
                                        Case 8 : drNewRecord.DepthM = DataReader.GetValue(j)
                                    End Select
                                Next
                                DataTable.InsertRecordFast(drNewRecord)
                                i += 1
                                ' Progress is raised every 1000 records, e.g. after records 1000,
                                ' 2000 and so on.
                                If i Mod 1000 = 0 Then
                                    RaiseEvent Progress(DB, -1, 100, String.Format("Reading data ({0:N0} records so far)...", i))
                                End If
                                ' Either a cancel through CancelProgress or one on the external
                                ' provider stops the import and cancels the table's transaction.
                                If IsCancelled Or DB.Cancelled Then
                                    DataTable.Close(clsDataTable.enumEndTransaction.Cancel, False)
                                    Return False
                                End If
                            Loop
                            DataReader.Close()
                        Case enumSQLType.ImportDatasource
                            ' Same slot-to-column map that BuildSQL builds, minus casts and date
                            ' composition: only slots mapped to a real column are included, so
                            ' GetItem returns DBNull for the rest.
                            Dim dctMappedFields As New Dictionary(Of String, String)
                            Dim WRDB_Fields() As String = {"Station_ID", "PCode", "Date_Time", "Result", "RCode", "CCode", "Agency", _
                                           "LEW_Pct", "Depth_M", "Date", "Year_Month (YYYYMM)", "Day of Month", "Time (HH:MM)", "LCode", "SCode", "QCode", _
                                           "Validated", "Create_Update", "Track_ID"}
                            Dim Mapping As clsTableMapping = IniFile.TableMappingInfo(ConnectionName, TableConnectionName)
                            With Mapping
                                For j As Integer = 0 To WRDB_Fields.Length - 1
                                    If j <= .alFieldNames.Count - 1 AndAlso .alFieldNames(j) <> "(None)" Then
                                        dctMappedFields.Add(WRDB_Fields(j), .alFieldNames(j))
                                    End If
                                Next
                            End With
                            Dim RecordCount As Integer = 0
                            Dim lstTableNames As New List(Of String)
                            If SelectedDataset = "(All)" Then
                                lstTableNames = ActiveDataSource.TableNames()  'If there are more than one, then we import them all at once.
                            Else
                                lstTableNames.Add(SelectedDataset)
                            End If
                            For Each DatasetName As String In lstTableNames
                                Select Case ActiveDataSource.DataType
                                    ' Only these source types hold several tables that must be
                                    ' switched between; the other types read the same source for
                                    ' every dataset name.
                                    Case clsData.enumDataType.SASIV, clsData.enumDataType.Access
                                        ActiveDataSource.ActiveTable = DatasetName
                                End Select
                                Dim StationIDIndex As Integer = ActiveDataSource.FieldIndex(WRDB_Fields(0))
                                Dim DateTimeIndex As Integer = ActiveDataSource.FieldIndex(WRDB_Fields(2))
                                Dim PCodeIndex As Integer = ActiveDataSource.FieldIndex(WRDB_Fields(1))

                                With Mapping
                                    ' Empty selections mean "everything", so all available
                                    ' stations or parameters are copied into the mapping's
                                    ' selected lists, which the filters below then test against.
                                    If .alSelectedStations.Count = 0 Then .alSelectedStations.AddRange(.alAvailStations)
                                    If .alSelectedParameters.Count = 0 Then .alSelectedParameters.AddRange(.alAvailParameters)
                                    For Each StationID As String In .alSelectedStations
                                        ' Reading is driven per selected station: the source is
                                        ' positioned on each station and Read then returns that
                                        ' station's rows.
                                        ActiveDataSource.ActiveStationID = StationID
                                        Do While ActiveDataSource.Read()

                                            Try
                                                Select Case ActiveDataSource.DataType
                                                    ' Wide formats: each row holds one station and date
                                                    ' with one column per parameter, so every parameter
                                                    ' column that is not a WRDB field or a "Distance"
                                                    ' column and is selected becomes its own record.
                                                    Case clsData.enumDataType.CEDRWR, clsData.enumDataType.EIMCSV, clsData.enumDataType.DBFPar
                                                        Dim Station As String = GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(0))   'Station ID
                                                        For Each PCode As String In ActiveDataSource.PCodes()
                                                            If Not ActiveDataSource.IsWRDBField(PCode) And Not PCode.StartsWith("Distance", StringComparison.OrdinalIgnoreCase) AndAlso .alSelectedStations.Contains(Station) AndAlso .alSelectedParameters.Contains(PCode) Then
                                                                Dim ResultValue As Object
                                                                Dim PhysicalChemical As String
                                                                Dim DateTime As Date
                                                                If ActiveDataSource.DataType = clsData.enumDataType.DBFPar Then
                                                                    ' For this type only the first word of the station
                                                                    ' text is kept as the station ID.
                                                                    Station = Station.Split(" ")(0)
                                                                End If
                                                                ' A date that does not parse leaves DateTime at
                                                                ' Date.MinValue, and such rows are skipped by the
                                                                ' test below.
                                                                DateTime = Nothing : Date.TryParse(GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(2)), DateTime)
                                                                ' The parameter code is the upper-cased column name
                                                                ' up to the first "(" for CEDRWR, or the first space
                                                                ' otherwise, limited to 10 characters; e.g.
                                                                ' "DO(mg/L)" gives "DO" and "Conductivity" gives
                                                                ' "CONDUCTIVI".
                                                                PhysicalChemical = Left(PCode.ToUpper.Split(IIf(ActiveDataSource.DataType = clsData.enumDataType.CEDRWR, "(", " "))(0), 10)
                                                                ResultValue = GetItem(ActiveDataSource, PCode)
                                                                If DateTime <> Date.MinValue AndAlso DateTime >= Mapping.MinDate AndAlso DateTime <= Mapping.MaxDate Then
                                                                    DataTable.InsertRecordFast(New clsDataRecord(Station, DateTime, PhysicalChemical, ResultValue, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
                                                                End If
                                                            End If
                                                        Next
                                                    ' Same wide layout, but LEW_Pct and Depth_M are also
                                                    ' taken from their mapped columns and stored with
                                                    ' each record.
                                                    Case clsData.enumDataType.DBFSta
                                                        Dim Station As String = GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(0))   'Station ID
                                                        For Each PCode As String In ActiveDataSource.PCodes()
                                                            If Not ActiveDataSource.IsWRDBField(PCode) And Not PCode.StartsWith("Distance", StringComparison.OrdinalIgnoreCase) AndAlso .alSelectedStations.Contains(Station) AndAlso .alSelectedParameters.Contains(PCode) Then
                                                                Dim ResultValue As Object
                                                                Dim PhysicalChemical As String
                                                                Dim LEWPct As Object
                                                                Dim Depth As Object
                                                                Dim DateTime As Date
                                                                If ActiveDataSource.DataType = clsData.enumDataType.DBFPar Then
                                                                    Station = Station.Split(" ")(0)
                                                                End If
                                                                DateTime = Nothing : Date.TryParse(GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(2)), DateTime)
                                                                PhysicalChemical = Left(PCode.ToUpper.Split(" ")(0), 10)
                                                                ResultValue = GetItem(ActiveDataSource, PCode)
                                                                LEWPct = GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(7))
                                                                Depth = GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(8))
                                                                If DateTime <> Date.MinValue AndAlso DateTime >= Mapping.MinDate AndAlso DateTime <= Mapping.MaxDate Then
                                                                    DataTable.InsertRecordFast(New clsDataRecord(Station, DateTime, PhysicalChemical, ResultValue, Nothing, Nothing, LEWPct, Depth, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
                                                                End If
                                                            End If
                                                        Next
                                                    ' The dataset name is a "/"-separated path: for
                                                    ' "/a/b/c" the split gives "", "a", "b", "c", so "b"
                                                    ' is passed in the station position and up to 10
                                                    ' characters of "c" in the parameter position, and
                                                    ' the result comes from the mapped Result column.
                                                    Case clsData.enumDataType.SASIV
                                                        Dim PhysicalChemical As String = DatasetName.Split("/")(2)
                                                        Dim Level As String = Left(DatasetName.Split("/")(3), 10)
                                                        Dim DateTime As Date = Nothing : Date.TryParse(GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(2)), DateTime)
                                                        Dim ResultValue As Object = GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(3))
                                                        If DateTime <> Date.MinValue AndAlso DateTime >= Mapping.MinDate AndAlso DateTime <= Mapping.MaxDate Then
                                                            DataTable.InsertRecordFast(New clsDataRecord(PhysicalChemical, DateTime, Level, ResultValue, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
                                                        End If
                                                    ' Long format: every column comes through the
                                                    ' mapping, and a row is stored only if its station
                                                    ' and parameter are both selected and its date
                                                    ' parses and falls within the range.
                                                    Case Else
                                                        Dim Station As String = TestNull(GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(0)), "")  'Station ID
                                                        Dim PhysicalChemical As String = TestNull(GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(1)), "")
                                                        Dim DateTime As Date = Nothing : Date.TryParse(GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(2)), DateTime)
                                                        Dim ResultValue As Object = GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(3))
                                                        If .alSelectedStations.Contains(Station) AndAlso .alSelectedParameters.Contains(PhysicalChemical) AndAlso DateTime <> Date.MinValue AndAlso DateTime >= Mapping.MinDate AndAlso DateTime <= Mapping.MaxDate Then
                                                            ' After the result, the mapped CCode, RCode,
                                                            ' LEW_Pct, Depth_M and Agency values are passed in
                                                            ' that order, and the remaining fields are left
                                                            ' empty.
                                                            DataTable.InsertRecordFast(New clsDataRecord(Station, DateTime, PhysicalChemical, ResultValue, GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(5)), GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(4)), GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(7)), GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(8)), GetItem(ActiveDataSource, dctMappedFields, WRDB_Fields(6)), Nothing, Nothing, Nothing, Nothing, Nothing))
                                                        End If
                                                End Select
                                            Catch ex As Exception
                                                ' A row that throws is skipped and only counted, so
                                                ' one bad record does not end the import.
                                                RecordCount += 1
                                            End Try
                                            Dim PercentDone As Long = ActiveDataSource.PercentComplete()
                                            RaiseEvent Progress(DB, -1, 100, "Reading record " & i.ToString("N0"))
                                            ' Cancellation is checked after every record here,
                                            ' unlike the every-1000 progress step in the query
                                            ' loop.
                                            If Me.IsCancelled Then
                                                DataTable.Close(clsDataTable.enumEndTransaction.Cancel, False)
                                                Return False
                                            End If
                                            i += 1
                                        Loop
                                    Next
                                End With
                            Next
                    End Select
                    RaiseEvent Progress(DB, -1, 100, "Updating table and closing (please be patient, it may take some time)")

                    ' Commits the imported rows; the permanent flag is passed along to the table's
                    ' close.
                    DataTable.Close(clsDataTable.enumEndTransaction.Commit, CreatePermanent)
                Case enumSQLType.ViewMapped
                    NewProject = ActiveProject
                    'Create a view
                    With ActiveProject
                        ' Both a table and a view of the target name are dropped first so that
                        ' CREATE VIEW does not collide with either.
                        .DB.DropTable(Tablename)
                        .DB.DropView(Tablename)
                        .DB.ExecuteNonQuery(BuildSQL(DB, Tablename))
                    End With
                Case enumSQLType.ViewBypass
                    NewProject = ActiveProject
                    Dim strDBName As String = IniFile.ConnectionInfo(ConnectionName).DatabaseName
                    ExternalTable = IniFile.TableMappingInfo(ConnectionName, TableConnectionName).TableName
                    ' No data is copied; the caller receives a three-part name that refers to the
                    ' external table through the external database's name.
                    Tablename = String.Format("{0}.dbo.{1}", DB.AddBrackets(strDBName), DB.AddBrackets(ExternalTable))
                Case enumSQLType.Direct
                    NewProject = New clsProject("External", True, "")
                    Tablename = ExternalTable
                    ' The temporary project is built on the external connection itself, so the
                    ' records stay where they are and are queried in place.
                    If Not NewProject.CreateTempProject(DB) Then
                        WarningMsg("Unable to create temporary WRDB project to reference external data.", "", Nothing, False, "WRDB Warning")
                        Return False
                    End If
            End Select
            Return True
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        Finally
            ' Runs on every exit, including the early returns and the error path, so the data
            ' table, reader and external connection are released whatever the outcome.
            If Not DataTable Is Nothing Then DataTable.Close(clsDataTable.enumEndTransaction.RollbackAndClose, True)
            RaiseEvent Progress(DB, 0, 100, "Cancelling data acquisition...")
            If Not DataReader Is Nothing Then DataReader.Close()
            RaiseEvent Progress(DB, 100, 100, "")
            If Not DB Is Nothing Then DB.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads a WRDB field through the mapping: the WRDB name is turned into the mapped source
    ''' column and its value is read from the current record. Returns DBNull for an unmapped field,
    ''' an empty value or any error (the error is also reported), so callers never get an empty
    ''' string.
    ''' </summary>
    Private Function GetItem(ByVal DataSource As clsData, ByVal dctFields As Dictionary(Of String, String), ByVal FieldName As String) As Object
        Dim strFieldName As String
        Dim strFieldValue As String
        Try
            strFieldName = ""
            If dctFields.TryGetValue(FieldName, strFieldName) AndAlso strFieldName <> "" AndAlso strFieldName <> "(None)" Then
                With DataSource
                    strFieldValue = .Items(.FieldIndex(strFieldName))
                    If strFieldValue = "" Then Return DBNull.Value
                    Return strFieldValue
                End With
            Else
                'The Fieldname was not mapped, or does not otherwise exist in the datasource returned
                Return DBNull.Value
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
            Return DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' Reads a source column by its own name, as for the per-parameter columns of wide formats; a
    ''' column index of -1 or an empty value gives DBNull, and any error is reported and also gives
    ''' DBNull.
    ''' </summary>
    Private Function GetItem(ByVal DataSource As clsData, ByVal FieldName As String) As Object
        Dim strFieldName As String
        Dim strFieldValue As String
        Dim FieldIndex As Integer
        Try
            strFieldName = ""
            With DataSource
                FieldIndex = .FieldIndex(FieldName)
                If FieldIndex <> -1 Then
                    strFieldValue = .Items(FieldIndex)
                    If strFieldValue = "" Then Return DBNull.Value
                    Return strFieldValue
                Else
                    'The Fieldname was not mapped, or does not otherwise exist in the datasource returned
                    Return DBNull.Value
                End If
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
            Return DBNull.Value
        End Try
    End Function

End Class
