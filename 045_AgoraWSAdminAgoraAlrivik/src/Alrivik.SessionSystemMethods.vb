' Exposes the operations of a remote SOAP web service as methods of a client proxy class, each
' offered as a blocking call, a Begin/End pair, and an event-based ...Async method whose result
' arrives through a ...Completed event. Every form hands the operation name and an object array of
' arguments to the base SoapHttpClientProtocol, which sends the request and returns the response
' parts as an object array. In that array the first element is the return value and the later
' elements are the ByRef values, in declaration order. The Async forms create one completion
' delegate per operation on first use, reuse it afterwards, and wrap the base class's
' InvokeCompletedEventArgs in an operation-specific args object before raising the event. The
' session-related operations take a SessionID string, and SessionStart returns one through a ByRef
' argument.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Namespace Agora.Alrivik


Partial Public Class Alrivik
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Each event declared with a delegate type gets a hidden backing field named after the event
    ''' plus "Event", and that field is Nothing while no handler is attached. The completion methods
    ''' below test this field before raising, so a finished call whose event has no subscriber is
    ''' silently dropped.
    ''' </summary>
    Public Event TreeHierarchyDeleteCompleted As TreeHierarchyDeleteCompletedEventHandler
    
    Public Event TreeHierarchyDeleteAllCompleted As TreeHierarchyDeleteAllCompletedEventHandler
    
    Public Event TreeHierarchyAddCompleted As TreeHierarchyAddCompletedEventHandler
    
    Public Event TreeHierarchyUpdateCompleted As TreeHierarchyUpdateCompletedEventHandler
    
    Public Event QueryExecuteCompleted As QueryExecuteCompletedEventHandler
    
    Public Event QueryExecuteSQLCompleted As QueryExecuteSQLCompletedEventHandler
    
    Public Event QueryPageGetCompleted As QueryPageGetCompletedEventHandler
    
    Public Event QueryPageHandleCloseCompleted As QueryPageHandleCloseCompletedEventHandler
    
    Public Event QueryExecuteTemplateCompleted As QueryExecuteTemplateCompletedEventHandler
    
    Public Event QueryTemplateLoadCompleted As QueryTemplateLoadCompletedEventHandler
    
    Public Event QueryValidateCompleted As QueryValidateCompletedEventHandler
    
    Public Event QueryValidateSQLCompleted As QueryValidateSQLCompletedEventHandler
    
    Public Event QueryLookupTestX1Completed As QueryLookupTestX1CompletedEventHandler
    
    Public Event QueryLookupTestX2Completed As QueryLookupTestX2CompletedEventHandler
    
    Public Event QueryLookupTestX3Completed As QueryLookupTestX3CompletedEventHandler
    
    Public Event QueryLookupTestX4Completed As QueryLookupTestX4CompletedEventHandler
    
    Public Event QueryFieldDetailsGetCompleted As QueryFieldDetailsGetCompletedEventHandler
    
    Public Event QueryMandatoryFiltersGetCompleted As QueryMandatoryFiltersGetCompletedEventHandler
    
    Public Event QuerySuperFiltersGetCompleted As QuerySuperFiltersGetCompletedEventHandler
    
    Public Event QuerySuperFieldValuesGetCompleted As QuerySuperFieldValuesGetCompletedEventHandler
    
    Public Event QueryConvertFilterValuesToNeutralCompleted As QueryConvertFilterValuesToNeutralCompletedEventHandler
    
    Public Event QueryConvertFilterValuesToLanguageCompleted As QueryConvertFilterValuesToLanguageCompletedEventHandler
    
    Public Event QueryFieldLookupGetCompleted As QueryFieldLookupGetCompletedEventHandler
    
    Public Event QueryBufferGetCompleted As QueryBufferGetCompletedEventHandler
    
    Public Event QueryBufferSetCompleted As QueryBufferSetCompletedEventHandler
    
    ''' <summary>
    ''' The attribute gives the SOAP action and the request and response namespaces. Literal use
    ''' with the Wrapped style puts the parameters inside one element named after the operation.
    ''' Invoke reads this metadata from the method whose name it is given, so the string passed to
    ''' Invoke must match this method's name.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/HelloWorld", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function HelloWorld() As String
        ' New Object(-1) {} has an upper bound of -1, which makes an empty array, because the
        ' operation takes no parameters.
        Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
        ' Element 0 of the response array is the return value. CType raises InvalidCastException
        ' if it is not a String, and a Nothing result comes back as Nothing.
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' Returns at once without waiting. The callback runs when the reply arrives, and asyncState is
    ''' exposed as the AsyncState of the returned IAsyncResult.
    ''' </summary>
    Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
    End Function
    
    Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke waits for the call if it is still running and rethrows any fault or transport
        ' error. It must receive the IAsyncResult returned by the matching Begin method.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub HelloWorldAsync()
        ' Passing Nothing as userState means the completion event cannot tell this call apart from
        ' other pending ones.
        Me.HelloWorldAsync(Nothing)
    End Sub
    
    Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
        ' The delegate is built only on the first call and then stored, so later calls reuse the
        ' same callback instead of allocating a new one.
        If (Me.HelloWorldOperationCompleted Is Nothing) Then
            Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
        End If
        ' InvokeAsync returns immediately and later calls the stored callback with an
        ' InvokeCompletedEventArgs carrying results, error, cancellation flag and userState.
        Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
    End Sub
    
    Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
        ' Skips the cast and the args construction when nobody is listening.
        If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results is passed through unchanged, so the typed args read the return value from
            ' index 0. Error and Cancelled are forwarded so handlers must check them before using
            ' results.
            RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/Ping", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function Ping(ByVal TestBuffer As String) As String
        ' The argument array holds exactly one element, TestBuffer, matching the single parameter
        ' the operation declares.
        Dim results() As Object = Me.Invoke("Ping", New Object() {TestBuffer})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginPing(ByVal TestBuffer As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("Ping", New Object() {TestBuffer}, callback, asyncState)
    End Function
    
    Public Function EndPing(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' Forwards to the two-argument overload with Nothing as userState.
    ''' </summary>
    Public Overloads Sub PingAsync(ByVal TestBuffer As String)
        Me.PingAsync(TestBuffer, Nothing)
    End Sub
    
    Public Overloads Sub PingAsync(ByVal TestBuffer As String, ByVal userState As Object)
        ' Same lazy creation of the completion delegate as for HelloWorld, with a separate stored
        ' delegate for Ping.
        If (Me.PingOperationCompleted Is Nothing) Then
            Me.PingOperationCompleted = AddressOf Me.OnPingOperationCompleted
        End If
        Me.InvokeAsync("Ping", New Object() {TestBuffer}, Me.PingOperationCompleted, userState)
    End Sub
    
    Private Sub OnPingOperationCompleted(ByVal arg As Object)
        ' Ping's result is raised only through PingCompleted, and only while a handler is
        ' attached.
        If (Not (Me.PingCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PingCompleted(Me, New PingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionStart", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SessionStart(ByRef SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByRef ErrorMessage As String) As LS_SESSION_START
        ' The array order must follow the parameter order of the declared operation, because
        ' positions rather than names tie values to SOAP elements. The current SessionID and
        ' ErrorMessage values are sent as well as received.
        Dim results() As Object = Me.Invoke("SessionStart", New Object() {SessionID, ClientReference, SessionControl, DevKey, ErrorMessage})
        ' After the call, results holds three elements: index 0 the LS_SESSION_START return value,
        ' index 1 the SessionID, index 2 the ErrorMessage. The caller's SessionID variable is
        ' overwritten with whatever index 1 holds, even Nothing.
        SessionID = CType(results(1),String)
        ErrorMessage = CType(results(2),String)
        ' The return value is read last, after both ByRef arguments have been updated, so callers
        ' see the new SessionID even if they ignore the result.
        Return CType(results(0),LS_SESSION_START)
    End Function
    
    ''' <summary>
    ''' Here SessionID and ErrorMessage are ByVal because they are only sent. The values coming back
    ''' are delivered by EndSessionStart.
    ''' </summary>
    Public Function BeginSessionStart(ByVal SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SessionStart", New Object() {SessionID, ClientReference, SessionControl, DevKey, ErrorMessage}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' The ByRef parameters receive elements 1 and 2 of the response, exactly as in the blocking
    ''' SessionStart, so callers must pass variables here to obtain the new SessionID.
    ''' </summary>
    Public Function EndSessionStart(ByVal asyncResult As System.IAsyncResult, ByRef SessionID As String, ByRef ErrorMessage As String) As LS_SESSION_START
        Dim results() As Object = Me.EndInvoke(asyncResult)
        SessionID = CType(results(1),String)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),LS_SESSION_START)
    End Function
    
    ''' <summary>
    ''' The Async form takes every argument ByVal. The returned SessionID and ErrorMessage reach the
    ''' handler only through the Results array inside the completion event args.
    ''' </summary>
    Public Overloads Sub SessionStartAsync(ByVal SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByVal ErrorMessage As String)
        Me.SessionStartAsync(SessionID, ClientReference, SessionControl, DevKey, ErrorMessage, Nothing)
    End Sub
    
    Public Overloads Sub SessionStartAsync(ByVal SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.SessionStartOperationCompleted Is Nothing) Then
            Me.SessionStartOperationCompleted = AddressOf Me.OnSessionStartOperationCompleted
        End If
        ' The same five-element argument array as the blocking call, so the reply has the same
        ' three-part layout when it reaches OnSessionStartOperationCompleted.
        Me.InvokeAsync("SessionStart", New Object() {SessionID, ClientReference, SessionControl, DevKey, ErrorMessage}, Me.SessionStartOperationCompleted, userState)
    End Sub
    
    Private Sub OnSessionStartOperationCompleted(ByVal arg As Object)
        ' Without an attached SessionStartCompleted handler the returned SessionID is lost,
        ' because this is the only path that hands it to the caller.
        If (Not (Me.SessionStartCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SessionStartCompleted(Me, New SessionStartCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionIdGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SessionIdGet() As String
        ' Takes no arguments, so the reply's element 0 is the only value returned.
        Dim results() As Object = Me.Invoke("SessionIdGet", New Object(-1) {})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginSessionIdGet(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SessionIdGet", New Object(-1) {}, callback, asyncState)
    End Function
    
    Public Function EndSessionIdGet(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub SessionIdGetAsync()
        Me.SessionIdGetAsync(Nothing)
    End Sub
    
    ''' <summary>
    ''' Registers OnSessionIdGetOperationCompleted as the callback the first time and reuses it on
    ''' later calls.
    ''' </summary>
    Public Overloads Sub SessionIdGetAsync(ByVal userState As Object)
        If (Me.SessionIdGetOperationCompleted Is Nothing) Then
            Me.SessionIdGetOperationCompleted = AddressOf Me.OnSessionIdGetOperationCompleted
        End If
        Me.InvokeAsync("SessionIdGet", New Object(-1) {}, Me.SessionIdGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnSessionIdGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.SessionIdGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SessionIdGetCompleted(Me, New SessionIdGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionTerminate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SessionTerminate(ByVal SessionID As String) As LS_SESSION_TERMINATE
        ' Sends only the SessionID and returns the LS_SESSION_TERMINATE value from element 0. No
        ' ByRef values come back.
        Dim results() As Object = Me.Invoke("SessionTerminate", New Object() {SessionID})
        Return CType(results(0),LS_SESSION_TERMINATE)
    End Function
    
    Public Function BeginSessionTerminate(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SessionTerminate", New Object() {SessionID}, callback, asyncState)
    End Function
    
    Public Function EndSessionTerminate(ByVal asyncResult As System.IAsyncResult) As LS_SESSION_TERMINATE
        ' EndInvoke rethrows any error from the remote call here, not in BeginSessionTerminate.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),LS_SESSION_TERMINATE)
    End Function
    
    Public Overloads Sub SessionTerminateAsync(ByVal SessionID As String)
        Me.SessionTerminateAsync(SessionID, Nothing)
    End Sub
    
    Public Overloads Sub SessionTerminateAsync(ByVal SessionID As String, ByVal userState As Object)
        ' Each operation keeps its own stored completion delegate, so starting a SessionTerminate
        ' call never reuses another operation's callback.
        If (Me.SessionTerminateOperationCompleted Is Nothing) Then
            Me.SessionTerminateOperationCompleted = AddressOf Me.OnSessionTerminateOperationCompleted
        End If
        Me.InvokeAsync("SessionTerminate", New Object() {SessionID}, Me.SessionTerminateOperationCompleted, userState)
    End Sub
    
    Private Sub OnSessionTerminateOperationCompleted(ByVal arg As Object)
        If (Not (Me.SessionTerminateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SessionTerminateCompleted(Me, New SessionTerminateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemAssemblyDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SystemAssemblyDetailsGet(ByVal SessionID As String) As csDtoSystemAssembly
        ' Returns the csDtoSystemAssembly object deserialised from element 0 of the response.
        Dim results() As Object = Me.Invoke("SystemAssemblyDetailsGet", New Object() {SessionID})
        Return CType(results(0),csDtoSystemAssembly)
    End Function
    
    Public Function BeginSystemAssemblyDetailsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SystemAssemblyDetailsGet", New Object() {SessionID}, callback, asyncState)
    End Function
    
    Public Function EndSystemAssemblyDetailsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemAssembly
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoSystemAssembly)
    End Function
    
    Public Overloads Sub SystemAssemblyDetailsGetAsync(ByVal SessionID As String)
        Me.SystemAssemblyDetailsGetAsync(SessionID, Nothing)
    End Sub
    
    Public Overloads Sub SystemAssemblyDetailsGetAsync(ByVal SessionID As String, ByVal userState As Object)
        ' The delegate is assigned once and reused, as with the other operations.
        If (Me.SystemAssemblyDetailsGetOperationCompleted Is Nothing) Then
            Me.SystemAssemblyDetailsGetOperationCompleted = AddressOf Me.OnSystemAssemblyDetailsGetOperationCompleted
        End If
        Me.InvokeAsync("SystemAssemblyDetailsGet", New Object() {SessionID}, Me.SystemAssemblyDetailsGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnSystemAssemblyDetailsGetOperationCompleted(ByVal arg As Object)
        ' The typed args receive the whole Results array, from which the csDtoSystemAssembly value
        ' is read at index 0.
        If (Not (Me.SystemAssemblyDetailsGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SystemAssemblyDetailsGetCompleted(Me, New SystemAssemblyDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemSerialisationDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SystemSerialisationDetailsGet(ByVal SessionID As String) As csDtoSystemSerialisation
        ' Same single-SessionID argument layout as SystemAssemblyDetailsGet, but element 0 of the
        ' response is cast to csDtoSystemSerialisation.
        Dim results() As Object = Me.Invoke("SystemSerialisationDetailsGet", New Object() {SessionID})
        Return CType(results(0),csDtoSystemSerialisation)
    End Function
    
    Public Function BeginSystemSerialisationDetailsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same request without waiting. callback and asyncState are passed to the base
        ' class as they are given.
        Return Me.BeginInvoke("SystemSerialisationDetailsGet", New Object() {SessionID}, callback, asyncState)
    End Function
    
End Class
End Namespace
