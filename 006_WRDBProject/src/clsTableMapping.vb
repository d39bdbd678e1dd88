''' <summary>
''' Describes how one table from a named connection is mapped. It holds the table's field names, the
''' available and selected stations and parameters as separate ArrayLists, a bypass flag, and a date
''' window. The window defaults to the full Date range, so no date limit applies until MinDate or
''' MaxDate is set.
''' </summary>
Public Class clsTableMapping

#Region " Properties "
    Public Property TableConnectionName As String = ""
    Public Property TableName As String = ""
    Public Property BypassMapping As Boolean = False
    Public Property alFieldNames As New ArrayList()
    Public Property alAvailStations As New ArrayList()
    Public Property alSelectedStations As New ArrayList()
    Public Property alAvailParameters As New ArrayList()
    Public Property alSelectedParameters As New ArrayList()
    Public Property MinDate As Date = Date.MinValue
    Public Property MaxDate As Date = Date.MaxValue
#End Region

#Region " Construction "
    ''' <summary>
    ''' The single name argument goes into TableConnectionName, and TableName stays empty.
    ''' </summary>
    Public Sub New(ByVal _TableMappingName As String)
        Me.TableConnectionName = _TableMappingName
    End Sub
    Public Sub New(ByVal _TableConnectionName As String, ByVal _TableName As String, ByVal _BypassMapping As Boolean, _
                   ByVal _alFieldNames As ArrayList, ByVal _alAvailStations As ArrayList, _
                   ByVal _alSelectedStations As ArrayList, ByVal _alAvailParameters As ArrayList, _
                   ByVal _alSelectedParameters As ArrayList, ByVal _MinDate As Date, ByVal _MaxDate As Date)
        Me.TableConnectionName = _TableConnectionName
        Me.TableName = _TableName
        Me.BypassMapping = _BypassMapping
        ' These assignments keep the caller's ArrayList objects rather than copies, so later
        ' changes to them show through here. Passing Nothing replaces the default empty list with
        ' Nothing.
        Me.alFieldNames = _alFieldNames
        Me.alAvailStations = _alAvailStations
        Me.alSelectedStations = _alSelectedStations
        Me.alAvailParameters = _alAvailParameters
        Me.alSelectedParameters = _alSelectedParameters
        Me.MinDate = _MinDate
        Me.MaxDate = _MaxDate
    End Sub
#End Region

End Class
