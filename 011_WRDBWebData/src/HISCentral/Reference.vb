' Declares, for each web service namespace, the delegate types that report that an asynchronous
' web-service call has finished. NwisDv also gets one XML-serializable enum for the waterML 1.0
' schema. Each delegate's second parameter is an args type named after the same operation. Types
' with the same name, such as getResultsCompletedEventHandler, are kept apart only by their
' enclosing namespace. Option Strict and Option Explicit make the file reject implicit narrowing
' conversions, late binding and undeclared variables.
Option Strict On
Option Explicit On


Namespace HISCentral
    
    ''' <summary>
    ''' The GeneratedCode attribute names System.Web.Services as the tool that produced these
    ''' declarations, so regenerating the service reference rewrites them and hand edits here do not
    ''' survive.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetSitesInBoxCompletedEventHandler(ByVal sender As Object, ByVal e As GetSitesInBoxCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetWaterOneFlowServiceInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetWaterOneFlowServiceInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetWordListCompletedEventHandler(ByVal sender As Object, ByVal e As GetWordListCompletedEventArgs)
    
    ''' <summary>
    ''' VB identifiers are case-insensitive, so this lower-case name would clash with a
    ''' GetOntologyTreeCompletedEventHandler declared in the same namespace despite the different
    ''' first letter.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getOntologyTreeCompletedEventHandler(ByVal sender As Object, ByVal e As getOntologyTreeCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getSearchablePathsCompletedEventHandler(ByVal sender As Object, ByVal e As getSearchablePathsCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getSeriesCatalogInBoxPagedCompletedEventHandler(ByVal sender As Object, ByVal e As getSeriesCatalogInBoxPagedCompletedEventArgs)
    
End Namespace

Namespace NwisDv
    
    ''' <summary>
    ''' The enum is Serializable and typed in the waterML 1.0 XML namespace, so XmlSerializer reads
    ''' and writes its values as the plain member names lt, gt and nc within that namespace;
    ''' renaming a member changes the XML text it matches.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cuahsi.org/waterML/1.0/")>  _
    Public Enum censorCodeEnum
        
        ''' <summary>
        ''' With no explicit values the members number from zero in declaration order: lt is 0, gt
        ''' is 1 and nc is 2, which is what a cast to Integer yields.
        ''' </summary>
        lt
        
        gt
        
        nc
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getDVCompletedEventHandler(ByVal sender As Object, ByVal e As getDVCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getIDACompletedEventHandler(ByVal sender As Object, ByVal e As getIDACompletedEventArgs)
    
End Namespace

Namespace NwisQwResult
    
    ''' <summary>
    ''' This getResultsCompletedEventHandler and the one in StoretResult share a name but are
    ''' distinct types, so code importing both namespaces must qualify which one it means.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getResultsCompletedEventHandler(ByVal sender As Object, ByVal e As getResultsCompletedEventArgs)
    
End Namespace

Namespace NwisQwStation
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getStationsCompletedEventHandler(ByVal sender As Object, ByVal e As getStationsCompletedEventArgs)
    
End Namespace

Namespace StoretProject
    
    ''' <summary>
    ''' The StoretProject handlers come in pairs that differ only by query style, ByLatLong or
    ''' ByParameters, and each pairs with its own args type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getProjectCountByLatLongCompletedEventHandler(ByVal sender As Object, ByVal e As getProjectCountByLatLongCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getProjectCountByParametersCompletedEventHandler(ByVal sender As Object, ByVal e As getProjectCountByParametersCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getProjectInfoByLatLongCompletedEventHandler(ByVal sender As Object, ByVal e As getProjectInfoByLatLongCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getProjectInfoByParametersCompletedEventHandler(ByVal sender As Object, ByVal e As getProjectInfoByParametersCompletedEventArgs)
    
End Namespace

Namespace StoretResult
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getActivityCountCompletedEventHandler(ByVal sender As Object, ByVal e As getActivityCountCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getResultCountCompletedEventHandler(ByVal sender As Object, ByVal e As getResultCountCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getResultsCompletedEventHandler(ByVal sender As Object, ByVal e As getResultsCompletedEventArgs)
    
End Namespace

Namespace StoretStation
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getStationCharacteristicsForMapCompletedEventHandler(ByVal sender As Object, ByVal e As getStationCharacteristicsForMapCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getStationCountCompletedEventHandler(ByVal sender As Object, ByVal e As getStationCountCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getStationInfoCompletedEventHandler(ByVal sender As Object, ByVal e As getStationInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getStationsForMapCompletedEventHandler(ByVal sender As Object, ByVal e As getStationsForMapCompletedEventArgs)
    
    ''' <summary>
    ''' Like every delegate here this one is a Sub, so a completed call's result reaches the handler
    ''' only through the args object, never as a return value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub getWebServiceCatalogCompletedEventHandler(ByVal sender As Object, ByVal e As getWebServiceCatalogCompletedEventArgs)
    
End Namespace
