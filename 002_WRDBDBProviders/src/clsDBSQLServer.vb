' Supplies the SQL Server flavour of clsDB. Each override turns the base class's settings
' (DataSource, DatabaseName, UserName, Password) into SqlClient objects. CreateConnection must run
' first, because DataAdapter and Parameter return Nothing while Connection is unset. Adapters come
' from DataAdapter, and CreateAllCommands then fills in their insert, update and delete commands
' from the select text. CreateDatabase works apart from Connection and opens its own short-lived
' link to master.
Imports System.Data.SqlClient

Public Class clsDBSQLServer
    Inherits clsDB


    Public Sub test()

    End Sub

    ''' <summary>
    ''' Builds a fresh instance of this provider and hands it to the base CloneSelf, so the copy
    ''' keeps the SQL Server overrides.
    ''' </summary>
    Public Overrides Function Clone() As clsDB
        Dim new_db As clsDB = New clsDBSQLServer
        CloneSelf(new_db)

        Return new_db
    End Function

    Public Overrides Function CommandBuilder(da As Data.Common.DbDataAdapter) As Data.Common.DbCommandBuilder
        Return New SqlClient.SqlCommandBuilder(da)
    End Function

    Public Overrides Sub CreateAllCommands(db_da As System.Data.Common.DbDataAdapter)
        MyBase.CreateAllCommands(db_da)

        Dim sql_cb_da As New SqlClient.SqlCommandBuilder(db_da)

        ' Clones are kept so that the adapter's commands stay usable after the builder that
        ' generated them is disposed below.
        db_da.InsertCommand = sql_cb_da.GetInsertCommand.Clone
        db_da.UpdateCommand = sql_cb_da.GetUpdateCommand.Clone
        db_da.DeleteCommand = sql_cb_da.GetDeleteCommand.Clone

        sql_cb_da.Dispose()
        sql_cb_da = Nothing

    End Sub

    Public Overrides Function DataAdapter(ByVal SqlString As String) As System.Data.Common.DbDataAdapter
        If Connection Is Nothing Then Return Nothing

        Return New SqlClient.SqlDataAdapter(SqlString, Connection)
    End Function

    ''' <summary>
    ''' Maps a .NET type to a SqlDbType and returns a parameter that Command creates but does not
    ''' add to itself. Its Value starts as DBNull, so an unassigned parameter sends NULL. Types
    ''' other than the six listed throw ApplicationException.
    ''' </summary>
    Public Overrides Function Parameter(ByRef Command As System.Data.Common.DbCommand, ByVal ParameterName As String, ByVal DataType As System.Type, Optional ByVal Size As Short = 0) As System.Data.Common.DbParameter
        If Connection Is Nothing Then Return Nothing

        Dim SqlDataType As SqlDbType

        If DataType Is GetType(String) Then
            SqlDataType = SqlDbType.VarChar
        ElseIf DataType Is GetType(Date) Then
            SqlDataType = SqlDbType.DateTime
        ElseIf DataType Is GetType(Double) Then
            SqlDataType = SqlDbType.Float
        ElseIf DataType Is GetType(Integer) Then
            SqlDataType = SqlDbType.Int
        ElseIf DataType Is GetType(Boolean) Then
            SqlDataType = SqlDbType.Bit
        ElseIf DataType Is GetType(Short) Then
            SqlDataType = SqlDbType.SmallInt
        Else
            Throw New ApplicationException("Invalid type passed to Parameter")
        End If


        Dim param As SqlParameter
        param = CType(Command.CreateParameter, SqlParameter)
        With param
            .ParameterName = ParameterName

            .SqlDbType = SqlDataType
            ' The default Size of 0 leaves the provider's own sizing in place, while Size 50 on a
            ' String gives a VarChar(50) parameter.
            If Size > 0 Then .Size = Size
            .Value = DBNull.Value
        End With

        Return param
    End Function

    Public Overrides Sub CreateConnection()
        Dim esb As SqlConnectionStringBuilder
        Try
            esb = New SqlConnectionStringBuilder
            With esb
                .DataSource = DataSource
                .InitialCatalog = DatabaseName
                ' An empty UserName selects Windows authentication, and user ID and password are
                ' written into the string only otherwise.
                .IntegratedSecurity = UserName = ""
                If Not .IntegratedSecurity Then
                    .UserID = UserName
                    .Password = Password
                End If
                ' Connection attempts give up after 5 seconds instead of waiting for the
                ' provider's default.
                .ConnectTimeout = 5
                Connection = New SqlConnection(.ConnectionString)
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Function CreateDatabase(ByRef DatabaseName As String) As Boolean
        Dim esb As New SqlConnectionStringBuilder
        With esb
            .DataSource = DataSource
            .InitialCatalog = "master"
            ' Database creation always logs in to master with Windows authentication, whatever
            ' UserName is set.
            .IntegratedSecurity = True
        End With
        Dim conn As New SqlConnection(esb.ConnectionString)

        ' Closing brackets are doubled so the name stays inside the bracketed identifier, e.g. a]b
        ' becomes [a]]b]. A Nothing name is treated as empty.
        Dim cmd As New SqlCommand("CREATE DATABASE [" & If(DatabaseName, "").Replace("]", "]]") & "]", conn)

        Try
            conn.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Throw New ApplicationException("Unable to create SQL Server database: " & DatabaseName, ex)
        Finally
            cmd.Dispose()
            conn.Close()
            conn.Dispose()
        End Try
    End Function

End Class
