Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace Global.Agora.WS.Stubs.Alrivik
    Partial Public Class Alrivik
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryGetReferenceNames", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryGetReferenceNames(ByVal sessionID As String, ByRef sql As String, ByRef referenceName() As String) As csDtoQueryFeedBackList
            ' Invoke finds the operation by this string among this class's methods that carry a
            ' SoapDocumentMethodAttribute, so the string must stay equal to the method name. With
            ' Literal use and Wrapped style, each parameter goes out as an XML element named after
            ' the VB parameter. Renaming sessionID, sql or referenceName therefore changes the
            ' request the server sees. Element names are case-sensitive, and this operation sends
            ' sessionID where every other operation sends SessionID.
            Dim results() As Object = Me.Invoke("QueryGetReferenceNames", New Object() {sessionID, sql, referenceName})
            ' results(0) always holds the return value, and the ByRef parameters follow in
            ' declaration order, so results(1) is sql and results(2) is referenceName. Reordering
            ' the parameters shifts these indexes. Both values are sent to the server and then
            ' overwritten with what the response carries.
            sql = CType(results(1),String)
            referenceName = CType(results(2),String())
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryGetReferenceNames(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryGetReferenceNames", New Object() {sessionID, sql, referenceName}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryGetReferenceNames(ByVal asyncResult As System.IAsyncResult, ByRef sql As String, ByRef referenceName() As String) As csDtoQueryFeedBackList
            ' The Begin call takes sql and referenceName ByVal, so the server's returned values
            ' reach the caller only through this End call's ByRef arguments. They use the same
            ' results layout as the direct call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            sql = CType(results(1),String)
            referenceName = CType(results(2),String())
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryGetReferenceNamesAsync(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String)
            ' Passing Nothing as userState leaves the call with no key to cancel it by and nothing
            ' to tell it apart from other calls in the event.
            Me.QueryGetReferenceNamesAsync(sessionID, sql, referenceName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryGetReferenceNamesAsync(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String, ByVal userState As Object)
            ' The delegate is created once and then reused, so repeated event-based calls do not
            ' allocate a new one. It routes completion back to
            ' OnQueryGetReferenceNamesOperationCompleted.
            If (Me.QueryGetReferenceNamesOperationCompleted Is Nothing) Then
                Me.QueryGetReferenceNamesOperationCompleted = AddressOf Me.OnQueryGetReferenceNamesOperationCompleted
            End If
            ' The event-based call sends the same three values, but the returned sql and
            ' referenceName never reach the caller's variables. They arrive only in the Results
            ' passed to the completed event.
            Me.InvokeAsync("QueryGetReferenceNames", New Object() {sessionID, sql, referenceName}, Me.QueryGetReferenceNamesOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryGetReferenceNamesOperationCompleted(ByVal arg As Object)
            ' With no handler attached to the event, the result is dropped, including any error. A
            ' call made without a subscriber reports a failure nowhere.
            If (Not (Me.QueryGetReferenceNamesCompletedEvent) Is Nothing) Then
                ' Results has the same layout that Invoke returns. A failure is delivered in Error
                ' instead of being thrown, and Cancelled is set when the call was cancelled
                ' through CancelAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryGetReferenceNamesCompleted(Me, New QueryGetReferenceNamesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterRecordSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterRecordSet(ByVal SessionID As String, ByRef pItem As csDtoStoreServerItem) As Boolean
            ' Both the request and the response carry the item, so the response yields an item in
            ' results(1) as well as the Boolean in results(0).
            Dim results() As Object = Me.Invoke("ServerRegisterRecordSet", New Object() {SessionID, pItem})
            ' Only the caller's ByRef variable is reassigned to the item in the response. Any
            ' other reference to the object that was passed in still points at the original
            ' object.
            pItem = CType(results(1),csDtoStoreServerItem)
            ' CType unboxes results(0). The direct call blocks the calling thread until the
            ' response arrives or the Timeout inherited from SoapHttpClientProtocol runs out. A
            ' SOAP fault surfaces as a SoapException and a transport failure as a WebException, as
            ' in every direct call here.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginServerRegisterRecordSet(ByVal SessionID As String, ByVal pItem As csDtoStoreServerItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The callback and asyncState are passed straight to BeginInvoke. The result must then
            ' be collected with EndServerRegisterRecordSet to get the Boolean, the returned item
            ' or the failure.
            Return Me.BeginInvoke("ServerRegisterRecordSet", New Object() {SessionID, pItem}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndServerRegisterRecordSet(ByVal asyncResult As System.IAsyncResult, ByRef pItem As csDtoStoreServerItem) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' This uses the same layout as the direct call: results(0) is the Boolean and
            ' results(1) is the returned item. The item passed to Begin is not replaced; only this
            ' ByRef argument receives the returned one.
            pItem = CType(results(1),csDtoStoreServerItem)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterRecordSetAsync(ByVal SessionID As String, ByVal pItem As csDtoStoreServerItem)
            Me.ServerRegisterRecordSetAsync(SessionID, pItem, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterRecordSetAsync(ByVal SessionID As String, ByVal pItem As csDtoStoreServerItem, ByVal userState As Object)
            If (Me.ServerRegisterRecordSetOperationCompleted Is Nothing) Then
                Me.ServerRegisterRecordSetOperationCompleted = AddressOf Me.OnServerRegisterRecordSetOperationCompleted
            End If
            ' As with the direct call, the Boolean and the returned item reach the caller only
            ' through the completed event, never through the pItem that was passed in.
            Me.InvokeAsync("ServerRegisterRecordSet", New Object() {SessionID, pItem}, Me.ServerRegisterRecordSetOperationCompleted, userState)
        End Sub
        
        Private Sub OnServerRegisterRecordSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterRecordSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterRecordSetCompleted(Me, New ServerRegisterRecordSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterRecordGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterRecordGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String) As csDtoStoreServerItem
            ' Group and Code select the record on the server. This class does no checking of them
            ' and passes them on exactly as given.
            Dim results() As Object = Me.Invoke("ServerRegisterRecordGet", New Object() {SessionID, Group, Code})
            Return CType(results(0),csDtoStoreServerItem)
        End Function
        
        '''<remarks/>
        Public Function BeginServerRegisterRecordGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServerRegisterRecordGet", New Object() {SessionID, Group, Code}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndServerRegisterRecordGet(ByVal asyncResult As System.IAsyncResult) As csDtoStoreServerItem
            ' EndInvoke rethrows any failure of the call started by BeginServerRegisterRecordGet.
            ' It must receive the IAsyncResult that Begin returned.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoStoreServerItem)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterRecordGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String)
            Me.ServerRegisterRecordGetAsync(SessionID, Group, Code, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterRecordGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal userState As Object)
            If (Me.ServerRegisterRecordGetOperationCompleted Is Nothing) Then
                Me.ServerRegisterRecordGetOperationCompleted = AddressOf Me.OnServerRegisterRecordGetOperationCompleted
            End If
            Me.InvokeAsync("ServerRegisterRecordGet", New Object() {SessionID, Group, Code}, Me.ServerRegisterRecordGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnServerRegisterRecordGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterRecordGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterRecordGetCompleted(Me, New ServerRegisterRecordGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterListGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String) As csDtoStoreServerList
            ' This takes the same three keys as ServerRegisterRecordGet, but the response is read
            ' as a csDtoStoreServerList.
            Dim results() As Object = Me.Invoke("ServerRegisterListGet", New Object() {SessionID, Group, Code})
            Return CType(results(0),csDtoStoreServerList)
        End Function
        
        '''<remarks/>
        Public Function BeginServerRegisterListGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServerRegisterListGet", New Object() {SessionID, Group, Code}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndServerRegisterListGet(ByVal asyncResult As System.IAsyncResult) As csDtoStoreServerList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoStoreServerList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterListGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String)
            Me.ServerRegisterListGetAsync(SessionID, Group, Code, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterListGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal userState As Object)
            If (Me.ServerRegisterListGetOperationCompleted Is Nothing) Then
                Me.ServerRegisterListGetOperationCompleted = AddressOf Me.OnServerRegisterListGetOperationCompleted
            End If
            Me.InvokeAsync("ServerRegisterListGet", New Object() {SessionID, Group, Code}, Me.ServerRegisterListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnServerRegisterListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterListGetCompleted(Me, New ServerRegisterListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterValueGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterValueGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String) As String
            ' DefaultValue travels to the server with the lookup. This class does no substitution
            ' of its own and returns whatever string results(0) holds.
            Dim results() As Object = Me.Invoke("ServerRegisterValueGet", New Object() {SessionID, Group, Code, DefaultValue})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginServerRegisterValueGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServerRegisterValueGet", New Object() {SessionID, Group, Code, DefaultValue}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndServerRegisterValueGet(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterValueGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String)
            Me.ServerRegisterValueGetAsync(SessionID, Group, Code, DefaultValue, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterValueGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String, ByVal userState As Object)
            If (Me.ServerRegisterValueGetOperationCompleted Is Nothing) Then
                Me.ServerRegisterValueGetOperationCompleted = AddressOf Me.OnServerRegisterValueGetOperationCompleted
            End If
            Me.InvokeAsync("ServerRegisterValueGet", New Object() {SessionID, Group, Code, DefaultValue}, Me.ServerRegisterValueGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnServerRegisterValueGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterValueGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterValueGetCompleted(Me, New ServerRegisterValueGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterValueSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterValueSet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal Value As String) As Boolean
            ' The Boolean comes from the server, and this class treats neither True nor False as
            ' an error. A caller that needs to know whether the write took effect must check the
            ' returned value.
            Dim results() As Object = Me.Invoke("ServerRegisterValueSet", New Object() {SessionID, Group, Code, Value})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginServerRegisterValueSet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal Value As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServerRegisterValueSet", New Object() {SessionID, Group, Code, Value}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndServerRegisterValueSet(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterValueSetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal Value As String)
            Me.ServerRegisterValueSetAsync(SessionID, Group, Code, Value, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterValueSetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal Value As String, ByVal userState As Object)
            If (Me.ServerRegisterValueSetOperationCompleted Is Nothing) Then
                Me.ServerRegisterValueSetOperationCompleted = AddressOf Me.OnServerRegisterValueSetOperationCompleted
            End If
            Me.InvokeAsync("ServerRegisterValueSet", New Object() {SessionID, Group, Code, Value}, Me.ServerRegisterValueSetOperationCompleted, userState)
        End Sub
        
        Private Sub OnServerRegisterValueSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterValueSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterValueSetCompleted(Me, New ServerRegisterValueSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterDelete(ByVal SessionID As String, ByVal Group As String, ByVal Code As String) As Boolean
            ' As with ServerRegisterValueSet, a False result is returned rather than thrown. An
            ' exception here means the call itself failed, not that the delete was refused.
            Dim results() As Object = Me.Invoke("ServerRegisterDelete", New Object() {SessionID, Group, Code})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginServerRegisterDelete(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServerRegisterDelete", New Object() {SessionID, Group, Code}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndServerRegisterDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterDeleteAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String)
            Me.ServerRegisterDeleteAsync(SessionID, Group, Code, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ServerRegisterDeleteAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal userState As Object)
            If (Me.ServerRegisterDeleteOperationCompleted Is Nothing) Then
                Me.ServerRegisterDeleteOperationCompleted = AddressOf Me.OnServerRegisterDeleteOperationCompleted
            End If
            Me.InvokeAsync("ServerRegisterDelete", New Object() {SessionID, Group, Code}, Me.ServerRegisterDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnServerRegisterDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterDeleteCompleted(Me, New ServerRegisterDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/HelloWorld", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an empty array, because VB array bounds are upper bounds. The
            ' operation sends no parameters.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/Ping", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Ping(ByVal TestBuffer As String) As String
            ' TestBuffer is sent as the only element of the request, and whatever string the
            ' server returns is passed straight back.
            Dim results() As Object = Me.Invoke("Ping", New Object() {TestBuffer})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginPing(ByVal TestBuffer As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Ping", New Object() {TestBuffer}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndPing(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PingAsync(ByVal TestBuffer As String)
            Me.PingAsync(TestBuffer, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PingAsync(ByVal TestBuffer As String, ByVal userState As Object)
            If (Me.PingOperationCompleted Is Nothing) Then
                Me.PingOperationCompleted = AddressOf Me.OnPingOperationCompleted
            End If
            Me.InvokeAsync("Ping", New Object() {TestBuffer}, Me.PingOperationCompleted, userState)
        End Sub
        
        Private Sub OnPingOperationCompleted(ByVal arg As Object)
            If (Not (Me.PingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PingCompleted(Me, New PingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/VersionBuild", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VersionBuild() As String
            ' This takes no parameters. The server's string in results(0) is returned as is.
            Dim results() As Object = Me.Invoke("VersionBuild", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginVersionBuild(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("VersionBuild", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndVersionBuild(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VersionBuildAsync()
            Me.VersionBuildAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VersionBuildAsync(ByVal userState As Object)
            If (Me.VersionBuildOperationCompleted Is Nothing) Then
                Me.VersionBuildOperationCompleted = AddressOf Me.OnVersionBuildOperationCompleted
            End If
            Me.InvokeAsync("VersionBuild", New Object(-1) {}, Me.VersionBuildOperationCompleted, userState)
        End Sub
        
        Private Sub OnVersionBuildOperationCompleted(ByVal arg As Object)
            If (Not (Me.VersionBuildCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VersionBuildCompleted(Me, New VersionBuildCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/VersionFentenoBase", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VersionFentenoBase() As String
            ' This takes no parameters, like VersionBuild, but names a separate server operation
            ' with its own SOAP action.
            Dim results() As Object = Me.Invoke("VersionFentenoBase", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginVersionFentenoBase(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("VersionFentenoBase", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndVersionFentenoBase(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VersionFentenoBaseAsync()
            Me.VersionFentenoBaseAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VersionFentenoBaseAsync(ByVal userState As Object)
            If (Me.VersionFentenoBaseOperationCompleted Is Nothing) Then
                Me.VersionFentenoBaseOperationCompleted = AddressOf Me.OnVersionFentenoBaseOperationCompleted
            End If
            Me.InvokeAsync("VersionFentenoBase", New Object(-1) {}, Me.VersionFentenoBaseOperationCompleted, userState)
        End Sub
        
        Private Sub OnVersionFentenoBaseOperationCompleted(ByVal arg As Object)
            If (Not (Me.VersionFentenoBaseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VersionFentenoBaseCompleted(Me, New VersionFentenoBaseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' These events fire only for the matching *Async methods, never for the direct or
        ''' Begin/End calls. InvokeAsync posts completion through the synchronization context that
        ''' was current when the call started. A call started on a UI thread therefore raises its
        ''' event on that thread.
        ''' </summary>
        Public Shadows Event QueryGetReferenceNamesCompleted As QueryGetReferenceNamesCompletedEventHandler
        
        Public Shadows Event ServerRegisterRecordSetCompleted As ServerRegisterRecordSetCompletedEventHandler
        
        Public Shadows Event ServerRegisterRecordGetCompleted As ServerRegisterRecordGetCompletedEventHandler
        
        Public Shadows Event ServerRegisterListGetCompleted As ServerRegisterListGetCompletedEventHandler
        
        Public Shadows Event ServerRegisterValueGetCompleted As ServerRegisterValueGetCompletedEventHandler
        
        Public Shadows Event ServerRegisterValueSetCompleted As ServerRegisterValueSetCompletedEventHandler
        
        Public Shadows Event ServerRegisterDeleteCompleted As ServerRegisterDeleteCompletedEventHandler
        
        Public Shadows Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Shadows Event PingCompleted As PingCompletedEventHandler
        
        Public Shadows Event VersionBuildCompleted As VersionBuildCompletedEventHandler
        
        Public Shadows Event VersionFentenoBaseCompleted As VersionFentenoBaseCompletedEventHandler
        
    End Class
    
End Namespace
