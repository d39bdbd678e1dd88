' Supplies the SQLite flavour of clsDB, where DataSource is the database file path. Besides the
' usual connection, adapter, parameter and file-creation overrides, it lists tables and views by
' querying sqlite_master and runs long statements on BackgroundWorker instances. RepairDatabase
' starts a VACUUM on bwExecuteNonQuery and blocks, polling the shared IsQueryBusy flag that the
' worker sets and clears. Each worker is created per call, then disposed and cleared in its
' RunWorkerCompleted handler. bwGetRecordCount leaves its answer in RecordCount.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.Threading

Public Class clsDBSQLite
    Inherits clsDB

    Public Overrides Function Clone() As clsDB
        Dim new_db As clsDB = New clsDBSQLite
        CloneSelf(new_db)

        Return new_db
    End Function

    Public Overrides Function CommandBuilder(ByVal da As System.Data.Common.DbDataAdapter) As System.Data.Common.DbCommandBuilder
        ' Because of the cast, an adapter from another provider fails here with
        ' InvalidCastException.
        Return New SQLiteCommandBuilder(CType(da, SQLiteDataAdapter))
    End Function

    Public Overrides Function DataAdapter(ByVal SqlString As String) As System.Data.Common.DbDataAdapter
        If Connection Is Nothing Then Return Nothing

        Return New SQLiteDataAdapter(SqlString, CType(Connection, SQLiteConnection))
    End Function

    ''' <summary>
    ''' Unlike the SQL Server providers, this maps to a generic DbType and also accepts Byte() as
    ''' Binary. Unsupported types throw, and the value starts as DBNull.
    ''' </summary>
    Public Overrides Function Parameter(ByRef Command As System.Data.Common.DbCommand, ByVal ParameterName As String, ByVal DataType As System.Type, Optional ByVal Size As Short = 0) As System.Data.Common.DbParameter
        If Connection Is Nothing Then Return Nothing

        Dim param_db_type As DbType

        If DataType Is GetType(String) Then
            param_db_type = DbType.String
        ElseIf DataType Is GetType(Date) Then
            param_db_type = DbType.Date
        ElseIf DataType Is GetType(Double) Then
            param_db_type = DbType.Double
        ElseIf DataType Is GetType(Integer) Then
            param_db_type = DbType.Int32
        ElseIf DataType Is GetType(Boolean) Then
            param_db_type = DbType.Boolean
        ElseIf DataType Is GetType(Short) Then
            param_db_type = DbType.Int16
        ElseIf DataType Is GetType(Byte()) Then
            param_db_type = DbType.Binary
        Else
            Throw New ApplicationException("Invalid type passed to Parameter")
        End If


        Dim param As SQLiteParameter = CType(Command.CreateParameter, SQLiteParameter)
        With param
            .ParameterName = ParameterName
            .DbType = param_db_type
            ' Size is always written, so the default 0 is passed through as it is.
            .Size = Size
            .Value = DBNull.Value
        End With
        Return param
    End Function

    Public Overrides Sub CreateConnection()
        Dim sb As SQLiteConnectionStringBuilder
        Try


            sb = New SQLiteConnectionStringBuilder
            With sb
                .DataSource = DataSource
                ' The password is added only when it is non-empty, so a file without one opens
                ' with just the data source.
                If Not String.IsNullOrEmpty(Password) Then .Password = Password

                Connection = New SQLiteConnection(.ConnectionString)

                With CType(Connection, SQLiteConnection)
                    ' CommandTimeout from the base class becomes the default timeout for commands
                    ' run on this connection.
                    .DefaultTimeout = CommandTimeout
                End With
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Function CreateDatabase(ByRef DatabaseName As String) As Boolean
        Try
            ' CreateFile makes an empty database file at DataSource, and the DatabaseName argument
            ' plays no part.
            SQLiteConnection.CreateFile(DataSource)

            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private WithEvents bwExecuteNonQuery As BackgroundWorker

    Private Sub bwExecuteNonQuery_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwExecuteNonQuery.DoWork
        Dim Sql As String = CStr(e.Argument)
        ' IsQueryBusy is set and cleared on the worker thread;
        ' RepairDatabase polls it.
        IsQueryBusy = True
        Try
            e.Result = ExecuteNonQuery(Sql)
        Finally
            IsQueryBusy = False
        End Try
    End Sub

    Private Sub bwExecuteNonQuery_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwExecuteNonQuery.RunWorkerCompleted
        IsQueryBusy = False
        bwExecuteNonQuery.Dispose()
        bwExecuteNonQuery = Nothing
    End Sub


    Public Overrides Sub RepairDatabase(Optional ByVal Interactive As Boolean = False)

        bwExecuteNonQuery = New BackgroundWorker
        ' Cancelled is reset so that a flag left over from an earlier operation cannot cancel this
        ' VACUUM.
        Cancelled = False
        With bwExecuteNonQuery
            .WorkerReportsProgress = False
            .WorkerSupportsCancellation = True
            .RunWorkerAsync("VACUUM")
            ' The caller's thread blocks here. Every 500 ms a raised Cancelled flag is passed to
            ' the worker as a cancellation request, and the loop ends once IsQueryBusy drops.
            Do
                Thread.Sleep(500)
                If Cancelled Then .CancelAsync()
            Loop While IsQueryBusy
        End With
    End Sub

    Private Function GetTable_ViewList(ByVal IsTable As Boolean) As List(Of String)
        Dim list_dr As Data.Common.DbDataReader = Nothing
        Try
            ' When the connection will not open, the result is Nothing rather than an empty list,
            ' and the Finally block still runs.
            If Not OpenConnection() Then Return Nothing

            Dim tables As New List(Of String)

            ' IsTable picks the sqlite_master type to match, e.g. False lists views.
            list_dr = ExecuteReader("SELECT name FROM sqlite_master WHERE type LIKE '{0}'", IIf(IsTable, "table", "view"))

            Do While list_dr IsNot Nothing AndAlso list_dr.Read
                tables.Add(Proper(list_dr.GetString(0)))
            Loop

            Return tables

        Catch ex As Exception
            Throw
        Finally
            ' The reader and the connection are closed on success and on failure alike.
            If Not list_dr Is Nothing Then
                list_dr.Close()
            End If
            CloseConnection()
        End Try
    End Function

    Public Overrides Function GetTableList() As System.Collections.Generic.List(Of String)
        Return GetTable_ViewList(True)
    End Function

    Public Overrides Function GetViewList() As System.Collections.Generic.List(Of String)
        Return GetTable_ViewList(False)
    End Function

    Private WithEvents bwGetRecordCount As BackgroundWorker
    ''' <summary>
    ''' Set by bwGetRecordCount_RunWorkerCompleted to the row count, or to -1 when the worker was
    ''' cancelled.
    ''' </summary>
    Private RecordCount As Integer

    Private Sub bwGetRecordCount_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwGetRecordCount.DoWork
        ' No connection yields a Nothing result and a failed open yields 0, and CInt turns both
        ' into 0 in the completion handler.
        If Connection Is Nothing Then
            e.Result = Nothing
            Exit Sub
        ElseIf Not OpenConnection() Then
            e.Result = 0
            Exit Sub
        End If

        Dim db_cmd As Data.Common.DbCommand = Connection.CreateCommand

        ' The value from FullTableName is placed unquoted into the COUNT(*) query text.
        Dim full_table_name As String = FullTableName(CStr(e.Argument))
        db_cmd.CommandText = String.Format("SELECT COUNT(*) FROM {0}", full_table_name)
        IsQueryBusy = True
        e.Result = db_cmd.ExecuteScalar
    End Sub

    Private Sub bwGetRecordCount_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwGetRecordCount.RunWorkerCompleted
        IsQueryBusy = False
        bwGetRecordCount.Dispose()
        bwGetRecordCount = Nothing
        ' The connection opened in DoWork is closed here, before any worker error is rethrown.
        If Connection IsNot Nothing Then Connection.Close()
        If e.Error IsNot Nothing Then
            ' A worker error is rethrown here, after the cleanup above.
            Throw e.Error
        ElseIf e.Cancelled Then
            RecordCount = -1
        Else
            RecordCount = CInt(e.Result)
        End If
    End Sub

End Class
