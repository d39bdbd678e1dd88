Imports System.Data.OleDb

''' <summary>
''' Encapsulate MS Access database file, whose extension is .mdb
''' </summary>
''' <remarks></remarks>
Public Class clsDBAccess
	Inherits WRDB.DBProviders.clsDBOleDB

	Public Overrides Function Clone() As WRDB.DBProviders.clsDB
		' A clsDBAccess is created so the clone keeps the Jet-specific overrides.
		Dim cDB As WRDB.DBProviders.clsDB = New WRDB.DBProviders.clsDBAccess
		Me.CloneSelf(cDB)
		Return cDB
	End Function

	''' <summary>
	''' Create OleDB connection
	''' </summary>
	''' <remarks></remarks>
	Public Overrides Sub CreateConnection()
		Dim oleDBBuilder As New System.Data.OleDb.OleDbConnectionStringBuilder
		With oleDBBuilder
			'Jet database
			.Provider = "Microsoft.Jet.OLEDB.4.0"
			.DataSource = Me.DataSource
			If String.IsNullOrEmpty(Me.Password) = False Then
				.Add("Jet OLEDB:Database Password", Me.Password)
			End If
			Me.Connection = New OleDb.OleDbConnection(.ConnectionString)
		End With
	End Sub

	''' <summary>
	''' Create a database using ADOX driver
	''' </summary>
	''' <param name="DatabaseName">Database file name to be created</param>
	''' <returns>Return True if success or False if fail</returns>
	''' <remarks></remarks>
	Public Overrides Function CreateDatabase(ByRef DatabaseName As String) As Boolean
		Try
			Dim cat As New ADOX.Catalog
			' This reuses the string of Me.Connection, so the connection must already be
			' built. Any failure, including a missing connection, returns False rather than
			' throwing.
			cat.Create(Me.ADOXConnectionString)
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Get connectionstring for ADOX driver
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks>Ref: https://www.connectionstrings.com/create-catalog-tadox/ </remarks>
	Private ReadOnly Property ADOXConnectionString() As String
		Get
			Dim strProvider As String = ""
			Select Case Me.DatabaseType
				Case clsDB.enumDBType.MSAccess, clsDB.enumDBType.MSAccess2007
					' Access connection strings from CreateConnection already carry their
					' Provider, so nothing is added in front.
					strProvider = ""
				Case clsDB.enumDBType.MSSQL
					strProvider = "Provider=SQLOLEDB;"
				Case clsDB.enumDBType.Oracle
					strProvider = "Provider=MSDAORA;"
				Case Else
					strProvider = ""
			End Select
			Return strProvider & Me.Connection.ConnectionString
		End Get
	End Property

	Public Overrides Sub RepairDatabase(Optional ByVal Interactive As Boolean = False)
		Dim jet As New JRO.JetEngine
		Dim sBackupDBName As String
		' The backup sits beside the database, for example data.mdb becomes data-backup.mdb.
		' The path is lowercased.
		sBackupDBName = Me.DataSource.ToLower.Replace(".mdb", "-backup.mdb")
		With My.Computer.FileSystem
			If .FileExists(sBackupDBName) Then .DeleteFile(sBackupDBName)
			' The original is moved aside first so the compacted copy can take the original
			' name.
			.RenameFile(Me.DataSource, IO.Path.GetFileName(sBackupDBName))
			' Engine Type 5 makes the compacted output a Jet 4.0 file.
			Dim bKeepBackup As Boolean = False
			Try
				'Compact database using the backup file as input
				Dim srcBuilder As New OleDbConnectionStringBuilder(Me.Connection.ConnectionString)
				srcBuilder.DataSource = sBackupDBName
				jet.CompactDatabase(srcBuilder.ConnectionString, Me.Connection.ConnectionString & ";Jet OLEDB:Engine Type=5")
			Catch ex As Exception
				Try
					' The original name is restored before rethrowing. A failed restore is
					' ignored so the compaction error is the one raised.
					.RenameFile(sBackupDBName, IO.Path.GetFileName(Me.DataSource))
				Catch ex2 As Exception
					bKeepBackup = True
				End Try
				Throw
			Finally
				' This runs whether or not compaction succeeded.
				If Not bKeepBackup AndAlso My.Computer.FileSystem.FileExists(sBackupDBName) Then My.Computer.FileSystem.DeleteFile(sBackupDBName)
			End Try
		End With
	End Sub

	Public Overrides Function RenameTable(ByVal OldName As String, ByVal NewName As String, Optional ByVal dtTemplate As System.Data.DataTable = Nothing) As Boolean
		'Rename Table is not supported in Jet engine
		If Me.TableExists(NewName, OldName) Then Return False
		Dim oConn As New ADODB.Connection
		oConn.Open(Me.ADOXConnectionString)
		Try
			Dim oCat As New ADOX.Catalog
			oCat.ActiveConnection = oConn
			' The catalog is looked up by the name without brackets, while NewName is assigned
			' as given.
			oCat.Tables(RemoveBrackets(OldName)).Name = NewName
			Return True
		Catch ex As Exception
			Throw
		Finally
			' The ADODB connection is closed even when the rename throws.
			oConn.Close()
			oConn = Nothing
		End Try
	End Function

	''' <summary>
	''' Get a list of user table names
	''' </summary>
	''' <returns>A list of table names</returns>
	''' <remarks></remarks>
	Public Overrides Function GetTableList() As System.Collections.Generic.List(Of String)
		Return MyBase.GetTableList()
	End Function

	''' <summary>
	''' Get the list of view names
	''' </summary>
	''' <returns>A list of view names</returns>
	''' <remarks></remarks>
	Public Overrides Function GetViewList() As System.Collections.Generic.List(Of String)
		Return MyBase.GetViewList()
	End Function


End Class
