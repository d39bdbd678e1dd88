Imports System.IO
Imports System.Xml.Serialization
Imports WRDB.DataWeb.Cuahsi_1_1
Imports Xunit

Public Class WaterOneFlowTests

    <Fact>
    Public Sub ReadsWaterML11TimeSeriesResponse()
        Dim xml As String =
            "<timeSeriesResponse xmlns=""http://www.cuahsi.org/waterML/1.1/"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">" &
            "<queryInfo><creationTime>2011-03-01T10:00:00</creationTime><criteria MethodCalled=""GetValues""><locationParam>NWIS:02336000</locationParam><variableParam>NWIS:00060</variableParam></criteria></queryInfo>" &
            "<timeSeries name=""NWIS:02336000:00060""><sourceInfo xsi:type=""SiteInfoType""><siteName>Chattahoochee River</siteName><siteCode network=""NWIS"" agencyCode=""USGS"">02336000</siteCode>" &
            "<geoLocation><geogLocation xsi:type=""LatLonPointType"" srs=""EPSG:4326""><latitude>33.8595</latitude><longitude>-84.4541</longitude></geogLocation></geoLocation></sourceInfo>" &
            "<variable><variableCode vocabulary=""NWIS"" default=""true"" variableID=""45807197"">00060</variableCode><variableName>Discharge</variableName><dataType>Average</dataType>" &
            "<unit><unitName>cubic feet per second</unitName><unitAbbreviation>cfs</unitAbbreviation><unitCode>35</unitCode></unit><noDataValue>-9999</noDataValue></variable>" &
            "<values><value censorCode=""nc"" dateTime=""2011-01-01T00:00:00"" qualifiers=""A"">1520</value><value dateTime=""2011-01-02T00:00:00"">1480.5</value><method methodID=""1""/></values>" &
            "</timeSeries></timeSeriesResponse>"
        ' XmlSerializer maps the response onto the generated types. The root's default namespace
        ' must be the WaterML 1.1 one given in the xml for timeSeriesResponse to bind.
        Dim r As TimeSeriesResponseType = CType(New XmlSerializer(GetType(TimeSeriesResponseType)).Deserialize(New StringReader(xml)), TimeSeriesResponseType)
        Assert.Equal("GetValues", r.queryInfo.criteria.MethodCalled)
        With r.timeSeries(0)
            ' siteCode and variableCode are arrays: a code's text is its Value, and its
            ' attributes, such as network, are properties.
            Assert.Equal("02336000", .sourceInfo.siteCode(0).Value)
            Assert.Equal("NWIS", .sourceInfo.siteCode(0).network)
            Assert.Equal(33.8595, .sourceInfo.geoLocation.geogLocation.latitude)
            Assert.Equal("00060", .variable.variableCode(0).Value)
            Assert.Equal("cfs", .variable.unit.unitAbbreviation)
            ' noDataValue comes back as a Double, with the -9999 value unchanged.
            Assert.Equal(-9999.0, .variable.noDataValue)
            Assert.Equal(2, .values(0).value.Length)
            ' The readings are in values(0).value. The second one's dateTime text
            ' 2011-01-02T00:00:00 becomes the Date 2 January 2011, and its number becomes the
            ' Decimal 1480.5.
            Assert.Equal(#1/2/2011#, .values(0).value(1).dateTime)
            Assert.Equal(1480.5D, .values(0).value(1).Value)
        End With
    End Sub

End Class
