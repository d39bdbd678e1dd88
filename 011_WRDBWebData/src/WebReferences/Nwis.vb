Namespace NwisDv

    ''' <summary>
    ''' SOAP client of the NWIS daily-value service; clsNwisDv creates it but reads its data over
    ''' plain HTTP, so it has no calls. Its address is the
    ''' WRDBWebData_gov_usgs_waterservices_interim_GetWSService setting.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="GetWSServiceSoapBinding", [Namespace]:="http://interim.waterservices.usgs.gov/NWISQuery/")> _
    Partial Public Class GetWSService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' No operations are declared, so only inherited members such as Url and Timeout are
        ''' available on this client.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Setting Url is the only work done at construction.
            Me.Url = Global.WRDB.WebData.My.MySettings.Default.WRDBWebData_gov_usgs_waterservices_interim_GetWSService
        End Sub
    End Class

End Namespace

Namespace NwisQwResult

    ''' <summary>
    ''' SOAP client of the NWIS water-quality result service: WQX organizations, activities and
    ''' results of the sites asked for. Its address is the WRDBWebData_gov_usgs_qwwebservices_QWResultService setting.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="QWResultServiceSoapBinding", [Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class QWResultService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' As with the other clients, the default address comes from settings and can be replaced
        ''' on the instance before a call.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.WRDB.WebData.My.MySettings.Default.WRDBWebData_gov_usgs_qwwebservices_QWResultService
        End Sub

        ''' <summary>
        ''' Bare style: no element is generated from the operation name. The parameter itself
        ''' becomes the body element, named getResults by the XmlElementAttribute on it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://qwwebservices.usgs.gov/getResults", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function getResults(<System.Xml.Serialization.XmlElementAttribute("getResults", [Namespace]:="http://qwwebservices.usgs.gov/")> ByVal getResults1 As getResults) As <System.Xml.Serialization.XmlArrayAttribute("getResultsResponse", [Namespace]:="http://qwwebservices.usgs.gov/"), System.Xml.Serialization.XmlArrayItemAttribute("Organization", IsNullable:=False)> OrganizationDataType()
            ' Invoke gets exactly one argument, the request object, because in Bare style the body
            ' holds only that element.
            Dim results() As Object = Me.Invoke("getResults", New Object() {getResults1})
            ' The attributes on the return type read a getResultsResponse element and turn each
            ' Organization child into one array item. For example, three Organization children
            ' give an array of length 3.
            Return CType(results(0), OrganizationDataType())
        End Function
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class getResults
        ''' <summary>
        ''' XmlElement on an array writes one Siteid element per item with no wrapper, so Siteid =
        ''' {x, y} is sent as two Siteid elements in that order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Siteid")> Public Siteid() As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class OrganizationDataType
        ''' <summary>
        ''' Activity elements repeat directly inside an Organization and are read into this array in
        ''' document order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Activity")> Public Activity() As ActivityDataType
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class ActivityDataType
        Public ActivityDescription As ActivityDescriptionDataType
        ''' <summary>
        ''' Each Activity can carry several Result elements, one array item per element, beside its
        ''' single description.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Result")> Public Result() As ResultDataType
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class ActivityDescriptionDataType
        ''' <summary>
        ''' The start date and the start time are separate strings. Combining them into a Date is
        ''' left to the caller.
        ''' </summary>
        Public ActivityStartDate As String
        Public ActivityStartTime As TimeDataType
        ''' <summary>
        ''' The depth value and its unit code are both strings, so the value is not a number until
        ''' the caller parses it.
        ''' </summary>
        Public ActivityDepthHeightMeasure As MeasureDataType
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class TimeDataType
        Public Time As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class MeasureDataType
        ''' <summary>
        ''' MeasureValue and MeasureUnitCode are kept as received, with no conversion of units.
        ''' </summary>
        Public MeasureValue As String
        Public MeasureUnitCode As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class ResultDataType
        Public ResultDescription As ResultDescriptionDataType
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class ResultDescriptionDataType
        Public ResultDetectionConditionText As String
        Public CharacteristicName As String
        Public ResultSampleFractionText As String
        ''' <summary>
        ''' Uses the compact measure type, whose value field is ResultMeasureValue, not MeasureValue
        ''' as in MeasureDataType.
        ''' </summary>
        Public ResultMeasure As MeasureCompactDataType
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class MeasureCompactDataType
        ''' <summary>
        ''' A string, so non-numeric text in the reply still deserializes. Any parsing happens at
        ''' the caller.
        ''' </summary>
        Public ResultMeasureValue As String
        Public MeasureUnitCode As String
    End Class

End Namespace

Namespace NwisQwStation

    ''' <summary>
    ''' SOAP client of the NWIS water-quality station service: WQX organizations and their
    ''' monitoring locations in a box. Its address is the WRDBWebData_gov_usgs_qwwebservices_QWStationService setting.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="QWStationServiceSoapBinding", [Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class QWStationService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The same construction pattern as QWResultService, but with its own setting.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.WRDB.WebData.My.MySettings.Default.WRDBWebData_gov_usgs_qwwebservices_QWStationService
        End Sub

        ''' <summary>
        ''' Bare style again: the getStations parameter is the body element, named by its
        ''' XmlElementAttribute.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://qwwebservices.usgs.gov/getStations", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function getStations(<System.Xml.Serialization.XmlElementAttribute("getStations", [Namespace]:="http://qwwebservices.usgs.gov/")> ByVal getStations1 As getStations) As <System.Xml.Serialization.XmlArrayAttribute("getStationsResponse", [Namespace]:="http://qwwebservices.usgs.gov/"), System.Xml.Serialization.XmlArrayItemAttribute("Organization", IsNullable:=False)> OrganizationDataType()
            Dim results() As Object = Me.Invoke("getStations", New Object() {getStations1})
            ' Read into this namespace's OrganizationDataType. That is a different class from
            ' NwisQwResult.OrganizationDataType despite the same name and XML namespace.
            Return CType(results(0), OrganizationDataType())
        End Function
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class getStations
        ''' <summary>
        ''' Each array item is sent as its own BBox element, in array order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("BBox")> Public BBox() As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class OrganizationDataType
        Public OrganizationDescription As OrganizationDescriptionDataType
        ''' <summary>
        ''' Repeated MonitoringLocation elements fill this array in document order. Each one pairs
        ''' an identity with its position.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("MonitoringLocation")> Public MonitoringLocation() As MonitoringLocationDataType
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class OrganizationDescriptionDataType
        Public OrganizationIdentifier As String
        Public OrganizationFormalName As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class MonitoringLocationDataType
        Public MonitoringLocationIdentity As MonitoringLocationIdentityDataType
        Public MonitoringLocationGeospatial As MonitoringLocationGeospatialDataType
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class MonitoringLocationIdentityDataType
        Public MonitoringLocationIdentifier As String
        Public MonitoringLocationName As String
        Public MonitoringLocationTypeName As String
        ''' <summary>
        ''' Held as a string, so leading zeros in the code are kept.
        ''' </summary>
        Public HUCTwelveDigitCode As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://qwwebservices.usgs.gov/")> _
    Partial Public Class MonitoringLocationGeospatialDataType
        ''' <summary>
        ''' Decimal here, while SeriesRecord uses Double. XmlSerializer parses the text as a
        ''' decimal, and text that is not a number makes deserialization fail.
        ''' </summary>
        Public LatitudeMeasure As Decimal
        Public LongitudeMeasure As Decimal
    End Class

End Namespace
