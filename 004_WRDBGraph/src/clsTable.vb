' Wraps one source of water-quality results behind a single set of query methods used by the
' graph: a WRDB 5 or WRDB 4 project table, a database file or text-folder table, a BMD file, a
' WRDB data file, a calibration set or an external connection. One of the Create...Table methods
' must run first, because each resolves the source, sets the private table type that every later
' method switches on, and fills the PCodeSupport and StationSupport dictionaries used for labels.
' The Get... methods then list branches, stations, PCodes, dates, depth ranges and result series,
' with the database-backed types building SQL through the project's DB object and most of them
' closing its connection afterwards. GetResults sends each row read from a text or database table
' through GetResult, which applies criteria and counts rows in NumExceed, NumNonDetect and
' NumNonCalc. SaveSettings writes the table to an INI section and LoadSettings rebuilds it by
' calling the matching Create method, setting TableName last.
Imports System.IO
Imports WRDB.IniFile
Imports WRDB.Project
Imports WRDB.DBProviders.clsDB

''' <summary>
''' A table object contains all the information about a given table that is needed by WRDB Graph.
''' It has properties for the data source (file name or database name) where the table resides,
''' the name of the project the table is associated with, the name of the table, the type of table,
''' support tables for PCodes and for Stations, one or more sets of data for the given table, and
''' some methods for acquiring ID codes, date ranges, depth ranges, and other types of information
''' that WRDB Graph needs in order to function (the pcode and station properties in the Activexxx
''' variables are implemented as a collection of PCodeSupport and StationSupport structures).
''' </summary>
''' <remarks></remarks>
Public Class clsTable
    Implements IDisposable

#Region "Variables and properties"
    ''' <summary>
    ''' Station attributes keyed by station ID, filled by whichever Create...Table method ran; the
    ''' BMD branches of the station list methods index it directly by segment name, so every BMD
    ''' segment needs an entry, while the database branches check ContainsKey and fall back to the
    ''' bare ID.
    ''' </summary>
    Friend StationSupport As Dictionary(Of String, structStationSupport) = New Dictionary(Of String, structStationSupport)
    ''' <summary>
    ''' BranchID is a String, so the -1 that the BMD and data-file loaders assign for an unknown
    ''' branch is stored as the text "-1"; RiverMile uses the number -1 for unknown in those loaders
    ''' but 0 for a null in the WRDB project loaders.
    ''' </summary>
    Friend Structure structStationSupport
        Dim StationID As String         'Station ID
        Dim Name As String              'Name of station 
        Dim RiverMile As Double         'RiverMile as calculated from Thalweg field
        Dim BranchID As String          'ID of stream
    End Structure

    ''' <summary>
    ''' PCode attributes keyed by the PCode itself; AxisLabel reads Name and Units from it, and the
    ''' WRDB project loaders also copy the detection limit and criteria bounds from the PCodes
    ''' table.
    ''' </summary>
    Friend PCodeSupport As Dictionary(Of String, structPCodeSupport) = New Dictionary(Of String, structPCodeSupport)
    ''' <summary>
    ''' When the PCodes table holds a null, the loaders store Double.MaxValue for DetectionLimit and
    ''' MaxCriteria and Double.MinValue for MinCriteria, so an absent bound is as wide as a Double
    ''' allows.
    ''' </summary>
    Friend Structure structPCodeSupport
        Dim Name As String
        Dim Units As String
        Dim DetectionLimit As Double
        Dim MinCriteria As Double
        Dim MaxCriteria As Double
    End Structure

    ''' <summary>
    ''' Branch names looked up by branch number minus one in GetBranchList, so name 0 belongs to
    ''' branch 1; while the list is empty the BMD branch list shows bare numbers.
    ''' </summary>
    Private _BranchName As New List(Of String)
    Friend Property BranchName() As List(Of String)
        Get
            Return _BranchName
        End Get
        Set(ByVal Value As List(Of String))
            _BranchName = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds a different kind of value per table type: the full file path for BMD and WRDB data
    ''' files, the file path for single-file databases, the folder (ending in a backslash) for
    ''' folder tables, the temp folder for converted .DB tables, and the project name for WRDB
    ''' projects.
    ''' </summary>
    Private _DataSource As String
    Public Property DataSource() As String
        Get
            Return _DataSource
        End Get
        Set(ByVal Value As String)
            _DataSource = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents so that _dsBMD_RevertingToDiskBased receives the reader's
    ''' RevertingToDiskBased event while a large file loads.
    ''' </summary>
    Private WithEvents _dsBMD As WRDB.DataSource.clsBMD        'contains BMD data for this table

    Friend Property dsBMD() As WRDB.DataSource.clsBMD
        Get
            Return _dsBMD
        End Get
        Set(ByVal Value As WRDB.DataSource.clsBMD)
            _dsBMD = Value
        End Set
    End Property

    Private _dsData As WRDB.DataSource.clsData          'contains WRDB Data file data for this table

    Public Property dsData() As WRDB.DataSource.clsData
        Get
            Return _dsData
        End Get
        Set(ByVal Value As WRDB.DataSource.clsData)
            _dsData = Value
        End Set
    End Property

    ''' <summary>
    ''' Carries a prefix showing how the table was created ("BMD_", "OTHER_", "DATA_" or "WRDB4_"
    ''' followed by the source), except for WRDB 5 projects, which use the plain project name;
    ''' ToString shows it for project tables.
    ''' </summary>
    Private _ProjectName As String

    ''' <summary>
    ''' File name only, without folder; for converted .DB tables it is the .TXT copy's name, which
    ''' ToString, OriginalDBName and SaveSettings turn back into .DB.
    ''' </summary>
    Private _TableFile As String
    Public Property TableFile() As String
        Get
            Return _TableFile
        End Get
        Set(ByVal Value As String)
            _TableFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Name used in SQL statements; folder tables get it wrapped in square brackets by
    ''' CreateDatabaseTable, and RemoveBrackets strips them again for display.
    ''' </summary>
    Private _TableName As String
    ''' <summary>
    ''' Set only by the Create...Table methods and CreateExternalTable; every Get method and both
    ''' settings methods branch on it, so it must be set before any of them is called.
    ''' </summary>
    Private _TableType As enumTableType

    ''' <summary>
    ''' For BMD tables _DataSource is a file path, so its folder is returned; for other types
    ''' _DataSource is already returned as it stands, which for folder tables is the folder holding
    ''' the text file that GetResults opens.
    ''' </summary>
    Friend ReadOnly Property Database_Directory() As String
        Get
            Select Case _TableType
                Case enumTableType.BMD
                    Return Path.GetDirectoryName(_DataSource)
                Case Else
                    Return _DataSource
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Created by CreateDatabaseTable, CreateWRDB4Table and CreateWRDB5Table (or passed in through
    ''' the second overload); it stays Nothing for BMD, WRDB data file and calibration tables, whose
    ''' branches never reach the SQL code.
    ''' </summary>
    Private _WRDBProject As Project.clsProject

    ''' <summary>
    ''' SELECT statement that CreateTempData uses to build or name the table; SaveSettings persists
    ''' it for WRDB 5 tables and LoadSettings restores it before creating the table.
    ''' </summary>
    Friend SqlString As String
    ''' <summary>
    ''' The first eight members take the values 0 to 7 and each alias shares its target's number, so
    ''' a saved integer converts back to the primary member and a Case on WRDB5 also matches WRDB;
    ''' the members from 100 up fall into the Case Else of LoadSettings, which throws.
    ''' </summary>
    Public Enum enumTableType
        WRDB5               'standard WRDB database table
        WRDB4               'WRDB 4- table located in default folder or system directory when running 32-bit, but in syswow64 when running 64-bit and referenced to WRDB 5 database provider
        Database            'non-WRDB table contained in a database file (Paradox, Access)
        Folder              'non-WRDB table contained in a text file folder (txt or csv file)
        BMD                 'BMD file
        WRDBData            'WRDBData file
        Calibration         'pulled from WRDB 5 Calibration files
        External            'outside data from SQL or other connection
        'other names the files use for the same kinds
        WRDB = WRDB5
        Null = WRDB4
        MDB = Database
        ADO = Database
        dBase = Folder
        DBF = Folder
        TXT = Folder
        CSV = Folder
        NCDC = WRDBData
        Excel = External
        ODBC = External
        DSN = External
        Imported = External
        'model result tables that no table here is (their series stay empty)
        CalibTarget = 100
        SWLTargetVolumes = 101
        Categorical = 102
        Surrogate = 103
        Water_Budget = 104
        Sediment_Results = 105
    End Enum

    ''' <summary>
    ''' Names of the two BMD variables read as station attributes rather than offered as PCodes;
    ''' IsReservedField overwrites each entry with the file's own spelling when it meets a
    ''' case-insensitive match.
    ''' </summary>
    Friend BMDFieldName() As String = {"Branch_Num", "River Mile"}
    ''' <summary>
    ''' Indexes BMDFieldName and BMDFieldNum in step, so position 0 is always the branch field and
    ''' position 1 the river-mile field.
    ''' </summary>
    Friend Enum enumBMDField
        BranchNum = 0
        RiverMile = 1
    End Enum
    ''' <summary>
    ''' Filled by CreateBMDTable from the reader's VarIndex; GetBranchList and GetStationList test
    ''' position 0 against -1 before reading branch numbers.
    ''' </summary>
    Friend BMDFieldNum() As String = {-1, -1}    'contains the Variable index for field numbers, -1 indicates not set

    ''' <summary>
    ''' Set by CreateDatabaseTable when a .DB table was exported to a .TXT copy in the temp folder;
    ''' ToString, SaveSettings and the text-file path of GetResults check it.
    ''' </summary>
    Public Property IsConvertedDB As Boolean = False
    ''' <summary>
    ''' Rebuilds the original table path from the saved folder and the copy's name; for DataSourceDB
    ''' "...\Data" and TableFile "Lake.TXT" it gives "...\Data\Lake.DB". The replace is
    ''' case-sensitive and matches because the copy's extension is always set to upper-case ".TXT".
    ''' </summary>
    Public ReadOnly Property OriginalDBName() As String
        Get
            Return DataSourceDB & "\" & TableFile.Replace(".TXT", ".DB")
        End Get
    End Property
    ''' <summary>
    ''' Folder of the source .DB file, kept because _DataSource is switched to the temp folder once
    ''' the text copy exists.
    ''' </summary>
    Private Property DataSourceDB As String = ""

    ''' <summary>
    ''' _Calibration is the compiler's backing field for this auto-property, which
    ''' CreateCalibrationTable assigns directly.
    ''' </summary>
    Friend Property Calibration As clsCalibration           'contains Calibration data for this table
    Friend Property ExternalData As External.clsExternalData     'contains External Data for this table
    ''' <summary>
    ''' Built by the TableName setter for WRDB 4 and WRDB 5 tables; while it is Nothing, GetResult
    ''' never calls TryGetCriteria and keeps every value that has an RCode or a non-null result.
    ''' </summary>
    Friend Property Criteria As Project.clsCriteria = Nothing

#End Region

#Region "Initialization functions"

    ''' <summary>
    ''' Counters reset at the start of each GetResults call and incremented by GetResult, so callers
    ''' must read them right after GetResults and before the next call.
    ''' </summary>
    Friend Property NumNonCalc As Integer
    Friend Property NumNonDetect As Integer
    Friend Property NumExceed As Integer

#Region "Create table objects"

    ''' <summary>
    ''' Path of the group file; its folder is passed to FindFile as the base for resolving relative
    ''' file names.
    ''' </summary>
    Private _GroupFileName As String
    ''' <summary>
    ''' When True, _dsBMD_RevertingToDiskBased skips its confirmation prompt.
    ''' </summary>
    Private _ExpertMode As Boolean

    ''' <summary>
    ''' Loads a BMD file and fills PCodeSupport with its non-reserved variables and StationSupport
    ''' with one entry per segment; returns False when the file cannot be found or any step fails,
    ''' reporting errors through ErrorMsg.
    ''' </summary>
    Public Function CreateBMDTable(ByVal BMDFile As String, Optional ByVal RelativePath As String = "") As Boolean
        Try
            Dim RelPath As String = ""
            If _GroupFileName <> "" Then RelPath = Path.GetDirectoryName(_GroupFileName)
            ' FindFile returns an empty string when the file cannot be located from the given
            ' path, the group file's folder or RelativePath, which ends the load with False.
            BMDFile = FindFile(BMDFile, RelPath, RelativePath)
            If BMDFile = "" Then Return False

            _DataSource = BMDFile
            _TableFile = Path.GetFileName(_DataSource)
            _TableType = enumTableType.BMD
            _ProjectName = "BMD_" & _DataSource

            ' Any failure inside Initialize is rethrown as an ApplicationException with a readable
            ' message, which the outer Catch passes to ErrorMsg before returning False.
            Try
                _dsBMD = New WRDB.DataSource.clsBMD
                _dsBMD.Initialize(_DataSource, False, 1970, False, 0, 0, 0)
            Catch ex As System.Exception
                Throw New System.ApplicationException("Error occurred while trying to read BMD file; the file may be corrupt.", ex)
            End Try

            Dim FieldIndefinite As Boolean = False
            ' Looks up both reserved variables by name; a -1 index means the file has no such
            ' variable, and later steps then use -1 for that station attribute.
            For enumField As enumBMDField = enumBMDField.BranchNum To enumBMDField.RiverMile
                BMDFieldNum(enumField) = _dsBMD.VarIndex(BMDFieldName(enumField))
                If BMDFieldNum(enumField) = -1 Then FieldIndefinite = True
            Next

            'add variables to PCodes list
            With _dsBMD
                ' Each variable not listed in BMDFieldName becomes a PCode with a blank Name and
                ' the file's units, so AxisLabel shows only the code and units; on duplicate names
                ' the first one wins.
                For i As Integer = 0 To .NumVars - 1
                    If Not IsReservedField(.VarName(i)) Then
                        Dim sd As New structPCodeSupport
                        sd.Name = ""
                        sd.Units = _dsBMD.VarUnits(i)
                        Dim key As String = .VarName(i)
                        If Not PCodeSupport.ContainsKey(key) Then
                            PCodeSupport.Add(key, sd)
                        End If
                    End If
                Next

                'add stations to list
                For i As Integer = 0 To .NumSegments - 1
                    ' Stations are keyed by segment name; a StationSupport entry already present
                    ' keeps its first values.
                    Dim ss As New structStationSupport
                    ss.StationID = .SegmentName(i)
                    ' Branch and river mile are read as the variable's value for this segment at
                    ' time index 0; a reading error gives -1 instead of ending the load.
                    If BMDFieldNum(0) <> -1 Then
                        Try
                            Dim intIndex As Int32 = .VarIndex(BMDFieldName(0))
                            If intIndex = -1 Then Return False
                            ss.BranchID = .Conc(BMDFieldName(0), ss.StationID, 0)
                        Catch ex As Exception
                            ss.BranchID = -1
                        End Try
                    Else
                        ss.BranchID = -1
                    End If
                    If BMDFieldNum(1) <> -1 Then
                        Try
                            Dim intIndex As Int32 = .VarIndex(BMDFieldName(1))
                            If intIndex = -1 Then Return False
                            ss.RiverMile = .Conc(BMDFieldName(1), ss.StationID, 0)
                        Catch ex As Exception
                            ss.RiverMile = -1
                        End Try
                    Else
                        ss.RiverMile = -1
                    End If
                    ' Builds the display name from the one-based segment position plus the river
                    ' mile when known; the third segment at mile 12.5 becomes "Nd=3; RM=12.50".
                    ss.Name = String.Format("Nd={0}", i + 1)
                    If ss.RiverMile <> -1 Then ss.Name &= String.Format("; RM={0:N2}", ss.RiverMile)
                    If Not StationSupport.ContainsKey(ss.StationID) Then StationSupport.Add(ss.StationID, ss)
                Next

                ' Set after all segments were read; _dsBMD_RevertingToDiskBased also sets it when
                ' the user cancels the switch to disk-based reading.
                .InRam = True

            End With

            Return True
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resolves a database file or a table file inside a folder, builds a temporary WRDB project
    ''' over it and checks that the table has the required result columns. DataSource and
    ''' TableFileName are ByRef and come back with the resolved folder and file name; LoadSettings
    ''' passes properties here, which VB writes back after the call.
    ''' </summary>
    Public Function CreateDatabaseTable(ByRef DataSource As String, ByRef TableFileName As String, Optional ByVal RelativePath As String = "") As Boolean
        ' True only in builds compiled with the Win64 constant; together with
        ' Is64BitOperatingSystem it blocks .DB and .DBF tables.
        Dim bIs64bitVB As Boolean = False
#If Win64 Then
        bIs64bitVB = True
#End If

        Try
            'Construct full path to file
            Dim sTypePara As enumDBType, temp As String = ""
            Dim RelPath As String = ""
            If _GroupFileName <> "" Then RelPath = Path.GetDirectoryName(_GroupFileName)
            Dim SesExt As String = System.IO.Path.GetExtension(DataSource)

            ' Single-file databases are resolved as one path; anything else is treated as a folder
            ' plus table file, so "...\Data" with "Lake.csv" is resolved as "...\Data\Lake.csv"
            ' and then split back into folder and file.
            Select Case SesExt.ToUpper
                Case ".MDB", ".XLS", ".XLSX", ".XLSM", ".SDB", ".FDB", ".SDF"
                    DataSource = FindFile(DataSource, RelPath, RelativePath)
                    If DataSource = "" Then Return False
                Case Else
                    temp = FindFile(DataSource & "\" & TableFileName, RelPath, RelativePath)
                    If temp = "" Then Return False
                    DataSource = Path.GetDirectoryName(temp)
                    TableFileName = Path.GetFileName(temp)
            End Select

            _TableFile = TableFileName
            _DataSource = DataSource

            ' The table file's extension takes precedence when it has one; for folder "...\Data"
            ' with "Lake.csv" the result is ".CSV", while for "Study.mdb" with table "Results" it
            ' stays ".MDB".
            SesExt = Path.GetExtension(DataSource).ToUpper
            If TableFileName.Contains(".") Then SesExt = Path.GetExtension(TableFileName).ToUpper
            ' A .DB table is read through a text copy named after the table with a .TXT extension
            ' in the project temp path; the copy is reused when the .DB file is not newer than it,
            ' otherwise ExportToText rebuilds it, and a failed export returns False.
            If SesExt = ".DB" Then
                Dim sNewFileName As String = clsProject.TempPath & "\" & Path.ChangeExtension(TableFileName, ".TXT")
                If My.Computer.FileSystem.FileExists(sNewFileName) AndAlso FileIO.FileSystem.GetFileInfo(_DataSource & "\" & TableFileName).LastWriteTime <= FileIO.FileSystem.GetFileInfo(sNewFileName).LastWriteTime Then
                    'if the text file is newer that the db file, use the text file
                ElseIf Not WRDB.DBProviders.clsDBParadox.ExportToText(_DataSource & "\" & TableFileName, sNewFileName) Then
                    'otherwise export new text file
                    Return False
                End If
                ' From here the table is handled as a folder text table in the temp folder; the
                ' original folder is kept in DataSourceDB so that SaveSettings can store the .DB
                ' location.
                IsConvertedDB = True
                Me.DataSourceDB = _DataSource
                _DataSource = clsProject.TempPath
                _TableFile = Path.ChangeExtension(TableFileName, ".TXT")
                SesExt = ".TXT"
            End If

            ' Maps the extension to the table type, the SQL table name and the provider type
            ' handed to CreateTempProject; an extension matching none of these cases leaves
            ' _TableName blank and sTypePara at its default.
            Select Case SesExt
                Case ".DB", ".DBF"
                    If bIs64bitVB And Is64BitOperatingSystem() Then
                        WarningMsg("You are running a 64-bit version of Windows and will not be able to open this file type; import the file to your WRDB 5 project first.")
                        Return False
                    End If
                    If Not _DataSource.EndsWith("\") Then _DataSource &= "\"
                    _TableType = enumTableType.Folder
                    ' Folder tables are named by the file name without extension in square
                    ' brackets, so "Lake.DBF" becomes "[Lake]".
                    _TableName = "[" & Path.GetFileNameWithoutExtension(_TableFile) & "]"
                    Select Case SesExt
                        Case ".DB" : sTypePara = enumDBType.Paradox
                        Case ".DBF" : sTypePara = enumDBType.dBaseIV
                    End Select
                Case ".TXT", ".CSV"
                    If Not _DataSource.EndsWith("\") Then _DataSource &= "\"
                    _TableType = enumTableType.Folder
                    ' Text tables keep their extension with the dot replaced by "#" inside
                    ' brackets, so "Lake.csv" becomes "[Lake#csv]".
                    _TableName = "[" & _TableFile.Replace(".", "#") & "]"
                    Select Case SesExt
                        Case ".TXT" : sTypePara = enumDBType.Text
                        Case ".CSV" : sTypePara = enumDBType.CSV
                    End Select
                Case ".MDB", ".XLS", ".XLSX", ".XLSM", ".SDB", ".FDB", ".SDF"
                    _TableType = enumTableType.Database
                    ' For single-file databases the table name passed in is used as the SQL table
                    ' name unchanged.
                    _TableName = _TableFile
                    Select Case SesExt
                        Case ".MDB" : sTypePara = enumDBType.Access
                        Case ".XLS", ".XLSX", ".XLSM" : sTypePara = enumDBType.Excel
                        Case ".SDB" : sTypePara = enumDBType.OleDB
                        Case ".FDB" : sTypePara = enumDBType.Firebird
                        Case ".SDF" : sTypePara = enumDBType.SqlCe
                    End Select
            End Select

            ' The "OTHER_" prefix plus the resolved folder or file is the name ToString shows for
            ' these tables.
            _ProjectName = "OTHER_" & _DataSource

            'create error log for this project and create temp project
            _WRDBProject = New WRDB.Project.clsProject(_ProjectName, False, "")
            Try
                ' CreateTempProject opens a project whose DB points at the file or folder through
                ' the chosen provider; a False result ends the load without a message.
                If _WRDBProject.CreateTempProject(sTypePara, _DataSource) Then
                    'if the data file is a database table, then read field names and check for required fields
                    If Not _TableName = "" Then
                        Dim flds As List(Of String) = _WRDBProject.DB.GetColumnList(_TableName)
                        If Not flds.Contains("STATION_ID") OrElse
                           Not flds.Contains("PCODE") OrElse
                           Not flds.Contains("RESULT") OrElse
                           Not flds.Contains("RCODE") OrElse
                           Not flds.Contains("DATE_TIME") Then
                            ' Joins the found column names with ", ", so columns STATION_ID, PCODE
                            ' and VALUE produce "STATION_ID, PCODE, VALUE".
                            Dim s As String = ""
                            For Each Fld As String In flds
                                s &= IIf(s = "", "", ", ") & Fld
                            Next
                            WarningMsg("The selected table is not a compatible import table; it must contain the following fields: Station_ID, PCode, Result, RCode, and Date_Time. Here are the field names that were found:\n\n{0}", s)
                            Return False
                        End If
                    End If

                    ' For .DB tables the project's working, master and support folders all point
                    ' at the data folder; with a converted .DB this is the temp folder holding the
                    ' text copy.
                    If sTypePara = enumDBType.Paradox Then
                        With _WRDBProject
                            .WorkingDir = _DataSource
                            .MasterDir = _DataSource
                            .SupportDir = _DataSource
                        End With
                    End If
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ' Reached when the provider library cannot be loaded; the warning includes the
                ' provider type and the exception text and offers to open the WRDB web site when
                ' the user answers OK.
                If WarningMsg("Unable to load and/or initialize the appropriate WRDB data provider library for {0}; you must install WRDB and run it at least once so that the proper data provider libraries can be found.\n\nThe detailed error message was:\n\n{1}\n\nDo you want to browse to the WRDB web site now?", sTypePara.ToString, ex.Message) = DialogResult.OK Then
                    Process.Start("http://www.waterquality.example")
                End If
                Return False
            End Try
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens a WRDB data file through clsData.Instantiate and builds the PCode and station lists
    ''' from its field names and station IDs; returns False when the file is not found, cannot be
    ''' opened or an error occurs.
    ''' </summary>
    Public Function CreateWRDBDataTable(ByVal DataFile As String, Optional ByVal RelativePath As String = "") As Boolean
        Try
            Dim RelPath As String = ""
            If _GroupFileName <> "" Then RelPath = Path.GetDirectoryName(_GroupFileName)
            DataFile = FindFile(DataFile, RelPath, RelativePath)
            If DataFile = "" Then Return False

            _DataSource = DataFile
            TableFile = Path.GetFileName(DataFile)
            _TableName = Path.GetFileName(DataFile)
            _TableType = enumTableType.WRDBData
            _ProjectName = "DATA_" & _DataSource
            ' Instantiate returns Nothing for a file it cannot open, which ends the load with
            ' False.
            _dsData = WRDB.DataSource.clsData.Instantiate(DataFile)
            If _dsData Is Nothing Then Return False

            'populate PCodes list
            With _dsData
                ' Each field name is split into code, description and units at its first space and
                ' last "("; "TEMP Water temperature (deg C)" gives key "TEMP", Name "Water
                ' temperature", Units "deg C", and a name with no space becomes the key with blank
                ' Name and Units.
                For Each s As String In .FieldNames
                    Dim sd As New structPCodeSupport
                    Dim f1 As Integer = s.IndexOf(" ")
                    Dim f2 As Integer = s.LastIndexOf("(")
                    Dim key As String = ""
                    If f1 <> -1 Then
                        key = s.Substring(0, f1).Trim
                        If f2 <> -1 Then
                            sd.Name = s.Substring(f1, f2 - f1).Trim
                            sd.Units = s.Substring(f2 + 1).Replace(")", "").Trim
                        Else
                            sd.Name = s.Substring(f1).Trim
                            sd.Units = ""
                        End If
                    Else
                        key = s.Trim
                        sd.Name = ""
                        sd.Units = ""
                    End If
                    If Not PCodeSupport.ContainsKey(key) Then
                        PCodeSupport.Add(key, sd)
                    End If
                Next

                'populate station list
                For Each s As String In .StationIDs
                    ' Data files carry no branch or river mile, so both are -1 and the name is
                    ' blank, which makes GetStationList show the bare ID.
                    Dim ss As New structStationSupport
                    ss.StationID = s
                    ss.BranchID = -1
                    ss.RiverMile = -1
                    ss.Name = ""
                    If Not StationSupport.ContainsKey(ss.StationID) Then StationSupport.Add(ss.StationID, ss)
                Next
            End With

            Return True
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens a WRDB 4 project through its .prj settings file and loads the project's PCodes and
    ''' Stations tables into the support dictionaries; returns False on a missing DB, a failed temp
    ''' project or any error.
    ''' </summary>
    Public Function CreateWRDB4Table(ByVal WRDB4ProjectName As String) As Boolean
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            ' A graph file saves ProjectName, which already carries the WRDB4_ prefix.
            If WRDB4ProjectName.StartsWith("WRDB4_") Then WRDB4ProjectName = WRDB4ProjectName.Substring(6)
            _DataSource = WRDB4ProjectName
            _ProjectName = "WRDB4_" & WRDB4ProjectName
            ' The .prj file is looked up in the parent of the system folder, so a system folder
            ' ending in "\Windows\System32" gives "\Windows\River.prj" for project "River".
            Dim sWinDir As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
            sWinDir = sWinDir.Substring(0, sWinDir.LastIndexOf("\"))
            Dim ini As New clsIniFile(sWinDir & "\" & WRDB4ProjectName & ".prj", False)

            With ini
                ' These four folders from the Settings section are handed to the WRDB 4 overload
                ' of CreateTempProject.
                Dim TempPath As String = .GetKeyText("Settings", "TempPath")
                Dim MasterPath As String = .GetKeyText("Settings", "MasterPath")
                Dim SupportPath As String = .GetKeyText("Settings", "SupportPath")
                Dim ProjectSupportPath As String = .GetKeyText("Settings", "ProjectSupportPath")

                _WRDBProject = New WRDB.Project.clsProject(_ProjectName, False, "")
                _TableType = enumTableType.WRDB4
                If _WRDBProject.CreateTempProject(TempPath, MasterPath, SupportPath, ProjectSupportPath) Then
                    If _WRDBProject.DB Is Nothing Then Return False
                    ' ResetPDox("PCODES") must succeed before the PCodes query runs; the later
                    ' ResetPDox("Stations") has its result ignored.
                    If Not _WRDBProject.ResetPDox("PCODES") Then Return False
                    Dim sd As New structPCodeSupport
                    Dim s As String = ""

                    ' The structure is reused for every row, which is harmless because it is a
                    ' value type and Add stores a copy; null criteria fall back to the open
                    ' bounds, and rows with an empty PCode are skipped.
                    dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT PCode,Anal_Name,Units,Det_Limit,Min_Criteria,Max_Criteria FROM PCodes", CommandBehavior.Default)
                    While dr IsNot Nothing AndAlso dr.Read
                        s = ""
                        s = TestNull(dr.GetValue(0), "")
                        sd.Name = TestNull(dr.GetValue(1), "")
                        sd.Units = TestNull(dr.GetValue(2), "")
                        sd.DetectionLimit = TestNull(dr.GetValue(3), Double.MaxValue)
                        sd.MinCriteria = TestNull(dr.GetValue(4), Double.MinValue)
                        sd.MaxCriteria = TestNull(dr.GetValue(5), Double.MaxValue)
                        If s <> "" Then PCodeSupport.Add(s, sd)
                    End While
                    dr.Close()

                    _WRDBProject.ResetPDox("Stations")
                    Dim ss As New structStationSupport

                    dr = _WRDBProject.DB.ExecuteReader("SELECT Station_ID,Station_Name,Branch_ID,River_Mile FROM Stations", CommandBehavior.Default)
                    ' Reading stops at the first row whose Station_ID is null, so stations after
                    ' such a row are not loaded; the WRDB 5 loaders skip the row instead.
                    While dr IsNot Nothing AndAlso dr.Read AndAlso Not dr.IsDBNull(0)
                        ss.StationID = dr.GetString(0)
                        ss.Name = TestNull(dr.GetValue(1), "")
                        ss.BranchID = TestNull(dr.GetValue(2), "")
                        ss.RiverMile = TestNull(dr.GetValue(3), 0)
                        StationSupport.Add(ss.StationID, ss)
                    End While
                    dr.Close()
                Else
                    Return False
                End If
            End With
            Return True
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        Finally
            If dr IsNot Nothing Then dr.Close()
            If _WRDBProject IsNot Nothing AndAlso _WRDBProject.DB IsNot Nothing Then _WRDBProject.DB.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Opens a WRDB 5 project by name and loads its PCodes and Stations tables into the support
    ''' dictionaries; SQL errors show as a warning with the provider's message and any other error
    ''' goes to ErrorMsg.
    ''' </summary>
    Public Function CreateWRDB5Table(ByVal WRDB5ProjectName As String) As Boolean
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            _DataSource = WRDB5ProjectName
            _ProjectName = WRDB5ProjectName

            ' A project whose DB could not be opened ends the load before the table type is set.
            _WRDBProject = New WRDB.Project.clsProject(_ProjectName, False, "")
            If _WRDBProject.DB Is Nothing Then Return False
            _TableType = enumTableType.WRDB5

            If Not _WRDBProject.ResetPDox("PCODES") Then Return False
            Dim sd As New structPCodeSupport
            Dim s As String = ""

            dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT PCode,Anal_Name,Units,Det_Limit,Min_Criteria,Max_Criteria FROM PCodes", CommandBehavior.Default)
            While dr IsNot Nothing AndAlso dr.Read
                s = ""
                s = TestNull(dr.GetValue(0), "")
                sd.Name = TestNull(dr.GetValue(1), "")
                sd.Units = TestNull(dr.GetValue(2), "")
                sd.DetectionLimit = TestNull(dr.GetValue(3), Double.MaxValue)
                sd.MinCriteria = TestNull(dr.GetValue(4), Double.MinValue)
                sd.MaxCriteria = TestNull(dr.GetValue(5), Double.MaxValue)
                If s <> "" Then PCodeSupport.Add(s, sd)
            End While
            dr.Close()

            _WRDBProject.ResetPDox("Stations")
            Dim ss As New structStationSupport

            dr = _WRDBProject.DB.ExecuteReader("SELECT Station_ID,Station_Name,Branch_ID,River_Mile FROM Stations", CommandBehavior.Default)
            ' Rows with a null Station_ID are skipped and reading continues with the next row.
            While dr IsNot Nothing AndAlso dr.Read
                If Not dr.IsDBNull(0) Then
                    ss.StationID = dr.GetString(0)
                    ss.Name = TestNull(dr.GetValue(1), "")
                    ss.BranchID = TestNull(dr.GetValue(2), "")
                    ss.RiverMile = TestNull(dr.GetValue(3), 0)
                    StationSupport.Add(ss.StationID, ss)
                End If
            End While
            dr.Close()

            Return True
        Catch ex As DBProviders.DbSqlException
            WarningMsg(ex.Message)
            Return False
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        Finally
            If dr IsNot Nothing Then dr.Close()
            If _WRDBProject IsNot Nothing AndAlso _WRDBProject.DB IsNot Nothing Then _WRDBProject.DB.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Same loading as the by-name overload but for a project object already opened by the caller,
    ''' which becomes this table's project; both dictionaries are cleared first, and the PCodes and
    ''' Stations tables are read only when they exist.
    ''' </summary>
    Public Function CreateWRDB5Table(ByVal WRDB5Project As Project.clsProject) As Boolean
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            _DataSource = WRDB5Project.Name
            _ProjectName = WRDB5Project.Name
            _WRDBProject = WRDB5Project
            If _WRDBProject.DB Is Nothing Then Return False
            _TableType = enumTableType.WRDB5

            PCodeSupport.Clear()
            If _WRDBProject.DB.TableExists("PCodes") Then
                Dim sd As New structPCodeSupport
                Dim s As String = ""

                dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT PCode,Anal_Name,Units,Det_Limit,Min_Criteria,Max_Criteria FROM PCodes", CommandBehavior.Default)
                While dr IsNot Nothing AndAlso dr.Read
                    s = ""
                    s = TestNull(dr.GetValue(0), "")
                    sd.Name = TestNull(dr.GetValue(1), "")
                    sd.Units = TestNull(dr.GetValue(2), "")
                    sd.DetectionLimit = TestNull(dr.GetValue(3), Double.MaxValue)
                    sd.MinCriteria = TestNull(dr.GetValue(4), Double.MinValue)
                    sd.MaxCriteria = TestNull(dr.GetValue(5), Double.MaxValue)
                    If s <> "" Then PCodeSupport.Add(s, sd)
                End While
                dr.Close()
            End If

            StationSupport.Clear()
            If _WRDBProject.DB.TableExists("Stations") Then
                Dim ss As New structStationSupport

                dr = _WRDBProject.DB.ExecuteReader("SELECT Station_ID,Station_Name,Branch_ID,River_Mile FROM Stations", CommandBehavior.Default)
                While dr IsNot Nothing AndAlso dr.Read
                    If Not dr.IsDBNull(0) Then
                        ss.StationID = dr.GetString(0)
                        ss.Name = TestNull(dr.GetValue(1), "")
                        ss.BranchID = TestNull(dr.GetValue(2), "")
                        ss.RiverMile = TestNull(dr.GetValue(3), 0)
                        StationSupport.Add(ss.StationID, ss)
                    End If
                End While
                dr.Close()
            End If

            Return True
        Catch ex As DBProviders.DbSqlException
            WarningMsg(ex.Message)
            Return False
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        Finally
            If dr IsNot Nothing Then dr.Close()
            If _WRDBProject IsNot Nothing AndAlso _WRDBProject.DB IsNot Nothing Then _WRDBProject.DB.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Reads an external connection, receives a project and table name from GetData, then loads the
    ''' project as a WRDB 5 table before relabelling it External; returns False when GetData fails.
    ''' </summary>
    Public Function CreateExternalTable(ByVal ConnectionName As String, ByVal TableConnectionName As String) As Boolean
        Dim ini As New Project.clsWRDBIniFile

        ExternalData = New External.clsExternalData(ini, Nothing, ConnectionName, TableConnectionName, False)

        Dim tblProject As clsProject = Nothing
        Dim TableName As String = ""
        ' GetData fills tblProject and TableName through its ByRef arguments.
        If ExternalData.GetData(tblProject, TableName) Then
            CreateWRDB5Table(tblProject)
            ' The type is switched to External before TableName is assigned, so the setter takes
            ' none of its branches and no criteria object is built.
            _TableType = enumTableType.External
            Me.TableName = TableName
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Keeps a clone of the calibration set and builds the station and PCode support lists from its
    ''' branch, station and parameter tree, borrowing attributes from the measured table where it
    ''' already knows the code.
    ''' </summary>
    Public Function CreateCalibrationTable(ByVal Calib As clsCalibration) As Boolean
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            _Calibration = Calib.Clone
            _TableName = Calib.Name
            _TableType = enumTableType.Calibration
            'Create table, Branches, Stations, Parameters, PCodes, StationPCodes, WRDB_Criteria
            'First, fill out the PCode and station support lists
            With Calibration
                ' Walks every branch, station and parameter; each measured station or PCode
                ' reference found in the measured table borrows its support entry, otherwise one
                ' is built from the calibration objects themselves.
                For Each Branch As clsBranch In .dictBranches.Values
                    For Each Station As clsStation In Branch.dictStations.Values
                        For Each Parm As clsParameter In Station.dictParameters.Values
                            'fill out the stations support list
                            For Each rs As String In Parm.lstStationsMeas
                                Dim ssMeas As New structStationSupport
                                If .tblMeasured.StationSupport.ContainsKey(rs) Then
                                    ssMeas = .tblMeasured.StationSupport(rs)
                                Else
                                    ssMeas.StationID = Station.Name
                                    ssMeas.Name = Station.Name
                                    ' River mile comes from the station's Length and the branch ID
                                    ' from the branch's name when the measured table has no entry.
                                    ssMeas.RiverMile = Station.Length
                                    ssMeas.BranchID = Branch.Name
                                End If
                                ' Entries are keyed by the calibration station's name even when
                                ' the values were borrowed from a measured station with another
                                ' ID; the first entry stored for a name is kept.
                                If Not StationSupport.ContainsKey(Station.Name) Then StationSupport.Add(Station.Name, ssMeas)
                            Next

                            'fill out the PCodes support list
                            For Each ss As String In Parm.lstParametersMeas
                                Dim sdMeas As New structPCodeSupport
                                If .tblMeasured.PCodeSupport.ContainsKey(ss) Then
                                    sdMeas = .tblMeasured.PCodeSupport(ss)
                                Else
                                    ' Fallback PCode support uses the parameter name, blank units,
                                    ' open criteria bounds and a detection limit of 0.
                                    sdMeas.Name = Parm.Name
                                    sdMeas.Units = ""
                                    sdMeas.MinCriteria = Double.MinValue
                                    sdMeas.MaxCriteria = Double.MaxValue
                                    sdMeas.DetectionLimit = 0
                                End If
                                If Not PCodeSupport.ContainsKey(Parm.Name) Then PCodeSupport.Add(Parm.Name, sdMeas)
                            Next
                        Next
                    Next
                Next
            End With
            Return True
        Catch ex As DBProviders.DbSqlException
            WarningMsg(ex.Message)
            Return False
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try
    End Function

#End Region
    ''' <summary>
    ''' Two tables are equal when DataSource and TableName match; TableName falls back to TableFile,
    ''' so tables without a SQL name compare by file name.
    ''' </summary>
    Public Overloads Function Equals(ByVal tbl As clsTable) As Boolean
        Return _DataSource = tbl.DataSource And _TableName = tbl.TableName
    End Function

    ''' <summary>
    ''' Builds an axis caption from the PCode's support entry, so "TEMP" with Name "Water
    ''' temperature" and Units "deg C" becomes "TEMP: Water temperature (deg C)"; blank units leave
    ''' a trailing space, and an unknown PCode is returned as it is.
    ''' </summary>
    Private Function AxisLabel(ByVal PCode As String) As String
        If PCodeSupport.ContainsKey(PCode) Then
            Dim sd As structPCodeSupport = PCodeSupport(PCode)
            Return String.Format("{0}: {1} {2}", PCode, sd.Name.Trim, IIf(sd.Units.Trim = "", "", "(" & sd.Units.Trim & ")"))
        Else
            Return PCode
        End If
    End Function

#End Region

#Region "Open table object, retrieve parameters"
    ''' <summary>
    ''' Returns "All Branches" followed by the table's branches; GetStationList treats that first
    ''' entry, like an empty string, as no branch filter.
    ''' </summary>
    Friend Function GetBranchList() As List(Of String)
        GetBranchList = New List(Of String)
        GetBranchList.Add("All Branches")

        ' BMD branches are read only when the file has the branch variable; other types outside
        ' the three branches below get just "All Branches".
        If _TableType = enumTableType.BMD AndAlso Not BMDFieldNum(0) = -1 Then

            With _dsBMD
                For i As Integer = 0 To .NumSegments - 1
                    ' Each segment's branch is its Branch_Num value at time index 0; with names
                    ' loaded, branch 2 is shown as "2 - " plus the second name, and the same
                    ' branch from several segments is listed once.
                    Dim Branch As Integer = CInt(.Conc(BMDFieldName(0), .SegmentName(i), 0))
                    Dim s As String
                    If _BranchName.Count = 0 Then
                        s = Branch
                    Else
                        s = String.Format("{0} - {1}", Branch, _BranchName(Branch - 1))
                    End If
                    If Not GetBranchList.Contains(s) Then GetBranchList.Add(s)
                Next
            End With

        ElseIf _TableType = enumTableType.Calibration Then
            With Calibration
                For Each Branch As String In .dictBranches.Keys
                    GetBranchList.Add(Branch)
                Next
            End With
        ElseIf _TableType = enumTableType.WRDB4 Or _TableType = enumTableType.WRDB5 Then
            Dim dr As System.Data.Common.DbDataReader = Nothing
            Try
                With _WRDBProject
                    ' Branch_ID is contained in the Stations.DB file.
                    If .DB.TableExists("Stations") Then

                        ' Branches come from a join of the Stations support table with the data
                        ' table, so only branches of stations that have data are listed; any error
                        ' leaves the list as built so far.
                        dr = .DB.ExecuteReader("SELECT DISTINCT Branch_ID FROM Stations,{0} Dta WHERE Dta.Station_ID=Stations.Station_ID", _TableName)
                        While dr IsNot Nothing AndAlso dr.Read
                            If Not dr.IsDBNull(0) Then GetBranchList.Add(dr.GetString(0))
                        End While
                        dr.Close() : dr = Nothing
                    End If
                End With
            Catch ex As Exception
            Finally
                If dr IsNot Nothing Then dr.Close()
                _WRDBProject.DB.CloseConnection()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Lists the PCodes for one station, or for all stations when StationID is empty; returns
    ''' Nothing after showing a message when a query fails, so callers must check for it.
    ''' </summary>
    Friend Function GetPCodeList(ByVal StationID As String) As List(Of String)
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            ' UseWaitCursor plus DoEvents shows the wait cursor before a possibly slow query; the
            ' Finally block turns it off again.
            Application.UseWaitCursor = True
            Application.DoEvents()

            GetPCodeList = New List(Of String)

            ' BMD and WRDB data tables return every PCode regardless of StationID.
            If _TableType = enumTableType.BMD Then
                With _dsBMD
                    'add variables to PCodes list
                    For i As Integer = 0 To .NumVars - 1
                        If Not IsReservedField(.VarName(i)) Then GetPCodeList.Add(.VarName(i))
                    Next
                End With
            ElseIf _TableType = enumTableType.WRDBData Then
                With _dsData
                    ' Skips the first two fields of the data file and keeps each field name's text
                    ' before the first space, matching the keys built by CreateWRDBDataTable.
                    For i As Integer = 2 To .FieldNames.Count - 1
                        GetPCodeList.Add(.FieldNames.Item(i).Split(" "c)(0))
                    Next
                End With
            ElseIf _TableType = enumTableType.Calibration Then
                With Calibration
                    For Each Branch As clsBranch In .dictBranches.Values
                        For Each Station As clsStation In Branch.dictStations.Values
                            ' Calibration stations match by name, or all match when StationID is
                            ' empty; each PCode appears once.
                            If Station.Name = StationID Or StationID = "" Then
                                For Each PCode As String In Station.dictParameters.Keys
                                    If Not GetPCodeList.Contains(PCode) Then
                                        GetPCodeList.Add(PCode)
                                    End If
                                Next
                            End If
                        Next
                    Next
                End With
            Else
                If StationID = "" Then
                    dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT PCode FROM {0} ORDER BY PCode", _TableName)
                Else
                    ' Only the text before " - " is used as the station ID, removing the label
                    ' that GetStationList adds, so "ST01 - Upper Reach" queries "ST01"; single
                    ' quotes are doubled for the SQL literal.
                    dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT PCode FROM {0} WHERE Station_ID='{1}' ORDER BY PCode", _TableName, Replace(StringSplit(StationID, " - ", False)(0), "'", "''"))
                End If
                While dr IsNot Nothing AndAlso dr.Read
                    If Not dr.IsDBNull(0) Then GetPCodeList.Add(dr.GetString(0))
                End While
            End If

        Catch sqlex As WRDB.DBProviders.DbSqlException
            WarningMsg(sqlex.Message)
            Return Nothing
        Catch ex As Exception
            ErrorMsg("", ex)
            Return Nothing
        Finally
            If dr IsNot Nothing Then dr.Close()
            If _WRDBProject IsNot Nothing Then _WRDBProject.DB.CloseConnection()
            Application.UseWaitCursor = False
        End Try
    End Function

    ''' <summary>
    ''' Same as the single-station overload but for several stations at once; BMD and WRDB data
    ''' tables still return all their PCodes.
    ''' </summary>
    Friend Function GetPCodeList(ByVal StationIDs() As String) As List(Of String)
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            Application.UseWaitCursor = True
            Application.DoEvents()

            GetPCodeList = New List(Of String)
            Dim sNameList As List(Of String)
            If _TableType = enumTableType.BMD Then
                With _dsBMD
                    'add variables to PCodes list
                    For i As Integer = 0 To .NumVars - 1
                        If Not IsReservedField(.VarName(i)) Then GetPCodeList.Add(.VarName(i))
                    Next
                End With
            ElseIf _TableType = enumTableType.WRDBData Then
                With _dsData
                    ' Returns the data file's own PCodes list rather than a new list built here.
                    GetPCodeList = .PCodes
                End With
            ElseIf _TableType = enumTableType.Calibration Then
                sNameList = New List(Of String)
                sNameList.AddRange(StationIDs)
                For Each Branch As clsBranch In Calibration.dictBranches.Values
                    For Each Station As clsStation In Branch.dictStations.Values
                        If sNameList.Contains(Station.Name) Then
                            For Each PCode As String In Station.dictParameters.Keys
                                If Not GetPCodeList.Contains(PCode) Then
                                    GetPCodeList.Add(PCode)
                                End If
                            Next
                        End If
                    Next
                Next
            Else
                Dim str As String = ""
                For Each S As String In StationIDs
                    ' Builds the IN list from each ID before " - " with quotes doubled, so {"ST01
                    ' - Upper", "ST'2"} becomes "'ST01','ST''2'".
                    str &= IIf(str = "", "", ",") & "'" & Replace(StringSplit(S, " - ", False)(0), "'", "''") & "'"
                Next
                dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT PCode FROM {0} WHERE Station_ID IN ({1}) ORDER BY PCode", _WRDBProject.DB.AddBrackets(_TableName), str)
                While dr IsNot Nothing AndAlso dr.Read
                    If Not dr.IsDBNull(0) Then GetPCodeList.Add(dr.GetString(0))
                End While
            End If
        Catch sqlex As WRDB.DBProviders.DbSqlException
            WarningMsg(sqlex.Message)
            Return Nothing
        Catch ex As Exception
            ErrorMsg("", ex)
            Return Nothing
        Finally
            If dr IsNot Nothing Then dr.Close()
            If _WRDBProject IsNot Nothing Then _WRDBProject.DB.CloseConnection()
            Application.UseWaitCursor = False
        End Try
    End Function

    ''' <summary>
    ''' Lists station labels for a branch, or for all branches when BranchName is "All Branches" or
    ''' empty; database stations known to StationSupport are shown as "ID - Name". Returns Nothing
    ''' after a message when a query fails.
    ''' </summary>
    Friend Function GetStationList(ByVal BranchName As String) As List(Of String)
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            GetStationList = New List(Of String)
            Select Case _TableType
                Case enumTableType.BMD
                    With _dsBMD
                        ' Without a branch filter each segment is listed as "segment - Name"; with
                        ' a filter, segments are compared by branch only when the file has the
                        ' branch variable, otherwise the list stays empty.
                        If BranchName = "All Branches" Or BranchName = "" Then
                            For i As Integer = 0 To .NumSegments - 1
                                Dim sSeg As String = .SegmentName(i)
                                GetStationList.Add(String.Format("{0} - {1}", sSeg, StationSupport(sSeg).Name))
                            Next
                        ElseIf Not BMDFieldNum(0) = -1 Then
                            For i As Integer = 0 To .NumSegments - 1
                                Dim sSeg As String = .SegmentName(i)
                                Dim Branch As Integer = 0
                                Try
                                    ' A branch value that cannot be read leaves the segment at
                                    ' branch 0.
                                    Branch = CInt(.Conc(BMDFieldName(0), sSeg, 0))
                                Catch ex As Exception
                                End Try
                                ' Val reads the leading number of the branch label from
                                ' GetBranchList, so "3 - Upper" matches segments whose branch is
                                ' 3.
                                If Branch = Val(BranchName) Then GetStationList.Add(String.Format("{0} - {1}", sSeg, StationSupport(sSeg).Name))
                            Next
                        End If
                    End With
                Case enumTableType.WRDBData
                    ' Data files have no branch information, so every station is listed whatever
                    ' BranchName is.
                    For Each sSeg As String In _dsData.StationIDs
                        GetStationList.Add(String.Format("{0}", sSeg))
                    Next
                Case enumTableType.Calibration
                    If BranchName = "All Branches" Or BranchName = "" Then
                        For Each Branch As clsBranch In Calibration.dictBranches.Values
                            For Each Station As String In Branch.dictStations.Keys
                                If Not GetStationList.Contains(Station) Then GetStationList.Add(Station)
                            Next
                        Next
                    Else
                        ' A specific calibration branch is looked up by its dictionary key; a name
                        ' that is not a key throws, which the Catch below turns into a message and
                        ' a Nothing result.
                        Dim Branch As clsBranch = Calibration.dictBranches(BranchName)
                        For Each Station As String In Branch.dictStations.Keys
                            GetStationList.Add(Station)
                        Next
                    End If
                Case Else
                    ' For database tables the PDox connection is reset to the tables connection
                    ' before querying; without a project the list stays empty.
                    If Not (WRDBProject Is Nothing) Then
                        'need to reset PDox to tables connection
                        _WRDBProject.ResetPDox("")
                        If BranchName = "All Branches" Or BranchName = "" Then
                            dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT Station_ID FROM {0} ORDER BY Station_ID", _WRDBProject.DB.AddBrackets(_TableName.Replace("'", "")))
                        Else
                            'query the remote table file
                            If Not _WRDBProject.CopyPDoxSupportTables(clsProject.enumTableTypes.BranchesTable, clsProject.enumTableTypes.StationsTable) Then Return Nothing
                            ' Filtering by branch needs the Branches and Stations support tables
                            ' copied first; a failed copy returns Nothing, otherwise the data
                            ' table is joined to Stations on Station_ID.
                            dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT Dta.Station_ID FROM {0} Dta,Stations WHERE Dta.Station_ID=Stations.Station_ID AND Stations.Branch_ID='{1}' ORDER BY Dta.Station_ID", _WRDBProject.DB.AddBrackets(_TableName), Replace(BranchName, "'", "''"))
                        End If
                        While dr IsNot Nothing AndAlso dr.Read
                            If Not dr.IsDBNull(0) Then
                                Dim sSeg As String = dr.GetString(0)
                                If StationSupport.ContainsKey(sSeg) Then sSeg = String.Format("{0} - {1}", sSeg, StationSupport(sSeg).Name)
                                GetStationList.Add(sSeg)
                            End If
                        End While
                    End If
            End Select
        Catch sqlex As WRDB.DBProviders.DbSqlException
            WarningMsg(sqlex.Message)
            Return Nothing
        Catch ex As Exception
            ErrorMsg("", ex)
            Return Nothing
        Finally
            If dr IsNot Nothing Then dr.Close()
            If Not (_WRDBProject Is Nothing) Then _WRDBProject.DB.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Lists the stations that have results for one PCode; BMD and WRDB data tables ignore PCode
    ''' and list every station.
    ''' </summary>
    Friend Function GetStationListByPCode(ByVal PCode As String) As List(Of String)
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            GetStationListByPCode = New List(Of String)
            If _TableType = enumTableType.BMD Then
                With _dsBMD
                    For i As Integer = 0 To .NumSegments - 1
                        Dim sSeg As String = .SegmentName(i)
                        GetStationListByPCode.Add(String.Format("{0} - {1}", sSeg, StationSupport(sSeg).Name))
                    Next
                End With
            ElseIf _TableType = enumTableType.WRDBData Then
                For Each sSeg As String In _dsData.StationIDs
                    GetStationListByPCode.Add(String.Format("{0}", sSeg))
                Next
            ElseIf _TableType = enumTableType.Calibration Then
                For Each Branch As clsBranch In Calibration.dictBranches.Values
                    For Each Station As clsStation In Branch.dictStations.Values
                        If Station.dictParameters.ContainsKey(PCode) AndAlso Not GetStationListByPCode.Contains(Station.Name) Then
                            GetStationListByPCode.Add(Station.Name)
                        End If
                    Next
                Next
            Else
                If Not (WRDBProject Is Nothing) Then
                    'need to reset PDox to tables connection
                    _WRDBProject.ResetPDox("")
                    ' The PCode is cut at " - " and quotes are doubled as in the other queries;
                    ' the table name only has its single quotes removed.
                    dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT Station_ID FROM {0} WHERE PCode = '{1}' ORDER BY Station_ID", _TableName.Replace("'", ""), Replace(StringSplit(PCode, " - ", False)(0), "'", "''"))
                    While dr IsNot Nothing AndAlso dr.Read
                        If Not dr.IsDBNull(0) Then
                            Dim sSeg As String = dr.GetString(0)
                            If StationSupport.ContainsKey(sSeg) Then sSeg = String.Format("{0} - {1}", sSeg, StationSupport(sSeg).Name)
                            GetStationListByPCode.Add(sSeg)
                        End If
                    End While
                End If
            End If
        Catch sqlex As WRDB.DBProviders.DbSqlException
            WarningMsg(sqlex.Message)
            Return Nothing
        Catch ex As Exception
            ErrorMsg("", ex)
            Return Nothing
        Finally
            If dr IsNot Nothing Then dr.Close()
            If Not (_WRDBProject Is Nothing) Then _WRDBProject.DB.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Returns through MinDate and MaxDate the first and last dates of the table; returns False
    ''' after a message on an error, leaving whatever bounds were already assigned.
    ''' </summary>
    Friend Function GetDateRange(ByRef MinDate As Date, ByRef MaxDate As Date) As Boolean
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            Application.UseWaitCursor = True
            Application.DoEvents()

            ' Starting with the bounds reversed lets the first date read replace both; a table
            ' with no dates leaves them reversed (MinDate after MaxDate).
            MinDate = Date.MaxValue
            MaxDate = Date.MinValue

            If _TableType = enumTableType.BMD Then
                With _dsBMD
                    ' For BMD files the first and last entries of the time axis are taken as the
                    ' bounds.
                    MinDate = .Time(0)
                    MaxDate = .Time(.NumTimes - 1)
                End With
            ElseIf _TableType = enumTableType.WRDBData Then
                With _dsData
                    ' Scans every row of the data file and compares the second item, converted to
                    ' a date, against both bounds.
                    While .Read
                        If CDate(.Items(1)) < MinDate Then MinDate = CDate(.Items(1))
                        If CDate(.Items(1)) > MaxDate Then MaxDate = CDate(.Items(1))
                    End While
                End With
            ElseIf _TableType = enumTableType.Calibration Then
                With Calibration
                    ' Simulated dates should alwasy be returned before Measured data; Measured
                    ' data simply extend the min and max dates. 
                    If Not .tblSimulated.GetDateRange(MinDate, MaxDate) Then Return False
                    ' Measured dates only widen the simulated range; both calibration tables must
                    ' succeed or the call returns False.
                    Dim CalibMinDate As Date, CalibMaxDate As Date
                    If Not .tblMeasured.GetDateRange(CalibMinDate, CalibMaxDate) Then Return False
                    If CalibMinDate < MinDate Then MinDate = CalibMinDate
                    If CalibMaxDate > MaxDate Then MaxDate = CalibMaxDate
                End With
            Else
                ' MIN and MAX ignore null dates; a null result leaves that bound at its reversed
                ' start value.
                dr = _WRDBProject.DB.ExecuteReader("SELECT MIN(Date_Time) AS MINDATE, MAX(Date_Time) AS MAXDATE FROM {0}", _TableName)
                If dr IsNot Nothing AndAlso dr.Read Then
                    If Not dr.IsDBNull(0) Then MinDate = CDate(dr.GetValue(0))
                    If Not dr.IsDBNull(1) Then MaxDate = CDate(dr.GetValue(1))
                End If
            End If

            Return True
        Catch sqlex As WRDB.DBProviders.DbSqlException
            WarningMsg(sqlex.Message)
            Return False
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        Finally
            If dr IsNot Nothing Then dr.Close()
            Application.UseWaitCursor = False
        End Try
    End Function

    ''' <summary>
    ''' Returns through MinDepth and MaxDepth the span of Depth_M values; BMD files and data files
    ''' without a Depth_M field return False, and a failed database query also returns False without
    ''' a message.
    ''' </summary>
    Friend Function GetDepthRange(ByRef MinDepth As Double, ByRef MaxDepth As Double) As Boolean
        Dim iCount As Integer
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            Application.UseWaitCursor = True
            Application.DoEvents()

            MinDepth = Double.MaxValue
            MaxDepth = Double.MinValue
            If _TableType = enumTableType.BMD Then
                Return False
            ElseIf _TableType = enumTableType.WRDBData Then
                With _dsData
                    ' Val turns a non-numeric depth into 0, so such a row counts as a depth of 0
                    ' in the range.
                    If .ContainsFieldName("Depth_M") Then
                        While .Read
                            If Val(.Items("Depth_M")) < MinDepth Then MinDepth = .Items("Depth_M")
                            If Val(.Items("Depth_M")) > MaxDepth Then MaxDepth = .Items("Depth_M")
                        End While
                    Else
                        Return False
                    End If
                End With
            ElseIf _TableType = enumTableType.Calibration Then
                With Calibration
                    ' Simulated dates should alwasy be returned before Measured data; Measured
                    ' data simply extend the min and max dates. 
                    If Not .tblSimulated.GetDepthRange(MinDepth, MaxDepth) Then Return False
                    Dim CalibMinDepth As Double, CalibMaxDepth As Double
                    If Not .tblMeasured.GetDepthRange(CalibMinDepth, CalibMaxDepth) Then Return False
                    If CalibMinDepth < MinDepth Then MinDepth = CalibMinDepth
                    If CalibMaxDepth > MaxDepth Then MaxDepth = CalibMaxDepth
                End With
            Else
                Try
                    ' The range comes from non-null depths only; the separate count then checks
                    ' for rows with no depth.
                    dr = _WRDBProject.DB.ExecuteReader("SELECT MIN(Depth_M) AS MINDEPTH, MAX(Depth_M) AS MAXDEPTH FROM {0} WHERE Depth_M IS NOT NULL", _TableName)
                    If dr IsNot Nothing AndAlso dr.Read Then
                        If Not dr.IsDBNull(0) Then MinDepth = CDbl(dr.GetValue(0))
                        If Not dr.IsDBNull(1) Then MaxDepth = CDbl(dr.GetValue(1))
                    End If
                    dr.Close() : dr = Nothing
                    iCount = CInt(_WRDBProject.DB.ExecuteScalar("SELECT COUNT(*) FROM {0} WHERE Depth_M IS NULL", _TableName))
                    ' Rows without a depth are taken to be at 0, so the range is stretched to
                    ' include it: depths 2 to 10 plus one null row give 0 to 10.
                    If iCount > 0 Then
                        MinDepth = Math.Min(0, MinDepth)
                        MaxDepth = Math.Max(0, MaxDepth)
                    End If
                Catch ex As Exception
                    Return False
                End Try
            End If

            ' When no depth was found the bounds are widened to the whole Double range, so a later
            ' depth filter built from them keeps everything.
            If MinDepth = Double.MaxValue Then MinDepth = Double.MinValue
            If MaxDepth = Double.MinValue Then MaxDepth = Double.MaxValue

            Return True
        Catch sqlex As WRDB.DBProviders.DbSqlException
            WarningMsg(sqlex.Message)
            Return False
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        Finally
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            Application.UseWaitCursor = False
        End Try
    End Function

    ''' <summary>
    ''' Lists the dates with results for several stations and an optional PCode, formatted with
    ''' MyDateTimeFormat; returns Nothing after a message when a query fails.
    ''' </summary>
    Friend Function GetDateList(ByVal StationIDs() As String, Optional ByVal PCode As String = "") As List(Of String)
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            Application.UseWaitCursor = True
            Application.DoEvents()

            GetDateList = New List(Of String)
            ' BMD files share one time axis, so every time step is listed whatever station or
            ' PCode is passed.
            If _TableType = enumTableType.BMD Then
                With _dsBMD
                    For i As Integer = 0 To .NumTimes - 1
                        GetDateList.Add(.Time(i).ToString(MyDateTimeFormat))
                    Next
                End With
            ElseIf _TableType = enumTableType.WRDBData Then
                With _dsData
                    ' Data files are read for the first station only; its label is cut at " - "
                    ' before it becomes the active station.
                    .ActiveStationID = StringSplit(StationIDs(0), " - ", False)(0)
                    While .Read
                        GetDateList.Add(.Items(1))
                    End While
                End With
            ElseIf _TableType = enumTableType.Calibration Then
                Dim Calib As clsCalibration = Calibration
                ' Simulated dates come first, measured dates not yet listed are appended, and the
                ' result is sorted.
                GetDateList = Calib.tblSimulated.GetDateList(StationIDs, PCode)
                For Each dt As Date In Calib.tblMeasured.GetDateList(StationIDs, PCode)
                    If Not GetDateList.Contains(dt) Then GetDateList.Add(dt)
                Next
                GetDateList.Sort()
            Else
                Dim str As String = ""
                Dim sPCode As String = ""
                For Each S As String In StationIDs
                    S = StringSplit(S, " - ", False)(0)
                    str &= IIf(str = "", "", ",") & "'" & Replace(S, "'", "''") & "'"
                Next
                ' The PCode condition is added only when a PCode is given, with its quotes
                ' doubled.
                If Not PCode = "" Then sPCode = String.Format(" AND PCode='{0}'", Replace(PCode, "'", "''"))
                dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT Date_Time FROM {0} WHERE Station_ID IN ({1}) {2} ORDER BY Date_Time", _TableName, str, sPCode)
                While dr IsNot Nothing AndAlso dr.Read
                    If Not dr.IsDBNull(0) Then GetDateList.Add(dr.GetDateTime(0).ToString(MyDateTimeFormat))
                End While
            End If
        Catch sqlex As WRDB.DBProviders.DbSqlException
            WarningMsg(sqlex.Message)
            Return Nothing
        Catch ex As Exception
            ErrorMsg("", ex)
            Return Nothing
        Finally
            If dr IsNot Nothing Then dr.Close()
            If _WRDBProject IsNot Nothing Then _WRDBProject.DB.CloseConnection()
            Application.UseWaitCursor = False
        End Try
    End Function

    ''' <summary>
    ''' Lists the dates with results for one station and PCode, formatted with MyDateTimeFormat;
    ''' returns Nothing after a message when a query fails.
    ''' </summary>
    Friend Function GetDateList(ByVal StationID As String, ByVal PCode As String) As List(Of String)
        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            Application.UseWaitCursor = True
            Application.DoEvents()

            GetDateList = New List(Of String)
            If _TableType = enumTableType.BMD Then
                With _dsBMD
                    For i As Integer = 0 To .NumTimes - 1
                        GetDateList.Add(.Time(i).ToString(MyDateTimeFormat))
                    Next
                End With
            ElseIf _TableType = enumTableType.WRDBData Then
                With _dsData
                    ' Only the part before " - " becomes the active station of the data file.
                    .ActiveStationID = StringSplit(StationID, " - ", False)(0)
                    While .Read
                        GetDateList.Add(.Items(1))
                    End While
                End With
            ElseIf _TableType = enumTableType.Calibration Then
                Dim Calib As clsCalibration = Calibration
                GetDateList = Calib.tblSimulated.GetDateList(StationID, PCode)
                For Each dt As Date In Calib.tblMeasured.GetDateList(StationID, PCode)
                    If Not GetDateList.Contains(dt) Then GetDateList.Add(dt)
                Next
                GetDateList.Sort()
            Else
                ' Station and PCode are used as given with their single quotes doubled; here no "
                ' - " label is removed from the station.
                dr = _WRDBProject.DB.ExecuteReader("SELECT DISTINCT Date_Time FROM {0} WHERE Station_ID = '{1}' AND PCode = '{2}' ORDER BY Date_Time", _TableName, Replace(StationID, "'", "''"), Replace(PCode, "'", "''"))
                While dr IsNot Nothing AndAlso dr.Read
                    If Not dr.IsDBNull(0) Then GetDateList.Add(dr.GetDateTime(0).ToString(MyDateTimeFormat))
                End While
            End If

        Catch sqlex As WRDB.DBProviders.DbSqlException
            WarningMsg(sqlex.Message)
            Return Nothing
        Catch ex As Exception
            ErrorMsg("", ex)
            Return Nothing
        Finally
            If dr IsNot Nothing Then dr.Close()
            If _WRDBProject IsNot Nothing Then _WRDBProject.DB.CloseConnection()
            Application.UseWaitCursor = False
        End Try
    End Function

    ''' <summary>
    ''' Builds a two-column table (Date_Time, Result) of one station's results for one PCode,
    ''' applying the date, depth, LEW_Pct and code filters where the source has those columns;
    ''' returns Nothing after a message when anything throws. Date bounds left at 1/1/1000 or at
    ''' Date.MinValue/MaxValue mean no date limit.
    ''' </summary>
    Friend Function GetResults(ByVal StationID As String, ByVal PCode As String,
                               Optional ByVal MinDate As Date = #1/1/1000#, Optional ByVal MaxDate As Date = #1/1/1000#,
                Optional ByVal MinDepth As Double = Double.MinValue, Optional ByVal MaxDepth As Double = Double.MaxValue,
                Optional ByVal MinLEW As Double = Double.MinValue, Optional ByVal MaxLEW As Double = Double.MaxValue,
                Optional ByVal CCodeList As List(Of String) = Nothing,
                Optional ByVal LCodeList As List(Of String) = Nothing,
                Optional ByVal SCodeList As List(Of String) = Nothing,
                Optional ByVal QCodeList As List(Of String) = Nothing) As DataTable

        Dim dr As System.Data.Common.DbDataReader = Nothing
        Try
            ' Reset first so that the counters describe only this call's rows.
            NumExceed = 0
            NumNonCalc = 0
            NumNonDetect = 0

            ' A bound left at its default or at the extreme Date value becomes a date 100 years
            ' before or after now, which keeps the SQL BETWEEN clause within a range the databases
            ' accept.
            If MinDate = #1/1/1000# Or MinDate = Date.MinValue Then MinDate = Now.AddYears(-100)
            If MaxDate = #1/1/1000# Or MaxDate = Date.MaxValue Then MaxDate = Now.AddYears(100)

            Dim dt As New DataTable
            dt.Columns.Add("Date_Time", GetType(Date))
            dt.Columns.Add("Result", GetType(Double))
            If Me.TableType = enumTableType.BMD Then

                With dsBMD
                    ' Conc returns one Single per entry of the time axis, so position i of both
                    ' arrays describes the same time step.
                    Dim dtm() As Date = .Times
                    Dim res() As Single = Nothing
                    Try
                        res = .Conc(StationID, PCode)
                    Catch ex As Exception
                        Return Nothing
                    End Try
                    For i As Integer = 0 To dtm.Length - 1
                        ' NaN marks a missing value and is left out of the series.
                        If Single.IsNaN(res(i)) Then
                        Else
                            dt.Rows.Add(dtm(i), res(i))
                        End If
                    Next
                End With

            ElseIf Me.TableType = enumTableType.WRDBData Then
                Dim idxField As Integer = -1, idxDepth As Integer = -1

                With dsData
                    ' The station is passed to the data file exactly as given.
                    .ActiveStationID = StationID

                    'find the appropriate PCode field
                    idxField = -1
                    ' Field i matches when its first word or its whole name equals PCode, so
                    ' "TEMP" matches "TEMP Water temperature (deg C)"; the search starts at the
                    ' third field as in GetPCodeList.
                    For i As Integer = 2 To .FieldNames.Count - 1
                        If .FieldNames.Item(i).Split(" "c)(0) = PCode Or
                           .FieldNames.Item(i) = PCode Then idxField = i : Exit For
                    Next
                    ' A file in long format has one Result field instead of one field per PCode,
                    ' so that field is used when no PCode field matches.
                    If idxField = -1 Then idxField = .FieldNames.IndexOf("Result")
                    If idxField = -1 Then Throw New ApplicationException("Unable to reference field for selected PCode: " & PCode)

                    ' Without a Depth_M field the data file's own GetDataTable result is returned
                    ' as it is, so the depth loop below is not used.
                    idxDepth = .FieldIndex("Depth_M")
                    If idxDepth = -1 Then
                        Return .GetDataTable(StationID, PCode)
                    Else
                        Dim dtTime As Date = Date.MinValue, res As Double
                        While .Read
                            dtTime = .Items("Date_Time")
                            res = .Items(idxField)
                            ' Depth filtering applies only when a minimum depth was given; rows
                            ' with a non-numeric depth are then left out.
                            If MinDepth <> Double.MinValue AndAlso idxDepth <> -1 Then
                                Dim DepthStr = .Items(idxDepth)
                                If IsNumeric(DepthStr) AndAlso Val(DepthStr) >= MinDepth AndAlso Val(DepthStr) <= MaxDepth Then
                                    dt.Rows.Add(dtTime, res)
                                End If
                            Else
                                dt.Rows.Add(dtTime, res)
                            End If
                        End While
                    End If
                End With
            ElseIf Me.TableType = enumTableType.Calibration Then
                ' Calibration tables are not read here; the caller gets a warning and an empty
                ' table.
                WarningMsg("Invalid table type has been passed to GetResults!")
            Else
                'try and limit selected fields to improve performance
                If Not IsConvertedDB AndAlso
                    TableType = enumTableType.Folder AndAlso
                    Path.GetExtension(TableFile).ToUpper = ".TXT" Then

                    ' A plain text table is read directly with a text reader and filtered row by
                    ' row instead of going through the SQL provider.
                    Dim dsData As New WRDB.DataSource.clsDataText
                    With dsData
                        .Initialize(Database_Directory & "\" & TableFile)
                        ' FieldIndex returns -1 for a column the file lacks, and each filter below
                        ' is skipped when its column is missing.
                        Dim idxDepth As Integer = .FieldIndex("Depth_M")
                        Dim idxLEW As Integer = .FieldIndex("LEW_Pct")
                        Dim idxCCode As Integer = .FieldIndex("CCode")
                        Dim idxLCode As Integer = .FieldIndex("LCode")
                        Dim idxSCode As Integer = .FieldIndex("SCode")
                        Dim idxQCode As Integer = .FieldIndex("QCode")

                        While .Read
                            ' Every row of the file is read and rows for other stations or PCodes
                            ' are skipped.
                            If .Items("Station_ID") <> StationID OrElse .Items("PCode") <> PCode Then Continue While
                            Dim dtd As Date = Date.MinValue
                            ' Rows whose Date_Time does not parse, or falls outside the date
                            ' bounds, are skipped.
                            If Not Date.TryParse(.Items("Date_Time"), dtd) OrElse dtd < MinDate OrElse dtd > MaxDate Then Continue While
                            ' Each code filter applies only when the column exists and the list is
                            ' non-empty, and then the row's code must be in the list.
                            If idxCCode <> -1 AndAlso Not CCodeList Is Nothing AndAlso CCodeList.Count > 0 AndAlso Not CCodeList.Contains(.Items(idxCCode)) Then Continue While
                            If idxLCode <> -1 AndAlso Not LCodeList Is Nothing AndAlso LCodeList.Count > 0 AndAlso Not LCodeList.Contains(.Items(idxLCode)) Then Continue While
                            If idxSCode <> -1 AndAlso Not SCodeList Is Nothing AndAlso SCodeList.Count > 0 AndAlso Not SCodeList.Contains(.Items(idxSCode)) Then Continue While
                            If idxQCode <> -1 AndAlso Not QCodeList Is Nothing AndAlso QCodeList.Count > 0 AndAlso Not QCodeList.Contains(.Items(idxQCode)) Then Continue While
                            ' A row passes when there is no Depth_M column or no minimum depth was
                            ' given, otherwise its depth must be numeric and inside the bounds;
                            ' with bounds 0 to 5 a depth of "7.2" or "n/a" is skipped.
                            If Not (idxDepth <> -1 AndAlso Not MinDepth = Double.MinValue) OrElse
                                (IsNumeric(.Items(idxDepth)) AndAlso CDbl(.Items(idxDepth)) >= MinDepth AndAlso CDbl(.Items(idxDepth)) <= MaxDepth) Then
                                ' LEW_Pct is tested the same way as depth, using MinLEW and
                                ' MaxLEW.
                                If Not (idxLEW <> -1 AndAlso Not MinLEW = Double.MinValue) OrElse
                                (IsNumeric(.Items(idxLEW)) AndAlso CDbl(.Items(idxLEW)) >= MinLEW AndAlso CDbl(.Items(idxLEW)) <= MaxLEW) Then
                                    Dim rslt As Double
                                    ' GetResult decides whether the row is kept, converts the
                                    ' result and updates the counters.
                                    If GetResult(StationID, PCode, dtd, .Items("RCode"), .Items("Result"), rslt) Then
                                        dt.Rows.Add(dtd, rslt)
                                    End If
                                End If
                            End If
                        End While
                        ' The reader is closed and disposed here because it is local to this call.
                        .Close() : .Dispose() : dsData = Nothing
                    End With
                Else
                    Dim HasOBJECTTYPE As Boolean = False, HasDepths As Boolean = True
                    ' The column list decides which optional columns can be selected; the six
                    ' filter columns are requested only when all six exist, and the two object
                    ' columns only together.
                    Dim DBcolumnList As List(Of String) = WRDBProject.DB.GetColumnList(TableName)

                    HasOBJECTTYPE = DBcolumnList.Contains("OBJECT_TYPE") AndAlso DBcolumnList.Contains("OBJECT_VALUE")

                    'try and limit selected fields to improve performance
                    HasDepths = DBcolumnList.Contains("DEPTH_M") AndAlso DBcolumnList.Contains("LEW_PCT") AndAlso DBcolumnList.Contains("CCODE") AndAlso
                        DBcolumnList.Contains("LCODE") AndAlso DBcolumnList.Contains("SCODE") AndAlso DBcolumnList.Contains("QCODE")

                    ' The optional columns are appended after Date_Time, RCode and Result, so they
                    ' sit at positions 3 to 8 and the object columns follow them.
                    Dim sColumns As String = ""
                    If HasDepths Then sColumns &= ",Depth_M,LEW_Pct,CCode,LCode,SCode,QCode"
                    If HasOBJECTTYPE Then sColumns &= ",Object_Type,Object_Value"

                    ' Station, PCode and the date range are filtered in SQL and rows come back in
                    ' date order; DB.DateTime formats the bounds for the provider.
                    dr = WRDBProject.DB.ExecuteReader("SELECT Date_Time,RCode,Result{0} FROM {1} WHERE Station_ID='{2}' AND PCode='{3}' AND Date_Time BETWEEN {4} AND {5} ORDER BY Date_Time", sColumns, WRDBProject.DB.AddBrackets(TableName), Replace(StationID, "'", "''"), Replace(PCode, "'", "''"), WRDBProject.DB.DateTime(MinDate), WRDBProject.DB.DateTime(MaxDate))

                    If dr Is Nothing Then Return Nothing
                    Dim rslt As Double
                    While dr.Read
                        ' Rows without a date are skipped before any value is read.
                        If dr.IsDBNull(0) Then Continue While
                        Dim dtd As Date = CDate(dr.GetValue(0))
                        Dim RCode As String = TestNull(dr.GetValue(1), "")
                        Dim Result As Object = dr.GetValue(2)

                        Dim buff As Byte() = Nothing
                        Dim OBJECTLENGTH As Integer = 0
                        Dim OBJECT_DATE_TIME As Date = dtd
                        Dim OBJECT_Depth_M As Double = 0.0
                        Dim LEW_Pct As Double = 0.0
                        Dim CCode As String = ""
                        Dim LCode As String = ""
                        Dim SCode As String = ""
                        Dim QCode As String = ""

                        ' The object columns sit at positions 9 and 10 only when the six filter
                        ' columns come before them, so the stored series is read only when both
                        ' sets exist.
                        If HasDepths AndAlso HasOBJECTTYPE Then
                            Dim OBJECTTYPE As String = TestNull(dr.GetValue(9), "")
                            If WRDB.DBProviders.clsBlob.ObjectType(OBJECTTYPE) = WRDB.DBProviders.clsBlob.enumObjectType.TimeSeries AndAlso
                                Not dr.IsDBNull(10) Then

                                buff = dr.GetValue(10)
                                ' The stored series is a run of 8-byte records, so a 24-byte value
                                ' holds 3 points.
                                OBJECTLENGTH = CInt(buff.Length / 8)
                            End If
                        End If

                        ' With object columns the loop visits each stored point; otherwise it
                        ' makes exactly one pass for the row itself.
                        For Offset As Integer = 0 To CInt(IIf(HasOBJECTTYPE, OBJECTLENGTH - 1, 0))
                            If HasOBJECTTYPE Then
                                ' Each record holds a 32-bit offset in seconds from the row's
                                ' Date_Time followed by a 32-bit floating value; record 1 reads
                                ' its offset from bytes 8 to 11 and its value from bytes 12 to 15.
                                OBJECT_DATE_TIME = dtd.AddSeconds(BitConverter.ToInt32(buff, Offset * 8))
                                rslt = BitConverter.ToSingle(buff, Offset * 8 + 4)
                            Else
                                ' Null filter columns read as 0 or an empty code, so a row with a
                                ' null depth passes only when the depth bounds include 0.
                                If HasDepths Then
                                    OBJECT_Depth_M = TestNull(dr.GetValue(3), 0.0)
                                    LEW_Pct = TestNull(dr.GetValue(4), 0.0)
                                    CCode = TestNull(dr.GetValue(5), "")
                                    LCode = TestNull(dr.GetValue(6), "")
                                    SCode = TestNull(dr.GetValue(7), "")
                                    QCode = TestNull(dr.GetValue(8), "")

                                    ' Continue While inside the For leaves the remaining points
                                    ' and moves on to the next reader row.
                                    If OBJECT_Depth_M < MinDepth OrElse OBJECT_Depth_M > MaxDepth Then Continue While
                                    If LEW_Pct < MinLEW OrElse LEW_Pct > MaxLEW Then Continue While
                                    If Not (CCodeList Is Nothing OrElse CCodeList.Count <= 0 OrElse CCodeList.Contains(CCode)) Then Continue While
                                    If Not (LCodeList Is Nothing OrElse LCodeList.Count <= 0 OrElse LCodeList.Contains(LCode)) Then Continue While
                                    If Not (SCodeList Is Nothing OrElse SCodeList.Count <= 0 OrElse SCodeList.Contains(SCode)) Then Continue While
                                    If Not (QCodeList Is Nothing OrElse QCodeList.Count <= 0 OrElse QCodeList.Contains(QCode)) Then Continue While
                                    If Not GetResult(StationID, PCode, OBJECT_DATE_TIME, RCode, Result, rslt) Then Continue While
                                Else
                                    If Not GetResult(StationID, PCode, OBJECT_DATE_TIME, RCode, Result, rslt) Then Continue While
                                End If
                            End If
                            ' Stored series points are added as decoded, without GetResult or the
                            ' depth and code filters.
                            dt.Rows.Add(OBJECT_DATE_TIME, rslt)
                        Next
                    End While

                    dr.Close() : dr = Nothing
                End If
            End If
            Return dt
        Catch ex As Exception
            ErrorMsg("", ex)
            Return Nothing
        End Try
    End Function

    'returns false if result fails criteria
    Friend Function GetResult(ByVal StaID As Object, ByVal PCode As Object, ByVal DateTime As Date, ByVal RCode As Object, ByVal Result As Object, ByRef NewResult As Double) As Boolean
        ' Null inputs become defaults first: an empty station, PCode and RCode, the date 1/1/1900,
        ' and Double.MinValue for a missing result, which the test below uses to recognise a row
        ' with neither RCode nor result.
        Dim MinCrit As Double, MaxCrit As Double

        StaID = TestNull(StaID, "")
        PCode = TestNull(PCode, "")
        DateTime = TestNull(DateTime, CDate("1/1/1900"))
        RCode = TestNull(RCode, "")
        Result = TestNull(Result, Double.MinValue)
        NewResult = CDbl(Result)

        Dim bIsNotDetected As Boolean = False
        Dim bIsCountable As Boolean = True
        Dim sMsg As String = ""
        ' TryGetCriteria is called only when Criteria exists, because AndAlso stops at the first
        ' False; it supplies the bounds and the non-detect and countable flags for this row.
        Dim bHasCriteria As Boolean = Not Criteria Is Nothing AndAlso
            Criteria.TryGetCriteria(StaID, PCode, DateTime, RCode, NewResult, MinCrit, MaxCrit, sMsg, bIsNotDetected, bIsCountable)

        ' A row with no RCode and no result is counted as non-calculable and dropped.
        If RCode = "" And Result = Double.MinValue Then
            NumNonCalc += 1
            Return False
        ElseIf bHasCriteria Then
            ' With criteria a kept value is counted as an exceedance when outside MinCrit to
            ' MaxCrit; with bounds 0 to 10 a result of 12 adds one to NumExceed.
            If NewResult < MinCrit Or NewResult > MaxCrit Then NumExceed += 1
            If bIsNotDetected Then NumNonDetect += 1
            Return True
        ElseIf bIsCountable Then
            ' Without criteria bIsCountable keeps its start value of True, so the row is kept.
            If bIsNotDetected Then NumNonDetect += 1
            Return True
        Else
            ' A row that is neither under criteria nor countable is counted as non-calculable and
            ' dropped.
            NumNonCalc += 1
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reports whether a BMD variable name is one of the two reserved names, ignoring case; on a
    ''' match it also stores the file's spelling in BMDFieldName so later lookups by name use it.
    ''' </summary>
    Private Function IsReservedField(ByVal FieldName As String) As Boolean
        Dim i As Integer = 0
        For i = 0 To 1
            If String.Equals(FieldName, BMDFieldName(i), StringComparison.OrdinalIgnoreCase) Then
                BMDFieldName(i) = FieldName
                Return True
            End If
        Next
        Return False
    End Function
#End Region

#Region "TableName, _datasource, project identification, I/O project settings"
    ''' <summary>
    ''' Builds the display name per table type: the file name for folder and BMD tables (with .DB
    ''' restored for converted ones), "file [table]" for single-file databases and .DSS data files,
    ''' and "project [table]" for project tables.
    ''' </summary>
    Public Overrides Function ToString() As String
        If _TableType = enumTableType.Folder Then
            If IsConvertedDB Then
                Return _TableFile.Replace(".TXT", ".DB")
            Else
                Return _TableFile
            End If
        ElseIf _TableType = enumTableType.Database Then
            Return Path.GetFileName(_DataSource) & " [" & RemoveBrackets(_TableName) & "]"
        ElseIf _TableType = enumTableType.BMD Then
            Return _TableFile
        ElseIf _TableType = enumTableType.WRDBData Then
            Select Case Path.GetExtension(_DataSource).ToUpper
                Case ".DSS"
                    Return Path.GetFileName(_DataSource) & " [" & RemoveBrackets(_TableName) & "]"
                Case Else
                    Return _DataSource
            End Select
        ElseIf _TableType = enumTableType.Calibration Then
            Return "Calibration: " & Calibration.Name
        ElseIf Not _ProjectName Is Nothing Then
            Dim TblName As String = RemoveBrackets(_TableName)
            ' Temporary tables whose names start with "TEMP_" are shown as "Selected Data".
            If TblName.StartsWith("TEMP_", StringComparison.OrdinalIgnoreCase) Then TblName = "Selected Data"
            Return String.Format("{0} [{1}]", _ProjectName, TblName)
        Else
            Return RemoveBrackets(_TableName)
        End If
    End Function

    Public Property ProjectName() As String
        Get
            ' Falls back to "OTHER_" plus the data source while no project name has been set.
            Return TestNull(_ProjectName, "OTHER_" & _DataSource)
        End Get
        Set(ByVal Value As String)
            _ProjectName = Value
        End Set
    End Property

    Public Property TableName() As String
        Get
            ' Falls back to the table file name when no SQL table name has been set.
            Return TestNull(_TableName, _TableFile)
        End Get
        Set(ByVal Value As String)
            _TableName = Value
            ' Setting the name also points the source at it: WRDB projects get a new criteria
            ' object for this table, and WRDB data files make it the active table, so the project
            ' or data file must already exist.
            Select Case _TableType
                Case enumTableType.WRDB5, enumTableType.WRDB4
                    Criteria = New Project.clsCriteria(_WRDBProject, _TableName)
                Case enumTableType.WRDBData
                    _dsData.ActiveTable = _TableName
            End Select
        End Set
    End Property

    Public ReadOnly Property TableType() As enumTableType
        Get
            Return _TableType
        End Get
    End Property

    ''' <summary>
    ''' Prepares the table that SqlString reads from: a statement with " WHERE " is turned into a
    ''' table named TableName when none exists, and a statement without it only sets TableName to
    ''' the table after FROM.
    ''' </summary>
    Friend Sub CreateTempData()
        Dim bDupTableFields As Boolean = False
        If String.IsNullOrEmpty(SqlString) Then
            Exit Sub
        ElseIf SqlString.Contains(" WHERE ") Then
            ' Nothing is done when a table or view with this name already exists, so an earlier
            ' result is reused rather than rebuilt.
            If WRDBProject.DB.TableExists(TableName) Or WRDBProject.DB.ViewExists(TableName) Then
            Else
                With WRDBProject.DB
                    If .SupportsViews And bDupTableFields Then
                        .DropView(TableName)
                        .DropTable(TableName)
                        .ExecuteNonQuery("CREATE VIEW {0} AS {1}", TableName, SqlString)
                    Else
                        .DropView(TableName)
                        .DropTable(TableName)
                        ' The table is created through the project and then filled with INSERT
                        ' INTO name followed by SqlString, so SqlString must be a SELECT whose
                        ' columns fit that table.
                        WRDBProject.CreateTable(TableName)
                        .ExecuteNonQuery(String.Format("INSERT INTO {0} {1}", TableName, SqlString))
                    End If
                End With
            End If
        Else
            Dim sTableName As String = ""
            ' Takes the word after the first "FROM", splitting on single spaces only; "SELECT *
            ' FROM [Results]" sets TableName to "Results", and the setter then runs for that name.
            Dim saSplit() As String = SqlString.Split(" "c)
            For i As Integer = 0 To saSplit.Length - 2
                If saSplit(i).ToUpper = "FROM" Then
                    sTableName = saSplit(i + 1)
                    Exit For
                End If
            Next
            If Not sTableName = "" Then TableName = RemoveBrackets(sTableName)
        End If
    End Sub

    Public ReadOnly Property WRDBProject() As clsProject
        Get
            Return _WRDBProject
        End Get
    End Property

    ''' <summary>
    ''' Writes the table type as its number, the project name, a path relative to the INI file's
    ''' folder and the type-specific keys; LoadSettings reads the same keys back.
    ''' </summary>
    Public Sub SaveSettings(ByVal iniFile As clsIniFile, ByVal SectionName As String)
        With Me
            iniFile.SetKeyText(SectionName, "TableType", CInt(.TableType).ToString, "")
            iniFile.SetKeyText(SectionName, "ProjectName", .ProjectName, "")

            If Not String.IsNullOrEmpty(.DataSource) Then
                ' The relative path is stored next to DataSource so that LoadSettings can find
                ' files after the INI file and its data were moved together.
                iniFile.SetKeyText(SectionName, "RelativePath", GetRelativePath(Path.GetDirectoryName(iniFile.FileName), .DataSource), "")
            End If

            Select Case .TableType
                ' When type is WRDB5, we don't need the DataSource, just
                ' grab the SQL statement. 
                Case enumTableType.WRDB5
                    iniFile.SetKeyText(SectionName, "SqlString", .SqlString, "")

                Case enumTableType.WRDB4
                    ' Don't need any other settings for WRDB4 tables. 

                Case enumTableType.BMD, enumTableType.WRDBData
                    iniFile.SetKeyText(SectionName, "DataSource", .DataSource, "")

                Case enumTableType.Calibration
                    .Calibration.SaveSettings(iniFile, SectionName)

                Case enumTableType.Database
                    ' Setting the DataSource will automatically create the _WRDBProject.
                    iniFile.SetKeyText(SectionName, "DataSource", .DataSource, "")
                    iniFile.SetKeyText(SectionName, "TableFile", .TableFile, "")

                Case enumTableType.External
                    ' Save the Connection name and Table name.
                    iniFile.SetKeyText(SectionName, "DataSource", ExternalData.ConnectionName, "")
                    iniFile.SetKeyText(SectionName, "TableFile", ExternalData.TableConnectionName, "")

                Case Else
                    ' Converted .DB tables are saved with their original folder and .DB name, so
                    ' loading repeats the text export instead of relying on the temp copy.
                    If IsConvertedDB Then
                        iniFile.SetKeyText(SectionName, "DataSource", .DataSourceDB, "")
                        iniFile.SetKeyText(SectionName, "TableFile", .TableFile.Replace(".TXT", ".DB"), "")
                    Else
                        iniFile.SetKeyText(SectionName, "DataSource", .DataSource, "")
                        iniFile.SetKeyText(SectionName, "TableFile", .TableFile, "")
                    End If

            End Select
            ' Written last for every type; LoadSettings also applies it last.
            iniFile.SetKeyText(SectionName, "TableName", .TableName, "")
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the table from an INI section by calling the Create method for the saved type, then
    ''' assigns TableName; an unknown type number throws ApplicationException.
    ''' </summary>
    Public Sub LoadSettings(ByVal iniFile As clsIniFile, ByVal SectionName As String)
        ' A missing TableType key reads as "0", which converts to WRDB5.
        Dim TableType As enumTableType = CType(iniFile.GetKeyText(SectionName, "TableType", "0"), enumTableType)
        Dim ProjectName As String = iniFile.GetKeyText(SectionName, "ProjectName")
        Dim RelativePath As String = iniFile.GetKeyText(SectionName, "RelativePath")

        ' DataSource and TableFile are assigned before the Create calls, which take them as
        ' arguments.
        Me.DataSource = iniFile.GetKeyText(SectionName, "DataSource")
        Me.TableFile = iniFile.GetKeyText(SectionName, "TableFile")

        Select Case TableType
            ' When type is WRDB5, we don't need the DataSource, just
            ' grab the SQL statement. 
            Case enumTableType.WRDB5
                SqlString = iniFile.GetKeyText(SectionName, "SqlString")
                ' SqlString must be restored before the project is opened so CreateTempData can
                ' use it afterwards.
                CreateWRDB5Table(ProjectName)

            Case enumTableType.WRDB4
                CreateWRDB4Table(ProjectName)

            Case enumTableType.BMD
                ' The INI file name is passed as the relative path argument that FindFile uses.
                CreateBMDTable(Me.DataSource, iniFile.FileName)

            Case enumTableType.WRDBData
                CreateWRDBDataTable(Me.DataSource, iniFile.FileName)

            Case enumTableType.Calibration
                ' Calibration tables are rebuilt from the section by clsCalibration itself instead
                ' of CreateCalibrationTable, so the support dictionaries stay empty here.
                Calibration = New clsCalibration("")
                Calibration.LoadSettings(iniFile, SectionName)

            ' DataSource and TableFile are properties passed ByRef, so VB writes the resolved
            ' folder and file name back into them after the call.
            Case enumTableType.Database, enumTableType.Folder
                ' By setting DataSource, we automatically create the database project.
                CreateDatabaseTable(Me.DataSource, Me.TableFile, iniFile.FileName)

            Case enumTableType.External
                CreateExternalTable(iniFile.GetKeyText(SectionName, "DataSource"), iniFile.GetKeyText(SectionName, "TableFile"))

            Case Else
                Throw New System.ApplicationException("Invalid TableType encountered: " & CInt(TableType))
        End Select

        ' Assigned after the Create call so that the setter finds the project or data file it
        ' needs for criteria or the active table.
        Me.TableName = iniFile.GetKeyText(SectionName, "TableName")
    End Sub
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Set at the end of the first Dispose call so that later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
            End If

            ' Both dictionaries and the branch names are cleared and released; any method that
            ' reads them after Dispose would find Nothing.
            If Not StationSupport Is Nothing Then StationSupport.Clear()
            StationSupport = Nothing
            If Not PCodeSupport Is Nothing Then PCodeSupport.Clear()
            PCodeSupport = Nothing
            If Not _BranchName Is Nothing Then _BranchName.Clear()
            _BranchName = Nothing

            ' Closes the BMD reader before dropping the reference.
            If Not _dsBMD Is Nothing Then
                _dsBMD.Close()
            End If
            _dsBMD = Nothing
            ' Disposes the project's data sets, then closes and disposes its connection, and
            ' releases the project.
            If Not _WRDBProject Is Nothing Then
                With _WRDBProject
                    If Not .DataSet Is Nothing Then .DataSet.Dispose()
                    If Not .dsWRDB Is Nothing Then .dsWRDB.Dispose()
                    .DB.Connection.Close()
                    .DB.Connection.Dispose()
                End With
                _WRDBProject = Nothing
            End If
        End If
        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' No finalizer needs to run once Dispose has released everything.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "BMD Scenarios Handling"

    ''' <summary>
    ''' Runs when the BMD reader switches from in-memory to disk-based reading; unless
    ''' mLoadingAllBranchesNoDisplay or expert mode is set, the user can cancel, which throws and
    ''' ends CreateBMDTable with an error message and False.
    ''' </summary>
    Private Sub _dsBMD_RevertingToDiskBased() Handles _dsBMD.RevertingToDiskBased

        If Not mLoadingAllBranchesNoDisplay AndAlso Not _ExpertMode Then
            If WarningMsg("WRDB Graph has run out of memory trying to load the BMD file and will automatically revert to disk-based mode (rather than in-memory mode); this will cause decreased performance.\n\nContinue reading BMD file using disk-based mode?") = DialogResult.Cancel Then
                ' InRam is set back to True before the exception is thrown, when the user cancels.
                _dsBMD.InRam = True
                Throw New System.Exception("User has cancelled loading of large BMD file.")
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Stores the group file path, whose folder resolves relative file names in the Create methods,
    ''' and the expert-mode flag that silences the disk-based prompt.
    ''' </summary>
    Sub New(ByVal GroupFileName As String, ByVal ExpertMode As Boolean)
        _GroupFileName = GroupFileName
        _ExpertMode = ExpertMode
    End Sub

    ''' <summary>
    ''' Leaves the group file name empty, so relative file names are resolved without the group
    ''' folder until Initialize is called.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Sets the same two values as the two-argument constructor; it must run before a Create method
    ''' for relative paths to use the group folder.
    ''' </summary>
    Public Sub Initialize(ByVal GroupFileName As String, ByVal ExpertMode As Boolean)
        _GroupFileName = GroupFileName
        _ExpertMode = ExpertMode
    End Sub

End Class
