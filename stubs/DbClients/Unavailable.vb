' Shared base of the database-client stand-ins in this folder (SQL Server CE, Oracle ODP.NET): a connection,
' parameter and command builder of an engine that is not available on this machine. Opening the connection
' throws the engine's own "not available" exception.
Imports System.Data.Common

Namespace DbClientsStandIn

    Public MustInherit Class UnavailableConnection
        Inherits DbConnection
        Private _cs As String
        Protected Sub New(ByVal ConnectionString As String)
            _cs = ConnectionString
        End Sub
        ''' <summary>The exception that says this engine is not available here.</summary>
        Protected MustOverride Function Unavailable() As Exception
        Public Overrides Property ConnectionString As String
            Get
                Return _cs
            End Get
            Set(ByVal value As String)
                _cs = value
            End Set
        End Property
        ''' <summary>
        ''' Database, DataSource and ServerVersion always return empty and State always returns
        ''' Closed. A real provider's connection reports its database and source from the connection
        ''' string.
        ''' </summary>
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
            Throw Unavailable()
        End Sub
        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Throw Unavailable()
        End Function
        ''' <summary>
        ''' Creating a command throws here, whereas real providers return a new command without
        ''' needing an open connection.
        ''' </summary>
        Protected Overrides Function CreateDbCommand() As DbCommand
            Throw Unavailable()
        End Function
    End Class

    Public MustInherit Class UnavailableParameter
        Inherits DbParameter
        Public Overrides Property DbType As DbType
        Public Overrides Property Direction As ParameterDirection
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property Value As Object
        ''' <summary>
        ''' ResetDbType leaves DbType unchanged, unlike real parameters, which reset it to its
        ''' default.
        ''' </summary>
        Public Overrides Sub ResetDbType()
        End Sub
    End Class

    Public MustInherit Class UnavailableCommandBuilder
        Inherits DbCommandBuilder
        Private _prefix As String
        Protected Sub New(ByVal ParameterPrefix As String)
            _prefix = ParameterPrefix
        End Sub
        Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal datarow As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
        End Sub
        Protected Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
            Return _prefix & "p" & parameterOrdinal
        End Function
        Protected Overrides Function GetParameterName(ByVal parameterName As String) As String
            Return _prefix & parameterName
        End Function
        Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
            Return _prefix & "p" & parameterOrdinal
        End Function
        Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
        End Sub
    End Class

End Namespace
