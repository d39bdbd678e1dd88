' Defines a database exception that adds timeout advice and the failing SQL to its message, and
' several providers derived from clsDB for Firebird, MySQL and OLE DB sources such as dBase and
' Excel. Each provider overrides the same hooks: Clone, CreateConnection, DataAdapter,
' CommandBuilder and Parameter. Parameter maps the same six .NET types onto the provider's own
' type enum. CreateConnection builds the provider's connection string from the inherited
' DataSource, DatabaseName, UserName and Password and stores the result in Connection, which
' DataAdapter and Parameter need first. MySQL also answers schema questions by querying
' information_schema, and Firebird embedded repairs a file by backing it up and restoring it.
Imports System.IO
Imports System.Data.Common
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports Oracle.DataAccess.Client
Imports System.Reflection
Imports System.Text
Imports FirebirdSql.Data.Services

''' <summary>
''' Exception type for database failures; the overloads that take an inner exception put timeout
''' advice first, and the overloads that take SQL add the statement after a blank line.
''' </summary>
Public Class DbSqlException
	Inherits Exception
	Public Sub New()
	End Sub
	Public Sub New(ErrorMsg As String)
		MyBase.New(ErrorMsg)
	End Sub
	Public Sub New(ErrorMsg As String, ByRef ex As Exception)
		' The timeout warning, when present, comes before ErrorMsg so the user reads the advice
		' first.
		MyBase.New(TimeoutMsg(ex) + ErrorMsg, ex)
	End Sub
	Public Sub New(ErrorMsg As String, SQLString As String)
		' The message becomes ErrorMsg, two line breaks, a label, two more line breaks, then the
		' SQL as FormatSQL renders it.
		MyBase.New(String.Format("{0}" & vbCrLf & vbCrLf & "The SQL string was:" & vbCrLf & vbCrLf & "{1}", ErrorMsg, FormatSQL(SQLString)))
	End Sub
	Public Sub New(ErrorMsg As String, SQLString As String, ByRef ex As Exception)
		MyBase.New(String.Format("{0}{1}" & vbCrLf & vbCrLf & "The SQL string was:" & vbCrLf & vbCrLf & "{2}", TimeoutMsg(ex), ErrorMsg, FormatSQL(SQLString)), ex)
	End Sub
	''' <summary>
	''' Walks the exception and each InnerException in turn; if any message contains "timeout" in
	''' any letter case, it returns the warning, otherwise an empty string. For example, an outer
	''' "Query failed" with an inner "Timeout expired" still yields the warning.
	''' </summary>
	Public Shared Function TimeoutMsg(ex As Exception) As String
		Do
			If ex.Message.ToLower.Contains("timeout") Then
				Return "Warning! A database timeout error occurred. You can increase the command timeout setting under Project Preferences to allow longer queries to execute without error. In addition, consider adding indices to your data tables to speed up queries." & vbCrLf & vbCrLf
			End If
			ex = ex.InnerException
		Loop While ex IsNot Nothing
		Return ""
	End Function
End Class

''' <summary>
''' Firebird provider covering both server and embedded modes; FirebirdBackupFlag is set from a
''' service output event so RepairDatabase can wait on backup and restore.
''' </summary>
Public Class clsDBFirebird
	Inherits clsDB
	Private FirebirdBackupFlag As Boolean
	Public Overrides Property DatabaseType() As enumDBType
		Get
			Return MyBase.DatabaseType
		End Get
		Set(value As enumDBType)
			' The base value is stored first so the DatabaseType check below reads the new
			' setting.
			MyBase.DatabaseType = value
			If DatabaseType = enumDBType.Firebird_Embedded Then
				' For embedded mode, every native file must exist beside the executing assembly,
				' and any that are absent from the application directory are copied there.
				Dim DestDir As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
				Dim SourceDir As String = My.Application.Info.DirectoryPath
				Dim files() As String = {"fbembed.dll", "icudt30.dll", "icuin30.dll", "icuuc30.dll", "firebird.conf", "firebird.msg"}
				Dim FilesPresent As Boolean = True

				' Stops at the first missing file; the error message below lists all six names,
				' not only the missing one.
				For Each file As String In files
					If My.Computer.FileSystem.FileExists(DestDir + "\" + file) = False Then
						FilesPresent = False
						Exit For
					End If
				Next

				If FilesPresent = False Then
					' ArrayToCSV joins the names with commas, and Replace adds a space after each
					' comma so the list reads naturally.
					Throw New DbSqlException("One or more of the following files which are required for access to Firebird embedded databases were not found in the WRDB installation folder: " + ArrayToCSV(files, False).Replace(",", ", ") + ". Please manually install these files before attempting to access any tables.")
				End If

				For Each file As String In files
					If My.Computer.FileSystem.FileExists(SourceDir + "\" + file) = False Then
						FileCopy(DestDir + "\" + file, SourceDir + "\" + file)
					End If
				Next

			End If
		End Set
	End Property

	''' <summary>
	''' Creates a new Firebird instance so the copy keeps this provider, then hands it to CloneSelf.
	''' </summary>
	Public Overrides Function Clone() As clsDB
		Dim newdb As clsDB = New clsDBFirebird()
		CloneSelf(newdb)
		Return newdb
	End Function

	Public Overrides Function CommandBuilder(da As System.Data.Common.DbDataAdapter) As DbCommandBuilder
		Return New FbCommandBuilder(da)
	End Function

	Public Overrides Function DataAdapter(SqlString As String) As System.Data.Common.DbDataAdapter
		If Connection Is Nothing Then Return Nothing
		Return New FbDataAdapter(SqlString, DirectCast(Connection, FbConnection))
	End Function

	''' <summary>
	''' Returns Nothing when there is no connection, before the type is checked; any type other than
	''' the six listed, such as Decimal, throws. The value starts as DBNull until the caller assigns
	''' one.
	''' </summary>
	Public Overrides Function Parameter(ByRef Command As DbCommand, ParameterName As String, DataType As Type, Optional Size As Short = 0) As DbParameter
		If Connection Is Nothing Then Return Nothing
		Dim fbtype As FbDbType
		If DataType Is GetType(String) Then
			fbtype = FbDbType.VarChar
		ElseIf DataType Is GetType(DateTime) Then
			fbtype = FbDbType.TimeStamp
		ElseIf DataType Is GetType(Double) Then
			fbtype = FbDbType.Double
		ElseIf DataType Is GetType(Integer) Then
			fbtype = FbDbType.Integer
		ElseIf DataType Is GetType(Boolean) Then
			fbtype = FbDbType.Boolean
		ElseIf DataType Is GetType(Short) Then
			fbtype = FbDbType.SmallInt
		Else
			Throw New ApplicationException("Invalid type passed to Parameter")
		End If
		Dim param As FbParameter = DirectCast(Command, FbCommand).CreateParameter
		With param
			.ParameterName = ParameterName
			.FbDbType = fbtype
			' A Size of 0 or less leaves the provider's default size in place.
			If Size > 0 Then .Size = Size
			.Value = DBNull.Value
		End With
		Return param
	End Function


	Public Overrides Sub CreateConnection()
		Try
			Dim cs As New FbConnectionStringBuilder
			With cs
				If DatabaseType = enumDBType.Firebird Then
					' ServerType 0 connects to a Firebird server using host, database and
					' credentials; ServerType 1 is embedded, where DataSource holds the database
					' file path.
					.ServerType = 0
					.DataSource = DataSource
					.Database = DatabaseName
					.UserID = UserName
					.Password = Password
				Else 'firebird embedded
					.ServerType = 1
					.Database = DataSource ' filename
				End If
				' Dialect 3 is set for both modes, and the connection timeout is taken from
				' CommandTimeout.
				.Dialect = 3
				.ConnectionTimeout = CommandTimeout
				Connection = New FbConnection(.ConnectionString)
			End With
		Catch ex As Exception
			Throw
		End Try
	End Sub

	''' <summary>
	''' The DatabaseName argument is not read; the file is created at DataSource. Any exception,
	''' including the remote-server one thrown below, is caught, so the caller only ever gets False
	''' on failure.
	''' </summary>
	Public Overrides Function CreateDatabase(ByRef DatabaseName As String) As Boolean
		Try
			Dim cs As New FbConnectionStringBuilder
			With cs
				If DatabaseType = enumDBType.Firebird Then
					Throw New DbSqlException("Firebird does not include a means to perform database creation on a remote server. This function is provided by the database administrator using separate tools such as IBExpert.")
				Else 'firebird embedded
					.ServerType = 1
				End If
				.Database = DataSource
				.UserID = UserName
				.Password = Password
				.Dialect = 3
				FbConnection.CreateDatabase(.ConnectionString)
			End With
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Handler for ServiceOutput from backup and restore; it only raises the flag that the polling
	''' loops in RepairDatabase wait on.
	''' </summary>
	Private Sub FirebirdBackupDone(ByVal sender As Object, ByVal e As ServiceOutputEventArgs)
		FirebirdBackupFlag = True
	End Sub

	''' <summary>
	''' Embedded databases are rebuilt by a backup to a .bak file beside the database followed by a
	''' restore over the original; other types defer to the base implementation.
	''' </summary>
	Public Overrides Sub RepairDatabase(Optional Interactive As Boolean = False)
		If DatabaseType = enumDBType.Firebird_Embedded Then
			With My.Computer.FileSystem
				Dim File As String = DataSource
				Dim bakFile As String = Path.ChangeExtension(DataSource, ".bak")
				' Any stale .bak file is removed first so the backup starts from an empty target.
				If .FileExists(bakFile) Then .DeleteFile(bakFile)
				Try
					'Upgrading database using file-based backup-restore method
					Dim backup As New FbBackup
					With backup
						.ConnectionString = Connection.ConnectionString
						.Options = FbBackupFlags.IgnoreLimbo
						.Verbose = True
						' The backup file's size limit is the current size of the database file in
						' bytes.
						.BackupFiles.Add(New FbBackupFile(bakFile, FileLen(DataSource)))
						' The flag is cleared before the handler is attached and Execute is
						' called, so the loop below waits only on output from this operation.
						FirebirdBackupFlag = False
						AddHandler .ServiceOutput, AddressOf FirebirdBackupDone
						.Execute()
						' Blocks the calling thread, checking every 100 ms, until
						' FirebirdBackupDone has set the flag.
						Do
							Threading.Thread.Sleep(100)
						Loop Until FirebirdBackupFlag
						RemoveHandler .ServiceOutput, AddressOf FirebirdBackupDone
					End With
					Dim restore As New FbRestore
					With restore
						' Uses the existing connection settings but points Database at the
						' original file, so the restore writes back over it.
						Dim csb As New FbConnectionStringBuilder(Connection.ConnectionString)
						csb.Database = File
						.ConnectionString = csb.ConnectionString
						' The flags are separate bits, so adding them combines them: create the
						' database, replace the existing one, and restore with indexes
						' deactivated.
						.Options = FbRestoreFlags.Create + FbRestoreFlags.Replace + FbRestoreFlags.DeactivateIndexes 'tell Firebird to overwrite existing DB
						.Verbose = True
						.PageSize = 4096

						'firebird needs to relinquish the file
						FbConnection.ClearAllPools()
						.BackupFiles.Add(New FbBackupFile(bakFile, FileLen(DataSource)))
						FirebirdBackupFlag = False
						AddHandler .ServiceOutput, AddressOf FirebirdBackupDone
						.Execute()
						Do
							Threading.Thread.Sleep(100)
						Loop Until FirebirdBackupFlag
						RemoveHandler .ServiceOutput, AddressOf FirebirdBackupDone
					End With
					' The backup file is deleted only after the restore completes; any failure in
					' backup or restore is wrapped in a DbSqlException that names the file.
					My.Computer.FileSystem.DeleteFile(bakFile)
				Catch ex As Exception
					Throw New DbSqlException("Unable to compact " + DataSource, ex)
				End Try
			End With
		Else
			MyBase.RepairDatabase(Interactive)
		End If
	End Sub

End Class

''' <summary>
''' MySQL provider; table and column lookups query information_schema and accept names written as
''' schema.table.
''' </summary>
Public Class clsDBMySQL
	Inherits clsDB

	Public Overrides Function Clone() As clsDB
		Dim newdb As clsDB = New clsDBMySQL()
		CloneSelf(newdb)
		Return newdb
	End Function


	Public Overrides Function CommandBuilder(da As System.Data.Common.DbDataAdapter) As DbCommandBuilder
		Return New MySqlCommandBuilder(da)
	End Function


	Public Overrides Function DataAdapter(SqlString As String) As System.Data.Common.DbDataAdapter
		If Connection Is Nothing Then Return Nothing
		Return New MySqlDataAdapter(SqlString, DirectCast(Connection, MySqlConnection))
	End Function

	Public Overrides Function Parameter(ByRef Command As DbCommand, ParameterName As String, DataType As Type, Optional Size As Short = 0) As DbParameter
		If Connection Is Nothing Then Return Nothing
		Dim fbtype As MySqlDbType
		If DataType Is GetType(String) Then
			fbtype = MySqlDbType.VarChar
		ElseIf DataType Is GetType(DateTime) Then
			fbtype = MySqlDbType.DateTime
		ElseIf DataType Is GetType(Double) Then
			' Boolean maps to Byte here, unlike the Firebird mapping.
			fbtype = MySqlDbType.Double
		ElseIf DataType Is GetType(Integer) Then
			fbtype = MySqlDbType.Int32
		ElseIf DataType Is GetType(Boolean) Then
			' Booleans are sent as a one-byte integer.
			fbtype = MySqlDbType.Byte
		ElseIf DataType Is GetType(Short) Then
			fbtype = MySqlDbType.Int16
		Else
			Throw New ApplicationException("Invalid type passed to Parameter")
		End If
		Dim param As MySqlParameter = DirectCast(Command.CreateParameter, MySqlParameter)
		With param
			.ParameterName = ParameterName
			.MySqlDbType = fbtype
			If Size > 0 Then .Size = Size
			.Value = DBNull.Value
		End With
		Return param
	End Function



	Public Overrides Sub CreateConnection()
		Try
			Dim builder As New MySqlConnectionStringBuilder()
			With builder
				.Server = DataSource
				.Database = DatabaseName
				.UserID = UserName
				.Password = Password
				' Pooling is off, so closing a connection releases the server session instead of
				' returning it to a pool.
				.Pooling = False
				Connection = New MySqlConnection(builder.ConnectionString)
			End With
		Catch ex As Exception
			Throw
		End Try
	End Sub

	Public Overrides Function CreateDatabase(ByRef DatabaseName As String) As Boolean

		Dim builder As New MySqlConnectionStringBuilder()
		With builder
			.Server = DataSource
			' An empty Database connects at server level, because the database to be created does
			' not exist yet.
			.Database = ""
			.UserID = UserName
			.Password = Password
		End With
		Dim con As New MySql.Data.MySqlClient.MySqlConnection(builder.ConnectionString)
		' The name is wrapped in backticks, with each backtick inside it doubled, and Nothing
		' becomes an empty name; for example my`db becomes `my``db`.
		Dim cmd As New MySqlCommand("CREATE DATABASE `" + If(DatabaseName, "").Replace("`", "``") + "`", con)
		Try
			con.Open()
			cmd.ExecuteNonQuery()
			Return True
		Catch ex As Exception
			' Failure is reported by throwing rather than returning False; the command and
			' connection are disposed either way.
			Throw New ApplicationException("Unable to create MySQL database: " + DatabaseName, ex)
		Finally
			cmd.Dispose()
			con.Close()
			con.Dispose()
		End Try
	End Function

	Public Overrides Function GetColumnList(TableName As String) As List(Of String)
		Dim read As DbDataReader = Nothing
		Try
			If OpenConnection() = False Then Return Nothing
			Dim cols As New List(Of String)
			Dim d As String = DatabaseName
			Dim t As String = TableName
			' A name like sales.orders splits into schema sales and table orders; only the first
			' two dot-separated parts are used.
			If TableName.Contains(".") Then
				d = TableName.Split(".")(0)
				t = TableName.Split(".")(1)
			End If
			' LIKE is used for matching, so _ or % in a name acts as a wildcard; column names are
			' returned uppercased.
			read = ExecuteReader(String.Format("SELECT column_name FROM information_schema.columns WHERE table_name LIKE '{0}' AND table_schema LIKE '{1}'", t.Replace("'", "''"), If(d, "").Replace("'", "''")), CommandBehavior.Default)
			Do While read IsNot Nothing AndAlso read.Read
				cols.Add(read.GetString(0).ToUpper)
			Loop
			Return cols
		Catch ex As Exception
			' An error is rethrown, but a connection that cannot open gives Nothing.
			Throw
		Finally
			If read IsNot Nothing Then read.Close()
			CloseConnection()
		End Try
	End Function


	Public Overrides Function GetIndexList(TableName As String) As List(Of String)
		Dim read As DbDataReader = Nothing
		Try
			If OpenConnection() = False Then Return Nothing
			Dim cols As New List(Of String)
			Dim d As String = DatabaseName
			Dim t As String = TableName
			If TableName.Contains(".") Then
				d = TableName.Split(".")(0)
				t = TableName.Split(".")(1)
			End If
			' Each row of information_schema.statistics is one column of one index, so a column
			' that belongs to several indexes appears several times.
			read = ExecuteReader(String.Format("SELECT column_name FROM information_schema.statistics WHERE table_name LIKE '{0}' AND table_schema LIKE '{1}'", t.Replace("'", "''"), If(d, "").Replace("'", "''")), CommandBehavior.Default)
			Do While read IsNot Nothing AndAlso read.Read
				cols.Add(read.GetString(0).ToUpper)
			Loop
			Return cols
		Catch ex As Exception
			Throw
		Finally
			If read IsNot Nothing Then read.Close()
			CloseConnection()
		End Try
	End Function

	Private Function GetTable_ViewList(IsTable As Boolean) As List(Of String)
		Dim read As DbDataReader = Nothing
		Try
			If OpenConnection() = False Then
				Return Nothing
			End If
			' These Static locals persist between calls on the same instance and act as a cache;
			' the initial timestamp one day back forces a full read on the first call.
			Static TimeStamp As Date = Now.AddDays(-1)
			Static tablelist As New List(Of String)
			Static viewlist As New List(Of String)

			' A call within one second of the last refresh returns the cached lists themselves, so
			' TableExists-style loops that fetch tables then views do not query twice.
			If Now.Subtract(TimeStamp).TotalSeconds < 1 Then Return If(IsTable, tablelist, viewlist)
			tablelist.Clear()
			viewlist.Clear()
			' Choose gives DatabaseName on pass 1 and TempDBName on pass 2, so names from both
			' schemas are merged into the same lists.
			For iloop As Integer = 1 To 2
				read = ExecuteReader("SELECT table_name,table_type FROM information_schema.tables WHERE table_schema LIKE '{0}'", Convert.ToString(Choose(iloop, DatabaseName, TempDBName)).Replace("'", "''"))
				Do Until read Is Nothing OrElse read.Read = False
					Dim tabname As String = Proper(read.GetString(0))
					Dim tabtype As String = read.GetString(1)
					' Only "Base Table" and "View" rows, compared without regard to case, are
					' kept; names go through Proper before being stored.
					If String.Compare(tabtype, "Base Table", True) = 0 Then
						tablelist.Add(tabname)

					ElseIf String.Compare(tabtype, "View", True) = 0 Then
						viewlist.Add(tabname)

					End If
				Loop
				read.Close()
			Next
			TimeStamp = Now
			Return If(IsTable, tablelist, viewlist)
		Catch ex As Exception
			Throw
		Finally
			If read IsNot Nothing Then read.Close()
			CloseConnection()
		End Try
	End Function

	Public Overrides Function GetTableList() As List(Of String)
		Return GetTable_ViewList(True)
	End Function

	Public Overrides Function GetViewList() As List(Of String)
		Return GetTable_ViewList(False)
	End Function

	Public Overrides Function GetRecordCount(TableName As String, Optional CommandTimeout As Integer = 10) As Integer
		Return ExecuteScalar("SELECT COUNT(*) FROM {0}", TableName)
	End Function

	Private Function Table_ViewExists(Name As String, IsTable As Boolean) As Boolean
		Dim d As String = DatabaseName
		Dim t As String = Name
		If Name.Contains(".") Then
			d = Name.Split(".")(0)
			t = Name.Split(".")(1)
		End If
		' Uses the same schema.table split as GetColumnList, matching table_type against "Base
		' Table" or "View"; any nonzero count means the object exists.
		Return ExecuteScalar("SELECT COUNT(*) FROM information_schema.tables WHERE table_schema LIKE '{0}' AND table_name LIKE '{1}' AND table_type LIKE '{2}'", If(d, "").Replace("'", "''"), If(t, "").Replace("'", "''"), IIf(IsTable, "Base Table", "View")) <> 0
	End Function
	Public Overrides Function TableExists(ByVal TableName As String) As Boolean
		Return Table_ViewExists(TableName, True)
	End Function
	Public Overrides Function ViewExists(ByVal ViewName As String) As Boolean
		Return Table_ViewExists(ViewName, False)
	End Function

End Class

''' <summary>
''' Shared OLE DB provider; CreateConnection is empty here, so subclasses such as dBase and Excel
''' must set Connection.
''' </summary>
Public Class clsDBOleDB
	Inherits clsDB

	Public Overrides Function Clone() As clsDB
		Dim newdb As clsDB = New clsDBOleDB()
		CloneSelf(newdb)
		Return newdb
	End Function


	Public Overrides Function CommandBuilder(da As System.Data.Common.DbDataAdapter) As DbCommandBuilder
		Return New OleDbCommandBuilder(da)
	End Function

	Public Overrides Function DataAdapter(SqlString As String) As System.Data.Common.DbDataAdapter
		If Connection Is Nothing Then Return Nothing
		Return New OleDbDataAdapter(SqlString, DirectCast(Connection, OleDbConnection))
	End Function

	Public Overrides Function Parameter(ByRef Command As DbCommand, ParameterName As String, DataType As Type, Optional Size As Short = 0) As DbParameter
		If Connection Is Nothing Then Return Nothing
		Dim fbtype As OleDbType
		If DataType Is GetType(String) Then
			fbtype = OleDbType.VarChar
		ElseIf DataType Is GetType(DateTime) Then
			fbtype = OleDbType.Date
		ElseIf DataType Is GetType(Double) Then
			fbtype = OleDbType.Double
		ElseIf DataType Is GetType(Integer) Then
			fbtype = OleDbType.Integer
		ElseIf DataType Is GetType(Boolean) Then
			fbtype = OleDbType.Boolean
		ElseIf DataType Is GetType(Short) Then
			fbtype = OleDbType.SmallInt
		Else
			Throw New ApplicationException("Invalid type passed to Parameter.")
		End If
		'OleDbParameter can be used both as a standalone parameter and a parameter to a Command. 
		'standalone parameter would be used in a query assigned to a DataTable.
		Dim newp As OleDbParameter
		' With a positive Size, the parameter comes from Command and gets its name, type and size;
		' otherwise a standalone parameter is built from the name and type alone.
		If Size > 0 Then
			newp = DirectCast(Command.CreateParameter, OleDbParameter)
			With newp
				.ParameterName = ParameterName
				.OleDbType = fbtype
				If Size > 0 Then .Size = Size
				.Value = DBNull.Value
			End With
		Else
			'standalone parameter object
			newp = New OleDbParameter(ParameterName, fbtype)
		End If
		' Both paths end with a DBNull value, so an unassigned parameter sends NULL.
		newp.Value = DBNull.Value
		Return newp
	End Function

	Public Overrides Sub CreateConnection()
	End Sub

End Class


''' <summary>
''' dBase provider that opens DataSource through the Jet OLE DB provider with dBase IV extended
''' properties.
''' </summary>
Public Class clsDBDBase
	Inherits clsDBOleDB
	Public Overrides Sub CreateConnection()
		Dim builder As New OleDbConnectionStringBuilder()
		With builder
			.Provider = "Microsoft.Jet.OLEDB.4.0"
			.Item("Extended Properties") = "DBase IV"
			.DataSource = DataSource
			Connection = New OleDbConnection(.ConnectionString)
		End With
	End Sub
End Class

Public Class clsDBExcel
	Inherits clsDBOleDB
	''' <summary>
	''' Any existing connection is closed and disposed first, since DataSource may now name a
	''' different workbook.
	''' </summary>
	Public Overrides Sub CreateConnection()
		If Connection IsNot Nothing Then
			Connection.Close()
			Connection.Dispose()
		End If
		Dim builder As New OleDbConnectionStringBuilder()
		With builder
			' .xls files use the Jet 8.0 Excel driver; any other extension, such as .xlsx, uses
			' the ACE 12.0 Xml driver. HDR=Yes treats the first row as column names.
			If DataSource.EndsWith(".xls", StringComparison.OrdinalIgnoreCase) Then
				.Provider = "Microsoft.Jet.OLEDB.4.0"
				.Item("Extended Properties") = "Excel 8.0;HDR=Yes"
			Else
				.Provider = "Microsoft.ACE.OLEDB.12.0"
				.Item("Extended Properties") = "Excel 12.0 Xml;HDR=Yes"
			End If

			.DataSource = DataSource
			Connection = New OleDbConnection(.ConnectionString)
		End With
	End Sub
	Public Overrides Function TableExists(TableName As String) As Boolean
		' A missing workbook returns False at once instead of trying to open a connection to it.
		If My.Computer.FileSystem.FileExists(DataSource) = False Then Return False
		Return MyBase.TableExists(TableName)
	End Function
	Public Overrides Function GetTableList() As List(Of String)
		Dim tables As List(Of String) = MyBase.GetTableList
		' Runs backwards so RemoveAt does not shift entries not yet checked; names ending in $,
		' which the Excel driver uses for whole worksheets, are dropped.
		For i As Integer = tables.Count - 1 To 0 Step -1
			If tables(i).EndsWith("$") Then tables.RemoveAt(i)
		Next
		Return tables
	End Function
	''' <summary>
	''' Returns an empty list, so no word is treated as reserved for Excel sources.
	''' </summary>
	Public Overrides Function GetReservedWords() As List(Of String)
		Return New List(Of String)
	End Function
End Class
