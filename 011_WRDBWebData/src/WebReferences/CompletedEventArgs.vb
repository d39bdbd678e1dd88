''' <summary>
''' Event data of an asynchronous web-service call, as the *CompletedEventHandler delegates in
''' HISCentral/Reference.vb name them: the call's result (Result) or its error. The clients here
''' make synchronous calls only, so nothing raises these events.
''' </summary>
Public Class WebServiceCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Output values of the call as SoapHttpClientProtocol gives them. Element 0 is the operation's
    ''' return value, and any later elements are its out or ByRef parameters.
    ''' </summary>
    Private results() As Object

    ''' <summary>
    ''' Friend, so only code in this assembly can build these arguments. The base class keeps
    ''' exception, cancelled and userState and exposes them as Error, Cancelled and UserState.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' The array reference is stored as given. When the call neither failed nor was cancelled,
        ' it needs at least one element, because Result reads index 0.
        Me.results = results
    End Sub

    ''' <summary>
    ''' Typed as Object, so a handler casts it to the return type of the operation that the event
    ''' belongs to.
    ''' </summary>
    Public ReadOnly Property Result() As Object
        Get
            ' Throws before any value is read. A failed call gives a TargetInvocationException
            ' that wraps Error, and a cancelled call gives an InvalidOperationException.
            Me.RaiseExceptionIfNecessary()
            ' This is reached only after the check passes, so it is the operation's return value
            ' from a completed call.
            Return Me.results(0)
        End Get
    End Property
End Class

Namespace HISCentral

    ''' <summary>
    ''' The subclasses below add no members and pass their four arguments unchanged to the base. A
    ''' separate type only gives each operation's completion delegate its own event data class.
    ''' </summary>
    Public Class GetSitesInBoxCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        ''' <summary>
        ''' Keep the base order here: results first, then exception, cancelled and userState. Every
        ''' subclass forwards its arguments positionally.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class GetWaterOneFlowServiceInfoCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class GetWordListCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' Class names keep the case of the operation they belong to, for example getOntologyTree
    ''' beside GetWordList. Code that refers to them must use the same spelling.
    ''' </summary>
    Public Class getOntologyTreeCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getSearchablePathsCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' As with the others, Result holds the paged operation's return value boxed as Object, and the
    ''' handler unboxes or casts it.
    ''' </summary>
    Public Class getSeriesCatalogInBoxPagedCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

End Namespace

Namespace NwisDv

    ''' <summary>
    ''' Each namespace groups the completion types for one client. Types with the same name in
    ''' different namespaces do not clash.
    ''' </summary>
    Public Class getDVCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getIDACompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

End Namespace

Namespace NwisQwResult

    ''' <summary>
    ''' Shares its simple name with StoretResult.getResultsCompletedEventArgs. Only the namespace
    ''' tells them apart, so code that imports both namespaces must qualify the name.
    ''' </summary>
    Public Class getResultsCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

End Namespace

Namespace NwisQwStation

    ''' <summary>
    ''' Its Result is read the same way as in the other subclasses: through the base property, which
    ''' throws first if the call failed or was cancelled.
    ''' </summary>
    Public Class getStationsCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

End Namespace

Namespace StoretProject

    ''' <summary>
    ''' The four StoretProject types differ only in name. Each one's Result is whatever its
    ''' operation returned.
    ''' </summary>
    Public Class getProjectCountByLatLongCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getProjectCountByParametersCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getProjectInfoByLatLongCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getProjectInfoByParametersCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

End Namespace

Namespace StoretResult

    Public Class getActivityCountCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getResultCountCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' See NwisQwResult.getResultsCompletedEventArgs: this has the same simple name in another
    ''' namespace.
    ''' </summary>
    Public Class getResultsCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

End Namespace

Namespace StoretStation

    ''' <summary>
    ''' The five StoretStation types follow the same pattern, so adding an operation only needs
    ''' another subclass with this constructor.
    ''' </summary>
    Public Class getStationCharacteristicsForMapCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getStationCountCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getStationInfoCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getStationsForMapCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' The last type of the set. Like every class here, it relies on the base class for Result,
    ''' Error and Cancelled.
    ''' </summary>
    Public Class getWebServiceCatalogCompletedEventArgs
        Inherits WebServiceCompletedEventArgs
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

End Namespace
