Namespace StoretStation

    ''' <summary>
    ''' SOAP client of the STORET station service: the WQX stations in a box. Its address is the
    ''' WRDBWebData_gov_epa_iaspub_StationService setting.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="StationServiceBinding", [Namespace]:="http://iaspub.epa.gov/webservices/StationService")> _
    Partial Public Class StationService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Reads its address from settings on each construction, like the other clients.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.WRDB.WebData.My.MySettings.Default.WRDBWebData_gov_epa_iaspub_StationService
        End Sub

        ''' <summary>
        ''' Wrapped style: top, bottom, left and right become child elements of one
        ''' getStationsForMap request element, in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://iaspub.epa.gov/webservices/StationService/getStationsForMap", RequestNamespace:="http://iaspub.epa.gov/webservices/StationService", ResponseNamespace:="http://iaspub.epa.gov/webservices/StationService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function getStationsForMap(ByVal top As Double, ByVal bottom As Double, ByVal left As Double, ByVal right As Double) As <System.Xml.Serialization.XmlAnyElementAttribute()> System.Xml.XmlNode()
            ' The box is passed as edges. A caller holding xmin, ymin, xmax and ymax passes ymax
            ' as top, ymin as bottom, xmin as left and xmax as right.
            Dim results() As Object = Me.Invoke("getStationsForMap", New Object() {top, bottom, left, right})
            ' XmlAnyElement on the return keeps the reply's elements as raw XmlNode objects. No
            ' typed class is built, so the caller navigates the nodes itself.
            Return CType(results(0), System.Xml.XmlNode())
        End Function
    End Class

End Namespace

Namespace StoretProject

    ''' <summary>
    ''' SOAP client of the STORET project catalog: the projects of the organizations in a box. Its
    ''' address is the WRDBWebData_gov_epa_iaspub_ProjectCatalogService setting.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="ProjectCatalogServiceBinding", [Namespace]:="http://iaspub.epa.gov/webservices/ProjectCatalogService")> _
    Partial Public Class ProjectCatalogService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            ' The default address comes from its own setting and can be changed on the instance
            ' before a call.
            Me.Url = Global.WRDB.WebData.My.MySettings.Default.WRDBWebData_gov_epa_iaspub_ProjectCatalogService
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://iaspub.epa.gov/webservices/ProjectCatalogService/getProjectInfoByLatLong", RequestNamespace:="http://iaspub.epa.gov/webservices/ProjectCatalogService", ResponseNamespace:="http://iaspub.epa.gov/webservices/ProjectCatalogService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function getProjectInfoByLatLong(ByVal top As Double, ByVal bottom As Double, ByVal left As Double, ByVal right As Double) As <System.Xml.Serialization.XmlAnyElementAttribute()> System.Xml.XmlNode()
            ' Same box arguments and edge order as getStationsForMap.
            Dim results() As Object = Me.Invoke("getProjectInfoByLatLong", New Object() {top, bottom, left, right})
            ' Also returned as raw XmlNode objects, which the caller reads by element name.
            Return CType(results(0), System.Xml.XmlNode())
        End Function
    End Class

End Namespace

Namespace StoretResult

    ''' <summary>
    ''' SOAP client of the STORET result service: WQX results and their count for an organization's
    ''' stations, dates and characteristic type. Its address is the
    ''' WRDBWebData_gov_epa_iaspub_StoretResultService setting.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="StoretResultServiceBinding", [Namespace]:="http://iaspub.epa.gov/webservices/StoretResultService")> _
    Partial Public Class StoretResultService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = Global.WRDB.WebData.My.MySettings.Default.WRDBWebData_gov_epa_iaspub_StoretResultService
        End Sub

        ''' <summary>
        ''' Twelve string filters, sent by parameter name in Wrapped style.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://iaspub.epa.gov/webservices/StoretResultService/getResults", RequestNamespace:="http://iaspub.epa.gov/webservices/StoretResultService", ResponseNamespace:="http://iaspub.epa.gov/webservices/StoretResultService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function getResults(ByVal organizationId As String, ByVal stationId As String, ByVal hucCode As String, ByVal beginDate As String, ByVal endDate As String, ByVal stateCode As String, ByVal countyCode As String, ByVal activityMedium As String, ByVal projectId As String, ByVal characteristicType As String, ByVal characteristicName As String, ByVal resultType As String) As <System.Xml.Serialization.XmlAnyElementAttribute()> System.Xml.XmlNode()
            ' Array positions follow the signature. Swapping two entries would send a value under
            ' the wrong filter name.
            Dim results() As Object = Me.Invoke("getResults", New Object() {organizationId, stationId, hucCode, beginDate, endDate, stateCode, countyCode, activityMedium, projectId, characteristicType, characteristicName, resultType})
            Return CType(results(0), System.Xml.XmlNode())
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://iaspub.epa.gov/webservices/StoretResultService/getResultCount", RequestNamespace:="http://iaspub.epa.gov/webservices/StoretResultService", ResponseNamespace:="http://iaspub.epa.gov/webservices/StoretResultService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function getResultCount(ByVal organizationId As String, ByVal stationId As String, ByVal hucCode As String, ByVal beginDate As String, ByVal endDate As String, ByVal stateCode As String, ByVal countyCode As String, ByVal activityMedium As String, ByVal projectId As String, ByVal characteristicType As String, ByVal characteristicName As String, ByVal resultType As String) As Integer
            ' The same twelve filters in the same order as getResults, so one set of values can be
            ' passed to both calls.
            Dim results() As Object = Me.Invoke("getResultCount", New Object() {organizationId, stationId, hucCode, beginDate, endDate, stateCode, countyCode, activityMedium, projectId, characteristicType, characteristicName, resultType})
            ' CType unboxes results(0) into the Integer return.
            Return CType(results(0), Integer)
        End Function
    End Class

End Namespace
