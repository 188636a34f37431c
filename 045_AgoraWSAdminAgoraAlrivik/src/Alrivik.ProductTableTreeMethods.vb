' Wraps operations of a remote SOAP service as client methods on a SoapHttpClientProtocol proxy.
' The operations cover remote security groups, products, tables and trees. Most operations come in
' three call styles: a blocking call through Invoke, a Begin/End pair built on IAsyncResult, and
' an event-based XxxAsync pair that reports through an OnXxxOperationCompleted callback and an
' XxxCompleted event. Each call sends the session identifier as its first value. In every style
' the reply is an object array that holds the return value at index 0, followed by any ByRef
' values in parameter order. Option Strict Off lets narrowing and late-bound conversions compile,
' though each result here is converted with an explicit CType.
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
    
    '''<remarks/>
    Public Overloads Sub UserRemoteSecurityListGetAsync(ByVal SessionID As String, ByVal userState As Object)
        ' The completion delegate is built on the first asynchronous call of this operation and
        ' kept in a field. Later calls reuse that same instance instead of creating a new delegate
        ' each time.
        If (Me.UserRemoteSecurityListGetOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityListGetOperationCompleted = AddressOf Me.OnUserRemoteSecurityListGetOperationCompleted
        End If
        ' Only the session identifier is sent. The base class runs the request in the background
        ' and then calls the stored delegate with an InvokeCompletedEventArgs. userState comes
        ' back unchanged in the completed event, so the caller can tell overlapping calls apart.
        Me.InvokeAsync("UserRemoteSecurityListGet", New Object() {SessionID}, Me.UserRemoteSecurityListGetOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The base class calls this when the background request ends. It runs through the
    ''' synchronization context captured when the call started, so in a UI application the handlers
    ''' run on the thread that started the call.
    ''' </summary>
    Private Sub OnUserRemoteSecurityListGetOperationCompleted(ByVal arg As Object)
        ' VB keeps an event's handlers in the hidden XxxEvent field, which is Nothing while no one
        ' has subscribed. In that case the outcome, including any error, is dropped without
        ' notice.
        If (Not (Me.UserRemoteSecurityListGetCompletedEvent) Is Nothing) Then
            ' The callback parameter is typed Object, so the base class's InvokeCompletedEventArgs
            ' has to be cast back before its fields can be read.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results is the raw reply array, with the return value at index 0. Error, Cancelled
            ' and UserState are copied over unchanged, so a failed or cancelled call still raises
            ' the event, and the handler has to check Error before reading a result.
            RaiseEvent UserRemoteSecurityListGetCompleted(Me, New UserRemoteSecurityListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' With Literal use and Wrapped style, the request body is one element named after the
    ''' operation in the service namespace, holding one child per parameter in declaration order.
    ''' The first string is the SOAPAction value the server dispatches on.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityGroupFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecGroupItem
        ' Blocks until the reply arrives. A SOAP fault or transport failure is thrown here as an
        ' exception instead of being returned.
        Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupFind", New Object() {SessionID, Code})
        ' If the reply carries no value at index 0, CType yields Nothing, so callers must handle a
        ' Nothing group.
        Return CType(results(0),csDtoUserRemoteSecGroupItem)
    End Function
    
    '''<remarks/>
    Public Function BeginUserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same request without blocking. The callback runs when the call finishes, and
        ' asyncState can be read back from the returned IAsyncResult.
        Return Me.BeginInvoke("UserRemoteSecurityGroupFind", New Object() {SessionID, Code}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUserRemoteSecurityGroupFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecGroupItem
        ' EndInvoke waits if the call is still running and rethrows any exception the request
        ' raised. Call it once for each Begin call to collect the result.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Unwraps the result the same way as the blocking variant, so both paths return the same
        ' type for the same reply.
        Return CType(results(0),csDtoUserRemoteSecGroupItem)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UserRemoteSecurityGroupFindAsync(ByVal SessionID As String, ByVal Code As String)
        ' Passes Nothing as the user state, so events from overlapping calls started through this
        ' overload cannot be told apart.
        Me.UserRemoteSecurityGroupFindAsync(SessionID, Code, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UserRemoteSecurityGroupFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        ' Each operation has its own delegate field, so completions of different operations never
        ' share a callback.
        If (Me.UserRemoteSecurityGroupFindOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityGroupFindOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupFindOperationCompleted
        End If
        ' The values go in the same order as in the blocking call. Reordering them would put the
        ' children of the wrapper element in the wrong places.
        Me.InvokeAsync("UserRemoteSecurityGroupFind", New Object() {SessionID, Code}, Me.UserRemoteSecurityGroupFindOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Turns the base class's completion data into the argument type of this operation's event.
    ''' </summary>
    Private Sub OnUserRemoteSecurityGroupFindOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityGroupFindCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The event args receive the whole Results array. The typed result is taken from it
            ' only when a handler asks for it.
            RaiseEvent UserRemoteSecurityGroupFindCompleted(Me, New UserRemoteSecurityGroupFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same binding settings as the other operations; only the SOAPAction and the wrapper element
    ''' name differ.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityGroupListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityGroupListGet(ByVal SessionID As String) As csDtoUserRemoteSecGroupList
        ' Needs only the session, and the whole list arrives in one reply.
        Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupListGet", New Object() {SessionID})
        Return CType(results(0),csDtoUserRemoteSecGroupList)
    End Function
    
    '''<remarks/>
    Public Function BeginUserRemoteSecurityGroupListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The Begin form takes the same input as the blocking call, plus the callback and a state
        ' object.
        Return Me.BeginInvoke("UserRemoteSecurityGroupListGet", New Object() {SessionID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUserRemoteSecurityGroupListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecGroupList
        ' The End form must receive the IAsyncResult returned by the matching Begin call of this
        ' same operation, or the unwrapped types will not match.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserRemoteSecGroupList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UserRemoteSecurityGroupListGetAsync(ByVal SessionID As String)
        ' Passing Nothing as the state means such calls are identified only by order, not by
        ' state, in the event handler.
        Me.UserRemoteSecurityGroupListGetAsync(SessionID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UserRemoteSecurityGroupListGetAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityGroupListGetOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityGroupListGetOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupListGetOperationCompleted
        End If
        ' Reuses the delegate set up just above, so the completion path is fixed after the first
        ' call.
        Me.InvokeAsync("UserRemoteSecurityGroupListGet", New Object() {SessionID}, Me.UserRemoteSecurityGroupListGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserRemoteSecurityGroupListGetOperationCompleted(ByVal arg As Object)
        ' No handler means the list is fetched and then discarded.
        If (Not (Me.UserRemoteSecurityGroupListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityGroupListGetCompleted(Me, New UserRemoteSecurityGroupListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Product list operation, bound the same way as the others.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ProductListGet(ByVal SessionID As String) As csDtoProductList
        ' Sends only the session; no filter is supplied for the product list.
        Dim results() As Object = Me.Invoke("ProductListGet", New Object() {SessionID})
        ' A reply with no list element converts to Nothing rather than to an empty list.
        Return CType(results(0),csDtoProductList)
    End Function
    
    '''<remarks/>
    Public Function BeginProductListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ProductListGet", New Object() {SessionID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndProductListGet(ByVal asyncResult As System.IAsyncResult) As csDtoProductList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoProductList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ProductListGetAsync(ByVal SessionID As String)
        ' Same shorthand as the other Async methods, with no user state.
        Me.ProductListGetAsync(SessionID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ProductListGetAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.ProductListGetOperationCompleted Is Nothing) Then
            Me.ProductListGetOperationCompleted = AddressOf Me.OnProductListGetOperationCompleted
        End If
        ' The event-based form follows the same delegate-and-state pattern as the earlier
        ' operations.
        Me.InvokeAsync("ProductListGet", New Object() {SessionID}, Me.ProductListGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnProductListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.ProductListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ProductListGetCompleted(Me, New ProductListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Validation operation that returns a plain Boolean instead of a DTO.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductIsValid", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ProductIsValid(ByVal SessionID As String, ByVal ProductCode As String) As Boolean
        ' Sends the session and the product code to check, in that order.
        Dim results() As Object = Me.Invoke("ProductIsValid", New Object() {SessionID, ProductCode})
        ' Converting Nothing to Boolean in VB gives False. So if the reply has no value at index
        ' 0, this returns False rather than throwing.
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginProductIsValid(ByVal SessionID As String, ByVal ProductCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ProductIsValid", New Object() {SessionID, ProductCode}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndProductIsValid(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' The same Nothing-to-False conversion applies to results collected through End.
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ProductIsValidAsync(ByVal SessionID As String, ByVal ProductCode As String)
        ' Passes Nothing as the state; use the three-argument overload when several validations
        ' run at once.
        Me.ProductIsValidAsync(SessionID, ProductCode, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ProductIsValidAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal userState As Object)
        If (Me.ProductIsValidOperationCompleted Is Nothing) Then
            Me.ProductIsValidOperationCompleted = AddressOf Me.OnProductIsValidOperationCompleted
        End If
        ' The product code travels with the session in the background request, exactly as in the
        ' blocking call.
        Me.InvokeAsync("ProductIsValid", New Object() {SessionID, ProductCode}, Me.ProductIsValidOperationCompleted, userState)
    End Sub
    
    Private Sub OnProductIsValidOperationCompleted(ByVal arg As Object)
        If (Not (Me.ProductIsValidCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The event args hold the Boolean still boxed inside Results.
            RaiseEvent ProductIsValidCompleted(Me, New ProductIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The table list is requested for one product code, so a different code gives a different
    ''' list.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TableListGet(ByVal SessionID As String, ByVal ProductCode As String) As csDtoTableList
        ' Two input values; nothing comes back through a parameter.
        Dim results() As Object = Me.Invoke("TableListGet", New Object() {SessionID, ProductCode})
        Return CType(results(0),csDtoTableList)
    End Function
    
    '''<remarks/>
    Public Function BeginTableListGet(ByVal SessionID As String, ByVal ProductCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The Begin form mirrors the blocking call's inputs.
        Return Me.BeginInvoke("TableListGet", New Object() {SessionID, ProductCode}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTableListGet(ByVal asyncResult As System.IAsyncResult) As csDtoTableList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Cast from index 0 to the table list type.
        Return CType(results(0),csDtoTableList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TableListGetAsync(ByVal SessionID As String, ByVal ProductCode As String)
        Me.TableListGetAsync(SessionID, ProductCode, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TableListGetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal userState As Object)
        If (Me.TableListGetOperationCompleted Is Nothing) Then
            Me.TableListGetOperationCompleted = AddressOf Me.OnTableListGetOperationCompleted
        End If
        ' Same background pattern, with the product code as the second value.
        Me.InvokeAsync("TableListGet", New Object() {SessionID, ProductCode}, Me.TableListGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnTableListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.TableListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The event args carry the raw reply for the table list.
            RaiseEvent TableListGetCompleted(Me, New TableListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' First operation here with a ByRef parameter. pTableItem is both sent and replaced by the
    ''' reply.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TableDetailsGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pTableItem As csDtoTableItem) As csDtoQueryFeedBackList
        ' pTableItem is sent as input alongside the query item. Its current contents go to the
        ' server.
        Dim results() As Object = Me.Invoke("TableDetailsGet", New Object() {SessionID, pQueryItem, pTableItem})
        ' The caller's variable is replaced by a new deserialized object. Other references to the
        ' old item do not see the server's changes.
        pTableItem = CType(results(1),csDtoTableItem)
        ' The return value is a feedback list, so the status of the query comes back apart from
        ' the table data.
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Function BeginTableDetailsGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTableItem As csDtoTableItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin takes pTableItem ByVal because it only sends it. The updated item is collected by
        ' End.
        Return Me.BeginInvoke("TableDetailsGet", New Object() {SessionID, pQueryItem, pTableItem}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTableDetailsGet(ByVal asyncResult As System.IAsyncResult, ByRef pTableItem As csDtoTableItem) As csDtoQueryFeedBackList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' End is where the ByRef update happens in the Begin/End style; index 1 holds the table
        ' item.
        pTableItem = CType(results(1),csDtoTableItem)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TableDetailsGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTableItem As csDtoTableItem)
        ' No user state is attached in this overload.
        Me.TableDetailsGetAsync(SessionID, pQueryItem, pTableItem, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TableDetailsGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTableItem As csDtoTableItem, ByVal userState As Object)
        If (Me.TableDetailsGetOperationCompleted Is Nothing) Then
            Me.TableDetailsGetOperationCompleted = AddressOf Me.OnTableDetailsGetOperationCompleted
        End If
        ' In the event-based style the caller's pTableItem is never replaced. The updated item
        ' reaches the handler at index 1 of Results.
        Me.InvokeAsync("TableDetailsGet", New Object() {SessionID, pQueryItem, pTableItem}, Me.TableDetailsGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnTableDetailsGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.TableDetailsGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The whole array, with index 0 as the feedback and index 1 as the table item, goes
            ' into the event args.
            RaiseEvent TableDetailsGetCompleted(Me, New TableDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same in-and-out shape as TableDetailsGet, but for a lookup.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableLookupGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TableLookupGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
        ' pLookup goes out with the query and comes back at index 1.
        Dim results() As Object = Me.Invoke("TableLookupGet", New Object() {SessionID, pQueryItem, pLookup})
        ' Replaces the caller's lookup reference with the server's copy.
        pLookup = CType(results(1),csDtoLookup)
        ' Feedback at index 0 reports on the query, separately from the lookup data.
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Function BeginTableLookupGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' pLookup is input only here; End returns the updated copy.
        Return Me.BeginInvoke("TableLookupGet", New Object() {SessionID, pQueryItem, pLookup}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTableLookupGet(ByVal asyncResult As System.IAsyncResult, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Same index 1 unwrapping as the blocking call.
        pLookup = CType(results(1),csDtoLookup)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TableLookupGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup)
        Me.TableLookupGetAsync(SessionID, pQueryItem, pLookup, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TableLookupGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal userState As Object)
        If (Me.TableLookupGetOperationCompleted Is Nothing) Then
            Me.TableLookupGetOperationCompleted = AddressOf Me.OnTableLookupGetOperationCompleted
        End If
        ' The updated lookup reaches the event handler through Results, not through the argument
        ' passed here.
        Me.InvokeAsync("TableLookupGet", New Object() {SessionID, pQueryItem, pLookup}, Me.TableLookupGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnTableLookupGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.TableLookupGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent TableLookupGetCompleted(Me, New TableLookupGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Tree list operation; pTreeList is sent and replaced.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TreeListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
        ' Three values are sent: the session, the query item and the current tree list.
        Dim results() As Object = Me.Invoke("TreeListGet", New Object() {SessionID, pQueryItem, pTreeList})
        ' Index 1 is the tree list because it is the first ByRef parameter after the return value.
        pTreeList = CType(results(1),csDtoTreeList)
        ' The feedback list at index 0 is returned even when the tree comes back empty, so check
        ' it before using pTreeList.
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Function BeginTreeListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeList As csDtoTreeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("TreeListGet", New Object() {SessionID, pQueryItem, pTreeList}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTreeListGet(ByVal asyncResult As System.IAsyncResult, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' End replaces the caller's tree list in the same way.
        pTreeList = CType(results(1),csDtoTreeList)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TreeListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeList As csDtoTreeList)
        Me.TreeListGetAsync(SessionID, pQueryItem, pTreeList, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TreeListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeList As csDtoTreeList, ByVal userState As Object)
        If (Me.TreeListGetOperationCompleted Is Nothing) Then
            Me.TreeListGetOperationCompleted = AddressOf Me.OnTreeListGetOperationCompleted
        End If
        ' The event-based form leaves the caller's pTreeList as it is.
        Me.InvokeAsync("TreeListGet", New Object() {SessionID, pQueryItem, pTreeList}, Me.TreeListGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnTreeListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.TreeListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent TreeListGetCompleted(Me, New TreeListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' pCodePath is input only, and it sits third among four sent values.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeBranchListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TreeBranchListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
        ' Four values go out: SessionID, pQueryItem, pCodePath and pTreeList.
        Dim results() As Object = Me.Invoke("TreeBranchListGet", New Object() {SessionID, pQueryItem, pCodePath, pTreeList})
        ' The reply holds only the return value and the ByRef values. So the tree list is at index
        ' 1 even though it is the fourth parameter.
        pTreeList = CType(results(1),csDtoTreeList)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Function BeginTreeBranchListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pTreeList As csDtoTreeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The code path travels with the other inputs in the same position.
        Return Me.BeginInvoke("TreeBranchListGet", New Object() {SessionID, pQueryItem, pCodePath, pTreeList}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTreeBranchListGet(ByVal asyncResult As System.IAsyncResult, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' As in the blocking call, index 1 and not 3, since input-only values are not echoed.
        pTreeList = CType(results(1),csDtoTreeList)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TreeBranchListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pTreeList As csDtoTreeList)
        Me.TreeBranchListGetAsync(SessionID, pQueryItem, pCodePath, pTreeList, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TreeBranchListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pTreeList As csDtoTreeList, ByVal userState As Object)
        If (Me.TreeBranchListGetOperationCompleted Is Nothing) Then
            Me.TreeBranchListGetOperationCompleted = AddressOf Me.OnTreeBranchListGetOperationCompleted
        End If
        ' The value order matches the blocking call, so the wrapper children line up the same way.
        Me.InvokeAsync("TreeBranchListGet", New Object() {SessionID, pQueryItem, pCodePath, pTreeList}, Me.TreeBranchListGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnTreeBranchListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.TreeBranchListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The event args receive a two-element reply: index 0 is the feedback and index 1 is
            ' the tree list.
            RaiseEvent TreeBranchListGetCompleted(Me, New TreeBranchListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Two ByRef parameters. DepthLimit is a Short sent after them and is input only.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeRecursiveGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TreeRecursiveGet(ByVal SessionID As String, ByRef pQueryItem As csDtoQueryItem, ByRef pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short) As csDtoQueryFeedBackList
        ' Sends four values: the session, the query item, the recursive list and the depth limit.
        Dim results() As Object = Me.Invoke("TreeRecursiveGet", New Object() {SessionID, pQueryItem, pTreeRecursiveList, DepthLimit})
        ' The query item is the first ByRef parameter, so index 1 replaces the caller's pQueryItem
        ' with the server's version.
        pQueryItem = CType(results(1),csDtoQueryItem)
        ' Index 2 holds the recursive list. DepthLimit is not in the reply because it is passed
        ' ByVal.
        pTreeRecursiveList = CType(results(2),csDtoTreeRecursiveList)
        ' Feedback at index 0 describes the outcome of the query and is returned after both ByRef
        ' values have been updated.
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
End Class
End Namespace
