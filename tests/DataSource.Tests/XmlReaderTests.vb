Imports System.IO
Imports WRDB.DataSource
Imports Xunit

Public Class XmlReaderTests

    ''' <summary>
    ''' Builds one WQX Activity: a start date fixed to 2005-07-01 with the given time, a depth in
    ''' feet measured from RefPoint, the monitoring location, and the Result elements passed in.
    ''' </summary>
    Private Shared Function Activity(ByVal Time As String, ByVal RefPoint As String, ByVal Depth As String, ByVal Station As String, ByVal Results As String) As String
        Return "<Activity><ActivityDescription><ActivityStartDate>2005-07-01</ActivityStartDate><ActivityStartTime>" & Time & "</ActivityStartTime></ActivityDescription>" &
            "<ActivityLocation><ActivityDepthAltitudeReferencePointText>" & RefPoint & "</ActivityDepthAltitudeReferencePointText>" &
            "<ActivityDepthHeightMeasure><MeasureValue>" & Depth & "</MeasureValue><MeasureUnitCode>ft</MeasureUnitCode></ActivityDepthHeightMeasure></ActivityLocation>" &
            "<MonitoringLocation><MonitoringLocationIdentifier>" & Station & "</MonitoringLocationIdentifier><MonitoringLocationName>Big Creek</MonitoringLocationName></MonitoringLocation>" &
            Results & "</Activity>"
    End Function

    ''' <summary>
    ''' Builds one Result whose characteristic, sample fraction (Total) and unit (mg/l) end up
    ''' joined in the PCode.
    ''' </summary>
    Private Shared Function Result(ByVal Name As String, ByVal Value As String, ByVal Qualifier As String) As String
        Return "<Result><ResultDescription><CharacteristicName>" & Name & "</CharacteristicName><ResultSampleFractionText>Total</ResultSampleFractionText>" &
            "<ResultMeasure><ResultMeasureValue>" & Value & "</ResultMeasureValue><ResultMeasureQualifierCode>" & Qualifier & "</ResultMeasureQualifierCode><MeasureUnitCode>mg/l</MeasureUnitCode></ResultMeasure>" &
            "</ResultDescription></Result>"
    End Function

    <Fact>
    Public Sub StoretWqxResults()
        ' Two activities give three results: Phosphorus and Nitrogen at STN1, and an undetected
        ' Phosphorus with no value at STN2. The organization id carries a trailing space.
        Dim f As String = TextReaderTests.NewFile("results.xml",
            "<WQX><Organization><OrganizationDescription><OrganizationIdentifier>ORG1 </OrganizationIdentifier><OrganizationFormalName>Org One</OrganizationFormalName></OrganizationDescription>",
            Activity("10:30:00", "SURFACE", "10", "STN1", Result("Phosphorus", "0.05", "") & Result("Nitrogen", "1.2", "")),
            Activity("11:00:00", "BOTTOM", "3", "STN2", Result("Phosphorus", "", "Not Detected")),
            "</Organization></WQX>")
        Dim d As New clsDataStoretXML
        d.Initialize(f)
        Dim dt As DataTable = d.GetDataTable()
        Assert.Equal(3, dt.Rows.Count)
        With dt.Rows(0)
            ' Agency is the trimmed organization id, and Station_ID joins it to the location id
            ' with a colon.
            Assert.Equal("ORG1", .Item("Agency"))
            Assert.Equal("2005-07-01 10:30:00", .Item("Date_Time"))
            Assert.Equal("ORG1:STN1", .Item("Station_ID"))
            Assert.Equal("Big Creek", .Item("Station_Name"))
            Assert.Equal("Phosphorus;Total;mg/l", .Item("PCode"))
            Assert.Equal("0.05", .Item("Result"))
            ' The depth of 10 ft from the SURFACE point, times 0.3048, gives 3.048 m, which is
            ' compared to six decimal places.
            Assert.Equal(3.048, CDbl(.Item("Depth_M")), 6)
        End With
        ' The Not Detected qualifier becomes RCode <, and the BOTTOM-referenced depth of 3 ft
        ' leaves Depth_M empty.
        Assert.Equal("<", dt.Rows(2)("RCode"))
        Assert.Equal("", dt.Rows(2)("Depth_M"))
        ' Date_Time is text in the table, but MinDate and MaxDate are Dates taken from the
        ' activity times.
        Assert.Equal(#7/1/2005 10:30:00 AM#, d.MinDate)
        Assert.Equal(#7/1/2005 11:00:00 AM#, d.MaxDate)
        d.Close()
    End Sub

    Private Shared Function StationFile() As String
        ' In the template, {0} is the location id, {1} its name with a trailing space, and {2} the
        ' latitude. The file puts two locations under ga_epd and one under usgs.
        Dim loc As String = "<MonitoringLocation><MonitoringLocationIdentity><MonitoringLocationIdentifier>{0}</MonitoringLocationIdentifier><MonitoringLocationName>{1} </MonitoringLocationName>" &
            "<MonitoringLocationTypeName>River/Stream</MonitoringLocationTypeName></MonitoringLocationIdentity>" &
            "<MonitoringLocationGeospatial><LatitudeMeasure>{2}</LatitudeMeasure><LongitudeMeasure>-84.2</LongitudeMeasure></MonitoringLocationGeospatial></MonitoringLocation>"
        Return TextReaderTests.NewFile("stations.xml", "<WQX>",
            "<Organization><OrganizationDescription><OrganizationIdentifier>ga_epd</OrganizationIdentifier><OrganizationFormalName>Georgia EPD</OrganizationFormalName></OrganizationDescription>",
            String.Format(loc, "S1", "Big Creek", "33.5"), String.Format(loc, "S2", "Little Creek", "33.6"), "</Organization>",
            "<Organization><OrganizationDescription><OrganizationIdentifier>usgs</OrganizationIdentifier><OrganizationFormalName>USGS</OrganizationFormalName></OrganizationDescription>",
            String.Format(loc, "0203", "River", "34.1"), "</Organization></WQX>")
    End Function

    Private Shared Sub CheckStations(ByVal d As clsData)
        Dim dt As DataTable = d.GetDataTable()
        Assert.Equal(3, dt.Rows.Count)
        ' Every column is text. Station_ID joins the id and the organization with +, keeping the
        ' organization's case, while the name is trimmed and the type and Agency are upper-cased.
        Assert.Equal({"S1+ga_epd", "Big Creek", "RIVER/STREAM", "GA_EPD", "Georgia EPD", "33.5", "-84.2"}, dt.Rows(0).ItemArray.Cast(Of String).ToArray)
        Assert.Equal("0203+usgs", dt.Rows(2)("Station_ID"))
        Assert.Equal("34.1", dt.Rows(2)("Latitude"))
        ' All rows land in one table named stations.
        Assert.Equal({"stations"}, d.TableNames.ToArray)
    End Sub

    <Fact>
    Public Sub StoretStationXml()
        Dim d As New clsDataStoretStaXML
        d.Initialize(StationFile())
        CheckStations(d)
        d.Close()
    End Sub

    <Fact>
    Public Sub CuahsiStationXml()
        Dim d As New clsDataCuahsiSta
        d.Initialize(StationFile())
        ' This reader must give the same table as the Storet station reader for the same file.
        CheckStations(d)
        d.Close()
    End Sub

End Class
