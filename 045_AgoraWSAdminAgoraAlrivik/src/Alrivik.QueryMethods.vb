' Client-side proxy methods for a SOAP web service's query operations: paging through a result,
' closing a page handle, running and loading templates, validating a query object or SQL text,
' fetching four lookup lists, and reading field details. Each operation has three calling styles
' that send the same argument array under the same operation name: a blocking call through Invoke,
' a Begin/End pair through BeginInvoke and EndInvoke, and an event-based call through InvokeAsync.
' Every response is an object array with the return value in slot 0 and any output parameters
' after it in declaration order, so each method casts by position and copies outputs into its
' ByRef arguments. The event-based path stores one completion delegate per operation in a field of
' the class, created on first use, and raises that operation's Completed event only when a handler
' is attached.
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
    ''' Finishes an asynchronous QueryPageGet call identified by asyncResult and hands back both
    ''' output values through the ByRef arguments, while the feedback list is the function result.
    ''' </summary>
    Public Overloads Function EndQueryPageGet(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet, ByRef PageWasReady As Boolean) As csDtoQueryFeedBackList
        ' EndInvoke waits for the response if it has not arrived yet, and any failure from the
        ' call surfaces here as an exception rather than in the callback.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Slot positions follow the response's output order: 0 is the feedback list, 1 the record
        ' set, 2 the ready flag; reordering these casts would make them fail or mix up values.
        pRecordSet = CType(results(1),csDtoRecordSet)
        ' Under VB conversion rules an empty slot converts to False here rather than throwing, so
        ' a missing flag reads as a page that was not ready.
        PageWasReady = CType(results(2),Boolean)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    ''' <summary>
    ''' Passes Nothing as userState; pRecordSet and PageWasReady are only sent as request values,
    ''' and their returned versions reach the caller through the Completed event's results, not
    ''' through these parameters.
    ''' </summary>
    Public Overloads Sub QueryPageGetAsync(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByVal pRecordSet As csDtoRecordSet, ByVal PageWasReady As Boolean)
        Me.QueryPageGetAsync(SessionID, Handle, PageNo, pRecordSet, PageWasReady, Nothing)
    End Sub

    Public Overloads Sub QueryPageGetAsync(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByVal pRecordSet As csDtoRecordSet, ByVal PageWasReady As Boolean, ByVal userState As Object)
        ' The completion delegate is built once per proxy instance and reused by every later call
        ' of this operation.
        If (Me.QueryPageGetOperationCompleted Is Nothing) Then
            Me.QueryPageGetOperationCompleted = AddressOf Me.OnQueryPageGetOperationCompleted
        End If
        ' The operation name must match a method of this class that carries the SOAP attribute,
        ' since the base class takes the message layout from that method and matches this array to
        ' its parameters by position.
        Me.InvokeAsync("QueryPageGet", New Object() {SessionID, Handle, PageNo, pRecordSet, PageWasReady}, Me.QueryPageGetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Receives the InvokeCompletedEventArgs that InvokeAsync delivers through the stored delegate
    ''' once the call ends, whether it succeeded, failed or was cancelled.
    ''' </summary>
    Private Sub OnQueryPageGetOperationCompleted(ByVal arg As Object)
        ' With no handler attached the outcome is dropped, including any error, so a failed call
        ' made without subscribing goes unnoticed.
        If (Not (Me.QueryPageGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error, Cancelled and UserState are passed on unchanged, so a handler can
            ' match overlapping calls by the userState it supplied.
            RaiseEvent QueryPageGetCompleted(Me, New QueryPageGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Document/literal wrapped binding: the arguments travel inside an element named after the
    ''' operation in the request namespace, and the first argument is the SOAP action sent with the
    ''' request.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.alrivik-service.example/Agora.WS/Alrivik/QueryPageHandleClose", RequestNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryPageHandleClose(ByVal SessionID As String, ByVal Handle As String) As csDtoQueryFeedBackList
        ' Blocks the calling thread until the response arrives; a SOAP fault returned by the
        ' service is raised as an exception instead of a feedback list.
        Dim results() As Object = Me.Invoke("QueryPageHandleClose", New Object() {SessionID, Handle})
        ' No ByRef parameters, so only slot 0 is read.
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    ''' <summary>
    ''' Starts the call without blocking; callback runs when the response is in, and asyncState
    ''' comes back through the returned IAsyncResult's AsyncState.
    ''' </summary>
    Public Function BeginQueryPageHandleClose(ByVal SessionID As String, ByVal Handle As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("QueryPageHandleClose", New Object() {SessionID, Handle}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Must receive the IAsyncResult returned by BeginQueryPageHandleClose; calling it before
    ''' completion waits for the response.
    ''' </summary>
    Public Function EndQueryPageHandleClose(ByVal asyncResult As System.IAsyncResult) As csDtoQueryFeedBackList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    ''' <summary>
    ''' Convenience overload with no userState.
    ''' </summary>
    Public Overloads Sub QueryPageHandleCloseAsync(ByVal SessionID As String, ByVal Handle As String)
        Me.QueryPageHandleCloseAsync(SessionID, Handle, Nothing)
    End Sub

    Public Overloads Sub QueryPageHandleCloseAsync(ByVal SessionID As String, ByVal Handle As String, ByVal userState As Object)
        ' Same lazy one-time delegate setup as the other event-based operations, using this
        ' operation's own field so completions are not routed to another operation's event.
        If (Me.QueryPageHandleCloseOperationCompleted Is Nothing) Then
            Me.QueryPageHandleCloseOperationCompleted = AddressOf Me.OnQueryPageHandleCloseOperationCompleted
        End If
        ' The name and argument order here must stay identical to the blocking and Begin versions,
        ' since all three map onto the same attributed method.
        Me.InvokeAsync("QueryPageHandleClose", New Object() {SessionID, Handle}, Me.QueryPageHandleCloseOperationCompleted, userState)
    End Sub

    Private Sub OnQueryPageHandleCloseOperationCompleted(ByVal arg As Object)
        ' Nothing is raised when no handler is subscribed.
        If (Not (Me.QueryPageHandleCloseCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Wraps the raw results in this operation's own event-args type so handlers read a
            ' typed feedback list.
            RaiseEvent QueryPageHandleCloseCompleted(Me, New QueryPageHandleCloseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Sends pRecordSet as an in/out parameter: it goes to the service with the template code and
    ''' is replaced by the record set the service returns.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.alrivik-service.example/Agora.WS/Alrivik/QueryExecuteTemplate", RequestNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryExecuteTemplate(ByVal SessionID As String, ByVal TemplateCode As String, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
        ' pRecordSet is part of the request because the service treats it as input as well as
        ' output.
        Dim results() As Object = Me.Invoke("QueryExecuteTemplate", New Object() {SessionID, TemplateCode, pRecordSet})
        ' After this line the caller's variable refers to the record set deserialized from the
        ' response, not the instance that was sent.
        pRecordSet = CType(results(1),csDtoRecordSet)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    ''' <summary>
    ''' pRecordSet is taken by value here; the returned record set is only available later through
    ''' EndQueryExecuteTemplate.
    ''' </summary>
    Public Function BeginQueryExecuteTemplate(ByVal SessionID As String, ByVal TemplateCode As String, ByVal pRecordSet As csDtoRecordSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("QueryExecuteTemplate", New Object() {SessionID, TemplateCode, pRecordSet}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Copies slot 1 into pRecordSet, so a caller must pass a variable to receive the record set
    ''' produced by the template run.
    ''' </summary>
    Public Function EndQueryExecuteTemplate(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        pRecordSet = CType(results(1),csDtoRecordSet)
        ' Slot 0 holds the feedback list in every operation of this class that returns one.
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    Public Overloads Sub QueryExecuteTemplateAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal pRecordSet As csDtoRecordSet)
        ' Delegates with userState Nothing.
        Me.QueryExecuteTemplateAsync(SessionID, TemplateCode, pRecordSet, Nothing)
    End Sub

    Public Overloads Sub QueryExecuteTemplateAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal pRecordSet As csDtoRecordSet, ByVal userState As Object)
        ' Created on first asynchronous use of this operation and kept for later calls.
        If (Me.QueryExecuteTemplateOperationCompleted Is Nothing) Then
            Me.QueryExecuteTemplateOperationCompleted = AddressOf Me.OnQueryExecuteTemplateOperationCompleted
        End If
        ' The returned record set is available only to Completed handlers through their results.
        Me.InvokeAsync("QueryExecuteTemplate", New Object() {SessionID, TemplateCode, pRecordSet}, Me.QueryExecuteTemplateOperationCompleted, userState)
    End Sub

    Private Sub OnQueryExecuteTemplateOperationCompleted(ByVal arg As Object)
        ' Skips building the event arguments when no one is listening.
        If (Not (Me.QueryExecuteTemplateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryExecuteTemplateCompleted(Me, New QueryExecuteTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Loads a stored template: Query is sent with the template code and replaced by the query item
    ''' from the response.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.alrivik-service.example/Agora.WS/Alrivik/QueryTemplateLoad", RequestNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryTemplateLoad(ByVal SessionID As String, ByVal TemplateCode As String, ByRef Query As csDtoQueryItem) As csDtoQueryFeedBackList
        ' Query travels in the request too, so a caller's starting value reaches the service.
        Dim results() As Object = Me.Invoke("QueryTemplateLoad", New Object() {SessionID, TemplateCode, Query})
        ' Slot 1 is the returned query item; the variable passed by the caller is overwritten with
        ' it.
        Query = CType(results(1),csDtoQueryItem)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    Public Function BeginQueryTemplateLoad(ByVal SessionID As String, ByVal TemplateCode As String, ByVal Query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Query is passed by value; the loaded item has to be taken from EndQueryTemplateLoad.
        Return Me.BeginInvoke("QueryTemplateLoad", New Object() {SessionID, TemplateCode, Query}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Finishes the call and writes the loaded query item into Query, returning the feedback list.
    ''' </summary>
    Public Function EndQueryTemplateLoad(ByVal asyncResult As System.IAsyncResult, ByRef Query As csDtoQueryItem) As csDtoQueryFeedBackList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Query = CType(results(1),csDtoQueryItem)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    Public Overloads Sub QueryTemplateLoadAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal Query As csDtoQueryItem)
        ' Overload with no userState.
        Me.QueryTemplateLoadAsync(SessionID, TemplateCode, Query, Nothing)
    End Sub

    Public Overloads Sub QueryTemplateLoadAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal Query As csDtoQueryItem, ByVal userState As Object)
        ' Per-operation delegate is assigned once and reused.
        If (Me.QueryTemplateLoadOperationCompleted Is Nothing) Then
            Me.QueryTemplateLoadOperationCompleted = AddressOf Me.OnQueryTemplateLoadOperationCompleted
        End If
        ' The loaded query item is delivered only through QueryTemplateLoadCompleted.
        Me.InvokeAsync("QueryTemplateLoad", New Object() {SessionID, TemplateCode, Query}, Me.QueryTemplateLoadOperationCompleted, userState)
    End Sub

    Private Sub OnQueryTemplateLoadOperationCompleted(ByVal arg As Object)
        ' No subscribers means the outcome is discarded.
        If (Not (Me.QueryTemplateLoadCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryTemplateLoadCompleted(Me, New QueryTemplateLoadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Query is input only: unlike QueryTemplateLoad, nothing is copied back, and the outcome is
    ''' carried entirely by the feedback list.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.alrivik-service.example/Agora.WS/Alrivik/QueryValidate", RequestNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryValidate(ByVal SessionID As String, ByVal Query As csDtoQueryItem) As csDtoQueryFeedBackList
        ' Two-element request array matching the method's SessionID and Query parameters in that
        ' order.
        Dim results() As Object = Me.Invoke("QueryValidate", New Object() {SessionID, Query})
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    Public Function BeginQueryValidate(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin half of the pair; the feedback list comes from EndQueryValidate.
        Return Me.BeginInvoke("QueryValidate", New Object() {SessionID, Query}, callback, asyncState)
    End Function

    Public Function EndQueryValidate(ByVal asyncResult As System.IAsyncResult) As csDtoQueryFeedBackList
        ' Rethrows any failure of the asynchronous call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    Public Overloads Sub QueryValidateAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem)
        ' Overload with no userState.
        Me.QueryValidateAsync(SessionID, Query, Nothing)
    End Sub

    Public Overloads Sub QueryValidateAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal userState As Object)
        ' Lazy delegate setup, once per proxy instance.
        If (Me.QueryValidateOperationCompleted Is Nothing) Then
            Me.QueryValidateOperationCompleted = AddressOf Me.OnQueryValidateOperationCompleted
        End If
        ' Result comes back only through QueryValidateCompleted.
        Me.InvokeAsync("QueryValidate", New Object() {SessionID, Query}, Me.QueryValidateOperationCompleted, userState)
    End Sub

    Private Sub OnQueryValidateOperationCompleted(ByVal arg As Object)
        ' Event is raised only when a handler exists.
        If (Not (Me.QueryValidateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryValidateCompleted(Me, New QueryValidateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Sends raw SQL text as a string parameter; the service's verdict returns as a feedback list,
    ''' with no output parameters.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.alrivik-service.example/Agora.WS/Alrivik/QueryValidateSQL", RequestNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryValidateSQL(ByVal SessionID As String, ByVal SqlStatement As String) As csDtoQueryFeedBackList
        ' The statement is passed to the service as given, with no processing on the client side.
        Dim results() As Object = Me.Invoke("QueryValidateSQL", New Object() {SessionID, SqlStatement})
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    Public Function BeginQueryValidateSQL(ByVal SessionID As String, ByVal SqlStatement As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin half; pair it with EndQueryValidateSQL.
        Return Me.BeginInvoke("QueryValidateSQL", New Object() {SessionID, SqlStatement}, callback, asyncState)
    End Function

    Public Function EndQueryValidateSQL(ByVal asyncResult As System.IAsyncResult) As csDtoQueryFeedBackList
        ' Waits if needed and surfaces any error from the call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    Public Overloads Sub QueryValidateSQLAsync(ByVal SessionID As String, ByVal SqlStatement As String)
        ' Overload with no userState.
        Me.QueryValidateSQLAsync(SessionID, SqlStatement, Nothing)
    End Sub

    Public Overloads Sub QueryValidateSQLAsync(ByVal SessionID As String, ByVal SqlStatement As String, ByVal userState As Object)
        ' Delegate for this operation is created once and reused.
        If (Me.QueryValidateSQLOperationCompleted Is Nothing) Then
            Me.QueryValidateSQLOperationCompleted = AddressOf Me.OnQueryValidateSQLOperationCompleted
        End If
        ' Completion is reported through QueryValidateSQLCompleted.
        Me.InvokeAsync("QueryValidateSQL", New Object() {SessionID, SqlStatement}, Me.QueryValidateSQLOperationCompleted, userState)
    End Sub

    Private Sub OnQueryValidateSQLOperationCompleted(ByVal arg As Object)
        ' No handler, no event.
        If (Not (Me.QueryValidateSQLCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryValidateSQLCompleted(Me, New QueryValidateSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes no arguments and no session, and returns a dynamic lookup list rather than a feedback
    ''' list.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.alrivik-service.example/Agora.WS/Alrivik/QueryLookupTestX1", RequestNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryLookupTestX1() As csDtoLookupDynamicList
        ' New Object(-1) {} is a zero-length array, since -1 is its upper bound; the request
        ' carries no parameters.
        Dim results() As Object = Me.Invoke("QueryLookupTestX1", New Object(-1) {})
        ' Slot 0 is cast to the dynamic list type; any other type in that slot makes the cast
        ' throw.
        Return CType(results(0),csDtoLookupDynamicList)
    End Function

    Public Function BeginQueryLookupTestX1(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Sends an empty argument array, same as the blocking call.
        Return Me.BeginInvoke("QueryLookupTestX1", New Object(-1) {}, callback, asyncState)
    End Function

    Public Function EndQueryLookupTestX1(ByVal asyncResult As System.IAsyncResult) As csDtoLookupDynamicList
        ' Waits for and unpacks the response of the call started by the Begin method.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoLookupDynamicList)
    End Function

    Public Overloads Sub QueryLookupTestX1Async()
        ' Overload with no userState.
        Me.QueryLookupTestX1Async(Nothing)
    End Sub

    Public Overloads Sub QueryLookupTestX1Async(ByVal userState As Object)
        ' Lazily assigns this operation's completion delegate.
        If (Me.QueryLookupTestX1OperationCompleted Is Nothing) Then
            Me.QueryLookupTestX1OperationCompleted = AddressOf Me.OnQueryLookupTestX1OperationCompleted
        End If
        ' The empty array must match the parameterless attributed method.
        Me.InvokeAsync("QueryLookupTestX1", New Object(-1) {}, Me.QueryLookupTestX1OperationCompleted, userState)
    End Sub

    Private Sub OnQueryLookupTestX1OperationCompleted(ByVal arg As Object)
        ' Handler check before raising.
        If (Not (Me.QueryLookupTestX1CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryLookupTestX1Completed(Me, New QueryLookupTestX1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Same parameterless pattern as QueryLookupTestX1, but the response is cast to the fixed
    ''' lookup list type.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.alrivik-service.example/Agora.WS/Alrivik/QueryLookupTestX2", RequestNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryLookupTestX2() As csDtoLookupFixedList
        ' Zero-length argument array, since the operation takes no parameters.
        Dim results() As Object = Me.Invoke("QueryLookupTestX2", New Object(-1) {})
        Return CType(results(0),csDtoLookupFixedList)
    End Function

    Public Function BeginQueryLookupTestX2(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin half; finish with EndQueryLookupTestX2.
        Return Me.BeginInvoke("QueryLookupTestX2", New Object(-1) {}, callback, asyncState)
    End Function

    Public Function EndQueryLookupTestX2(ByVal asyncResult As System.IAsyncResult) As csDtoLookupFixedList
        ' Response slot 0 holds the fixed lookup list.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoLookupFixedList)
    End Function

    Public Overloads Sub QueryLookupTestX2Async()
        ' Overload with no userState.
        Me.QueryLookupTestX2Async(Nothing)
    End Sub

    Public Overloads Sub QueryLookupTestX2Async(ByVal userState As Object)
        ' Delegate created on first use.
        If (Me.QueryLookupTestX2OperationCompleted Is Nothing) Then
            Me.QueryLookupTestX2OperationCompleted = AddressOf Me.OnQueryLookupTestX2OperationCompleted
        End If
        ' Result is reported only through the Completed event.
        Me.InvokeAsync("QueryLookupTestX2", New Object(-1) {}, Me.QueryLookupTestX2OperationCompleted, userState)
    End Sub

    Private Sub OnQueryLookupTestX2OperationCompleted(ByVal arg As Object)
        ' Raised only when subscribed.
        If (Not (Me.QueryLookupTestX2CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryLookupTestX2Completed(Me, New QueryLookupTestX2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Parameterless call returning a period lookup list.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.alrivik-service.example/Agora.WS/Alrivik/QueryLookupTestX3", RequestNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryLookupTestX3() As csDtoLookupPeriodList
        ' Empty request, response cast to the period list type.
        Dim results() As Object = Me.Invoke("QueryLookupTestX3", New Object(-1) {})
        Return CType(results(0),csDtoLookupPeriodList)
    End Function

    Public Function BeginQueryLookupTestX3(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin half; pair with EndQueryLookupTestX3.
        Return Me.BeginInvoke("QueryLookupTestX3", New Object(-1) {}, callback, asyncState)
    End Function

    Public Function EndQueryLookupTestX3(ByVal asyncResult As System.IAsyncResult) As csDtoLookupPeriodList
        ' Waits if needed and rethrows a call failure.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoLookupPeriodList)
    End Function

    Public Overloads Sub QueryLookupTestX3Async()
        ' Overload with no userState.
        Me.QueryLookupTestX3Async(Nothing)
    End Sub

    Public Overloads Sub QueryLookupTestX3Async(ByVal userState As Object)
        ' One-time delegate assignment for this operation.
        If (Me.QueryLookupTestX3OperationCompleted Is Nothing) Then
            Me.QueryLookupTestX3OperationCompleted = AddressOf Me.OnQueryLookupTestX3OperationCompleted
        End If
        ' Completion routed to QueryLookupTestX3Completed.
        Me.InvokeAsync("QueryLookupTestX3", New Object(-1) {}, Me.QueryLookupTestX3OperationCompleted, userState)
    End Sub

    Private Sub OnQueryLookupTestX3OperationCompleted(ByVal arg As Object)
        ' Event raised only with a handler attached.
        If (Not (Me.QueryLookupTestX3CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryLookupTestX3Completed(Me, New QueryLookupTestX3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Parameterless call returning a hierarchy lookup list.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.alrivik-service.example/Agora.WS/Alrivik/QueryLookupTestX4", RequestNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryLookupTestX4() As csDtoLookupHierarchyList
        ' Empty request, response cast to the hierarchy list type.
        Dim results() As Object = Me.Invoke("QueryLookupTestX4", New Object(-1) {})
        Return CType(results(0),csDtoLookupHierarchyList)
    End Function

    Public Function BeginQueryLookupTestX4(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin half; pair with EndQueryLookupTestX4.
        Return Me.BeginInvoke("QueryLookupTestX4", New Object(-1) {}, callback, asyncState)
    End Function

    Public Function EndQueryLookupTestX4(ByVal asyncResult As System.IAsyncResult) As csDtoLookupHierarchyList
        ' Unpacks slot 0 of the finished call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoLookupHierarchyList)
    End Function

    Public Overloads Sub QueryLookupTestX4Async()
        ' Overload with no userState.
        Me.QueryLookupTestX4Async(Nothing)
    End Sub

    Public Overloads Sub QueryLookupTestX4Async(ByVal userState As Object)
        ' Delegate created once and reused.
        If (Me.QueryLookupTestX4OperationCompleted Is Nothing) Then
            Me.QueryLookupTestX4OperationCompleted = AddressOf Me.OnQueryLookupTestX4OperationCompleted
        End If
        ' Result delivered through QueryLookupTestX4Completed.
        Me.InvokeAsync("QueryLookupTestX4", New Object(-1) {}, Me.QueryLookupTestX4OperationCompleted, userState)
    End Sub

    Private Sub OnQueryLookupTestX4OperationCompleted(ByVal arg As Object)
        ' Event raised only when subscribed.
        If (Not (Me.QueryLookupTestX4CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryLookupTestX4Completed(Me, New QueryLookupTestX4CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Sends the query, a code path string and FieldItem; the service returns a filled field item
    ''' in place of FieldItem plus a feedback list.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.alrivik-service.example/Agora.WS/Alrivik/QueryFieldDetailsGet", RequestNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.alrivik-service.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryFieldDetailsGet(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByRef FieldItem As csDtoFieldItem) As csDtoQueryFeedBackList
        ' Four request values in parameter order; FieldItem is included because the service treats
        ' it as in/out.
        Dim results() As Object = Me.Invoke("QueryFieldDetailsGet", New Object() {SessionID, Query, CodePath, FieldItem})
        ' Slot 1 replaces the caller's FieldItem with the deserialized field details.
        FieldItem = CType(results(1),csDtoFieldItem)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    Public Function BeginQueryFieldDetailsGet(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByVal FieldItem As csDtoFieldItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' FieldItem is by value here; the returned details come back through
        ' EndQueryFieldDetailsGet.
        Return Me.BeginInvoke("QueryFieldDetailsGet", New Object() {SessionID, Query, CodePath, FieldItem}, callback, asyncState)
    End Function

    Public Function EndQueryFieldDetailsGet(ByVal asyncResult As System.IAsyncResult, ByRef FieldItem As csDtoFieldItem) As csDtoQueryFeedBackList
        ' Waits for the call to complete and rethrows any failure.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Writes the returned field details into the caller's variable.
        FieldItem = CType(results(1),csDtoFieldItem)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function

    Public Overloads Sub QueryFieldDetailsGetAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByVal FieldItem As csDtoFieldItem)
        ' Overload with no userState.
        Me.QueryFieldDetailsGetAsync(SessionID, Query, CodePath, FieldItem, Nothing)
    End Sub

    Public Overloads Sub QueryFieldDetailsGetAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByVal FieldItem As csDtoFieldItem, ByVal userState As Object)
        ' Completion delegate is created on first use, from
        ' OnQueryFieldDetailsGetOperationCompleted.
        If (Me.QueryFieldDetailsGetOperationCompleted Is Nothing) Then
            Me.QueryFieldDetailsGetOperationCompleted = AddressOf Me.OnQueryFieldDetailsGetOperationCompleted
        End If
        ' The returned field details reach the caller only through the completion callback's
        ' results, since FieldItem is passed by value.
        Me.InvokeAsync("QueryFieldDetailsGet", New Object() {SessionID, Query, CodePath, FieldItem}, Me.QueryFieldDetailsGetOperationCompleted, userState)
    End Sub

End Class
End Namespace
