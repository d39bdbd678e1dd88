Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

' The three WaterOneFlow 1.1 responses that the *CompletedEventArgs above hand back, with the WaterML 1.1
' elements that carry sites, variables and values. Elements not named here are skipped when read.

'''<remarks>WaterML 1.1 sitesResponse (GetSites, GetSiteInfo).</remarks>
<XmlType(Namespace:=WaterML11.Ns), XmlRoot("sitesResponse", Namespace:=WaterML11.Ns)> _
Public Class SiteInfoResponseType
    ''' <summary>
    ''' With no XmlElement attribute, the serializer looks for a child element named queryInfo, the
    ''' same as the property name.
    ''' </summary>
    Public Property queryInfo As QueryInfoType
    ''' <summary>
    ''' XmlElement on an array makes each &lt;site&gt; a direct child of the root, with no wrapper
    ''' element; when the response has no site, the property stays Nothing rather than an empty
    ''' array.
    ''' </summary>
    <XmlElement("site")> Public Property site As SiteInfoResponseTypeSite()
End Class

'''<remarks>WaterML 1.1 variablesResponse (GetVariables, GetVariableInfo).</remarks>
<XmlType(Namespace:=WaterML11.Ns), XmlRoot("variablesResponse", Namespace:=WaterML11.Ns)> _
Public Class VariablesResponseType
    Public Property queryInfo As QueryInfoType
    ''' <summary>
    ''' XmlArrayItem expects a &lt;variables&gt; wrapper holding the &lt;variable&gt; children,
    ''' unlike the bare repeated site and timeSeries elements.
    ''' </summary>
    <XmlArrayItem("variable")> Public Property variables As VariableInfoType()
End Class

'''<remarks>WaterML 1.1 timeSeriesResponse (GetValues, GetValuesForASite).</remarks>
<XmlType(Namespace:=WaterML11.Ns), XmlRoot("timeSeriesResponse", Namespace:=WaterML11.Ns)> _
Public Class TimeSeriesResponseType
    Public Property queryInfo As QueryInfoType
    <XmlElement("timeSeries")> Public Property timeSeries As TimeSeriesType()
End Class

Public NotInheritable Class WaterML11
    ''' <summary>
    ''' Every XmlType and XmlRoot in this file uses this namespace, so a response whose root is in
    ''' any other namespace is rejected at the root element.
    ''' </summary>
    Public Const Ns As String = "http://www.cuahsi.org/waterML/1.1/"
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class QueryInfoType
    Public Property creationTime As Date
    Public Property criteria As QueryInfoTypeCriteria
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class QueryInfoTypeCriteria
    ''' <summary>
    ''' Without a namespace on XmlAttribute, MethodCalled is read as an unqualified attribute of
    ''' &lt;criteria&gt;.
    ''' </summary>
    <XmlAttribute()> Public Property MethodCalled As String
    Public Property locationParam As String
    Public Property variableParam As String
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class SiteInfoResponseTypeSite
    Public Property siteInfo As SiteInfoType
    ''' <summary>
    ''' Repeated &lt;seriesCatalog&gt; children of the site, each holding its own repeated
    ''' &lt;series&gt;.
    ''' </summary>
    <XmlElement("seriesCatalog")> Public Property seriesCatalog As SeriesCatalogType()
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class SeriesCatalogType
    <XmlAttribute()> Public Property menuGroupName As String
    <XmlAttribute()> Public Property serviceWsdl As String
    <XmlElement("series")> Public Property series As SeriesCatalogTypeSeries()
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class SeriesCatalogTypeSeries
    Public Property dataType As String
    Public Property variable As VariableInfoType
    ''' <summary>
    ''' Value-typed properties such as this one stay 0 when their element is absent.
    ''' </summary>
    Public Property valueCount As Integer
End Class

'''<remarks>A site, as siteInfo of a site or as the sourceInfo (xsi:type SiteInfoType) of a time series.</remarks>
<XmlType("SiteInfoType", Namespace:=WaterML11.Ns)> _
Public Class SiteInfoType
    Public Property siteName As String
    ''' <summary>
    ''' A site may carry several &lt;siteCode&gt; elements; each keeps its network and agencyCode
    ''' attributes, with the code itself as the element text.
    ''' </summary>
    <XmlElement("siteCode")> Public Property siteCode As SiteCodeType()
    Public Property geoLocation As GeoLocationType
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class SiteCodeType
    <XmlAttribute()> Public Property network As String
    <XmlAttribute()> Public Property agencyCode As String
    <XmlText()> Public Property Value As String
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class GeoLocationType
    Public Property geogLocation As LatLonPointType
End Class

''' <summary>
''' The explicit type name lets geogLocation carry xsi:type="LatLonPointType" and still resolve to
''' this class.
''' </summary>
<XmlType("LatLonPointType", Namespace:=WaterML11.Ns)> _
Public Class LatLonPointType
    <XmlAttribute()> Public Property srs As String
    Public Property latitude As Double
    Public Property longitude As Double
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class VariableInfoType
    <XmlElement("variableCode")> Public Property variableCode As VariableCodeType()
    Public Property variableName As String
    Public Property valueType As String
    Public Property dataType As String
    Public Property generalCategory As String
    Public Property sampleMedium As String
    Public Property unit As UnitsType
    ''' <summary>
    ''' If the element is missing, this stays 0, which cannot then be told apart from a real no-data
    ''' value of 0.
    ''' </summary>
    Public Property noDataValue As Double
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class VariableCodeType
    <XmlAttribute()> Public Property vocabulary As String
    ''' <summary>
    ''' Parsed as an integer, so a non-numeric variableID attribute makes deserialization fail.
    ''' </summary>
    <XmlAttribute()> Public Property variableID As Integer
    <XmlText()> Public Property Value As String
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class UnitsType
    Public Property unitName As String
    Public Property unitType As String
    Public Property unitAbbreviation As String
    Public Property unitCode As String
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class TimeSeriesType
    <XmlAttribute()> Public Property name As String
    Public Property sourceInfo As SiteInfoType
    Public Property variable As VariableInfoType
    ''' <summary>
    ''' One TsValuesSingleVariableType per &lt;values&gt; element; each holds its own repeated
    ''' &lt;value&gt; children.
    ''' </summary>
    <XmlElement("values")> Public Property values As TsValuesSingleVariableType()
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class TsValuesSingleVariableType
    <XmlElement("value")> Public Property value As ValueSingleVariable()
End Class

<XmlType(Namespace:=WaterML11.Ns)> _
Public Class ValueSingleVariable
    ''' <summary>
    ''' The dateTime attribute is parsed as an xs:dateTime into Date.
    ''' </summary>
    <XmlAttribute()> Public Property dateTime As Date
    <XmlAttribute()> Public Property censorCode As String
    <XmlAttribute()> Public Property qualifiers As String
    ''' <summary>
    ''' The element text of &lt;value&gt; is the measurement, read as a Decimal.
    ''' </summary>
    <XmlText()> Public Property Value As Decimal
End Class
