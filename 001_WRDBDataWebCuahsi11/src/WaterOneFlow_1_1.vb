' Wraps the outcome of asynchronous web service calls in event-argument objects, one class per
' operation, each holding the returned values array plus the error, cancellation flag and caller
' state that go to the AsyncCompletedEventArgs base. Only the Friend constructor sets this data,
' so only code in the same assembly builds these objects. Reading Result first lets the base class
' check for failure or cancellation, then casts element zero of the array to the operation's
' return type. No other element of the array is read anywhere here.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class GetSiteInfoObjectCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the same array the constructor received, not a copy, so later changes to that array
    ''' show through Result.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        ' The base keeps the exception, cancelled flag and user state that
        ' RaiseExceptionIfNecessary and the Error, Cancelled and UserState properties rely on.
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As SiteInfoResponseType
        Get
            ' Throws a TargetInvocationException wrapping Error when the call failed, or an
            ' InvalidOperationException when it was cancelled, so the cast below runs only for a
            ' completed call.
            Me.RaiseExceptionIfNecessary
            ' A Nothing element yields Nothing, an element of another type throws
            ' InvalidCastException, and an empty array throws IndexOutOfRangeException.
            Return CType(Me.results(0),SiteInfoResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class GetVariableInfoObjectCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Same storage rule as above: element zero is expected to hold a VariablesResponseType.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        ' The exception argument may be Nothing, which marks a successful call for the base class.
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As VariablesResponseType
        Get
            Me.RaiseExceptionIfNecessary
            ' For example, results = {v} with v a VariablesResponseType returns v unchanged.
            Return CType(Me.results(0),VariablesResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class GetValuesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' A results argument of Nothing is accepted here, and the failure shows only later, as a
        ' NullReferenceException when Result is read.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' With Option Strict Off, CType from Object to String is a runtime conversion, so a
            ' boxed value such as the Integer 5 would come back as "5" rather than throwing.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class GetValuesObjectCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As TimeSeriesResponseType
        Get
            ' Checking happens on every read, so each access to Result on a failed call throws
            ' again.
            Me.RaiseExceptionIfNecessary
            ' The return type is TimeSeriesResponseType, the same one used by the per-site values
            ' result below.
            Return CType(Me.results(0),TimeSeriesResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class GetSiteInfoMultpleObjectCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As SiteInfoResponseType
        Get
            Me.RaiseExceptionIfNecessary
            ' The return type is SiteInfoResponseType, the same one used by the single-site and
            ' bounding-box results.
            Return CType(Me.results(0),SiteInfoResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class GetSitesByBoxObjectCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Reading Result while Error is set throws instead of returning the stored element.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As SiteInfoResponseType
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),SiteInfoResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class GetValuesForASiteObjectCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As TimeSeriesResponseType
        Get
            Me.RaiseExceptionIfNecessary
            ' Example: if the call was cancelled, Cancelled is True and this line is never
            ' reached.
            Return CType(Me.results(0),TimeSeriesResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class GetVariablesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Same runtime String conversion as the other text result: an element of Nothing
            ' returns Nothing.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class GetVariablesObjectCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As VariablesResponseType
        Get
            Me.RaiseExceptionIfNecessary
            ' Reads only element zero, even when the array holds more entries.
            Return CType(Me.results(0),VariablesResponseType)
        End Get
    End Property
End Class
