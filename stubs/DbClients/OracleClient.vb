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

    ''' <summary>
    ''' Open throws NotSupportedException here, unlike ODP.NET, whose connection opens a session
    ''' with the server. The adapter and command builder constructors below also throw, where
    ''' ODP.NET's build their objects.
    ''' </summary>
    Public Class OracleConnection
        Inherits DbClientsStandIn.UnavailableConnection
        Public Sub New(ByVal ConnectionString As String)
            MyBase.New(ConnectionString)
        End Sub
        Protected Overrides Function Unavailable() As Exception
            Return New NotSupportedException("The Oracle client (ODP.NET) is not available on this machine.")
        End Function
    End Class

    Public Class OracleParameter
        Inherits DbClientsStandIn.UnavailableParameter
    End Class

    Public Class OracleDataAdapter
        Inherits DbDataAdapter
        Public Sub New(ByVal SqlString As String, ByVal Connection As DbConnection)
            Throw New NotSupportedException("The Oracle client (ODP.NET) is not available on this machine.")
        End Sub
    End Class

    Public Class OracleCommandBuilder
        Inherits DbClientsStandIn.UnavailableCommandBuilder
        Public Sub New(ByVal da As DbDataAdapter)
            MyBase.New(":")
            Throw New NotSupportedException("The Oracle client (ODP.NET) is not available on this machine.")
        End Sub
    End Class

End Namespace
