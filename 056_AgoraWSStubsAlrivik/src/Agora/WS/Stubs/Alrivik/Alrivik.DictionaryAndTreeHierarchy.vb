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
        Public Overloads Sub LanguageSetAsync(ByVal SessionID As String, ByVal Language As LS_LANGUAGE, ByVal userState As Object)
            ' The delegate is built on first use and cached, so repeated calls do not create a new
            ' one each time.
            If (Me.LanguageSetOperationCompleted Is Nothing) Then
                Me.LanguageSetOperationCompleted = AddressOf Me.OnLanguageSetOperationCompleted
            End If
            ' InvokeAsync returns at once. The callback runs later on the synchronization context
            ' that was current when this call was made, so a caller on a UI thread gets its
            ' completion there.
            Me.InvokeAsync("LanguageSet", New Object() {SessionID, Language}, Me.LanguageSetOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs that the base class passes to the callback given to
        ''' InvokeAsync, which is why the cast below holds.
        ''' </summary>
        Private Sub OnLanguageSetOperationCompleted(ByVal arg As Object)
            ' LanguageSetCompletedEvent is the hidden field behind the LanguageSetCompleted event
            ' and is Nothing while no handler is attached. In that case the outcome, including any
            ' Error, is dropped without notice.
            If (Not (Me.LanguageSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' LanguageSet returns no value, so plain AsyncCompletedEventArgs carries only the
                ' error, the cancel flag and the user state; there are no Results to pass on.
                RaiseEvent LanguageSetCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LanguageGet(ByVal SessionID As String) As LS_LANGUAGE
            ' The string must match this method's own name, because Invoke finds the
            ' SoapDocumentMethod attribute through it; renaming only one side fails at run time,
            ' not at compile time. The array order must match the parameter order of the wrapped
            ' request.
            Dim results() As Object = Me.Invoke("LanguageGet", New Object() {SessionID})
            ' Element 0 of the response array is always the return value; any ByRef parameters
            ' follow from element 1 on, in declaration order.
            Return CType(results(0),LS_LANGUAGE)
        End Function
        
        '''<remarks/>
        Public Function BeginLanguageGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin starts the request and returns without waiting. The result can only be read
            ' through EndLanguageGet with the IAsyncResult returned here.
            Return Me.BeginInvoke("LanguageGet", New Object() {SessionID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndLanguageGet(ByVal asyncResult As System.IAsyncResult) As LS_LANGUAGE
            ' EndInvoke waits if the call has not finished yet, and rethrows any fault or
            ' transport error raised during the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),LS_LANGUAGE)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LanguageGetAsync(ByVal SessionID As String)
            ' With Nothing as user state, a handler cannot tell this call apart from another
            ' LanguageGet still outstanding.
            Me.LanguageGetAsync(SessionID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LanguageGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.LanguageGetOperationCompleted Is Nothing) Then
                Me.LanguageGetOperationCompleted = AddressOf Me.OnLanguageGetOperationCompleted
            End If
            Me.InvokeAsync("LanguageGet", New Object() {SessionID}, Me.LanguageGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnLanguageGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.LanguageGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and Results all come from the same finished call; a handler
                ' should check Error and Cancelled before it uses the result.
                RaiseEvent LanguageGetCompleted(Me, New LanguageGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DictionaryListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DictionaryListGet(ByVal SessionID As String, ByVal Code As String) As csDtoDictionaryList
            Dim results() As Object = Me.Invoke("DictionaryListGet", New Object() {SessionID, Code})
            Return CType(results(0),csDtoDictionaryList)
        End Function
        
        '''<remarks/>
        Public Function BeginDictionaryListGet(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DictionaryListGet", New Object() {SessionID, Code}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndDictionaryListGet(ByVal asyncResult As System.IAsyncResult) As csDtoDictionaryList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoDictionaryList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DictionaryListGetAsync(ByVal SessionID As String, ByVal Code As String)
            ' With Nothing as user state, the completed event reports UserState as Nothing for
            ' this call.
            Me.DictionaryListGetAsync(SessionID, Code, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DictionaryListGetAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.DictionaryListGetOperationCompleted Is Nothing) Then
                Me.DictionaryListGetOperationCompleted = AddressOf Me.OnDictionaryListGetOperationCompleted
            End If
            Me.InvokeAsync("DictionaryListGet", New Object() {SessionID, Code}, Me.DictionaryListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnDictionaryListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.DictionaryListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DictionaryListGetCompleted(Me, New DictionaryListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DinctionaryFindDescription", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DinctionaryFindDescription(ByVal SessionID As String, ByVal Code As String) As String
            ' DinctionaryFindDescription is written here exactly as in the SOAP action of the
            ' attribute above. The method name, this string and the service operation must stay
            ' identical.
            Dim results() As Object = Me.Invoke("DinctionaryFindDescription", New Object() {SessionID, Code})
            ' If the response carries no value, results(0) is Nothing and the caller gets Nothing
            ' rather than an exception.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginDinctionaryFindDescription(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DinctionaryFindDescription", New Object() {SessionID, Code}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndDinctionaryFindDescription(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DinctionaryFindDescriptionAsync(ByVal SessionID As String, ByVal Code As String)
            Me.DinctionaryFindDescriptionAsync(SessionID, Code, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DinctionaryFindDescriptionAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.DinctionaryFindDescriptionOperationCompleted Is Nothing) Then
                Me.DinctionaryFindDescriptionOperationCompleted = AddressOf Me.OnDinctionaryFindDescriptionOperationCompleted
            End If
            Me.InvokeAsync("DinctionaryFindDescription", New Object() {SessionID, Code}, Me.DinctionaryFindDescriptionOperationCompleted, userState)
        End Sub
        
        Private Sub OnDinctionaryFindDescriptionOperationCompleted(ByVal arg As Object)
            If (Not (Me.DinctionaryFindDescriptionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DinctionaryFindDescriptionCompleted(Me, New DinctionaryFindDescriptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DictionaryUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DictionaryUpdate(ByVal SessionID As String, ByRef pDictionaryItem As csDtoDictionaryItem) As Boolean
            ' pDictionaryItem is sent as it stands, and the service returns a version of it as
            ' element 1 of the response.
            Dim results() As Object = Me.Invoke("DictionaryUpdate", New Object() {SessionID, pDictionaryItem})
            ' The caller's variable is pointed at the object read from the response, not updated
            ' in place. Any other reference to the item that was sent still sees the old values.
            pDictionaryItem = CType(results(1),csDtoDictionaryItem)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginDictionaryUpdate(ByVal SessionID As String, ByVal pDictionaryItem As csDtoDictionaryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' pDictionaryItem is ByVal here because the updated item only exists once the call has
            ' finished; it comes back through EndDictionaryUpdate.
            Return Me.BeginInvoke("DictionaryUpdate", New Object() {SessionID, pDictionaryItem}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndDictionaryUpdate(ByVal asyncResult As System.IAsyncResult, ByRef pDictionaryItem As csDtoDictionaryItem) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' As on the synchronous path, element 1 holds the item the service sent back.
            pDictionaryItem = CType(results(1),csDtoDictionaryItem)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DictionaryUpdateAsync(ByVal SessionID As String, ByVal pDictionaryItem As csDtoDictionaryItem)
            Me.DictionaryUpdateAsync(SessionID, pDictionaryItem, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DictionaryUpdateAsync(ByVal SessionID As String, ByVal pDictionaryItem As csDtoDictionaryItem, ByVal userState As Object)
            If (Me.DictionaryUpdateOperationCompleted Is Nothing) Then
                Me.DictionaryUpdateOperationCompleted = AddressOf Me.OnDictionaryUpdateOperationCompleted
            End If
            ' On this path the updated item is never written to a caller variable; it exists only
            ' in the Results array handed to the completed event.
            Me.InvokeAsync("DictionaryUpdate", New Object() {SessionID, pDictionaryItem}, Me.DictionaryUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnDictionaryUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.DictionaryUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DictionaryUpdateCompleted(Me, New DictionaryUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DictionaryDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DictionaryDelete(ByVal SessionID As String, ByVal Code As String) As Boolean
            ' Only the Code identifies the entry to delete; the Boolean reply is the service's own
            ' report of the outcome.
            Dim results() As Object = Me.Invoke("DictionaryDelete", New Object() {SessionID, Code})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginDictionaryDelete(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DictionaryDelete", New Object() {SessionID, Code}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndDictionaryDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DictionaryDeleteAsync(ByVal SessionID As String, ByVal Code As String)
            Me.DictionaryDeleteAsync(SessionID, Code, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DictionaryDeleteAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.DictionaryDeleteOperationCompleted Is Nothing) Then
                Me.DictionaryDeleteOperationCompleted = AddressOf Me.OnDictionaryDeleteOperationCompleted
            End If
            Me.InvokeAsync("DictionaryDelete", New Object() {SessionID, Code}, Me.DictionaryDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnDictionaryDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.DictionaryDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DictionaryDeleteCompleted(Me, New DictionaryDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyFind(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer) As csDtoTreeHierarchyItem
            Dim results() As Object = Me.Invoke("TreeHierarchyFind", New Object() {SessionID, Category, NodeID})
            Return CType(results(0),csDtoTreeHierarchyItem)
        End Function
        
        '''<remarks/>
        Public Function BeginTreeHierarchyFind(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TreeHierarchyFind", New Object() {SessionID, Category, NodeID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndTreeHierarchyFind(ByVal asyncResult As System.IAsyncResult) As csDtoTreeHierarchyItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoTreeHierarchyItem)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer)
            Me.TreeHierarchyFindAsync(SessionID, Category, NodeID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer, ByVal userState As Object)
            If (Me.TreeHierarchyFindOperationCompleted Is Nothing) Then
                Me.TreeHierarchyFindOperationCompleted = AddressOf Me.OnTreeHierarchyFindOperationCompleted
            End If
            Me.InvokeAsync("TreeHierarchyFind", New Object() {SessionID, Category, NodeID}, Me.TreeHierarchyFindOperationCompleted, userState)
        End Sub
        
        Private Sub OnTreeHierarchyFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyFindCompleted(Me, New TreeHierarchyFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyFindSiblings", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyFindSiblings(ByVal SessionID As String, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
            ' Unlike TreeHierarchyFind, Category and ParentID are ByRef. The service sends both
            ' back, and this call overwrites the caller's variables with those values.
            Dim results() As Object = Me.Invoke("TreeHierarchyFindSiblings", New Object() {SessionID, Category, ParentID})
            ' Element 1 is Category and element 2 is ParentID, following the ByRef parameters in
            ' declaration order. Both are Integer, so swapping these two lines would still compile
            ' and quietly cross the values.
            Category = CType(results(1),Integer)
            ParentID = CType(results(2),Integer)
            Return CType(results(0),csDtoTreeHierarchyList)
        End Function
        
        '''<remarks/>
        Public Function BeginTreeHierarchyFindSiblings(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Category and ParentID are ByVal here. The values the service sends back arrive
            ' through the ByRef parameters of EndTreeHierarchyFindSiblings instead.
            Return Me.BeginInvoke("TreeHierarchyFindSiblings", New Object() {SessionID, Category, ParentID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndTreeHierarchyFindSiblings(ByVal asyncResult As System.IAsyncResult, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The same index rule as the synchronous call applies: element 1 goes to Category and
            ' element 2 to ParentID.
            Category = CType(results(1),Integer)
            ParentID = CType(results(2),Integer)
            Return CType(results(0),csDtoTreeHierarchyList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindSiblingsAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer)
            Me.TreeHierarchyFindSiblingsAsync(SessionID, Category, ParentID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindSiblingsAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal userState As Object)
            If (Me.TreeHierarchyFindSiblingsOperationCompleted Is Nothing) Then
                Me.TreeHierarchyFindSiblingsOperationCompleted = AddressOf Me.OnTreeHierarchyFindSiblingsOperationCompleted
            End If
            ' The Async path never changes the caller's Category or ParentID; the values sent back
            ' stay inside the Results of the completed event.
            Me.InvokeAsync("TreeHierarchyFindSiblings", New Object() {SessionID, Category, ParentID}, Me.TreeHierarchyFindSiblingsOperationCompleted, userState)
        End Sub
        
        Private Sub OnTreeHierarchyFindSiblingsOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyFindSiblingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyFindSiblingsCompleted(Me, New TreeHierarchyFindSiblingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyFindChildren", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyFindChildren(ByVal SessionID As String, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
            ' The parameters are sent back the same way as in TreeHierarchyFindSiblings: element 1
            ' is written to Category and element 2 to ParentID once the call returns.
            Dim results() As Object = Me.Invoke("TreeHierarchyFindChildren", New Object() {SessionID, Category, ParentID})
            Category = CType(results(1),Integer)
            ParentID = CType(results(2),Integer)
            Return CType(results(0),csDtoTreeHierarchyList)
        End Function
        
        '''<remarks/>
        Public Function BeginTreeHierarchyFindChildren(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TreeHierarchyFindChildren", New Object() {SessionID, Category, ParentID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndTreeHierarchyFindChildren(ByVal asyncResult As System.IAsyncResult, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Element 1 goes to Category and element 2 to ParentID, in the same order as the
            ' synchronous call.
            Category = CType(results(1),Integer)
            ParentID = CType(results(2),Integer)
            Return CType(results(0),csDtoTreeHierarchyList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindChildrenAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer)
            Me.TreeHierarchyFindChildrenAsync(SessionID, Category, ParentID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindChildrenAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal userState As Object)
            If (Me.TreeHierarchyFindChildrenOperationCompleted Is Nothing) Then
                Me.TreeHierarchyFindChildrenOperationCompleted = AddressOf Me.OnTreeHierarchyFindChildrenOperationCompleted
            End If
            Me.InvokeAsync("TreeHierarchyFindChildren", New Object() {SessionID, Category, ParentID}, Me.TreeHierarchyFindChildrenOperationCompleted, userState)
        End Sub
        
        Private Sub OnTreeHierarchyFindChildrenOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyFindChildrenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyFindChildrenCompleted(Me, New TreeHierarchyFindChildrenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyDelete(ByVal SessionID As String, ByRef List As csDtoTreeHierarchyList) As Boolean
            ' The list is sent, then replaced by the list in element 1 of the response. Afterwards
            ' the caller's variable refers to what the service returned, not to what was sent.
            Dim results() As Object = Me.Invoke("TreeHierarchyDelete", New Object() {SessionID, List})
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginTreeHierarchyDelete(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' List is ByVal here; the list the service returns is handed back only through
            ' EndTreeHierarchyDelete.
            Return Me.BeginInvoke("TreeHierarchyDelete", New Object() {SessionID, List}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndTreeHierarchyDelete(ByVal asyncResult As System.IAsyncResult, ByRef List As csDtoTreeHierarchyList) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyDeleteAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList)
            Me.TreeHierarchyDeleteAsync(SessionID, List, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyDeleteAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal userState As Object)
            If (Me.TreeHierarchyDeleteOperationCompleted Is Nothing) Then
                Me.TreeHierarchyDeleteOperationCompleted = AddressOf Me.OnTreeHierarchyDeleteOperationCompleted
            End If
            ' On this path the returned list reaches the handler only inside the Results of the
            ' completed event; the list that was passed in is left as it was.
            Me.InvokeAsync("TreeHierarchyDelete", New Object() {SessionID, List}, Me.TreeHierarchyDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnTreeHierarchyDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyDeleteCompleted(Me, New TreeHierarchyDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyDeleteAll", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyDeleteAll(ByVal SessionID As String, ByVal Category As Integer) As Boolean
            ' Unlike TreeHierarchyDelete, no node list is sent; the call is scoped by SessionID
            ' and Category alone.
            Dim results() As Object = Me.Invoke("TreeHierarchyDeleteAll", New Object() {SessionID, Category})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginTreeHierarchyDeleteAll(ByVal SessionID As String, ByVal Category As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TreeHierarchyDeleteAll", New Object() {SessionID, Category}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndTreeHierarchyDeleteAll(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyDeleteAllAsync(ByVal SessionID As String, ByVal Category As Integer)
            ' With Nothing as user state, handlers receive UserState as Nothing for this call.
            Me.TreeHierarchyDeleteAllAsync(SessionID, Category, Nothing)
        End Sub
        
    End Class
    
End Namespace
