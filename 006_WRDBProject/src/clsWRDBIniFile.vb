Imports System.IO
Imports System.Globalization
Imports WRDB.DBProviders

''' <summary>
''' The program's own settings file (WRDB.ini in the user's application-data folder): typed keys
''' for map layers, and the external-database connections and their table mappings. Each connection
''' is one key in [Connections] (ConnectionName=Type, Server, Database, User, encrypted Password,
''' tab-separated); each table mapping is a key ConnectionName:MappingName in the same section.
''' WRDB projects that clsProject opens by name are kept in [Projects] the same way as connections.
''' </summary>
Public Class clsWRDBIniFile
    Inherits WRDB.IniFile.clsIniFile

    Public Enum enumSection
        eConnectionsSection
        eProjectsSection
    End Enum

    Public Enum enumKey
        keyMapLayerPath
        keyMapLayerRelativePath
        keyMapLayerName
        keyMapLayerVisible
        keyMapLayerPointColor
        keyMapLayerPointSize
        keyMapLayerPointType
        LayerFillColor
        LayerFillFilled
        LayerFillOpacity
        LayerColor
        LayerLineWidth
        LayerPattern
    End Enum

    Private Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fffffff" 'to the tick, so an open range (Date.MaxValue) reads back as open

    Public Sub New()
        MyBase.New(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), REGAPP, REGAPP & ".ini"), True)
    End Sub

    Private Shared Function SectionName(ByVal Section As enumSection) As String
        Return Section.ToString.Substring(1).Replace("Section", "")
    End Function

    Public Function GetKey(ByVal Section As String, ByVal Key As enumKey, ByVal DefaultValue As String) As String
        Return GetKeyText(Section, Key.ToString, DefaultValue)
    End Function

    Public Sub SetKey(ByVal Section As String, ByVal Key As enumKey, ByVal Value As String)
        SetKeyText(Section, Key.ToString, Value)
    End Sub

    Public Overloads Sub DeleteKey(ByVal Section As enumSection, ByVal Key As String)
        DeleteKey(SectionName(Section), Key)
    End Sub

    ''' <summary>Names of the saved connections (mapping keys, which hold a colon, left out)</summary>
    Public Function GetConnectionNames() As List(Of String)
        Return GetKeyNames(SectionName(enumSection.eConnectionsSection)).FindAll(Function(k) Not k.Contains(":"))
    End Function

    ''' <summary>Names of the table mappings saved for a connection</summary>
    Public Function GetMappingTables(ByVal ConnectionName As String) As List(Of String)
        Dim lst As New List(Of String)
        For Each k As String In GetKeyNames(SectionName(enumSection.eConnectionsSection))
            If k.StartsWith(ConnectionName & ":", StringComparison.OrdinalIgnoreCase) Then lst.Add(k.Substring(ConnectionName.Length + 1))
        Next
        Return lst
    End Function

    ''' <summary>Saved connection of that name, or Nothing</summary>
    Public Property ConnectionInfo(ByVal ConnectionName As String) As clsConnection
        Get
            Return GetConnection(enumSection.eConnectionsSection, ConnectionName)
        End Get
        Set(ByVal value As clsConnection)
            With value
                SetKeyText(SectionName(enumSection.eConnectionsSection), ConnectionName,
                           String.Join(vbTab, .DatabaseType.ToString, .ServerAddress, .DatabaseName, .UserName, EncryptText(.Password)))
            End With
        End Set
    End Property

    ''' <summary>Reads a connection kept in the given section (Projects or Connections)</summary>
    Friend Function GetConnection(ByVal Section As enumSection, ByVal Name As String) As clsConnection
        Dim s As String = GetKeyText(SectionName(Section), Name, "")
        If s = "" Then Return Nothing
        Dim f() As String = s.Split(vbTab)
        ReDim Preserve f(4)
        Return New clsConnection(Name, [Enum].Parse(GetType(clsDB.enumDBType), f(0)), f(1), f(2), f(3), DecryptText(f(4)))
    End Function

    ''' <summary>Saved mapping of a connection's table, or Nothing</summary>
    Public Property TableMappingInfo(ByVal ConnectionName As String, ByVal TableConnection As String) As clsTableMapping
        Get
            Dim s As String = GetKeyText(SectionName(enumSection.eConnectionsSection), ConnectionName & ":" & TableConnection, "")
            If s = "" Then Return Nothing
            Dim f() As String = s.Split(vbTab)
            ReDim Preserve f(8)
            Return New clsTableMapping(TableConnection, f(0), f(1) = True.ToString, ToList(f(2)), ToList(f(3)), ToList(f(4)), ToList(f(5)), ToList(f(6)),
                                       ToDate(f(7), Date.MinValue), ToDate(f(8), Date.MaxValue))
        End Get
        Set(ByVal value As clsTableMapping)
            With value
                SetKeyText(SectionName(enumSection.eConnectionsSection), ConnectionName & ":" & TableConnection,
                           String.Join(vbTab, .TableName, .BypassMapping.ToString, ToText(.alFieldNames), ToText(.alAvailStations), ToText(.alSelectedStations),
                                       ToText(.alAvailParameters), ToText(.alSelectedParameters),
                                       .MinDate.ToString(DateFormat, CultureInfo.InvariantCulture), .MaxDate.ToString(DateFormat, CultureInfo.InvariantCulture)))
            End With
        End Set
    End Property

    Private Shared Function ToText(ByVal al As ArrayList) As String
        If al Is Nothing Then Return ""
        Return String.Join("|", al.ToArray)
    End Function

    Private Shared Function ToList(ByVal s As String) As ArrayList
        If String.IsNullOrEmpty(s) Then Return New ArrayList
        Return New ArrayList(s.Split("|"c))
    End Function

    Private Shared Function ToDate(ByVal s As String, ByVal DefaultDate As Date) As Date
        Dim d As Date
        If Date.TryParseExact(s, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        Return DefaultDate
    End Function

End Class
