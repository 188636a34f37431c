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
        ''' The action string, request and response namespaces and the literal, wrapped binding must
        ''' match the service's contract exactly. A mismatch in any of them stops the server from
        ''' dispatching the call or the client from reading the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortNew", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortNew(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            ' The name passed to Invoke must equal the name of this attributed method, because the
            ' SOAP metadata is looked up by that name. The array order must follow the parameter
            ' order of this method's signature.
            Dim results() As Object = Me.Invoke("QueryOutputItemSortNew", New Object() {sessionID, query, index})
            ' The response carries the in/out query after the return value, so it sits at index 1.
            ' The caller's variable is reassigned to the object read from the reply. Other
            ' references to the object passed in are not updated. If Invoke throws, this line is
            ' never reached and query keeps its old value.
            query = CType(results(1),csDtoQueryItem)
            ' Index 0 of the results array is always the method's return value. The ByRef
            ' parameters follow it in declaration order.
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' Here query is taken ByVal, so the caller's variable is never updated by this call. The
        ''' server's version of query comes back only through the ByRef argument of
        ''' EndQueryOutputItemSortNew.
        ''' </summary>
        Public Function BeginQueryOutputItemSortNew(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortNew", New Object() {sessionID, query, index}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemSortNew(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' EndInvoke blocks until the call finishes and rethrows any failure from it. Pass it
            ' the IAsyncResult returned by the matching Begin method.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The results have the same layout as in the blocking call: index 0 holds the return
            ' value and index 1 holds the updated query.
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. The completed event then carries Nothing in UserState.
        ''' </summary>
        Public Overloads Sub QueryOutputItemSortNewAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemSortNewAsync(sessionID, query, index, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemSortNewAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            ' The callback delegate is created on the first event-based call and cached in this
            ' field. Later calls reuse the same instance instead of allocating a new one.
            If (Me.QueryOutputItemSortNewOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortNewOperationCompleted = AddressOf Me.OnQueryOutputItemSortNewOperationCompleted
            End If
            ' InvokeAsync returns without waiting. Completion is reported through the completed
            ' event, which is raised on the synchronization context that was current when this
            ' call was made. In a Windows Forms app started from the UI thread, that context is
            ' the UI thread. The query passed here is not reassigned; the updated query is only
            ' available from the event arguments.
            Me.InvokeAsync("QueryOutputItemSortNew", New Object() {sessionID, query, index}, Me.QueryOutputItemSortNewOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemSortNewOperationCompleted(ByVal arg As Object)
            ' When nothing has subscribed to QueryOutputItemSortNewCompleted, the outcome of the
            ' call is discarded, including any error.
            If (Not (Me.QueryOutputItemSortNewCompletedEvent) Is Nothing) Then
                ' The callback parameter is declared as Object, but InvokeAsync always supplies
                ' InvokeCompletedEventArgs here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array, the error, the cancelled flag and the caller's userState
                ' are handed over unchanged. Results keeps the same layout: index 0 is the return
                ' value and index 1 is the query.
                RaiseEvent QueryOutputItemSortNewCompleted(Me, New QueryOutputItemSortNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same pattern as QueryOutputItemSortNew: the query is in/out, the result is a
        ''' feedback list, and index is sent without any range check on the client.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortModeChange", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortModeChange(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            ' The operation name must match this method's name exactly, and the Begin and Async
            ' variants below repeat the same literal. Renaming the method means changing all of
            ' these literals together.
            Dim results() As Object = Me.Invoke("QueryOutputItemSortModeChange", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryOutputItemSortModeChange(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortModeChange", New Object() {sessionID, query, index}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemSortModeChange(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryOutputItemSortModeChangeAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemSortModeChangeAsync(sessionID, query, index, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemSortModeChangeAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortModeChangeOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortModeChangeOperationCompleted = AddressOf Me.OnQueryOutputItemSortModeChangeOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortModeChange", New Object() {sessionID, query, index}, Me.QueryOutputItemSortModeChangeOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemSortModeChangeOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortModeChangeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortModeChangeCompleted(Me, New QueryOutputItemSortModeChangeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same in/out query pattern as QueryOutputItemSortNew. The client applies no
        ''' bounds check to index, so whether it is valid for a move is decided only by the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortMoveNext", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortMoveNext(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemSortMoveNext", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryOutputItemSortMoveNext(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortMoveNext", New Object() {sessionID, query, index}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemSortMoveNext(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryOutputItemSortMoveNextAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemSortMoveNextAsync(sessionID, query, index, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemSortMoveNextAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortMoveNextOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortMoveNextOperationCompleted = AddressOf Me.OnQueryOutputItemSortMoveNextOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortMoveNext", New Object() {sessionID, query, index}, Me.QueryOutputItemSortMoveNextOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemSortMoveNextOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortMoveNextCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortMoveNextCompleted(Me, New QueryOutputItemSortMoveNextCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Differs from QueryOutputItemSortMoveNext only by the count argument, which is sent
        ''' fourth. The client does not check count for zero or a negative value; the service alone
        ''' decides what they mean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortMoveNextMultiple", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortMoveNextMultiple(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer) As csDtoQueryFeedBackList
            ' The order of the array entries (session, query, index, count) must match this
            ' method's parameter order.
            Dim results() As Object = Me.Invoke("QueryOutputItemSortMoveNextMultiple", New Object() {sessionID, query, index, count})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' Passes count in the same position as the blocking call. The updated query comes back
        ''' only through EndQueryOutputItemSortMoveNextMultiple.
        ''' </summary>
        Public Function BeginQueryOutputItemSortMoveNextMultiple(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortMoveNextMultiple", New Object() {sessionID, query, index, count}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemSortMoveNextMultiple(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryOutputItemSortMoveNextMultipleAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer)
            Me.QueryOutputItemSortMoveNextMultipleAsync(sessionID, query, index, count, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemSortMoveNextMultipleAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortMoveNextMultipleOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortMoveNextMultipleOperationCompleted = AddressOf Me.OnQueryOutputItemSortMoveNextMultipleOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortMoveNextMultiple", New Object() {sessionID, query, index, count}, Me.QueryOutputItemSortMoveNextMultipleOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemSortMoveNextMultipleOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortMoveNextMultipleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortMoveNextMultipleCompleted(Me, New QueryOutputItemSortMoveNextMultipleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same in/out query pattern as QueryOutputItemSortNew.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortMovePrevious", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortMovePrevious(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemSortMovePrevious", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryOutputItemSortMovePrevious(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortMovePrevious", New Object() {sessionID, query, index}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemSortMovePrevious(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryOutputItemSortMovePreviousAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemSortMovePreviousAsync(sessionID, query, index, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemSortMovePreviousAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortMovePreviousOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortMovePreviousOperationCompleted = AddressOf Me.OnQueryOutputItemSortMovePreviousOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortMovePrevious", New Object() {sessionID, query, index}, Me.QueryOutputItemSortMovePreviousOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemSortMovePreviousOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortMovePreviousCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortMovePreviousCompleted(Me, New QueryOutputItemSortMovePreviousCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is the mirror of QueryOutputItemSortMoveNextMultiple, and the same rule applies:
        ''' count is passed through without checks.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortMovePreviousMultiple", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortMovePreviousMultiple(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemSortMovePreviousMultiple", New Object() {sessionID, query, index, count})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryOutputItemSortMovePreviousMultiple(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortMovePreviousMultiple", New Object() {sessionID, query, index, count}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemSortMovePreviousMultiple(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryOutputItemSortMovePreviousMultipleAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer)
            Me.QueryOutputItemSortMovePreviousMultipleAsync(sessionID, query, index, count, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemSortMovePreviousMultipleAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortMovePreviousMultipleOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortMovePreviousMultipleOperationCompleted = AddressOf Me.OnQueryOutputItemSortMovePreviousMultipleOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortMovePreviousMultiple", New Object() {sessionID, query, index, count}, Me.QueryOutputItemSortMovePreviousMultipleOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemSortMovePreviousMultipleOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortMovePreviousMultipleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortMovePreviousMultipleCompleted(Me, New QueryOutputItemSortMovePreviousMultipleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same in/out query pattern as QueryOutputItemSortNew. The server's updated query
        ''' replaces the caller's reference in the blocking and End forms.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortCancel", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortCancel(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemSortCancel", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryOutputItemSortCancel(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortCancel", New Object() {sessionID, query, index}, callback, asyncState)
        End Function
        
        Public Function EndQueryOutputItemSortCancel(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryOutputItemSortCancelAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemSortCancelAsync(sessionID, query, index, Nothing)
        End Sub
        
        Public Overloads Sub QueryOutputItemSortCancelAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortCancelOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortCancelOperationCompleted = AddressOf Me.OnQueryOutputItemSortCancelOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortCancel", New Object() {sessionID, query, index}, Me.QueryOutputItemSortCancelOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryOutputItemSortCancelOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortCancelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortCancelCompleted(Me, New QueryOutputItemSortCancelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The sql text is in/out. The rewritten text replaces the caller's string, and the
        ''' returned feedback list reports the outcome.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryUpdateSqlWithReferenceValues", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryUpdateSqlWithReferenceValues(ByVal sessionID As String, ByRef sql As String, ByVal referenceName() As String, ByVal referenceValue() As String) As csDtoQueryFeedBackList
            ' The names and values go out as two separate arrays, and the client does not check
            ' that their lengths match. Either array may be Nothing; what the service does in that
            ' case is decided on the server.
            Dim results() As Object = Me.Invoke("QueryUpdateSqlWithReferenceValues", New Object() {sessionID, sql, referenceName, referenceValue})
            ' The rewritten SQL is read from index 1, after the feedback list at index 0. If the
            ' call throws, the caller's sql is left unchanged.
            sql = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' sql is taken ByVal here. The rewritten text is only available through
        ''' EndQueryUpdateSqlWithReferenceValues.
        ''' </summary>
        Public Function BeginQueryUpdateSqlWithReferenceValues(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String, ByVal referenceValue() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryUpdateSqlWithReferenceValues", New Object() {sessionID, sql, referenceName, referenceValue}, callback, asyncState)
        End Function
        
        Public Function EndQueryUpdateSqlWithReferenceValues(ByVal asyncResult As System.IAsyncResult, ByRef sql As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The result layout matches the blocking call: index 1 holds the rewritten SQL.
            sql = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryUpdateSqlWithReferenceValuesAsync(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String, ByVal referenceValue() As String)
            Me.QueryUpdateSqlWithReferenceValuesAsync(sessionID, sql, referenceName, referenceValue, Nothing)
        End Sub
        
        Public Overloads Sub QueryUpdateSqlWithReferenceValuesAsync(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String, ByVal referenceValue() As String, ByVal userState As Object)
            If (Me.QueryUpdateSqlWithReferenceValuesOperationCompleted Is Nothing) Then
                Me.QueryUpdateSqlWithReferenceValuesOperationCompleted = AddressOf Me.OnQueryUpdateSqlWithReferenceValuesOperationCompleted
            End If
            ' The array order (session, sql, names, values) must match the parameter order of
            ' QueryUpdateSqlWithReferenceValues.
            Me.InvokeAsync("QueryUpdateSqlWithReferenceValues", New Object() {sessionID, sql, referenceName, referenceValue}, Me.QueryUpdateSqlWithReferenceValuesOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryUpdateSqlWithReferenceValuesOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryUpdateSqlWithReferenceValuesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryUpdateSqlWithReferenceValuesCompleted(Me, New QueryUpdateSqlWithReferenceValuesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only the session and the sql text. The text is in/out, and whatever the service
        ''' sends back overwrites the caller's string in the blocking and End forms.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryUpdateSqlWithReferenceNames", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryUpdateSqlWithReferenceNames(ByVal sessionID As String, ByRef sql As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryUpdateSqlWithReferenceNames", New Object() {sessionID, sql})
            ' Index 1 holds the SQL text returned by the service. Index 0 holds the feedback list.
            sql = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryUpdateSqlWithReferenceNames(ByVal sessionID As String, ByVal sql As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryUpdateSqlWithReferenceNames", New Object() {sessionID, sql}, callback, asyncState)
        End Function
        
        Public Function EndQueryUpdateSqlWithReferenceNames(ByVal asyncResult As System.IAsyncResult, ByRef sql As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            sql = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryUpdateSqlWithReferenceNamesAsync(ByVal sessionID As String, ByVal sql As String)
            Me.QueryUpdateSqlWithReferenceNamesAsync(sessionID, sql, Nothing)
        End Sub
        
        Public Overloads Sub QueryUpdateSqlWithReferenceNamesAsync(ByVal sessionID As String, ByVal sql As String, ByVal userState As Object)
            If (Me.QueryUpdateSqlWithReferenceNamesOperationCompleted Is Nothing) Then
                Me.QueryUpdateSqlWithReferenceNamesOperationCompleted = AddressOf Me.OnQueryUpdateSqlWithReferenceNamesOperationCompleted
            End If
            ' As with the other event-based calls, the caller's sql is not changed. The rewritten
            ' text arrives only in the results passed to
            ' QueryUpdateSqlWithReferenceNamesCompleted.
            Me.InvokeAsync("QueryUpdateSqlWithReferenceNames", New Object() {sessionID, sql}, Me.QueryUpdateSqlWithReferenceNamesOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryUpdateSqlWithReferenceNamesOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the rewritten SQL and any error from the call are discarded.
            If (Not (Me.QueryUpdateSqlWithReferenceNamesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryUpdateSqlWithReferenceNamesCompleted(Me, New QueryUpdateSqlWithReferenceNamesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
