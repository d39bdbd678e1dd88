Namespace HISCentral

    ''' <summary>
    ''' SOAP client of the HIS Central catalog: networks and series in a box. Its address is the
    ''' WRDBWebData_edu_sdsc_water_hiscentral setting.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="hiscentralSoap", [Namespace]:="http://hiscentral.cuahsi.org/20100205/")> _
    Partial Public Class hiscentral
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Each new client reads the address from settings once, at construction. Changing Url
        ''' afterwards redirects only that instance.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.WRDB.WebData.My.MySettings.Default.WRDBWebData_edu_sdsc_water_hiscentral
        End Sub

        ''' <summary>
        ''' Wrapped style: the four doubles go as child elements inside one request element named
        ''' after the operation, and the response is unwrapped the same way.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://hiscentral.cuahsi.org/20100205/GetServicesInBox2", RequestNamespace:="http://hiscentral.cuahsi.org/20100205/", ResponseNamespace:="http://hiscentral.cuahsi.org/20100205/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetServicesInBox2(ByVal xmin As Double, ByVal ymin As Double, ByVal xmax As Double, ByVal ymax As Double) As ServiceInfo()
            ' Invoke is synchronous. It serializes the arguments in this array's order, posts to
            ' Url and blocks until the reply is read. A SOAP fault is raised as a SoapException.
            Dim results() As Object = Me.Invoke("GetServicesInBox2", New Object() {xmin, ymin, xmax, ymax})
            ' results(0) is the return element. CType only casts it, so a Nothing here stays
            ' Nothing.
            Return CType(results(0), ServiceInfo())
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://hiscentral.cuahsi.org/20100205/GetSeriesCatalogForBox", RequestNamespace:="http://hiscentral.cuahsi.org/20100205/", ResponseNamespace:="http://hiscentral.cuahsi.org/20100205/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetSeriesCatalogForBox(ByVal box As Box, ByVal conceptKeyword As String, ByVal networkIDs() As Integer, ByVal beginDate As String, ByVal endDate As String) As SeriesRecord()
            ' The Invoke array order must match the parameter list, because each value is sent
            ' under the name of the parameter in that position. beginDate and endDate go as text,
            ' so the caller's format reaches the service unchanged.
            Dim results() As Object = Me.Invoke("GetSeriesCatalogForBox", New Object() {box, conceptKeyword, networkIDs, beginDate, endDate})
            Return CType(results(0), SeriesRecord())
        End Function
    End Class

    ''' <summary>
    ''' A network (data service) of the catalog; ServiceID is the number GetSeriesCatalogForBox takes.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://hiscentral.cuahsi.org/20100205/")> _
    Partial Public Class ServiceInfo
        ''' <summary>
        ''' XmlSerializer maps public fields to child elements of the same name. An element missing
        ''' from the reply leaves its field at the default, 0 or Nothing.
        ''' </summary>
        Public ServiceID As Integer
        Public NetworkName As String
        Public Title As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://hiscentral.cuahsi.org/20100205/")> _
    Partial Public Class Box
        ''' <summary>
        ''' The fields are ordered xmin, xmax, ymin, ymax, unlike the arguments of
        ''' GetServicesInBox2, so set them by name.
        ''' </summary>
        Public xmin As Double
        Public xmax As Double
        Public ymin As Double
        Public ymax As Double
    End Class

    ''' <summary>
    ''' One series (a variable at a site) of the catalog; ServURL is the WaterOneFlow service that serves its values.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://hiscentral.cuahsi.org/20100205/")> _
    Partial Public Class SeriesRecord
        Public ServCode As String
        Public ServURL As String
        Public location As String
        Public VarCode As String
        Public VarName As String
        ''' <summary>
        ''' Dates are typed Date here and parsed by XmlSerializer, while requests pass dates as
        ''' strings.
        ''' </summary>
        Public beginDate As Date
        Public endDate As Date
        ''' <summary>
        ''' ValueCount is the number of values reported for the series. A caller can read it before
        ''' asking for the values themselves.
        ''' </summary>
        Public ValueCount As Integer
        Public Sitename As String
        Public latitude As Double
        Public longitude As Double
        Public datatype As String
        Public valuetype As String
        Public samplemedium As String
        Public timeunits As String
        Public conceptKeyword As String
    End Class

End Namespace

Namespace Cuahsi

    ''' <summary>
    ''' SOAP client of a WaterOneFlow service; GetValues returns WaterML as text. Its address is the
    ''' WRDBWebData_edu_sdsc_river_WaterOneFlow setting, replaced per series by the catalog's ServURL.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="WaterOneFlow", [Namespace]:="http://www.cuahsi.org/his/1.0/ws/")> _
    Partial Public Class WaterOneFlow
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Invoke reads Url on every call, so one instance can be pointed at a different service
        ''' between calls.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.WRDB.WebData.My.MySettings.Default.WRDBWebData_edu_sdsc_river_WaterOneFlow
        End Sub

        ''' <summary>
        ''' Wrapped style, as in hiscentral: the five strings become child elements of one GetValues
        ''' request element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.cuahsi.org/his/1.0/ws/GetValues", RequestNamespace:="http://www.cuahsi.org/his/1.0/ws/", ResponseNamespace:="http://www.cuahsi.org/his/1.0/ws/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetValues(ByVal location As String, ByVal variable As String, ByVal startDate As String, ByVal endDate As String, ByVal authToken As String) As String
            ' All five arguments are strings, so location, variable and the dates must already be
            ' in the form the service expects.
            Dim results() As Object = Me.Invoke("GetValues", New Object() {location, variable, startDate, endDate, authToken})
            ' The reply is one string, not typed objects, so the caller must parse it.
            Return CType(results(0), String)
        End Function
    End Class

End Namespace
