' SOAP client calls for a web service's language, translation, dictionary and tree operations,
' grouped as one block per remote operation. Operations are exposed as a blocking method built on
' Invoke, a Begin/End pair following the IAsyncResult pattern, and an event-based Async overload
' pair that raises a Completed event. Arguments go out as an object array in declared order, and
' the reply array holds the return value in slot 0 and the ByRef parameters in later slots in
' their declared order. The event-based form creates one completion delegate per operation on
' first use, keeps it on the instance and reuses it for later calls.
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
    ''' Starts TreeRecursiveGet without blocking. pQueryItem and pTreeRecursiveList are taken ByVal
    ''' here, so the server's updated copies only come back through EndTreeRecursiveGet.
    ''' </summary>
    Public Function BeginTreeRecursiveGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("TreeRecursiveGet", New Object() {SessionID, pQueryItem, pTreeRecursiveList, DepthLimit}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Finishes a call begun by BeginTreeRecursiveGet and must receive that call's IAsyncResult.
    ''' EndInvoke blocks until the reply arrives, and it rethrows any fault or transport error
    ''' raised during the call.
    ''' </summary>
    Public Function EndTreeRecursiveGet(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem, ByRef pTreeRecursiveList As csDtoTreeRecursiveList) As csDtoQueryFeedBackList
        ' The reply array is ordered as return value, then the two ByRef parameters. For example,
        ' {feedbackList, queryItem, treeList} gives feedbackList as the result and overwrites both
        ' caller variables.
        Dim Results() As Object = Me.EndInvoke(asyncResult)
        ' Slot 1 replaces the caller's query item, so any local changes made after Begin was
        ' called are lost.
        pQueryItem = CType(Results(1),csDtoQueryItem)
        pTreeRecursiveList = CType(Results(2),csDtoTreeRecursiveList)
        ' The return value is read last, after both ByRef parameters have been written back.
        Return CType(Results(0),csDtoQueryFeedBackList)
    End Function
    
    ''' <summary>
    ''' Passes Nothing as userState, so the completion event cannot tell this call apart from other
    ''' calls that also pass Nothing.
    ''' </summary>
    Public Overloads Sub TreeRecursiveGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short)
        Me.TreeRecursiveGetAsync(SessionID, pQueryItem, pTreeRecursiveList, DepthLimit, Nothing)
    End Sub
    
    ''' <summary>
    ''' Event-based start. The result is delivered through TreeRecursiveGetCompleted rather than a
    ''' return value, and userState is handed back unchanged in the event args.
    ''' </summary>
    Public Overloads Sub TreeRecursiveGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short, ByVal userState As Object)
        ' The delegate is created only once per instance. Later calls reuse it, so every
        ' TreeRecursiveGet started through this overload ends in the same handler.
        If (Me.TreeRecursiveGetOperationCompleted Is Nothing) Then
            Me.TreeRecursiveGetOperationCompleted = AddressOf Me.OnTreeRecursiveGetOperationCompleted
        End If
        ' InvokeAsync requires a non-Nothing userState to be unique among calls still pending.
        ' Nothing may be used for any number of concurrent calls.
        Me.InvokeAsync("TreeRecursiveGet", New Object() {SessionID, pQueryItem, pTreeRecursiveList, DepthLimit}, Me.TreeRecursiveGetOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Completion callback for the event-based TreeRecursiveGet. It converts the framework's
    ''' completion data into the operation-specific event args.
    ''' </summary>
    Private Sub OnTreeRecursiveGetOperationCompleted(ByVal arg As Object)
        ' In VB, reading the implicit backing field of an event tests whether any handler is
        ' attached. With no handler, the reply, including any error, is silently dropped.
        If (Not (Me.TreeRecursiveGetCompletedEvent) Is Nothing) Then
            ' The framework hands this callback an InvokeCompletedEventArgs as Object. The cast
            ' exposes Results, Error, Cancelled and UserState.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results is passed whole, so the handler's args can reach both the return value and
            ' the ByRef items. The error and cancel flags travel alongside them.
            RaiseEvent TreeRecursiveGetCompleted(Me, New TreeRecursiveGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking call that fills a translation list. pTransList is sent to the server and then
    ''' replaced by the server's copy, and the Boolean return carries the server's verdict.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageTransKeysGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function LanguageTransKeysGet(ByVal SessionID As String, ByRef pTransList As csDtoTranslateList) As Boolean
        ' Invoke serializes the session and list into the wrapped literal SOAP body and blocks
        ' until the reply arrives. A SOAP fault surfaces here as an exception.
        Dim results() As Object = Me.Invoke("LanguageTransKeysGet", New Object() {SessionID, pTransList})
        ' This runs only when Invoke returned without throwing, so on a fault the caller's
        ' pTransList keeps its original value.
        pTransList = CType(results(1),csDtoTranslateList)
        Return CType(results(0),Boolean)
    End Function
    
    ''' <summary>
    ''' Non-blocking start of LanguageTransKeysGet. The callback fires once the reply is available,
    ''' and asyncState is exposed on the returned IAsyncResult.
    ''' </summary>
    Public Function BeginLanguageTransKeysGet(ByVal SessionID As String, ByVal pTransList As csDtoTranslateList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("LanguageTransKeysGet", New Object() {SessionID, pTransList}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Collects the reply for a BeginLanguageTransKeysGet call and writes the returned list back
    ''' through pTransList, exactly as the blocking form does.
    ''' </summary>
    Public Function EndLanguageTransKeysGet(ByVal asyncResult As System.IAsyncResult, ByRef pTransList As csDtoTranslateList) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        pTransList = CType(results(1),csDtoTranslateList)
        Return CType(results(0),Boolean)
    End Function
    
    ''' <summary>
    ''' Shorthand overload that starts the call without a userState.
    ''' </summary>
    Public Overloads Sub LanguageTransKeysGetAsync(ByVal SessionID As String, ByVal pTransList As csDtoTranslateList)
        Me.LanguageTransKeysGetAsync(SessionID, pTransList, Nothing)
    End Sub
    
    ''' <summary>
    ''' Lazily wires OnLanguageTransKeysGetOperationCompleted, then starts the call. The outcome
    ''' arrives through LanguageTransKeysGetCompleted.
    ''' </summary>
    Public Overloads Sub LanguageTransKeysGetAsync(ByVal SessionID As String, ByVal pTransList As csDtoTranslateList, ByVal userState As Object)
        If (Me.LanguageTransKeysGetOperationCompleted Is Nothing) Then
            Me.LanguageTransKeysGetOperationCompleted = AddressOf Me.OnLanguageTransKeysGetOperationCompleted
        End If
        Me.InvokeAsync("LanguageTransKeysGet", New Object() {SessionID, pTransList}, Me.LanguageTransKeysGetOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises LanguageTransKeysGetCompleted only when a handler is attached, wrapping the raw
    ''' Results array in that operation's event args.
    ''' </summary>
    Private Sub OnLanguageTransKeysGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.LanguageTransKeysGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent LanguageTransKeysGetCompleted(Me, New LanguageTransKeysGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking call that sends a key and returns a translated string. LanguageKey is ByRef, so the
    ''' caller's variable is overwritten with slot 1 of the reply.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageTransMes", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function LanguageTransMes(ByVal SessionID As String, ByRef LanguageKey As String) As String
        ' The reply for this operation has two string slots: 0 is the returned message and 1 is
        ' the echoed or changed LanguageKey.
        Dim results() As Object = Me.Invoke("LanguageTransMes", New Object() {SessionID, LanguageKey})
        ' If the server returns no value for the key element, the caller's LanguageKey can become
        ' Nothing.
        LanguageKey = CType(results(1),String)
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' Starts LanguageTransMes without blocking. LanguageKey goes out by value, and the updated key
    ''' is read back in EndLanguageTransMes.
    ''' </summary>
    Public Function BeginLanguageTransMes(ByVal SessionID As String, ByVal LanguageKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("LanguageTransMes", New Object() {SessionID, LanguageKey}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes the call and writes slot 1 into the caller's LanguageKey before returning the
    ''' message in slot 0.
    ''' </summary>
    Public Function EndLanguageTransMes(ByVal asyncResult As System.IAsyncResult, ByRef LanguageKey As String) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        LanguageKey = CType(results(1),String)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub LanguageTransMesAsync(ByVal SessionID As String, ByVal LanguageKey As String)
        Me.LanguageTransMesAsync(SessionID, LanguageKey, Nothing)
    End Sub
    
    ''' <summary>
    ''' Event-based form. The handler receives both strings through
    ''' LanguageTransMesCompletedEventArgs, built from the full Results array.
    ''' </summary>
    Public Overloads Sub LanguageTransMesAsync(ByVal SessionID As String, ByVal LanguageKey As String, ByVal userState As Object)
        If (Me.LanguageTransMesOperationCompleted Is Nothing) Then
            Me.LanguageTransMesOperationCompleted = AddressOf Me.OnLanguageTransMesOperationCompleted
        End If
        Me.InvokeAsync("LanguageTransMes", New Object() {SessionID, LanguageKey}, Me.LanguageTransMesOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Converts the framework completion into LanguageTransMesCompleted, and does nothing when no
    ''' handler is subscribed.
    ''' </summary>
    Private Sub OnLanguageTransMesOperationCompleted(ByVal arg As Object)
        If (Not (Me.LanguageTransMesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent LanguageTransMesCompleted(Me, New LanguageTransMesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking request for the language list. It has no ByRef parameters, so the reply array has
    ''' only slot 0.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function LanguageListGet(ByVal SessionID As String) As csDtoLanguageList
        ' The only argument sent is the session ID.
        Dim results() As Object = Me.Invoke("LanguageListGet", New Object() {SessionID})
        Return CType(results(0),csDtoLanguageList)
    End Function
    
    ''' <summary>
    ''' Begin half of LanguageListGet. It must be paired with EndLanguageListGet using the returned
    ''' IAsyncResult.
    ''' </summary>
    Public Function BeginLanguageListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("LanguageListGet", New Object() {SessionID}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Blocks until the reply arrives, then returns slot 0 cast to csDtoLanguageList. Errors from
    ''' the call are rethrown here.
    ''' </summary>
    Public Function EndLanguageListGet(ByVal asyncResult As System.IAsyncResult) As csDtoLanguageList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoLanguageList)
    End Function
    
    Public Overloads Sub LanguageListGetAsync(ByVal SessionID As String)
        Me.LanguageListGetAsync(SessionID, Nothing)
    End Sub
    
    ''' <summary>
    ''' Starts LanguageListGet and reports through LanguageListGetCompleted. The completion delegate
    ''' is cached on the instance after the first use.
    ''' </summary>
    Public Overloads Sub LanguageListGetAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.LanguageListGetOperationCompleted Is Nothing) Then
            Me.LanguageListGetOperationCompleted = AddressOf Me.OnLanguageListGetOperationCompleted
        End If
        Me.InvokeAsync("LanguageListGet", New Object() {SessionID}, Me.LanguageListGetOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Wraps the results in LanguageListGetCompletedEventArgs so the handler can read the list, and
    ''' skips the work when nobody listens.
    ''' </summary>
    Private Sub OnLanguageListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.LanguageListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent LanguageListGetCompleted(Me, New LanguageListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends a language choice for the session and returns nothing. The call still blocks until the
    ''' server answers, and faults are thrown.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub LanguageSet(ByVal SessionID As String, ByVal Language As LS_LANGUAGE)
        ' The reply array is ignored because the operation has no return value or ByRef
        ' parameters.
        Me.Invoke("LanguageSet", New Object() {SessionID, Language})
    End Sub
    
    ''' <summary>
    ''' Starts LanguageSet without blocking. An LS_LANGUAGE value is sent as the second argument.
    ''' </summary>
    Public Function BeginLanguageSet(ByVal SessionID As String, ByVal Language As LS_LANGUAGE, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("LanguageSet", New Object() {SessionID, Language}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' EndInvoke is still required even though nothing is returned: it waits for completion and
    ''' surfaces any error from the call.
    ''' </summary>
    Public Sub EndLanguageSet(ByVal asyncResult As System.IAsyncResult)
        Me.EndInvoke(asyncResult)
    End Sub
    
    Public Overloads Sub LanguageSetAsync(ByVal SessionID As String, ByVal Language As LS_LANGUAGE)
        Me.LanguageSetAsync(SessionID, Language, Nothing)
    End Sub
    
    ''' <summary>
    ''' Event-based LanguageSet. Completion is reported through LanguageSetCompleted with only
    ''' error, cancel and state information.
    ''' </summary>
    Public Overloads Sub LanguageSetAsync(ByVal SessionID As String, ByVal Language As LS_LANGUAGE, ByVal userState As Object)
        If (Me.LanguageSetOperationCompleted Is Nothing) Then
            Me.LanguageSetOperationCompleted = AddressOf Me.OnLanguageSetOperationCompleted
        End If
        Me.InvokeAsync("LanguageSet", New Object() {SessionID, Language}, Me.LanguageSetOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Completion callback for LanguageSet, guarded by the same handler-present test as the other
    ''' operations.
    ''' </summary>
    Private Sub OnLanguageSetOperationCompleted(ByVal arg As Object)
        If (Not (Me.LanguageSetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Uses the plain AsyncCompletedEventArgs because there are no Results to carry, unlike
            ' the other operations in this class.
            RaiseEvent LanguageSetCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking read of the session's current language, returned as LS_LANGUAGE.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function LanguageGet(ByVal SessionID As String) As LS_LANGUAGE
        Dim results() As Object = Me.Invoke("LanguageGet", New Object() {SessionID})
        ' Slot 0 holds the deserialized enum value, which the cast converts back to LS_LANGUAGE.
        Return CType(CType(results(0),LS_LANGUAGE),LS_LANGUAGE)
    End Function
    
    ''' <summary>
    ''' Begin half of LanguageGet, which sends only the session ID.
    ''' </summary>
    Public Function BeginLanguageGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("LanguageGet", New Object() {SessionID}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Finishes LanguageGet and casts slot 0 to LS_LANGUAGE in the same way as the blocking form.
    ''' </summary>
    Public Function EndLanguageGet(ByVal asyncResult As System.IAsyncResult) As LS_LANGUAGE
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(CType(results(0),LS_LANGUAGE),LS_LANGUAGE)
    End Function
    
    Public Overloads Sub LanguageGetAsync(ByVal SessionID As String)
        Me.LanguageGetAsync(SessionID, Nothing)
    End Sub
    
    ''' <summary>
    ''' Event-based LanguageGet. The handler reads the language from LanguageGetCompletedEventArgs,
    ''' built from the Results array.
    ''' </summary>
    Public Overloads Sub LanguageGetAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.LanguageGetOperationCompleted Is Nothing) Then
            Me.LanguageGetOperationCompleted = AddressOf Me.OnLanguageGetOperationCompleted
        End If
        Me.InvokeAsync("LanguageGet", New Object() {SessionID}, Me.LanguageGetOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises LanguageGetCompleted with the raw results, error, cancel flag and user state, and
    ''' only when a handler exists.
    ''' </summary>
    Private Sub OnLanguageGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.LanguageGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent LanguageGetCompleted(Me, New LanguageGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking request for dictionary entries selected by Code. The list comes back as the return
    ''' value, and no argument is written back.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DictionaryListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DictionaryListGet(ByVal SessionID As String, ByVal Code As String) As csDtoDictionaryList
        ' Code is sent exactly as given, with no local check for Nothing or empty before the
        ' request goes out.
        Dim results() As Object = Me.Invoke("DictionaryListGet", New Object() {SessionID, Code})
        Return CType(results(0),csDtoDictionaryList)
    End Function
    
    ''' <summary>
    ''' Non-blocking start of DictionaryListGet, with the same two arguments as the blocking form.
    ''' </summary>
    Public Function BeginDictionaryListGet(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DictionaryListGet", New Object() {SessionID, Code}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes DictionaryListGet and returns slot 0 as csDtoDictionaryList.
    ''' </summary>
    Public Function EndDictionaryListGet(ByVal asyncResult As System.IAsyncResult) As csDtoDictionaryList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoDictionaryList)
    End Function
    
    Public Overloads Sub DictionaryListGetAsync(ByVal SessionID As String, ByVal Code As String)
        Me.DictionaryListGetAsync(SessionID, Code, Nothing)
    End Sub
    
    ''' <summary>
    ''' Event-based DictionaryListGet. The same cached delegate serves every call made on this
    ''' instance.
    ''' </summary>
    Public Overloads Sub DictionaryListGetAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.DictionaryListGetOperationCompleted Is Nothing) Then
            Me.DictionaryListGetOperationCompleted = AddressOf Me.OnDictionaryListGetOperationCompleted
        End If
        Me.InvokeAsync("DictionaryListGet", New Object() {SessionID, Code}, Me.DictionaryListGetOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Converts the framework result into DictionaryListGetCompletedEventArgs and raises the event
    ''' when it has subscribers.
    ''' </summary>
    Private Sub OnDictionaryListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.DictionaryListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent DictionaryListGetCompleted(Me, New DictionaryListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking lookup that returns a description string for Code. The SOAP action and operation
    ''' name use the spelling DinctionaryFindDescription, which the server must match.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DinctionaryFindDescription", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DinctionaryFindDescription(ByVal SessionID As String, ByVal Code As String) As String
        ' The operation name string must match the method name the server exposes, because Invoke
        ' uses it to locate the SOAP binding attributes.
        Dim results() As Object = Me.Invoke("DinctionaryFindDescription", New Object() {SessionID, Code})
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' Begin half of DinctionaryFindDescription. It must be paired with
    ''' EndDinctionaryFindDescription.
    ''' </summary>
    Public Function BeginDinctionaryFindDescription(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DinctionaryFindDescription", New Object() {SessionID, Code}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Waits for the reply and returns slot 0 as a string. A missing element comes back as Nothing.
    ''' </summary>
    Public Function EndDinctionaryFindDescription(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub DinctionaryFindDescriptionAsync(ByVal SessionID As String, ByVal Code As String)
        Me.DinctionaryFindDescriptionAsync(SessionID, Code, Nothing)
    End Sub
    
    ''' <summary>
    ''' Event-based DinctionaryFindDescription, reported through
    ''' DinctionaryFindDescriptionCompleted.
    ''' </summary>
    Public Overloads Sub DinctionaryFindDescriptionAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.DinctionaryFindDescriptionOperationCompleted Is Nothing) Then
            Me.DinctionaryFindDescriptionOperationCompleted = AddressOf Me.OnDinctionaryFindDescriptionOperationCompleted
        End If
        Me.InvokeAsync("DinctionaryFindDescription", New Object() {SessionID, Code}, Me.DinctionaryFindDescriptionOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises DinctionaryFindDescriptionCompleted only when subscribed, and carries the full
    ''' results and error state.
    ''' </summary>
    Private Sub OnDinctionaryFindDescriptionOperationCompleted(ByVal arg As Object)
        If (Not (Me.DinctionaryFindDescriptionCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent DinctionaryFindDescriptionCompleted(Me, New DinctionaryFindDescriptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking update of one dictionary item. The item is sent, then replaced by the server's
    ''' returned copy, and the Boolean is the server's result flag.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DictionaryUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DictionaryUpdate(ByVal SessionID As String, ByRef pDictionaryItem As csDtoDictionaryItem) As Boolean
        ' The item is boxed into the argument array by reference, and the reply then supplies a
        ' separate deserialized object in slot 1.
        Dim results() As Object = Me.Invoke("DictionaryUpdate", New Object() {SessionID, pDictionaryItem})
        pDictionaryItem = CType(results(1),csDtoDictionaryItem)
        Return CType(results(0),Boolean)
    End Function
    
    ''' <summary>
    ''' Starts DictionaryUpdate without blocking. The updated item is only available through
    ''' EndDictionaryUpdate or the completion event.
    ''' </summary>
    Public Function BeginDictionaryUpdate(ByVal SessionID As String, ByVal pDictionaryItem As csDtoDictionaryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DictionaryUpdate", New Object() {SessionID, pDictionaryItem}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes DictionaryUpdate, writes slot 1 back into pDictionaryItem and returns the Boolean
    ''' in slot 0.
    ''' </summary>
    Public Function EndDictionaryUpdate(ByVal asyncResult As System.IAsyncResult, ByRef pDictionaryItem As csDtoDictionaryItem) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        pDictionaryItem = CType(results(1),csDtoDictionaryItem)
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub DictionaryUpdateAsync(ByVal SessionID As String, ByVal pDictionaryItem As csDtoDictionaryItem)
        Me.DictionaryUpdateAsync(SessionID, pDictionaryItem, Nothing)
    End Sub
    
    ''' <summary>
    ''' Event-based DictionaryUpdate. The handler's args hold both the flag and the returned item in
    ''' Results.
    ''' </summary>
    Public Overloads Sub DictionaryUpdateAsync(ByVal SessionID As String, ByVal pDictionaryItem As csDtoDictionaryItem, ByVal userState As Object)
        If (Me.DictionaryUpdateOperationCompleted Is Nothing) Then
            Me.DictionaryUpdateOperationCompleted = AddressOf Me.OnDictionaryUpdateOperationCompleted
        End If
        Me.InvokeAsync("DictionaryUpdate", New Object() {SessionID, pDictionaryItem}, Me.DictionaryUpdateOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises DictionaryUpdateCompleted with the raw results when a handler is attached.
    ''' </summary>
    Private Sub OnDictionaryUpdateOperationCompleted(ByVal arg As Object)
        If (Not (Me.DictionaryUpdateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent DictionaryUpdateCompleted(Me, New DictionaryUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking delete of the dictionary entry identified by Code, returning the server's Boolean
    ''' outcome.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DictionaryDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DictionaryDelete(ByVal SessionID As String, ByVal Code As String) As Boolean
        ' The reply has only slot 0 because Code is ByVal and is never written back.
        Dim results() As Object = Me.Invoke("DictionaryDelete", New Object() {SessionID, Code})
        Return CType(results(0),Boolean)
    End Function
    
    ''' <summary>
    ''' Non-blocking start of DictionaryDelete, with the same session and code arguments.
    ''' </summary>
    Public Function BeginDictionaryDelete(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DictionaryDelete", New Object() {SessionID, Code}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes DictionaryDelete and returns slot 0 cast to Boolean. Errors are rethrown here
    ''' rather than returned as False.
    ''' </summary>
    Public Function EndDictionaryDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub DictionaryDeleteAsync(ByVal SessionID As String, ByVal Code As String)
        Me.DictionaryDeleteAsync(SessionID, Code, Nothing)
    End Sub
    
    ''' <summary>
    ''' Event-based DictionaryDelete. The cached delegate routes completion to
    ''' OnDictionaryDeleteOperationCompleted.
    ''' </summary>
    Public Overloads Sub DictionaryDeleteAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.DictionaryDeleteOperationCompleted Is Nothing) Then
            Me.DictionaryDeleteOperationCompleted = AddressOf Me.OnDictionaryDeleteOperationCompleted
        End If
        Me.InvokeAsync("DictionaryDelete", New Object() {SessionID, Code}, Me.DictionaryDeleteOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Wraps the results in DictionaryDeleteCompletedEventArgs and raises the event only when a
    ''' handler exists.
    ''' </summary>
    Private Sub OnDictionaryDeleteOperationCompleted(ByVal arg As Object)
        If (Not (Me.DictionaryDeleteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent DictionaryDeleteCompleted(Me, New DictionaryDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Blocking lookup of a hierarchy item by Category and NodeID, both sent as integers.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TreeHierarchyFind(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer) As csDtoTreeHierarchyItem
        ' Both integers are boxed into the argument array in declared order, session first.
        Dim results() As Object = Me.Invoke("TreeHierarchyFind", New Object() {SessionID, Category, NodeID})
        Return CType(results(0),csDtoTreeHierarchyItem)
    End Function
    
    ''' <summary>
    ''' Non-blocking start of TreeHierarchyFind. It returns the IAsyncResult that identifies the
    ''' pending call and carries asyncState.
    ''' </summary>
    Public Function BeginTreeHierarchyFind(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("TreeHierarchyFind", New Object() {SessionID, Category, NodeID}, callback, asyncState)
    End Function
    
End Class
End Namespace
