' Supplies the SQL Server Compact flavour of clsDB, where DataSource names a database file and
' Password is its file password. CreateConnection builds the connection and test-opens it,
' upgrading an older file format when needed. DataAdapter and Parameter return Nothing until
' CreateConnection has set Connection. CreateDatabase uses SqlCeEngine to write a new file at
' DataSource and uses its DatabaseName argument only in the error message.
Imports System.Data.SqlServerCe

Public Class clsDBSQLServerCE
    Inherits clsDB

    Public Overrides Function Clone() As clsDB
        Dim new_db As clsDB = New clsDBSQLServerCE
        CloneSelf(new_db)

        Return new_db
    End Function

    Public Overrides Function CommandBuilder(da As Data.Common.DbDataAdapter) As Data.Common.DbCommandBuilder
        Return New SqlCeCommandBuilder(da)
    End Function

    Public Overrides Function DataAdapter(ByVal SqlString As String) As System.Data.Common.DbDataAdapter
        If Connection Is Nothing Then Return Nothing

        Return New SqlCeDataAdapter(SqlString, Connection)
    End Function

    ''' <summary>
    ''' Uses the same mapping as the SQL Server provider, except that strings become NVarChar. The
    ''' new parameter holds DBNull until it is assigned, and unsupported types throw.
    ''' </summary>
    Public Overrides Function Parameter(ByRef Command As Data.Common.DbCommand, ByVal ParameterName As String, ByVal DataType As System.Type, Optional ByVal Size As Short = 0) As System.Data.Common.DbParameter
        If Connection Is Nothing Then Return Nothing

        Dim SqlDataType As SqlDbType

        If DataType Is GetType(String) Then
            SqlDataType = SqlDbType.NVarChar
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


        Dim param As SqlCeParameter
        param = CType(Command.CreateParameter, SqlCeParameter)
        With param
            .ParameterName = ParameterName

            .SqlDbType = SqlDataType
            If Size > 0 Then .Size = Size
            .Value = DBNull.Value
        End With

        Return param
    End Function

    Public Overrides Sub CreateConnection()
        Try
            Dim esb As New SqlCeConnectionStringBuilder
            With esb
                .DataSource = DataSource
                .Password = Password

                ' Max Database Size is appended to the builder's text, so it reaches the live
                ' connection but not the string passed to SqlCeEngine below.
                Connection = New SqlCeConnection(.ConnectionString & ";Max Database Size = 4000")
                Try
                    Connection.Open()
                Catch ex As SqlCeInvalidDatabaseFormatException
                    Using eng As New SqlCeEngine(.ConnectionString)
                        eng.Upgrade()
                    End Using
                Catch ex As SqlCeException
                    ' A missing file leaves Connection set but closed and returns without error,
                    ' while other CE errors propagate.
                    If ex.Message.Contains("cannot be found") Then
                        Return
                    Else
                        Throw
                    End If
                Finally
                    ' Runs on every path, including the early Return, so the test open never
                    ' leaves the connection held open.
                    Connection.Close()
                End Try

            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Function CreateDatabase(ByRef DatabaseName As String) As Boolean
        Dim esb As New SqlCeConnectionStringBuilder
        With esb
            .DataSource = Me.DataSource
            .Password = Password
        End With

        Try
            Using eng As New SqlCeEngine(esb.ConnectionString)
                eng.CreateDatabase()
            End Using
            Return True
        Catch ex As Exception
            Throw New ApplicationException("Unable to create SQL Server CE database: " & DatabaseName, ex)
        End Try
    End Function


End Class
