' Stand-in for the water-data web services that 011_WRDBWebData's providers call: the NWIS site file,
' parameter codes, daily and instantaneous values (HTTP GET), NWIS water quality (HTTP GET and SOAP),
' STORET/WQX, HIS Central and WaterOneFlow (SOAP), NCDC and GA ICIS (HTTP GET). It listens on 127.0.0.1
' only and answers each request from the data file WebData.xml, filtering by what the request asks for
' (box, stations, parameters, dates). A request that finds no NWIS values gets 404, as the NWIS code expects.
Imports System.Globalization
Imports System.Net

Public Class WebServiceStandIn
    Implements IDisposable

    ''' <summary>The data file it serves (WebData.xml beside this assembly).</summary>
    Public ReadOnly Data As XDocument
    Public ReadOnly BaseUrl As String
    Private ReadOnly Listener As New HttpListener
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Public Sub New(Optional ByVal Port As Integer = 50011)
        Data = XDocument.Load(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(WebServiceStandIn).Assembly.Location), "WebData.xml"))
        BaseUrl = "http://127.0.0.1:" & Port
        Listener.Prefixes.Add(BaseUrl & "/")
        Listener.Start()
        Listener.BeginGetContext(AddressOf OnRequest, Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
    End Sub

#Region "Data file"
    ''' <summary>The Station, Parameter, Value, Network or Organization elements of a service.</summary>
    Public Function Items(ByVal Service As String, ByVal Kind As String) As IEnumerable(Of XElement)
        Return Data.Root.Elements("Service").First(Function(s) s.@Name = Service).Elements(Kind)
    End Function

    Public Function Item(ByVal Service As String, ByVal Kind As String, ByVal Id As String) As XElement
        Return Items(Service, Kind).First(Function(e) If(e.@Id, e.@Code) = Id)
    End Function

    ''' <summary>When a value was taken: Date [Time], or DaysAgo days before today at Time.</summary>
    Public Shared Function WhenOf(ByVal Value As XElement) As Date
        If Value.@DaysAgo IsNot Nothing Then Return Today.AddDays(-CInt(Value.@DaysAgo)).Add(TimeSpan.Parse(Value.@Time))
        Return Date.Parse(Value.@Date & " " & Value.@Time, Inv)
    End Function

    ''' <summary>The values of a service at a station and a parameter (Nothing: any) from StartDate to the end of EndDate's day.</summary>
    Public Function Values(ByVal Service As String, ByVal Station As String, ByVal Parameter As String, ByVal StartDate As Date, ByVal EndDate As Date) As List(Of XElement)
        Return Items(Service, "Value").Where(Function(v) (Station Is Nothing OrElse v.@Station = Station) AndAlso (Parameter Is Nothing OrElse v.@Parameter = Parameter) AndAlso WhenOf(v) >= StartDate.Date AndAlso WhenOf(v) < EndDate.Date.AddDays(1)).ToList
    End Function

    ''' <summary>The stations of a service in a box given by two longitudes and two latitudes, in either order.</summary>
    Private Function InBox(ByVal Service As String, ByVal Lon1 As String, ByVal Lat1 As String, ByVal Lon2 As String, ByVal Lat2 As String) As List(Of XElement)
        Dim x1 As Double = Num(Lon1), x2 As Double = Num(Lon2), y1 As Double = Num(Lat1), y2 As Double = Num(Lat2)
        Return Items(Service, "Station").Where(Function(s) Num(s.@Lon) >= Math.Min(x1, x2) AndAlso Num(s.@Lon) <= Math.Max(x1, x2) AndAlso Num(s.@Lat) >= Math.Min(y1, y2) AndAlso Num(s.@Lat) <= Math.Max(y1, y2)).ToList
    End Function

    Private Function InBox(ByVal Service As String, ByVal BBox As String) As List(Of XElement)
        Dim b() As String = BBox.Split(","c)
        Return InBox(Service, b(0), b(1), b(2), b(3))
    End Function

    Private Shared Function Num(ByVal s As String) As Double
        Return Double.Parse(s, Inv)
    End Function

    Private Shared Function Day(ByVal s As String) As Date
        Return Date.Parse(s, Inv)
    End Function

    ''' <summary>An element, or Nothing (left out) when it has no value.</summary>
    Private Shared Function El(ByVal Name As String, ByVal Value As String) As XElement
        Return If(Value Is Nothing, Nothing, New XElement(Name, Value))
    End Function
#End Region

    Private Sub OnRequest(ByVal ar As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = Listener.EndGetContext(ar)
            Listener.BeginGetContext(AddressOf OnRequest, Nothing)
        Catch ex As Exception
            Return 'closed
        End Try
        Dim Status As Integer = 200
        Dim Body As String
        Try
            If ctx.Request.HttpMethod = "POST" Then
                Body = Soap(XDocument.Load(ctx.Request.InputStream), ctx.Request.Url)
            Else
                Body = HttpGet(ctx.Request.Url, ctx.Request.QueryString)
            End If
            If Body Is Nothing Then Status = 404 : Body = "No data"
        Catch ex As Exception
            ' A failing request, SOAP ones included, gets status 500 with the exception text as
            ' plain text. A SOAP service would instead answer with a Fault element inside a SOAP
            ' Envelope.
            Status = 500 : Body = ex.ToString
        End Try
        Dim Bytes() As Byte = Text.Encoding.UTF8.GetBytes(Body)
        ctx.Response.StatusCode = Status
        ctx.Response.ContentType = If(Body.StartsWith("<"), "text/xml; charset=utf-8", "text/plain; charset=utf-8")
        ctx.Response.ContentLength64 = Bytes.Length
        ctx.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
        ctx.Response.Close()
    End Sub

#Region "HTTP GET: NWIS, NWIS-QW, NCDC, ICIS"
    Private Function HttpGet(ByVal Url As Uri, ByVal q As Specialized.NameValueCollection) As String
        Dim Path As String = Url.AbsolutePath.ToLowerInvariant
        If Path.EndsWith("/sitefile/getsites") Then
            Return Sites("NWIS", "NWIS", InBox("NWIS", q("bbox")).Where(Function(s) q("SiteCode") <> "rtm" OrElse s.@RealTime = "1"))
        ElseIf Path.EndsWith("/station/search") Then
            Return Sites("NWISQW", "USGS", InBox("NWISQW", q("bBox")))
        ElseIf Path.EndsWith("/nwis/pmcodes/pmcodes") Then
            Dim Lines As New List(Of String) From {"# Parameter codes, group " & q("pm_group"), "parameter_cd" & vbTab & "parameter_nm" & vbTab & "parameter_units", "5s" & vbTab & "170s" & vbTab & "40s"}
            Lines.AddRange(From p In Items("NWIS", "Parameter") Where p.@Group = q("pm_group") Select p.@Code & vbTab & p.@Name & vbTab & p.@Units)
            Return String.Join(vbLf, Lines) & vbLf
        ElseIf Path.EndsWith("/codes/characteristicname") Then
            Return <Codes><%= From p In Items("NWISQW", "Parameter") Select <Code value=<%= p.@Code %>/> %></Codes>.ToString
        ElseIf Path.EndsWith("/nwisquery/getdv1") Then
            Return WaterML("NWIS", Nothing, Values("NWIS", q("SiteNum"), q("ParameterCode"), Day(q("StartDate")), Day(q("EndDate"))).Where(Function(v) v.@Kind = "DV" AndAlso v.@Stat = q("StatisticCode")))
        ElseIf Path.EndsWith("/nwis/iv") Then
            Return WaterML("NWIS", Nothing, Values("NWIS", q("sites"), q("parameterCd"), Day(q("startDT")), Day(q("endDT"))).Where(Function(v) v.@Kind = "IV"))
        End If

        '{address}/stations|parameters|results of NCDC and ICIS, attribute names in lower case
        Dim Seg() As String = Url.AbsolutePath.Trim("/"c).Split("/"c)
        Dim Svc As String = Seg(0).ToUpperInvariant
        Select Case Seg(1)
            Case "stations"
                Dim Sta = From s In InBox(Svc, q("bbox")) Where q("dataset") Is Nothing OrElse s.@Dataset = q("dataset") Where q("country") = "" OrElse s.@Country = q("country") Where q("state") = "" OrElse s.@State = q("state")
                Return <stations><%= From s In Sta Select Lower("station", s) %></stations>.ToString
            Case "parameters"
                Return <parameters><%= From p In Items(Svc, "Parameter") Where q("dataset") Is Nothing OrElse p.@Dataset = q("dataset") Select Lower("parameter", p) %></parameters>.ToString
            Case "results"
                Return <results><%= From v In Values(Svc, q("station"), q("parameter"), Day(q("start")), Day(q("end"))) Select <result date=<%= WhenOf(v).ToString("s") %> value=<%= v.@Value %> flag=<%= If(v.@Flag, "") %> stat=<%= If(v.@Stat, "") %>/> %></results>.ToString
        End Select
        Return Nothing
    End Function

    ''' <summary>An element with a data-file element's attributes, their names in lower case (Lat, Lon: latitude, longitude).</summary>
    Private Shared Function Lower(ByVal Name As String, ByVal e As XElement) As XElement
        Return New XElement(Name, From a In e.Attributes Select New XAttribute(a.Name.LocalName.ToLowerInvariant.Replace("lat", "latitude").Replace("lon", "longitude"), a.Value))
    End Function

    ''' <summary>NWIS site file (WaterML sites); Nothing (404) when no site is found.</summary>
    Private Function Sites(ByVal Service As String, ByVal Network As String, ByVal Sta As IEnumerable(Of XElement)) As String
        If Not Sta.Any Then Return Nothing
        Return <sitesResponse>
                   <%= From s In Sta Select
                       <site>
                           <siteInfo>
                               <siteName><%= s.@Name %></siteName>
                               <siteCode network=<%= Network %>><%= s.@Id %></siteCode>
                               <geoLocation><geogLocation><latitude><%= s.@Lat %></latitude><longitude><%= s.@Lon %></longitude></geogLocation></geoLocation>
                           </siteInfo>
                       </site> %>
               </sitesResponse>.ToString
    End Function

    ''' <summary>
    ''' WaterML time series, one per station and parameter of the values, or of Series (location,
    ''' variable) when given; Nothing (404) when nothing is found. Codes "network:code" are split.
    ''' </summary>
    Private Function WaterML(ByVal Service As String, ByVal Series() As String, ByVal Vals As IEnumerable(Of XElement)) As String
        Dim Keys = If(Series IsNot Nothing, {Series}, (From v In Vals Select v.@Station & vbTab & v.@Parameter Distinct).Select(Function(k) k.Split(vbTab))).ToList
        If Keys.Count = 0 Then Return Nothing
        Return <timeSeriesResponse>
                   <%= From k In Keys Let s = Item(Service, "Station", k(0)), p = Item(Service, "Parameter", k(1)), Net = If(s.@Network, "NWIS") Select
                       <timeSeries>
                           <sourceInfo>
                               <siteName><%= s.@Name %></siteName>
                               <siteCode network=<%= Net %> agencyCode="USGS"><%= k(0).Substring(k(0).IndexOf(":"c) + 1) %></siteCode>
                           </sourceInfo>
                           <variable>
                               <variableCode vocabulary=<%= Net %>><%= k(1).Substring(k(1).IndexOf(":"c) + 1) %></variableCode>
                               <variableName><%= p.@Name %></variableName>
                               <units unitsAbbreviation=<%= p.@Units %>/>
                           </variable>
                           <values><%= From v In Vals Where v.@Station = k(0) AndAlso v.@Parameter = k(1) Select <value dateTime=<%= WhenOf(v).ToString("s") %> qualifiers=<%= If(v.@Qualifier, "") %>><%= v.@Value %></value> %></values>
                       </timeSeries> %>
               </timeSeriesResponse>.ToString
    End Function
#End Region

#Region "SOAP: HIS Central, WaterOneFlow, NWIS-QW, STORET"
    Private Function Soap(ByVal Request As XDocument, ByVal Url As Uri) As String
        Dim Op As XElement = Request.Root.Elements.First(Function(e) e.Name.LocalName = "Body").Elements.First
        Dim Args = Function(Name As String) (From e In Op.Descendants Where e.Name.LocalName = Name Select e.Value).ToList
        Dim A = Function(Name As String) Args(Name).FirstOrDefault
        Dim Qualified As Boolean = True 'response elements in the request's namespace; WQX documents (any content) are left unqualified
        Dim Content As XElement = Nothing
        Select Case Op.Name.LocalName & If(Op.Name.NamespaceName.Contains("qwwebservices"), "QW", "")
            Case "GetServicesInBox2"
                Dim Sta = InBox("HIS", A("xmin"), A("ymin"), A("xmax"), A("ymax"))
                Content = <GetServicesInBox2Result><%= From n In Items("HIS", "Network") Where Sta.Any(Function(s) s.@Network = n.@Name) Select <ServiceInfo><ServiceID><%= n.@ID %></ServiceID><NetworkName><%= n.@Name %></NetworkName><Title><%= n.@Title %></Title></ServiceInfo> %></GetServicesInBox2Result>
            Case "GetSeriesCatalogForBox"
                Dim Nets = (From n In Items("HIS", "Network") Where Args("int").Contains(n.@ID) Select n.@Name).ToList
                Content = <GetSeriesCatalogForBoxResult/>
                For Each s In InBox("HIS", A("xmin"), A("ymin"), A("xmax"), A("ymax")).Where(Function(x) Nets.Contains(x.@Network))
                    For Each p In Items("HIS", "Parameter")
                        Dim v = Values("HIS", s.@Id, p.@Code, Day(A("beginDate")), Day(A("endDate")))
                        If v.Count > 0 Then Content.Add(
                            <SeriesRecord>
                                <ServCode><%= s.@Network %></ServCode>
                                <ServURL><%= Url.GetLeftPart(UriPartial.Authority) & "/wateroneflow/" & s.@Network %></ServURL>
                                <location><%= s.@Id %></location>
                                <VarCode><%= p.@Code %></VarCode>
                                <VarName><%= p.@Name %></VarName>
                                <beginDate><%= v.Min(AddressOf WhenOf).ToString("s") %></beginDate>
                                <endDate><%= v.Max(AddressOf WhenOf).ToString("s") %></endDate>
                                <ValueCount><%= v.Count %></ValueCount>
                                <Sitename><%= s.@Name %></Sitename>
                                <latitude><%= s.@Lat %></latitude>
                                <longitude><%= s.@Lon %></longitude>
                                <%= El("samplemedium", p.@Medium) %>
                                <conceptKeyword><%= p.@Concept %></conceptKeyword>
                            </SeriesRecord>)
                    Next
                Next
            Case "GetValues" 'at {address}/wateroneflow/{network}
                Dim Network As String = Url.Segments.Last
                Dim Vals = Values("HIS", A("location"), A("variable"), Day(A("startDate")), Day(A("endDate"))).Where(Function(v) Item("HIS", "Station", v.@Station).@Network = Network)
                ' GetValuesResult holds the WaterML as child elements, which the code below
                ' renames into the request's namespace. The WaterOneFlow GetValues operation
                ' returns the WaterML as XML text inside a string result instead.
                Content = <GetValuesResult><%= WaterML("HIS", {A("location"), A("variable")}, Vals) %></GetValuesResult>
            Case "getStationsQW"
                Content = <Organization>
                              <OrganizationDescription><OrganizationIdentifier>USGS</OrganizationIdentifier><OrganizationFormalName>U.S. Geological Survey</OrganizationFormalName></OrganizationDescription>
                              <%= From s In InBox("NWISQW", A("BBox")) Select
                                  <MonitoringLocation>
                                      <MonitoringLocationIdentity>
                                          <MonitoringLocationIdentifier>USGS-<%= s.@Id %></MonitoringLocationIdentifier>
                                          <MonitoringLocationName><%= s.@Name %></MonitoringLocationName>
                                          <MonitoringLocationTypeName><%= s.@Type %></MonitoringLocationTypeName>
                                          <HUCTwelveDigitCode><%= s.@Huc %></HUCTwelveDigitCode>
                                      </MonitoringLocationIdentity>
                                      <MonitoringLocationGeospatial><LatitudeMeasure><%= s.@Lat %></LatitudeMeasure><LongitudeMeasure><%= s.@Lon %></LongitudeMeasure></MonitoringLocationGeospatial>
                                  </MonitoringLocation> %>
                          </Organization>
            Case "getResultsQW" 'site ids "network:code", "USGS-code" or code, several joined by ";"
                Dim Ids = (From s In Args("Siteid") From id In s.Split(";"c) Select id.Split(":"c, "-"c).Last).ToList
                Dim Vals = Items("NWISQW", "Value").Where(Function(v) Ids.Contains(v.@Station))
                If Vals.Any Then Content = <Organization><%= From g In Vals.GroupBy(Function(v) v.@Station & " " & v.@Date & " " & v.@Time) Select
                                                             <Activity>
                                                                 <ActivityDescription>
                                                                     <ActivityStartDate><%= g.First.@Date %></ActivityStartDate>
                                                                     <ActivityStartTime><Time><%= g.First.@Time %>:00</Time></ActivityStartTime>
                                                                     <%= If(g.First.@Depth Is Nothing, Nothing, <ActivityDepthHeightMeasure><MeasureValue><%= g.First.@Depth %></MeasureValue><MeasureUnitCode>m</MeasureUnitCode></ActivityDepthHeightMeasure>) %>
                                                                 </ActivityDescription>
                                                                 <%= From v In g Let p = Item("NWISQW", "Parameter", v.@Parameter) Select
                                                                     <Result><ResultDescription>
                                                                         <%= El("ResultDetectionConditionText", v.@Condition) %>
                                                                         <CharacteristicName><%= v.@Parameter %></CharacteristicName>
                                                                         <%= El("ResultSampleFractionText", p.@Fraction) %>
                                                                         <ResultMeasure><ResultMeasureValue><%= v.@Value %></ResultMeasureValue><MeasureUnitCode><%= p.@Units %></MeasureUnitCode></ResultMeasure>
                                                                     </ResultDescription></Result> %>
                                                             </Activity> %></Organization>
            Case "getProjectInfoByLatLong"
                Qualified = False
                Content = <Projects><%= From g In InBox("STORET", A("left"), A("top"), A("right"), A("bottom")).GroupBy(Function(s) s.@Org & "/" & s.@Project) Select <Project><OrganizationIdentifier><%= g.First.@Org %></OrganizationIdentifier><ProjectIdentifier><%= g.First.@Project %></ProjectIdentifier></Project> %></Projects>
            Case "getStationsForMap"
                Qualified = False
                Content = <WQX><%= From g In InBox("STORET", A("left"), A("top"), A("right"), A("bottom")).GroupBy(Function(s) s.@Org) Select
                                   <Organization>
                                       <OrganizationDescription><OrganizationIdentifier><%= g.Key %></OrganizationIdentifier><OrganizationFormalName><%= Item("STORET", "Organization", g.Key).@Name %></OrganizationFormalName></OrganizationDescription>
                                       <%= From s In g Select
                                           <MonitoringLocation>
                                               <MonitoringLocationIdentity>
                                                   <MonitoringLocationIdentifier><%= s.@Id %></MonitoringLocationIdentifier>
                                                   <MonitoringLocationName><%= s.@Name %></MonitoringLocationName>
                                                   <MonitoringLocationTypeName><%= s.@Type %></MonitoringLocationTypeName>
                                               </MonitoringLocationIdentity>
                                               <MonitoringLocationGeospatial><LatitudeMeasure><%= s.@Lat %></LatitudeMeasure><LongitudeMeasure><%= s.@Lon %></LongitudeMeasure></MonitoringLocationGeospatial>
                                           </MonitoringLocation> %>
                                   </Organization> %></WQX>
            Case "getResultCount", "getResults" 'an organization's stations (joined by ","), dates, characteristic type ("" all)
                Dim Org As String = A("organizationId"), Group As String = A("characteristicType")
                Dim Sta = (From s In Items("STORET", "Station") Where s.@Org = Org AndAlso A("stationId").Split(","c).Contains(s.@Id) Select s.@Id).ToList
                Dim Vals = From v In Values("STORET", Nothing, Nothing, Day(A("beginDate")), Day(A("endDate"))) Where Sta.Contains(v.@Station) AndAlso (Group = "" OrElse Item("STORET", "Parameter", v.@Parameter).@Group = Group)
                If Op.Name.LocalName = "getResultCount" Then
                    Content = <getResultCountResult><%= Vals.Count %></getResultCountResult>
                Else
                    Qualified = False
                    Content = <WQX><Organization>
                                       <OrganizationDescription><OrganizationIdentifier><%= Org %></OrganizationIdentifier><OrganizationFormalName><%= Item("STORET", "Organization", Org).@Name %></OrganizationFormalName></OrganizationDescription>
                                       <%= From g In Vals.GroupBy(Function(v) v.@Station & " " & v.@Date & " " & v.@Time) Let s = Item("STORET", "Station", g.First.@Station) Select
                                           <Activity>
                                               <ActivityDescription><ActivityStartDate><%= g.First.@Date %></ActivityStartDate><ActivityStartTime><%= g.First.@Time %>:00</ActivityStartTime></ActivityDescription>
                                               <ActivityLocation>
                                                   <ActivityDepthAltitudeReferencePointText>SURFACE</ActivityDepthAltitudeReferencePointText>
                                                   <ActivityDepthHeightMeasure><MeasureValue><%= g.First.@Depth %></MeasureValue><MeasureUnitCode><%= If(g.First.@DepthUnit, "m") %></MeasureUnitCode></ActivityDepthHeightMeasure>
                                               </ActivityLocation>
                                               <MonitoringLocation><MonitoringLocationIdentifier><%= s.@Id %></MonitoringLocationIdentifier><MonitoringLocationName><%= s.@Name %></MonitoringLocationName></MonitoringLocation>
                                               <%= From v In g Let p = Item("STORET", "Parameter", v.@Parameter) Select
                                                   <Result><ResultDescription>
                                                       <CharacteristicName><%= v.@Parameter %></CharacteristicName>
                                                       <ResultSampleFractionText><%= p.@Fraction %></ResultSampleFractionText>
                                                       <ResultMeasure><ResultMeasureValue><%= v.@Value %></ResultMeasureValue><ResultMeasureQualifierCode><%= v.@Qualifier %></ResultMeasureQualifierCode><MeasureUnitCode><%= p.@Units %></MeasureUnitCode></ResultMeasure>
                                                   </ResultDescription></Result> %>
                                           </Activity> %>
                                   </Organization></WQX>
                End If
            Case Else
                Throw New NotSupportedException("No such operation: " & Op.Name.ToString)
        End Select
        Dim ns As XNamespace = Op.Name.Namespace
        If Content IsNot Nothing AndAlso Qualified Then
            For Each e In Content.DescendantsAndSelf
                e.Name = ns + e.Name.LocalName
            Next
        End If
        Dim soapenv As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
        Return New XElement(soapenv + "Envelope", New XElement(soapenv + "Body", New XElement(ns + (Op.Name.LocalName & "Response"), Content))).ToString
    End Function
#End Region

End Class
