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
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityGroupListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityGroupListGet(ByVal SessionID As String) As csDtoUserRemoteSecGroupList
            ' The string passed to Invoke must match this method's own name. The base class looks
            ' the method up by that name to read the SOAP action and namespaces from its
            ' attribute, so renaming the method without changing the string breaks the call. In a
            ' wrapped literal request, the parameter names also become element names, so renaming
            ' SessionID changes what the server receives.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupListGet", New Object() {SessionID})
            ' If the response has no return value, results(0) is Nothing, and the cast passes
            ' Nothing on to the caller without raising an error.
            Return CType(results(0),csDtoUserRemoteSecGroupList)
        End Function
        
        '''<remarks/>
        Public Function BeginUserRemoteSecurityGroupListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' This uses the attribute of UserRemoteSecurityGroupListGet through the shared name.
            ' The request on the wire is identical to the blocking call, and only the way the
            ' answer is collected differs.
            Return Me.BeginInvoke("UserRemoteSecurityGroupListGet", New Object() {SessionID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUserRemoteSecurityGroupListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecGroupList
            ' asyncResult must be the one returned by BeginUserRemoteSecurityGroupListGet on this
            ' instance. A SOAP fault from the server surfaces as an exception here, not in the
            ' Begin call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserRemoteSecGroupList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UserRemoteSecurityGroupListGetAsync(ByVal SessionID As String)
            ' This overload passes Nothing as userState, so completions of calls started through
            ' it cannot be told apart by state.
            Me.UserRemoteSecurityGroupListGetAsync(SessionID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UserRemoteSecurityGroupListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            ' The delegate is created only once, so repeated calls do not build new delegates. All
            ' calls of this operation complete through the same handler.
            If (Me.UserRemoteSecurityGroupListGetOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityGroupListGetOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupListGetOperationCompleted
            End If
            ' InvokeAsync returns at once, and the answer arrives only through
            ' UserRemoteSecurityGroupListGetCompleted. The userState is handed back unchanged in
            ' the event args and is the key CancelAsync uses to cancel this call, so overlapping
            ' calls need distinct states to be told apart.
            Me.InvokeAsync("UserRemoteSecurityGroupListGet", New Object() {SessionID}, Me.UserRemoteSecurityGroupListGetOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs on the synchronization context captured when InvokeAsync was called. A call
        ''' started on a Windows Forms UI thread therefore raises its completed event on that
        ''' thread, so handlers can touch controls directly.
        ''' </summary>
        Private Sub OnUserRemoteSecurityGroupListGetOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the outcome is discarded. That includes any error, because
            ' errors arrive only in invokeArgs.Error and are never thrown from this path.
            If (Not (Me.UserRemoteSecurityGroupListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserRemoteSecurityGroupListGetCompleted(Me, New UserRemoteSecurityGroupListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductListGet(ByVal SessionID As String) As csDtoProductList
            Dim results() As Object = Me.Invoke("ProductListGet", New Object() {SessionID})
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
            Me.ProductListGetAsync(SessionID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ProductListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.ProductListGetOperationCompleted Is Nothing) Then
                Me.ProductListGetOperationCompleted = AddressOf Me.OnProductListGetOperationCompleted
            End If
            Me.InvokeAsync("ProductListGet", New Object() {SessionID}, Me.ProductListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnProductListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductListGetCompleted(Me, New ProductListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductFind(ByVal SessionID As String, ByVal ProductCode As String, ByVal GetIcons As Boolean) As csDtoProductItem
            ' ProductCode and GetIcons are sent exactly as given, and no check is made on this
            ' side. An empty or Nothing code still goes to the server.
            Dim results() As Object = Me.Invoke("ProductFind", New Object() {SessionID, ProductCode, GetIcons})
            Return CType(results(0),csDtoProductItem)
        End Function
        
        '''<remarks/>
        Public Function BeginProductFind(ByVal SessionID As String, ByVal ProductCode As String, ByVal GetIcons As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ProductFind", New Object() {SessionID, ProductCode, GetIcons}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndProductFind(ByVal asyncResult As System.IAsyncResult) As csDtoProductItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoProductItem)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ProductFindAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal GetIcons As Boolean)
            Me.ProductFindAsync(SessionID, ProductCode, GetIcons, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ProductFindAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal GetIcons As Boolean, ByVal userState As Object)
            If (Me.ProductFindOperationCompleted Is Nothing) Then
                Me.ProductFindOperationCompleted = AddressOf Me.OnProductFindOperationCompleted
            End If
            Me.InvokeAsync("ProductFind", New Object() {SessionID, ProductCode, GetIcons}, Me.ProductFindOperationCompleted, userState)
        End Sub
        
        Private Sub OnProductFindOperationCompleted(ByVal arg As Object)
            ' Nothing is raised unless a handler is attached. Errors from ProductFind are reported
            ' only through the event args.
            If (Not (Me.ProductFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductFindCompleted(Me, New ProductFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductIsValid", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductIsValid(ByVal SessionID As String, ByVal ProductCode As String) As Boolean
            Dim results() As Object = Me.Invoke("ProductIsValid", New Object() {SessionID, ProductCode})
            ' If results(0) is Nothing, CType to Boolean yields False under Visual Basic rules. An
            ' empty return value therefore reads the same as the server answering False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginProductIsValid(ByVal SessionID As String, ByVal ProductCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ProductIsValid", New Object() {SessionID, ProductCode}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndProductIsValid(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' As in the blocking call, an empty results(0) becomes False here.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ProductIsValidAsync(ByVal SessionID As String, ByVal ProductCode As String)
            Me.ProductIsValidAsync(SessionID, ProductCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ProductIsValidAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal userState As Object)
            If (Me.ProductIsValidOperationCompleted Is Nothing) Then
                Me.ProductIsValidOperationCompleted = AddressOf Me.OnProductIsValidOperationCompleted
            End If
            Me.InvokeAsync("ProductIsValid", New Object() {SessionID, ProductCode}, Me.ProductIsValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnProductIsValidOperationCompleted(ByVal arg As Object)
            ' The Boolean result and any error are reported only through the event args. Without a
            ' handler both are lost.
            If (Not (Me.ProductIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductIsValidCompleted(Me, New ProductIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductDirectoryListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductDirectoryListGet(ByVal SessionID As String, ByVal SearchDirectories() As String) As csDtoProductDirectoryList
            ' The whole SearchDirectories array is sent as one parameter, and its entries keep the
            ' order the caller gave.
            Dim results() As Object = Me.Invoke("ProductDirectoryListGet", New Object() {SessionID, SearchDirectories})
            Return CType(results(0),csDtoProductDirectoryList)
        End Function
        
        '''<remarks/>
        Public Function BeginProductDirectoryListGet(ByVal SessionID As String, ByVal SearchDirectories() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ProductDirectoryListGet", New Object() {SessionID, SearchDirectories}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndProductDirectoryListGet(ByVal asyncResult As System.IAsyncResult) As csDtoProductDirectoryList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoProductDirectoryList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ProductDirectoryListGetAsync(ByVal SessionID As String, ByVal SearchDirectories() As String)
            Me.ProductDirectoryListGetAsync(SessionID, SearchDirectories, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ProductDirectoryListGetAsync(ByVal SessionID As String, ByVal SearchDirectories() As String, ByVal userState As Object)
            If (Me.ProductDirectoryListGetOperationCompleted Is Nothing) Then
                Me.ProductDirectoryListGetOperationCompleted = AddressOf Me.OnProductDirectoryListGetOperationCompleted
            End If
            Me.InvokeAsync("ProductDirectoryListGet", New Object() {SessionID, SearchDirectories}, Me.ProductDirectoryListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnProductDirectoryListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductDirectoryListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductDirectoryListGetCompleted(Me, New ProductDirectoryListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductDirectoryDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductDirectoryDetailsGet(ByVal SessionID As String, ByVal FentenoDirectory As String, ByVal FentenoFile As String, ByRef Item As csDtoProductDirectoryItem) As Boolean
            ' Item is sent with the request and then overwritten with the server's copy. The
            ' response array puts the Boolean return at results(0), followed by the ByRef values
            ' in parameter order, so Item is results(1).
            Dim results() As Object = Me.Invoke("ProductDirectoryDetailsGet", New Object() {SessionID, FentenoDirectory, FentenoFile, Item})
            ' After this line the caller's variable holds the object read from the response, not
            ' the instance that was passed in. It becomes Nothing if the response carries no item.
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginProductDirectoryDetailsGet(ByVal SessionID As String, ByVal FentenoDirectory As String, ByVal FentenoFile As String, ByVal Item As csDtoProductDirectoryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Item is ByVal in the Begin form, so the caller's variable is not updated. The
            ' server's copy reaches the caller only through the ByRef Item of
            ' EndProductDirectoryDetailsGet.
            Return Me.BeginInvoke("ProductDirectoryDetailsGet", New Object() {SessionID, FentenoDirectory, FentenoFile, Item}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndProductDirectoryDetailsGet(ByVal asyncResult As System.IAsyncResult, ByRef Item As csDtoProductDirectoryItem) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The mapping is the same as in the blocking call: index 0 is the Boolean and index 1
            ' is Item. The two must change together if the service signature changes.
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ProductDirectoryDetailsGetAsync(ByVal SessionID As String, ByVal FentenoDirectory As String, ByVal FentenoFile As String, ByVal Item As csDtoProductDirectoryItem)
            Me.ProductDirectoryDetailsGetAsync(SessionID, FentenoDirectory, FentenoFile, Item, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ProductDirectoryDetailsGetAsync(ByVal SessionID As String, ByVal FentenoDirectory As String, ByVal FentenoFile As String, ByVal Item As csDtoProductDirectoryItem, ByVal userState As Object)
            If (Me.ProductDirectoryDetailsGetOperationCompleted Is Nothing) Then
                Me.ProductDirectoryDetailsGetOperationCompleted = AddressOf Me.OnProductDirectoryDetailsGetOperationCompleted
            End If
            ' The event-based form cannot write back to the caller's Item. The server's copy is
            ' available only in the completed event's results, at the same index as in the
            ' blocking call.
            Me.InvokeAsync("ProductDirectoryDetailsGet", New Object() {SessionID, FentenoDirectory, FentenoFile, Item}, Me.ProductDirectoryDetailsGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnProductDirectoryDetailsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductDirectoryDetailsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results has the same layout as the blocking response, with the
                ' Boolean first and Item second.
                RaiseEvent ProductDirectoryDetailsGetCompleted(Me, New ProductDirectoryDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductDirectoryComparison", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductDirectoryComparison(ByVal SessionID As String, ByRef InstalledList As csDtoProductDirectoryList, ByRef UpdateList As csDtoProductDirectoryList) As Boolean
            ' Both lists are sent, and both are replaced from the response in declared order:
            ' results(1) goes to InstalledList and results(2) to UpdateList. Changing the
            ' parameter order, the array order or these indices would cross the two lists.
            Dim results() As Object = Me.Invoke("ProductDirectoryComparison", New Object() {SessionID, InstalledList, UpdateList})
            InstalledList = CType(results(1),csDtoProductDirectoryList)
            UpdateList = CType(results(2),csDtoProductDirectoryList)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginProductDirectoryComparison(ByVal SessionID As String, ByVal InstalledList As csDtoProductDirectoryList, ByVal UpdateList As csDtoProductDirectoryList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both lists are ByVal here. The replaced lists come back only through the two ByRef
            ' parameters of EndProductDirectoryComparison, in the same order.
            Return Me.BeginInvoke("ProductDirectoryComparison", New Object() {SessionID, InstalledList, UpdateList}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndProductDirectoryComparison(ByVal asyncResult As System.IAsyncResult, ByRef InstalledList As csDtoProductDirectoryList, ByRef UpdateList As csDtoProductDirectoryList) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The same index mapping applies as in ProductDirectoryComparison: 1 is InstalledList
            ' and 2 is UpdateList.
            InstalledList = CType(results(1),csDtoProductDirectoryList)
            UpdateList = CType(results(2),csDtoProductDirectoryList)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ProductDirectoryComparisonAsync(ByVal SessionID As String, ByVal InstalledList As csDtoProductDirectoryList, ByVal UpdateList As csDtoProductDirectoryList)
            Me.ProductDirectoryComparisonAsync(SessionID, InstalledList, UpdateList, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ProductDirectoryComparisonAsync(ByVal SessionID As String, ByVal InstalledList As csDtoProductDirectoryList, ByVal UpdateList As csDtoProductDirectoryList, ByVal userState As Object)
            If (Me.ProductDirectoryComparisonOperationCompleted Is Nothing) Then
                Me.ProductDirectoryComparisonOperationCompleted = AddressOf Me.OnProductDirectoryComparisonOperationCompleted
            End If
            Me.InvokeAsync("ProductDirectoryComparison", New Object() {SessionID, InstalledList, UpdateList}, Me.ProductDirectoryComparisonOperationCompleted, userState)
        End Sub
        
        Private Sub OnProductDirectoryComparisonOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductDirectoryComparisonCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results holds the Boolean, then InstalledList, then UpdateList, in
                ' that order.
                RaiseEvent ProductDirectoryComparisonCompleted(Me, New ProductDirectoryComparisonCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductDirectoryImageGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductDirectoryImageGet(ByVal SessionID As String, ByRef Item As csDtoProductDirectoryItem) As Boolean
            Dim results() As Object = Me.Invoke("ProductDirectoryImageGet", New Object() {SessionID, Item})
            ' The caller's Item is replaced by the server's copy, so any reference kept to the old
            ' instance no longer reflects the result.
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginProductDirectoryImageGet(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ProductDirectoryImageGet", New Object() {SessionID, Item}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndProductDirectoryImageGet(ByVal asyncResult As System.IAsyncResult, ByRef Item As csDtoProductDirectoryItem) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ProductDirectoryImageGetAsync(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem)
            Me.ProductDirectoryImageGetAsync(SessionID, Item, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ProductDirectoryImageGetAsync(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem, ByVal userState As Object)
            If (Me.ProductDirectoryImageGetOperationCompleted Is Nothing) Then
                Me.ProductDirectoryImageGetOperationCompleted = AddressOf Me.OnProductDirectoryImageGetOperationCompleted
            End If
            Me.InvokeAsync("ProductDirectoryImageGet", New Object() {SessionID, Item}, Me.ProductDirectoryImageGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnProductDirectoryImageGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductDirectoryImageGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductDirectoryImageGetCompleted(Me, New ProductDirectoryImageGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductDirectoryImageSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductDirectoryImageSet(ByVal SessionID As String, ByRef Item As csDtoProductDirectoryItem, ByVal Password As String) As Boolean
            ' Password is input only and is not part of the response. For that reason
            ' EndProductDirectoryImageSet takes Item ByRef but has no Password parameter.
            Dim results() As Object = Me.Invoke("ProductDirectoryImageSet", New Object() {SessionID, Item, Password})
            ' The caller's Item is replaced by the item in the response. It becomes Nothing if the
            ' server returns none.
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginProductDirectoryImageSet(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem, ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The array must list SessionID, Item and Password in the order of the blocking
            ' method's parameters, because the serializer maps it to parameters by position.
            Return Me.BeginInvoke("ProductDirectoryImageSet", New Object() {SessionID, Item, Password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndProductDirectoryImageSet(ByVal asyncResult As System.IAsyncResult, ByRef Item As csDtoProductDirectoryItem) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ProductDirectoryImageSetAsync(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem, ByVal Password As String)
            Me.ProductDirectoryImageSetAsync(SessionID, Item, Password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ProductDirectoryImageSetAsync(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem, ByVal Password As String, ByVal userState As Object)
            If (Me.ProductDirectoryImageSetOperationCompleted Is Nothing) Then
                Me.ProductDirectoryImageSetOperationCompleted = AddressOf Me.OnProductDirectoryImageSetOperationCompleted
            End If
            Me.InvokeAsync("ProductDirectoryImageSet", New Object() {SessionID, Item, Password}, Me.ProductDirectoryImageSetOperationCompleted, userState)
        End Sub
        
        Private Sub OnProductDirectoryImageSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductDirectoryImageSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductDirectoryImageSetCompleted(Me, New ProductDirectoryImageSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TableListGet(ByVal SessionID As String, ByVal ProductCode As String) As csDtoTableList
            ' ProductCode is passed to the server unchecked. A Nothing result from the cast
            ' reaches the caller as is.
            Dim results() As Object = Me.Invoke("TableListGet", New Object() {SessionID, ProductCode})
            Return CType(results(0),csDtoTableList)
        End Function
        
        '''<remarks/>
        Public Function BeginTableListGet(ByVal SessionID As String, ByVal ProductCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TableListGet", New Object() {SessionID, ProductCode}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndTableListGet(ByVal asyncResult As System.IAsyncResult) As csDtoTableList
            Dim results() As Object = Me.EndInvoke(asyncResult)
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
            ' The answer is delivered only through TableListGetCompleted. A call started without a
            ' handler attached loses its result.
            Me.InvokeAsync("TableListGet", New Object() {SessionID, ProductCode}, Me.TableListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnTableListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.TableListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TableListGetCompleted(Me, New TableListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
