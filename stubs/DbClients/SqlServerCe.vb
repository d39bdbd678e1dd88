' Stand-in for System.Data.SqlServerCe (SQL Server Compact is a Windows-only native engine and no package serves it).
' Only the members clsDBSQLServerCE calls; opening a connection reports that the engine is not available here.
Imports System.Data.Common

Namespace System.Data.SqlServerCe

    Public Class SqlCeException
        Inherits DbException
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Public Class SqlCeInvalidDatabaseFormatException
        Inherits SqlCeException
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Friend Module SqlCeNotAvailable
        Friend Function Fail() As SqlCeException
            Return New SqlCeException("SQL Server Compact is not available on this machine.")
        End Function
    End Module

    Public Class SqlCeConnectionStringBuilder
        Inherits DbConnectionStringBuilder
        Public Property DataSource As String
            Get
                Return If(ContainsKey("Data Source"), CStr(Me("Data Source")), "")
            End Get
            Set(ByVal value As String)
                Me("Data Source") = value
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

    Public Class SqlCeEngine
        Implements IDisposable
        ''' <summary>
        ''' The connection string is ignored, and CreateDatabase and Upgrade throw SqlCeException.
        ''' SQL Server Compact's engine, by contrast, creates or upgrades the database file that the
        ''' string names.
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String)
        End Sub
        Public Sub CreateDatabase()
            Throw Fail()
        End Sub
        Public Sub Upgrade()
            Throw Fail()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SqlCeParameter
        Inherits DbClientsStandIn.UnavailableParameter
        Public Property SqlDbType As SqlDbType
    End Class

    Public Class SqlCeConnection
        Inherits DbClientsStandIn.UnavailableConnection
        ''' <summary>
        ''' Open throws SqlCeException instead of opening the database file.
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String)
            MyBase.New(ConnectionString)
        End Sub
        Protected Overrides Function Unavailable() As Exception
            Return Fail()
        End Function
    End Class

    Public Class SqlCeDataAdapter
        Inherits DbDataAdapter
        Public Sub New(ByVal SqlString As String, ByVal Connection As DbConnection)
            Throw Fail()
        End Sub
    End Class

    Public Class SqlCeCommandBuilder
        Inherits DbClientsStandIn.UnavailableCommandBuilder
        Public Sub New(ByVal da As DbDataAdapter)
            MyBase.New("@")
            Throw Fail()
        End Sub
    End Class

End Namespace
