Imports System.IO
Imports WRDB.DBProviders

''' <summary>
''' A WRDB project: the database (DB) that holds its data tables and its support tables (PCodes,
''' RCodes, Stations, Branches, Criteria), plus the folders of an older Paradox (WRDB 4) project.
''' A named project is opened from the [Projects] section of the program's settings file; temporary
''' projects are made with one of the CreateTempProject forms.
''' </summary>
Public Class clsProject

    ''' <summary>Support tables that CopyPDoxSupportTables can copy into the working folder</summary>
    Public Enum enumTableTypes
        BranchesTable
        StationsTable
    End Enum

    ''' <summary>Prefix of the names of temporary data tables</summary>
    Public Shared ReadOnly Property DataPrefix() As String
        Get
            Return "TMP_"
        End Get
    End Property

    ''' <summary>Folder for temporary files and databases (made if missing)</summary>
    Public Shared ReadOnly Property TempPath() As String
        Get
            Dim p As String = Path.Combine(Path.GetTempPath, REGAPP)
            If Not Directory.Exists(p) Then Directory.CreateDirectory(p)
            Return p
        End Get
    End Property

    Private _Name As String
    Private ProjectSupportDir As String = ""

    Public Property DB As clsDB = Nothing
    Public Property WorkingDir As String = ""
    Public Property MasterDir As String = ""
    Public Property SupportDir As String = ""
    Public Property DataSet As DataSet = Nothing
    Public Property dsWRDB As DataSet = Nothing

    ''' <param name="Name">Project name</param>
    ''' <param name="IsTemporary">True for a project that one of the CreateTempProject forms will set up; False opens the named project, if the settings file knows it</param>
    ''' <param name="Password">Password to use instead of the saved one (empty: the saved one)</param>
    Public Sub New(ByVal Name As String, ByVal IsTemporary As Boolean, ByVal Password As String)
        _Name = Name
        If IsTemporary Then Exit Sub
        Dim c As clsConnection = New clsWRDBIniFile().GetConnection(clsWRDBIniFile.enumSection.eProjectsSection, Name)
        If c Is Nothing Then Exit Sub
        With c
            DB = clsDB.GetDataProvider(.DatabaseType, .ServerAddress, .DatabaseName, .UserName, IIf(Password = "", .Password, Password))
        End With
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    ''' <summary>Temporary project on a database of the given type; a missing database file is created.</summary>
    ''' <param name="DataSource">Database file, or folder for folder-based types (Paradox, dBase, text)</param>
    Public Function CreateTempProject(ByVal DBType As clsDB.enumDBType, ByVal DataSource As String) As Boolean
        DB = clsDB.GetDataProvider(DBType, DataSource)
        Select Case DBType
            Case clsDB.enumDBType.SQLite, clsDB.enumDBType.Access, clsDB.enumDBType.SQL_Server_CE, clsDB.enumDBType.Firebird_Embedded
                If Not File.Exists(DataSource) AndAlso Not DB.CreateDatabase(DataSource) Then Return False
        End Select
        WorkingDir = IIf(Directory.Exists(DataSource), DataSource, Path.GetDirectoryName(DataSource))
        MasterDir = WorkingDir
        SupportDir = WorkingDir
        Return True
    End Function

    ''' <summary>Temporary project on an older (WRDB 4) Paradox project: its folders as its .prj file names them.
    ''' The database is the working (temp) folder, into which the support tables are copied.</summary>
    Public Function CreateTempProject(ByVal TempPath As String, ByVal MasterPath As String, ByVal SupportPath As String, ByVal ProjectSupportPath As String) As Boolean
        If Not Directory.Exists(TempPath) Then Return False
        WorkingDir = TempPath
        MasterDir = MasterPath
        SupportDir = SupportPath
        ProjectSupportDir = ProjectSupportPath
        DB = clsDB.GetDataProvider(clsDB.enumDBType.Paradox, TempPath)
        Return True
    End Function

    ''' <summary>Temporary project on an open external connection</summary>
    Public Function CreateTempProject(ByVal DB As clsDB) As Boolean
        Me.DB = DB
        Return DB IsNot Nothing
    End Function

    ''' <summary>
    ''' Paradox projects: closes the connection (so the next query sees files changed on disk) and,
    ''' when TableName is given, copies that support table into the working folder. Other projects
    ''' need no reset. Returns False when the table can't be found.
    ''' </summary>
    Public Function ResetPDox(ByVal TableName As String) As Boolean
        If DB Is Nothing OrElse DB.DatabaseType <> clsDB.enumDBType.Paradox Then Return True
        DB.CloseConnection()
        If TableName = "" Then Return True
        Return CopyPDoxTable(TableName)
    End Function

    ''' <summary>Copies the given support tables into the working folder of a Paradox project</summary>
    Public Function CopyPDoxSupportTables(ByVal ParamArray TableTypes() As enumTableTypes) As Boolean
        For Each t As enumTableTypes In TableTypes
            If Not ResetPDox(t.ToString.Replace("Table", "")) Then Return False
        Next
        Return True
    End Function

    ''' <summary>Copies a Paradox table's files (.DB and its index and memo files) from the project's
    ''' own support folder, else the shared one, into the working folder. A table already in the
    ''' working folder and not older than its source stays.</summary>
    Private Function CopyPDoxTable(ByVal TableName As String) As Boolean
        For Each dir As String In New String() {ProjectSupportDir, SupportDir, MasterDir}
            If dir = "" OrElse Not File.Exists(Path.Combine(dir, TableName & ".DB")) Then Continue For
            If Path.GetFullPath(dir) = Path.GetFullPath(WorkingDir) Then Return True
            For Each src As String In Directory.GetFiles(dir, TableName & ".*")
                Dim dest As String = Path.Combine(WorkingDir, Path.GetFileName(src))
                If Not File.Exists(dest) OrElse File.GetLastWriteTime(dest) < File.GetLastWriteTime(src) Then File.Copy(src, dest, True)
            Next
            Return True
        Next
        Return File.Exists(Path.Combine(WorkingDir, TableName & ".DB"))
    End Function

    ''' <summary>Makes an empty data table of the standard WRDB layout (an existing one is emptied)</summary>
    Public Sub CreateTable(ByVal TableName As String)
        Dim dt As New DataTable(TableName)
        With dt.Columns
            .Add(NewColumn("Station_ID", "Station ID", GetType(String), 25))
            .Add(NewColumn("PCode", "PCode", GetType(String), 20))
            .Add(NewColumn("Date_Time", "Date-Time", GetType(Date)))
            .Add(NewColumn("Result", "Result", GetType(Double)))
            .Add(NewColumn("RCode", "RCode", GetType(String), 10))
            .Add(NewColumn("CCode", "CCode", GetType(String), 10))
            .Add(NewColumn("Agency", "Agency", GetType(String), 25))
            .Add(NewColumn("LEW_Pct", "LEW %", GetType(Double)))
            .Add(NewColumn("Depth_M", "Depth (m)", GetType(Double)))
            .Add(NewColumn("LCode", "LCode", GetType(String), 10))
            .Add(NewColumn("SCode", "SCode", GetType(String), 10))
            .Add(NewColumn("QCode", "QCode", GetType(String), 10))
            .Add(NewColumn("Validated", "Validated", GetType(Boolean), 0, False))
            .Add(NewColumn("Create_Update", "Created/Updated", GetType(Date)))
            .Add(NewColumn("Track_ID", "Track ID", GetType(Integer)))
        End With
        DB.CreateTable(TableName, dt, False)
    End Sub

End Class
