' Stand-in for Oracle.DataAccess.Client (Oracle's unmanaged ODP.NET client is not served here).
' Only the types clsDBOracle uses; opening a connection reports that the client is not available here.
Imports System.Data.Common

Namespace Oracle.DataAccess.Client

    Public Class OracleConnectionStringBuilder
        Inherits DbConnectionStringBuilder
        Public Property DataSource As String
            Get
                Return If(ContainsKey("Data Source"), CStr(Me("Data Source")), "")
            End Get
            Set(ByVal value As String)
                Me("Data Source") = value
            End Set
        End Property
        Public Property UserID As String
            Get
                Return If(ContainsKey("User Id"), CStr(Me("User Id")), "")
            End Get
            Set(ByVal value As String)
                Me("User Id") = value
            End Set
        End Property
        Public Property Password As String
            Get
                Return If(ContainsKey("Password"), CStr(Me("Password")), "")
            End Get
            Set(ByVal value As String)
                Me("Password") = value
            End Set
        End Property
    End Class

    Public Class OracleConnection
        Inherits DbConnection
        Private _cs As String
        Public Sub New(ByVal ConnectionString As String)
            _cs = ConnectionString
        End Sub
        Public Overrides Property ConnectionString As String
            Get
                Return _cs
            End Get
            Set(ByVal value As String)
                _cs = value
            End Set
        End Property
        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return ""
            End Get
        End Property
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return ""
            End Get
        End Property
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return ConnectionState.Closed
            End Get
        End Property
        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        End Sub
        Public Overrides Sub Close()
        End Sub
        Public Overrides Sub Open()
            Throw New NotSupportedException("The Oracle client (ODP.NET) is not available on this machine.")
        End Sub
        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Throw New NotSupportedException("The Oracle client (ODP.NET) is not available on this machine.")
        End Function
        Protected Overrides Function CreateDbCommand() As DbCommand
            Throw New NotSupportedException("The Oracle client (ODP.NET) is not available on this machine.")
        End Function
    End Class

    Public Class OracleParameter
        Inherits DbParameter
        Public Overrides Property DbType As DbType
        Public Overrides Property Direction As ParameterDirection
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property Value As Object
        Public Overrides Sub ResetDbType()
        End Sub
    End Class

    Public Class OracleDataAdapter
        Inherits DbDataAdapter
        Public Sub New(ByVal SqlString As String, ByVal Connection As DbConnection)
            Throw New NotSupportedException("The Oracle client (ODP.NET) is not available on this machine.")
        End Sub
    End Class

    Public Class OracleCommandBuilder
        Inherits DbCommandBuilder
        Public Sub New(ByVal da As DbDataAdapter)
            Throw New NotSupportedException("The Oracle client (ODP.NET) is not available on this machine.")
        End Sub
        Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal datarow As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
        End Sub
        Protected Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
            Return ":p" & parameterOrdinal
        End Function
        Protected Overrides Function GetParameterName(ByVal parameterName As String) As String
            Return ":" & parameterName
        End Function
        Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
            Return ":p" & parameterOrdinal
        End Function
        Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
        End Sub
    End Class

End Namespace
