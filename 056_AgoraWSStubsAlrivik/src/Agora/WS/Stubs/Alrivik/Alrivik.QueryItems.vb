Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Agora.WS.Stubs.Alrivik
    Partial Public Class Alrivik
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' This handler follows the same pattern as the others. It runs only when given the
        ''' InvokeCompletedEventArgs of a finished async call, and it raises nothing without a
        ''' subscriber.
        ''' </summary>
        Private Sub OnQueryConvertFilterValuesToLanguageOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryConvertFilterValuesToLanguageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertFilterValuesToLanguageCompleted(Me, New QueryConvertFilterValuesToLanguageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The string passed to Invoke must be this method's own name. The protocol finds the SOAP
        ''' metadata by looking up the attributed method of that name on this class, and the Begin,
        ''' End and Async variants reuse that lookup, so renaming this function breaks all four.
        ''' With Literal use and Wrapped style, the request is one element named after the
        ''' operation, and each parameter becomes a child element named after the parameter.
        ''' Renaming SessionID, pQueryItem, pCodePath or pLookup therefore changes the message the
        ''' service receives. The action and both namespaces must match the service's contract
        ''' exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFieldLookupGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFieldLookupGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
            ' pLookup is both sent and received: its current value goes out in the request and is
            ' then replaced by the one the service returns. A SOAP fault from the service is
            ' thrown here as a SoapException.
            Dim results() As Object = Me.Invoke("QueryFieldLookupGet", New Object() {SessionID, pQueryItem, pCodePath, pLookup})
            ' The response array holds the return value at index 0, then each ByRef parameter in
            ' declaration order, so pLookup is at 1. Adding, removing or reordering ByRef
            ' parameters shifts every index after 0.
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' pLookup is taken ByVal here because only its outgoing value is needed. The value the
        ''' server returns is read back through the ByRef argument of EndQueryFieldLookupGet.
        ''' </summary>
        Public Function BeginQueryFieldLookupGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pLookup As csDtoLookup, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFieldLookupGet", New Object() {SessionID, pQueryItem, pCodePath, pLookup}, callback, asyncState)
        End Function
        
        Public Function EndQueryFieldLookupGet(ByVal asyncResult As System.IAsyncResult, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
            ' EndInvoke waits for the call if it has not finished. Any SOAP fault or transport
            ' error surfaces here as an exception, not in the Begin call. Each IAsyncResult should
            ' be ended only once.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryFieldLookupGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pLookup As csDtoLookup)
            Me.QueryFieldLookupGetAsync(SessionID, pQueryItem, pCodePath, pLookup, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the key CancelAsync uses to find this call. A non-Nothing userState that is
        ''' still pending on this instance is rejected. The value returned for pLookup is not
        ''' written back to the caller's variable; it arrives in the Results of the completed event
        ''' args.
        ''' </summary>
        Public Overloads Sub QueryFieldLookupGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pLookup As csDtoLookup, ByVal userState As Object)
            ' The delegate is created on the first async call and reused for every later one on
            ' this instance.
            If (Me.QueryFieldLookupGetOperationCompleted Is Nothing) Then
                Me.QueryFieldLookupGetOperationCompleted = AddressOf Me.OnQueryFieldLookupGetOperationCompleted
            End If
            ' InvokeAsync captures the synchronization context current at this point, so the
            ' completion callback runs on that context (for example a UI thread) when there is
            ' one. Otherwise it runs on a pool thread.
            Me.InvokeAsync("QueryFieldLookupGet", New Object() {SessionID, pQueryItem, pCodePath, pLookup}, Me.QueryFieldLookupGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryFieldLookupGetOperationCompleted(ByVal arg As Object)
            ' With no subscriber nothing is raised, and the outcome of the call, including any
            ' Error, is dropped. Checking first also avoids building event args that nobody reads.
            If (Not (Me.QueryFieldLookupGetCompletedEvent) Is Nothing) Then
                ' InvokeAsync always passes its InvokeCompletedEventArgs to this callback, so the
                ' cast holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keeps the layout of the synchronous call: the return value at 0 and the
                ' ByRef values after it. Error and Cancelled are passed on as they are, so
                ' handlers must check them before using the results.
                RaiseEvent QueryFieldLookupGetCompleted(Me, New QueryFieldLookupGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryBufferGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryBufferGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef Buffer As String) As csDtoQueryFeedBackList
            ' Buffer's current value is sent with the request as well as being filled in from the
            ' response.
            Dim results() As Object = Me.Invoke("QueryBufferGet", New Object() {SessionID, pQueryItem, Buffer})
            ' A response carrying no buffer value leaves Buffer as Nothing, not an empty string.
            Buffer = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryBufferGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal Buffer As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryBufferGet", New Object() {SessionID, pQueryItem, Buffer}, callback, asyncState)
        End Function
        
        Public Function EndQueryBufferGet(ByVal asyncResult As System.IAsyncResult, ByRef Buffer As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Buffer = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryBufferGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal Buffer As String)
            Me.QueryBufferGetAsync(SessionID, pQueryItem, Buffer, Nothing)
        End Sub
        
        Public Overloads Sub QueryBufferGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal Buffer As String, ByVal userState As Object)
            If (Me.QueryBufferGetOperationCompleted Is Nothing) Then
                Me.QueryBufferGetOperationCompleted = AddressOf Me.OnQueryBufferGetOperationCompleted
            End If
            Me.InvokeAsync("QueryBufferGet", New Object() {SessionID, pQueryItem, Buffer}, Me.QueryBufferGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryBufferGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryBufferGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryBufferGetCompleted(Me, New QueryBufferGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryBufferSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryBufferSet(ByVal SessionID As String, ByVal Buffer As String, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryBufferSet", New Object() {SessionID, Buffer, pQueryItem})
            ' The updated query comes back through pQueryItem and replaces the caller's reference.
            ' The buffer itself is only sent, never returned.
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryBufferSet(ByVal SessionID As String, ByVal Buffer As String, ByVal pQueryItem As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The order here is SessionID, Buffer, pQueryItem, which differs from QueryBufferGet.
            ' Each array has to follow its own method's declaration.
            Return Me.BeginInvoke("QueryBufferSet", New Object() {SessionID, Buffer, pQueryItem}, callback, asyncState)
        End Function
        
        Public Function EndQueryBufferSet(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryBufferSetAsync(ByVal SessionID As String, ByVal Buffer As String, ByVal pQueryItem As csDtoQueryItem)
            Me.QueryBufferSetAsync(SessionID, Buffer, pQueryItem, Nothing)
        End Sub
        
        Public Overloads Sub QueryBufferSetAsync(ByVal SessionID As String, ByVal Buffer As String, ByVal pQueryItem As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryBufferSetOperationCompleted Is Nothing) Then
                Me.QueryBufferSetOperationCompleted = AddressOf Me.OnQueryBufferSetOperationCompleted
            End If
            Me.InvokeAsync("QueryBufferSet", New Object() {SessionID, Buffer, pQueryItem}, Me.QueryBufferSetOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryBufferSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryBufferSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryBufferSetCompleted(Me, New QueryBufferSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemAdd", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemAdd(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal codepath As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemAdd", New Object() {sessionID, query, codepath})
            ' The caller's reference is replaced with the object deserialized from the response,
            ' not updated in place. Other references to the old instance keep its pre-call state.
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryOutputItemAdd(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemAdd", New Object() {sessionID, query, codepath}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemAdd(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryOutputItemAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String)
            Me.QueryOutputItemAddAsync(sessionID, query, codepath, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String, ByVal userState As Object)
            If (Me.QueryOutputItemAddOperationCompleted Is Nothing) Then
                Me.QueryOutputItemAddOperationCompleted = AddressOf Me.OnQueryOutputItemAddOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemAdd", New Object() {sessionID, query, codepath}, Me.QueryOutputItemAddOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemAddCompleted(Me, New QueryOutputItemAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemsAdd", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemsAdd(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal codepath() As String) As csDtoQueryFeedBackList
            ' All code paths in the array go in a single request, so the returned query and result
            ' list reflect the whole batch at once.
            Dim results() As Object = Me.Invoke("QueryOutputItemsAdd", New Object() {sessionID, query, codepath})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryOutputItemsAdd(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemsAdd", New Object() {sessionID, query, codepath}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemsAdd(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryOutputItemsAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath() As String)
            Me.QueryOutputItemsAddAsync(sessionID, query, codepath, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemsAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath() As String, ByVal userState As Object)
            If (Me.QueryOutputItemsAddOperationCompleted Is Nothing) Then
                Me.QueryOutputItemsAddOperationCompleted = AddressOf Me.OnQueryOutputItemsAddOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemsAdd", New Object() {sessionID, query, codepath}, Me.QueryOutputItemsAddOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemsAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemsAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemsAddCompleted(Me, New QueryOutputItemsAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFilterItemAdd", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFilterItemAdd(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal codepath As String, ByRef rowIndex As Integer, ByVal isNormalFilter As Boolean) As csDtoQueryFeedBackList
            ' The array order must follow the parameter order of this attributed method, since the
            ' serializer pairs values with parameters by position, not by name.
            Dim results() As Object = Me.Invoke("QueryFilterItemAdd", New Object() {sessionID, query, codepath, rowIndex, isNormalFilter})
            query = CType(results(1),csDtoQueryItem)
            ' rowIndex goes out in the request and is then overwritten by the server's value. It
            ' sits at index 2 because query, the earlier ByRef parameter, takes index 1.
            rowIndex = CType(results(2),Integer)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryFilterItemAdd(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String, ByVal rowIndex As Integer, ByVal isNormalFilter As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFilterItemAdd", New Object() {sessionID, query, codepath, rowIndex, isNormalFilter}, callback, asyncState)
        End Function
        
        Public Function EndQueryFilterItemAdd(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem, ByRef rowIndex As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            rowIndex = CType(results(2),Integer)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryFilterItemAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String, ByVal rowIndex As Integer, ByVal isNormalFilter As Boolean)
            Me.QueryFilterItemAddAsync(sessionID, query, codepath, rowIndex, isNormalFilter, Nothing)
        End Sub
        
        Public Overloads Sub QueryFilterItemAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String, ByVal rowIndex As Integer, ByVal isNormalFilter As Boolean, ByVal userState As Object)
            If (Me.QueryFilterItemAddOperationCompleted Is Nothing) Then
                Me.QueryFilterItemAddOperationCompleted = AddressOf Me.OnQueryFilterItemAddOperationCompleted
            End If
            Me.InvokeAsync("QueryFilterItemAdd", New Object() {sessionID, query, codepath, rowIndex, isNormalFilter}, Me.QueryFilterItemAddOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryFilterItemAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryFilterItemAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryFilterItemAddCompleted(Me, New QueryFilterItemAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFilterItemDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFilterItemDelete(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            ' index is sent by value and is not returned. The updated query is the only changed
            ' state handed back besides the result list.
            Dim results() As Object = Me.Invoke("QueryFilterItemDelete", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryFilterItemDelete(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFilterItemDelete", New Object() {sessionID, query, index}, callback, asyncState)
        End Function
        
        Public Function EndQueryFilterItemDelete(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryFilterItemDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryFilterItemDeleteAsync(sessionID, query, index, Nothing)
        End Sub
        
        Public Overloads Sub QueryFilterItemDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryFilterItemDeleteOperationCompleted Is Nothing) Then
                Me.QueryFilterItemDeleteOperationCompleted = AddressOf Me.OnQueryFilterItemDeleteOperationCompleted
            End If
            Me.InvokeAsync("QueryFilterItemDelete", New Object() {sessionID, query, index}, Me.QueryFilterItemDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryFilterItemDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryFilterItemDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryFilterItemDeleteCompleted(Me, New QueryFilterItemDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemDelete(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemDelete", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryOutputItemDelete(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemDelete", New Object() {sessionID, query, index}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemDelete(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryOutputItemDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemDeleteAsync(sessionID, query, index, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemDeleteOperationCompleted Is Nothing) Then
                Me.QueryOutputItemDeleteOperationCompleted = AddressOf Me.OnQueryOutputItemDeleteOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemDelete", New Object() {sessionID, query, index}, Me.QueryOutputItemDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemDeleteCompleted(Me, New QueryOutputItemDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemsDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemsDelete(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index() As Integer) As csDtoQueryFeedBackList
            ' All indexes in the array go in a single request. The returned query reflects every
            ' deletion, not just the first.
            Dim results() As Object = Me.Invoke("QueryOutputItemsDelete", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryOutputItemsDelete(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index() As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemsDelete", New Object() {sessionID, query, index}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemsDelete(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryOutputItemsDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index() As Integer)
            Me.QueryOutputItemsDeleteAsync(sessionID, query, index, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemsDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index() As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemsDeleteOperationCompleted Is Nothing) Then
                Me.QueryOutputItemsDeleteOperationCompleted = AddressOf Me.OnQueryOutputItemsDeleteOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemsDelete", New Object() {sessionID, query, index}, Me.QueryOutputItemsDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemsDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemsDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemsDeleteCompleted(Me, New QueryOutputItemsDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
    End Class
    
End Namespace
