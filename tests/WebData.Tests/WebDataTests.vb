Imports System.Configuration
Imports System.Drawing
Imports System.Globalization
Imports WRDB.WebData
Imports WRDB.WebData.clsWebProvider
Imports Xunit

''' <summary>
''' The loopback stand-in (stubs/WebServices) and the settings of app.config that point the providers
''' at it. Under Mono the settings come from the entry program's config (the test host's), so the
''' test assembly's own config is copied into them here.
''' </summary>
Public Class StandInFixture
    Implements IDisposable
    ''' <summary>
    ''' One loopback server on port 50011 serves every test of the class and is disposed with the
    ''' fixture.
    ''' </summary>
    Public ReadOnly Server As New WebServiceStandIn(50011)
    Public Sub New()
        ' Opens the .config file that sits beside the test assembly.
        Dim Config = ConfigurationManager.OpenExeConfiguration(GetType(StandInFixture).Assembly.Location)
        ' The settings object of the WebData assembly is reached by type name through reflection.
        Dim Settings = CType(GetType(clsWebProvider).Assembly.GetType("WRDB.WebData.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        For Each Setting As SettingElement In CType(Config.GetSection("applicationSettings/WRDB.WebData.My.MySettings"), ClientSettingsSection).Settings
            ' Each setting takes the inner text of its XML value, replacing the in-memory value
            ' before any provider reads it.
            Settings(Setting.Name) = Setting.Value.ValueXml.InnerText
        Next
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
    End Sub
End Class

''' <summary>
''' Each provider as a host drives it: area of interest, stations, parameters, result count and the
''' results of two stations and two parameters over a date range, compared with the stand-in's data file.
''' </summary>
Public Class WebDataTests
    Implements IClassFixture(Of StandInFixture)

    Private ReadOnly Server As WebServiceStandIn
    ''' <summary>
    ''' Covers longitude -84.7 to -84.1 and latitude 33.5 to 34.1.
    ''' </summary>
    Private Shared ReadOnly Atlanta As New RectangleF(-84.7F, 33.5F, 0.6F, 0.6F) 'west, south, width, height
    ''' <summary>
    ''' These lists are handed to Initialize and filled later by Download; xUnit builds a new class
    ''' instance per test, so each test starts with empty lists.
    ''' </summary>
    Private ReadOnly Stations As New List(Of String), Params As New List(Of String), Series As New List(Of HISCentral.SeriesRecord)

    Public Sub New(ByVal Fixture As StandInFixture)
        Server = Fixture.Server
    End Sub

    ''' <summary>Area of interest, Initialize and GetStations; the station keys found.</summary>
    Private Function Start(ByVal Type As enumProviderType, ByVal StartDate As Date, ByVal EndDate As Date, Optional ByVal Country As String = "", Optional ByVal State As String = "", Optional ByVal Networks As List(Of Integer) = Nothing) As clsWebProvider
        Dim wp As clsWebProvider = GetWebProvider(Type)
        wp.SetAreaOfInterest(Atlanta)
        ' A Networks list of Nothing is replaced by an empty list.
        wp.Initialize(StartDate, EndDate, enumNCDCDataType.Daily, Country, State, If(Networks, New List(Of Integer)), Stations, Params, Series)
        ' The failure message carries LastException's text; "" & turns a null exception into an
        ' empty string.
        Assert.True(wp.GetStations(), "" & wp.LastException?.ToString)
        Return wp
    End Function

    ''' <summary>Selects two stations and (after GetParameters) two parameters, counts and downloads.</summary>
    Private Sub Download(ByVal wp As clsWebProvider, ByVal Sta() As String, ByVal Par() As String, Optional ByVal QuickCount As Boolean = False)
        ' Stations are selected before GetParameters and parameters after it, in the order a host
        ' drives the provider.
        Stations.AddRange(Sta)
        Assert.True(wp.GetParameters(), "" & wp.LastException?.ToString)
        Params.AddRange(Par)
        ' For Cuahsi, the series whose location and variable code are both among the selected ones
        ' are added as well.
        If wp.ProviderType = enumProviderType.Cuahsi Then Series.AddRange(From s In wp.dictSeries.Values Where Sta.Contains(s.location) AndAlso Par.Contains(s.VarCode))
        Assert.True(wp.GetResultCount(QuickCount), "" & wp.LastException?.ToString)
        Dim Count As Integer = wp.DataCount
        wp.DataCount = 0
        Assert.True(wp.GetResults(), "" & wp.LastException?.ToString)
        ' GetResults runs with DataCount at 0, then the count from GetResultCount is put back, so
        ' later DataCount checks test the counting step.
        wp.DataCount = Count
    End Sub

    ''' <summary>"station|date|pcode|value" lines of lstData, sorted.</summary>
    Private Shared Function Got(ByVal wp As clsWebProvider) As String()
        ' Sorting makes the comparison independent of the order the provider returns records in.
        Return (From r In wp.lstData Select x = Line(r.StationID, CDate(r.DateTime), r.PCode, r.Result) Order By x).ToArray
    End Function

    ''' <summary>The same lines for data-file values, keys made as the provider makes them.</summary>
    Private Shared Function Expected(ByVal Vals As IEnumerable(Of XElement), ByVal StationKey As Func(Of XElement, String), ByVal PCode As Func(Of XElement, String)) As String()
        ' A leading "<" is removed from the value, so a value written "<0.02" compares as 0.02.
        Return (From v In Vals Select x = Line(StationKey(v), WebServiceStandIn.WhenOf(v), PCode(v), v.@Value.TrimStart("<"c)) Order By x).ToArray
    End Function

    Private Shared Function Line(ByVal Station As String, ByVal Taken As Date, ByVal PCode As String, ByVal Value As Object) As String
        ' Times are cut to the minute, and values go through Single with "R" in the invariant
        ' culture, so both sides format alike.
        Return String.Join("|", Station, Taken.ToString("yyyy-MM-dd HH:mm"), PCode, CSng(Value).ToString("R", CultureInfo.InvariantCulture))
    End Function

    <Fact>
    Public Sub NwisDailyValues()
        Dim wp = Start(enumProviderType.NwisDV, #5/1/2020#, #5/3/2020#)
        Assert.Equal({"NWIS:02335000", "NWIS:02336000", "NWIS:02336300"}, wp.dictStations.Keys)
        Download(wp, {"NWIS:02336000", "NWIS:02335000"}, {"NWIS:00060", "NWIS:00010"})
        ' Only three parameters come back, although two were selected.
        Assert.Equal({"NWIS:00010", "NWIS:00060", "NWIS:00065"}, wp.dictParameters.Keys) 'Physical group only
        ' For this provider the counting step leaves -1, not a number of values.
        Assert.Equal(-1, wp.DataCount)
        ' Daily values for the two stations and two parameters over 5/1 to 5/3/2020 come to 8.
        Dim Vals = From v In Server.Values("NWIS", Nothing, Nothing, #5/1/2020#, #5/3/2020#) Where v.@Kind = "DV" AndAlso {"02336000", "02335000"}.Contains(v.@Station) AndAlso {"00060", "00010"}.Contains(v.@Parameter)
        Assert.Equal(8, Vals.Count)
        Assert.Equal(Expected(Vals, Function(v) "NWIS:" & v.@Station, Function(v) "NWIS:" & v.@Parameter), Got(wp))
        Assert.All(wp.lstData, Sub(r) Assert.Equal("USGS", r.Agency))
    End Sub

    <Fact>
    Public Sub NwisDailyValuesFindNothing()
        ' The data file has nothing in 2019, so the download ends empty without an exception.
        Dim wp = Start(enumProviderType.NwisDV, #1/1/2019#, #12/31/2019#)
        Download(wp, {"NWIS:02336000", "NWIS:02335000"}, {"NWIS:00060", "NWIS:00010"})
        Assert.Empty(wp.lstData)
        Assert.Null(wp.LastException)
    End Sub

    <Fact>
    Public Sub NwisInstantaneousValues()
        ' The range is relative to Today, so the matching values are chosen on the same relative
        ' window at 434.
        Dim wp = Start(enumProviderType.NwisIV, Today.AddDays(-5), Today)
        Assert.Equal({"NWIS:02335000", "NWIS:02336000"}, wp.dictStations.Keys) 'real-time sites only
        Download(wp, {"NWIS:02336000", "NWIS:02335000"}, {"NWIS:00060", "NWIS:00010"})
        Dim Vals = From v In Server.Values("NWIS", Nothing, Nothing, Today.AddDays(-5), Today) Where v.@Kind = "IV" AndAlso {"02336000", "02335000"}.Contains(v.@Station) AndAlso {"00060", "00010"}.Contains(v.@Parameter)
        Assert.Equal(5, Vals.Count)
        Assert.Equal(Expected(Vals, Function(v) "NWIS:" & v.@Station, Function(v) "NWIS:" & v.@Parameter), Got(wp))
    End Sub

    <Fact>
    Public Sub NwisInstantaneousValuesRefuseOldStart()
        ' A start 121 days back is refused by GetResults, called directly with one station and no
        ' parameter step.
        Dim wp = Start(enumProviderType.NwisIV, Today.AddDays(-121), Today)
        Stations.Add("NWIS:02336000")
        Assert.False(wp.GetResults())
        Assert.Contains("120 days", wp.LastException.Message)
    End Sub

    <Fact>
    Public Sub NwisWaterQuality()
        Dim wp = Start(enumProviderType.NwisQW, #5/1/2020#, #6/30/2020#)
        ' Water-quality station keys use the "USGS:" prefix, and parameters are chosen by name
        ' rather than by code.
        Assert.Equal({"USGS:02335000", "USGS:02336000", "USGS:02336300"}, wp.dictStations.Keys)
        Download(wp, {"USGS:02336000", "USGS:02335000"}, {"Dissolved oxygen (DO)", "pH"})
        'the result service is asked for the sites only: every result of the two sites comes back
        Dim Vals = From v In Server.Items("NWISQW", "Value") Where {"02336000", "02335000"}.Contains(v.@Station)
        Assert.Equal(Vals.Count, wp.DataCount)
        Assert.Equal(Expected(Vals, Function(v) "USGS:" & v.@Station, Function(v) v.@Parameter), Got(wp))
        ' Phosphorus comes back with its "<" moved into RCode, while Expected strips the same mark
        ' from the value.
        Assert.Equal("<", wp.lstData.Single(Function(r) r.PCode = "Phosphorus").RCode)
    End Sub

    <Fact>
    Public Sub NwisWaterQualityStationService()
        Dim wp As New clsNwisQw
        wp.SetAreaOfInterest(Atlanta)
        ' The station web service is called without Initialize. Its keys use "USGS-" rather than
        ' the "USGS:" seen at 450.
        Assert.True(wp.GetStationsWebService(""), "" & wp.LastException?.ToString)
        Assert.Equal({"USGS-02335000", "USGS-02336000", "USGS-02336300"}, wp.dictStations.Keys)
        Assert.Equal("031300011004", wp.dictStations("USGS-02336000").HUC)
    End Sub

    <Fact>
    Public Sub Storet()
        Dim wp = Start(enumProviderType.Storet, #5/1/2020#, #6/30/2020#)
        Assert.Equal({"11NPSWRD:CHAT_MB", "21GAEPD:12020001", "21GAEPD:12020002"}, wp.dictStations.Keys)
        ' Storet parameters are chosen by group name; the Let clause joins each value to its
        ' parameter entry for the group filter.
        Download(wp, {"21GAEPD:12020001", "21GAEPD:12020002"}, {"Physical", "Nutrient"})
        Dim Vals = From v In Server.Values("STORET", Nothing, Nothing, #5/1/2020#, #6/30/2020#)
                   Let p = Server.Item("STORET", "Parameter", v.@Parameter)
                   Where {"12020001", "12020002"}.Contains(v.@Station) AndAlso {"Physical", "Nutrient"}.Contains(p.@Group)
        Assert.Equal(7, Vals.Count)
        Assert.Equal(7, wp.DataCount)
        ' The provider's PCode is parameter, fraction and units joined by ";", so the expected key
        ' is built the same way.
        Assert.Equal(Expected(Vals.Select(Function(x) x.v), Function(v) "21GAEPD:" & v.@Station, Function(v) String.Join(";", v.@Parameter, Server.Item("STORET", "Parameter", v.@Parameter).@Fraction, Server.Item("STORET", "Parameter", v.@Parameter).@Units)), Got(wp))
    End Sub

    <Fact>
    Public Sub Cuahsi()
        ' The Networks list holds only 1; two networks are known, but only NWISDV stations are
        ' found.
        Dim wp = Start(enumProviderType.Cuahsi, #5/1/2020#, #5/31/2020#, Networks:=New List(Of Integer) From {1})
        Assert.Equal({"EPA", "NWISDV"}, wp.dictNetworks.Keys.OrderBy(Function(k) k))
        Assert.Equal({"NWISDV:02335000", "NWISDV:02336000"}, wp.dictStations.Keys)
        ' QuickCount is passed as True, and the count still has to equal the 5 values found.
        Download(wp, {"NWISDV:02336000", "NWISDV:02335000"}, {"NWISDV:00060", "NWISDV:00010"}, QuickCount:=True)
        Assert.Equal({"NWISDV:00010", "NWISDV:00060", "NWISDV:00065"}, wp.dictParameters.Keys)
        Dim Vals = From v In Server.Values("HIS", Nothing, Nothing, #5/1/2020#, #5/31/2020#) Where {"NWISDV:02336000", "NWISDV:02335000"}.Contains(v.@Station) AndAlso {"NWISDV:00060", "NWISDV:00010"}.Contains(v.@Parameter)
        Assert.Equal(5, Vals.Count)
        Assert.Equal(5, wp.DataCount)
        Assert.Equal(Expected(Vals, Function(v) v.@Station, Function(v) v.@Parameter), Got(wp))
    End Sub

    <Fact>
    Public Sub Ncdc()
        ' "usa" and "GA" go in as country and state; the country resolves to "UNITED STATES".
        Dim wp = Start(enumProviderType.Ncdc, #5/1/2020#, #5/31/2020#, "usa", "GA")
        Assert.Equal("UNITED STATES", wp.SelectedCountryAbbrev)
        Assert.Equal({"GHCND:US1GAFL0001", "GHCND:USW00013874"}, wp.dictStations.Keys)
        Download(wp, {"GHCND:USW00013874", "GHCND:US1GAFL0001"}, {"PRCP", "TMAX"})
        Assert.Equal({"PRCP", "TMAX", "TMIN"}, wp.dictParameters.Keys)
        Dim Vals = From v In Server.Values("NCDC", Nothing, Nothing, #5/1/2020#, #5/31/2020#) Where {"GHCND:USW00013874", "GHCND:US1GAFL0001"}.Contains(v.@Station) AndAlso {"PRCP", "TMAX"}.Contains(v.@Parameter)
        Assert.Equal(5, Vals.Count)
        Assert.Equal(Expected(Vals, Function(v) v.@Station, Function(v) v.@Parameter), Got(wp))
    End Sub

    <Fact>
    Public Sub GaIcis()
        Dim wp = Start(enumProviderType.GaIcis, #5/1/2020#, #5/31/2020#)
        Assert.Equal({"GA0021482-001", "GA0024333-001"}, wp.dictStations.Keys)
        ' Agency keys are the station keys without the "-001" suffix.
        Assert.Equal({"GA0021482", "GA0024333"}, wp.dictAgencies.Keys)
        ' ICIS parameters are selected by bare code, with no prefix.
        Download(wp, {"GA0021482-001", "GA0024333-001"}, {"50050", "00310"})
        Dim Vals = From v In Server.Values("ICIS", Nothing, Nothing, #5/1/2020#, #5/31/2020#) Where {"GA0021482-001", "GA0024333-001"}.Contains(v.@Station) AndAlso {"50050", "00310"}.Contains(v.@Parameter)
        Assert.Equal(4, Vals.Count)
        Assert.Equal(Expected(Vals, Function(v) v.@Station, Function(v) v.@Parameter), Got(wp))
    End Sub
End Class
