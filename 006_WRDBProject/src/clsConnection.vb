''' <summary>
''' Holds one named set of database connection settings: the provider type, which defaults to SQL
''' Server, and server, database, user and password strings, which default to empty. The password is
''' stored exactly as it is passed in.
''' </summary>
Public Class clsConnection

#Region " Properties "
    Public Property ConnectionName As String = ""
    Public Property DatabaseType As DBProviders.clsDB.enumDBType = DBProviders.clsDB.enumDBType.Sql_Server
    Public Property ServerAddress As String = ""
    Public Property DatabaseName As String = ""
    Public Property UserName As String = ""
    Public Property Password As String = ""
#End Region

#Region " Construction "
    ''' <summary>
    ''' Sets only the name, so every other setting keeps its default until it is assigned.
    ''' </summary>
    Public Sub New(ByVal _ConnectionName As String)
        Me.ConnectionName = _ConnectionName
    End Sub
    Public Sub New(ByVal _ConnectionName As String, ByVal _DatabaseType As DBProviders.clsDB.enumDBType, _
                   ByVal _ServerAddress As String, ByVal _DatabaseName As String, _
                   ByVal _UserName As String, ByVal _Password As String)
        Me.ConnectionName = _ConnectionName
        Me.DatabaseType = _DatabaseType
        Me.ServerAddress = _ServerAddress
        Me.DatabaseName = _DatabaseName
        Me.UserName = _UserName
        Me.Password = _Password
    End Sub
#End Region

End Class
