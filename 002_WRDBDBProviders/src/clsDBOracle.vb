Imports Oracle.DataAccess.Client

''' <summary>
''' Oracle provider for clsDB. DataSource is the Oracle service (TNS) name; UserName and Password form the login.
''' </summary>
Public Class clsDBOracle
    Inherits clsDB

    Public Overrides Function Clone() As clsDB
        ' A new clsDBOracle is passed to CloneSelf, so the copy keeps the Oracle overrides below.
        Dim new_db As clsDB = New clsDBOracle
        CloneSelf(new_db)
        Return new_db
    End Function

    Public Overrides Function CommandBuilder(ByVal da As Data.Common.DbDataAdapter) As Data.Common.DbCommandBuilder
        ' The builder derives INSERT, UPDATE and DELETE commands for the adapter from the
        ' adapter's SELECT.
        Return New OracleCommandBuilder(da)
    End Function

    Public Overrides Function DataAdapter(ByVal SqlString As String) As System.Data.Common.DbDataAdapter
        ' Nothing is returned until CreateConnection has set Connection, so callers must test the
        ' result.
        If Connection Is Nothing Then Return Nothing
        Return New OracleDataAdapter(SqlString, Connection)
    End Function

    Public Overrides Function Parameter(ByRef Command As System.Data.Common.DbCommand, ByVal ParameterName As String, ByVal DataType As System.Type, Optional ByVal Size As Short = 0) As System.Data.Common.DbParameter
        If Connection Is Nothing Then Return Nothing
        ' Only these six .NET types map to a DbType; any other type throws.
        Dim param_db_type As DbType
        If DataType Is GetType(String) Then
            param_db_type = DbType.String
        ElseIf DataType Is GetType(Date) Then
            param_db_type = DbType.DateTime
        ElseIf DataType Is GetType(Double) Then
            param_db_type = DbType.Double
        ElseIf DataType Is GetType(Integer) Then
            param_db_type = DbType.Int32
        ElseIf DataType Is GetType(Boolean) Then
            param_db_type = DbType.Boolean
        ElseIf DataType Is GetType(Short) Then
            param_db_type = DbType.Int16
        Else
            Throw New ApplicationException("Invalid type passed to Parameter")
        End If
        ' CreateParameter does not add the parameter to Command.Parameters; the caller adds it.
        Dim param As Data.Common.DbParameter = Command.CreateParameter
        With param
            .ParameterName = ParameterName
            .DbType = param_db_type
            ' A Size of 0 leaves the provider's default size.
            If Size > 0 Then .Size = Size
            ' Starts as DBNull until the caller assigns a value.
            .Value = DBNull.Value
        End With
        Return param
    End Function

    Public Overrides Sub CreateConnection()
        ' The connection is built from the service name and login, but it is not opened here.
        Dim esb As New OracleConnectionStringBuilder
        With esb
            .DataSource = DataSource
            .UserID = UserName
            .Password = Password
            Connection = New OracleConnection(.ConnectionString)
        End With
    End Sub

End Class
