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
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TableDetailsGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pTableItem As csDtoTableItem) As csDtoQueryFeedBackList
            ' Invoke finds this method by the name passed and reads its SOAP attribute. The string
            ' must equal the method name, and the array must match the parameters in count and
            ' order. In the returned array, index 0 holds the return value and each ByRef
            ' parameter follows in declaration order.
            Dim results() As Object = Me.Invoke("TableDetailsGet", New Object() {SessionID, pQueryItem, pTableItem})
            ' This replaces the caller's object with the deserialized reply. If the reply omits
            ' the element, the caller's variable becomes Nothing.
            pTableItem = CType(results(1),csDtoTableItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginTableDetailsGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTableItem As csDtoTableItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Every parameter is ByVal here because ByRef values cannot come back before the call
            ' ends. They come back through EndTableDetailsGet.
            Return Me.BeginInvoke("TableDetailsGet", New Object() {SessionID, pQueryItem, pTableItem}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Use the IAsyncResult returned by BeginTableDetailsGet on this same instance.
        ''' </summary>
        Public Function EndTableDetailsGet(ByVal asyncResult As System.IAsyncResult, ByRef pTableItem As csDtoTableItem) As csDtoQueryFeedBackList
            ' EndInvoke waits if the call is still running and rethrows its failure. A server
            ' fault arrives as SoapException and a transport failure as WebException.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pTableItem = CType(results(1),csDtoTableItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' Starts the call with no userState. The result arrives only through
        ''' TableDetailsGetCompleted.
        ''' </summary>
        Public Overloads Sub TableDetailsGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTableItem As csDtoTableItem)
            Me.TableDetailsGetAsync(SessionID, pQueryItem, pTableItem, Nothing)
        End Sub
        
        ''' <summary>
        ''' The array order is SessionID, pQueryItem, pTableItem, matching the SOAP parameters.
        ''' </summary>
        Public Overloads Sub TableDetailsGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTableItem As csDtoTableItem, ByVal userState As Object)
            If (Me.TableDetailsGetOperationCompleted Is Nothing) Then
                ' The delegate is created on the first async call and then reused. InvokeAsync
                ' posts completion through the SynchronizationContext captured when the call
                ' starts. In Windows Forms, a call started on the UI thread raises its event on
                ' that thread.
                Me.TableDetailsGetOperationCompleted = AddressOf Me.OnTableDetailsGetOperationCompleted
            End If
            ' userState is the key that CancelAsync uses. Give each outstanding call its own
            ' userState if it must be told apart or cancelled.
            Me.InvokeAsync("TableDetailsGet", New Object() {SessionID, pQueryItem, pTableItem}, Me.TableDetailsGetOperationCompleted, userState)
        End Sub

        Private Sub OnTableDetailsGetOperationCompleted(ByVal arg As Object)
            ' TableDetailsGetCompletedEvent is the backing field VB declares for the event. With
            ' no handler attached, the result and any error of the async call are dropped here.
            If (Not (Me.TableDetailsGetCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs through the
                ' SendOrPostCallback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results has the same layout as the array from Invoke. It may be Nothing when
                ' Error is set or the call was cancelled.
                RaiseEvent TableDetailsGetCompleted(Me, New TableDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableLookupGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TableLookupGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
            ' results(1) is the lookup returned by the server and results(0) is the feedback list.
            Dim results() As Object = Me.Invoke("TableLookupGet", New Object() {SessionID, pQueryItem, pLookup})
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' pLookup is sent as input only. The filled lookup is read back through EndTableLookupGet.
        ''' </summary>
        Public Function BeginTableLookupGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TableLookupGet", New Object() {SessionID, pQueryItem, pLookup}, callback, asyncState)
        End Function
        
        Public Function EndTableLookupGet(ByVal asyncResult As System.IAsyncResult, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
            ' The index layout matches TableLookupGet: 0 is feedback, 1 is pLookup.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub TableLookupGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup)
            ' Passes Nothing as userState, so this call cannot be told apart from others without a
            ' state object.
            Me.TableLookupGetAsync(SessionID, pQueryItem, pLookup, Nothing)
        End Sub
        
        Public Overloads Sub TableLookupGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal userState As Object)
            ' Created once per instance and shared by every TableLookupGet async call.
            If (Me.TableLookupGetOperationCompleted Is Nothing) Then
                Me.TableLookupGetOperationCompleted = AddressOf Me.OnTableLookupGetOperationCompleted
            End If
            Me.InvokeAsync("TableLookupGet", New Object() {SessionID, pQueryItem, pLookup}, Me.TableLookupGetOperationCompleted, userState)
        End Sub

        Private Sub OnTableLookupGetOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the completed call is discarded.
            If (Not (Me.TableLookupGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TableLookupGetCompleted(Me, New TableLookupGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableLookupHiddenGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TableLookupHiddenGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup, ByVal ShowHiddenTables As Boolean) As csDtoQueryFeedBackList
            ' ShowHiddenTables is sent but not returned, so index 1 is still pLookup.
            Dim results() As Object = Me.Invoke("TableLookupHiddenGet", New Object() {SessionID, pQueryItem, pLookup, ShowHiddenTables})
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginTableLookupHiddenGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal ShowHiddenTables As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TableLookupHiddenGet", New Object() {SessionID, pQueryItem, pLookup, ShowHiddenTables}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Only pLookup comes back, because ShowHiddenTables is input only.
        ''' </summary>
        Public Function EndTableLookupHiddenGet(ByVal asyncResult As System.IAsyncResult, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub TableLookupHiddenGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal ShowHiddenTables As Boolean)
            ' Passes Nothing as userState. The ShowHiddenTables value is forwarded unchanged.
            Me.TableLookupHiddenGetAsync(SessionID, pQueryItem, pLookup, ShowHiddenTables, Nothing)
        End Sub
        
        Public Overloads Sub TableLookupHiddenGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal ShowHiddenTables As Boolean, ByVal userState As Object)
            If (Me.TableLookupHiddenGetOperationCompleted Is Nothing) Then
                Me.TableLookupHiddenGetOperationCompleted = AddressOf Me.OnTableLookupHiddenGetOperationCompleted
            End If
            ' ShowHiddenTables must stay fourth so it matches the declared parameter order.
            Me.InvokeAsync("TableLookupHiddenGet", New Object() {SessionID, pQueryItem, pLookup, ShowHiddenTables}, Me.TableLookupHiddenGetOperationCompleted, userState)
        End Sub

        Private Sub OnTableLookupHiddenGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.TableLookupHiddenGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TableLookupHiddenGetCompleted(Me, New TableLookupHiddenGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
            ' results(1) is the tree list returned by the server.
            Dim results() As Object = Me.Invoke("TreeListGet", New Object() {SessionID, pQueryItem, pTreeList})
            pTreeList = CType(results(1),csDtoTreeList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' pTreeList is sent ByVal. The returned list comes from EndTreeListGet.
        ''' </summary>
        Public Function BeginTreeListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeList As csDtoTreeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TreeListGet", New Object() {SessionID, pQueryItem, pTreeList}, callback, asyncState)
        End Function
        
        Public Function EndTreeListGet(ByVal asyncResult As System.IAsyncResult, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' 0 is feedback and 1 is pTreeList, as in TreeListGet.
            pTreeList = CType(results(1),csDtoTreeList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub TreeListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeList As csDtoTreeList)
            ' Passes Nothing as userState.
            Me.TreeListGetAsync(SessionID, pQueryItem, pTreeList, Nothing)
        End Sub
        
        Public Overloads Sub TreeListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeList As csDtoTreeList, ByVal userState As Object)
            ' Created once and reused for every TreeListGet async call.
            If (Me.TreeListGetOperationCompleted Is Nothing) Then
                Me.TreeListGetOperationCompleted = AddressOf Me.OnTreeListGetOperationCompleted
            End If
            Me.InvokeAsync("TreeListGet", New Object() {SessionID, pQueryItem, pTreeList}, Me.TreeListGetOperationCompleted, userState)
        End Sub

        Private Sub OnTreeListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeListGetCompleted(Me, New TreeListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeBranchListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeBranchListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
            ' pCodePath is input only, so index 1 is pTreeList and not the path.
            Dim results() As Object = Me.Invoke("TreeBranchListGet", New Object() {SessionID, pQueryItem, pCodePath, pTreeList})
            pTreeList = CType(results(1),csDtoTreeList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginTreeBranchListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pTreeList As csDtoTreeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The array order is SessionID, pQueryItem, pCodePath, pTreeList, matching the SOAP
            ' parameters.
            Return Me.BeginInvoke("TreeBranchListGet", New Object() {SessionID, pQueryItem, pCodePath, pTreeList}, callback, asyncState)
        End Function
        
        Public Function EndTreeBranchListGet(ByVal asyncResult As System.IAsyncResult, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Only pTreeList is returned, so it sits at index 1.
            pTreeList = CType(results(1),csDtoTreeList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub TreeBranchListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pTreeList As csDtoTreeList)
            ' Passes Nothing as userState.
            Me.TreeBranchListGetAsync(SessionID, pQueryItem, pCodePath, pTreeList, Nothing)
        End Sub
        
        Public Overloads Sub TreeBranchListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pTreeList As csDtoTreeList, ByVal userState As Object)
            ' Created once and reused for every TreeBranchListGet async call.
            If (Me.TreeBranchListGetOperationCompleted Is Nothing) Then
                Me.TreeBranchListGetOperationCompleted = AddressOf Me.OnTreeBranchListGetOperationCompleted
            End If
            Me.InvokeAsync("TreeBranchListGet", New Object() {SessionID, pQueryItem, pCodePath, pTreeList}, Me.TreeBranchListGetOperationCompleted, userState)
        End Sub

        Private Sub OnTreeBranchListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeBranchListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeBranchListGetCompleted(Me, New TreeBranchListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeRecursiveGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeRecursiveGet(ByVal SessionID As String, ByRef pQueryItem As csDtoQueryItem, ByRef pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short) As csDtoQueryFeedBackList
            ' The server may change the query item as well as fill the list, so both are ByRef.
            ' results(1) is pQueryItem and results(2) is pTreeRecursiveList, in the order they are
            ' declared. DepthLimit is input only and has no slot in results.
            Dim results() As Object = Me.Invoke("TreeRecursiveGet", New Object() {SessionID, pQueryItem, pTreeRecursiveList, DepthLimit})
            pQueryItem = CType(results(1),csDtoQueryItem)
            pTreeRecursiveList = CType(results(2),csDtoTreeRecursiveList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' Both ByRef values of the blocking form are passed ByVal here. They come back through
        ''' EndTreeRecursiveGet.
        ''' </summary>
        Public Function BeginTreeRecursiveGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' DepthLimit is a Short and is serialized as a 16-bit value, so it ranges from -32768
            ' to 32767.
            Return Me.BeginInvoke("TreeRecursiveGet", New Object() {SessionID, pQueryItem, pTreeRecursiveList, DepthLimit}, callback, asyncState)
        End Function
        
        Public Function EndTreeRecursiveGet(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem, ByRef pTreeRecursiveList As csDtoTreeRecursiveList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The same two-slot layout as TreeRecursiveGet: 1 is pQueryItem and 2 is
            ' pTreeRecursiveList.
            pQueryItem = CType(results(1),csDtoQueryItem)
            pTreeRecursiveList = CType(results(2),csDtoTreeRecursiveList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub TreeRecursiveGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short)
            ' Passes Nothing as userState. DepthLimit is forwarded as given.
            Me.TreeRecursiveGetAsync(SessionID, pQueryItem, pTreeRecursiveList, DepthLimit, Nothing)
        End Sub
        
        Public Overloads Sub TreeRecursiveGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short, ByVal userState As Object)
            ' Created once and reused for every TreeRecursiveGet async call.
            If (Me.TreeRecursiveGetOperationCompleted Is Nothing) Then
                Me.TreeRecursiveGetOperationCompleted = AddressOf Me.OnTreeRecursiveGetOperationCompleted
            End If
            Me.InvokeAsync("TreeRecursiveGet", New Object() {SessionID, pQueryItem, pTreeRecursiveList, DepthLimit}, Me.TreeRecursiveGetOperationCompleted, userState)
        End Sub

        Private Sub OnTreeRecursiveGetOperationCompleted(ByVal arg As Object)
            ' With no handler, both returned objects and any error are discarded.
            If (Not (Me.TreeRecursiveGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeRecursiveGetCompleted(Me, New TreeRecursiveGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageTransKeysGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LanguageTransKeysGet(ByVal SessionID As String, ByRef pTransList As csDtoTranslateList) As Boolean
            ' The result is a Boolean, not a feedback list. Index 1 is the translate list.
            Dim results() As Object = Me.Invoke("LanguageTransKeysGet", New Object() {SessionID, pTransList})
            pTransList = CType(results(1),csDtoTranslateList)
            ' CType(Nothing, Boolean) gives False, so a missing return value reads as False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginLanguageTransKeysGet(ByVal SessionID As String, ByVal pTransList As csDtoTranslateList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' pTransList is sent as input only. The filled list is read back through
            ' EndLanguageTransKeysGet.
            Return Me.BeginInvoke("LanguageTransKeysGet", New Object() {SessionID, pTransList}, callback, asyncState)
        End Function
        
        Public Function EndLanguageTransKeysGet(ByVal asyncResult As System.IAsyncResult, ByRef pTransList As csDtoTranslateList) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pTransList = CType(results(1),csDtoTranslateList)
            ' As in the blocking form, a missing value reads as False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub LanguageTransKeysGetAsync(ByVal SessionID As String, ByVal pTransList As csDtoTranslateList)
            ' Passes Nothing as userState.
            Me.LanguageTransKeysGetAsync(SessionID, pTransList, Nothing)
        End Sub
        
        Public Overloads Sub LanguageTransKeysGetAsync(ByVal SessionID As String, ByVal pTransList As csDtoTranslateList, ByVal userState As Object)
            ' Created once and reused for every LanguageTransKeysGet async call.
            If (Me.LanguageTransKeysGetOperationCompleted Is Nothing) Then
                Me.LanguageTransKeysGetOperationCompleted = AddressOf Me.OnLanguageTransKeysGetOperationCompleted
            End If
            Me.InvokeAsync("LanguageTransKeysGet", New Object() {SessionID, pTransList}, Me.LanguageTransKeysGetOperationCompleted, userState)
        End Sub

        Private Sub OnLanguageTransKeysGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.LanguageTransKeysGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LanguageTransKeysGetCompleted(Me, New LanguageTransKeysGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageTransMes", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LanguageTransMes(ByVal SessionID As String, ByRef LanguageKey As String) As String
            ' LanguageKey goes out as input and comes back as results(1). The message text is
            ' results(0).
            Dim results() As Object = Me.Invoke("LanguageTransMes", New Object() {SessionID, LanguageKey})
            ' The caller's key is overwritten by whatever the server returns. It may be Nothing if
            ' the reply omits the element.
            LanguageKey = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        Public Function BeginLanguageTransMes(ByVal SessionID As String, ByVal LanguageKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' LanguageKey is ByVal here. The returned key comes from EndLanguageTransMes.
            Return Me.BeginInvoke("LanguageTransMes", New Object() {SessionID, LanguageKey}, callback, asyncState)
        End Function
        
        Public Function EndLanguageTransMes(ByVal asyncResult As System.IAsyncResult, ByRef LanguageKey As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The key is at index 1 and the message at index 0, as in LanguageTransMes.
            LanguageKey = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub LanguageTransMesAsync(ByVal SessionID As String, ByVal LanguageKey As String)
            ' Passes Nothing as userState. The returned key is available only through the
            ' completed event.
            Me.LanguageTransMesAsync(SessionID, LanguageKey, Nothing)
        End Sub
        
        Public Overloads Sub LanguageTransMesAsync(ByVal SessionID As String, ByVal LanguageKey As String, ByVal userState As Object)
            ' Created once and reused for every LanguageTransMes async call.
            If (Me.LanguageTransMesOperationCompleted Is Nothing) Then
                Me.LanguageTransMesOperationCompleted = AddressOf Me.OnLanguageTransMesOperationCompleted
            End If
            Me.InvokeAsync("LanguageTransMes", New Object() {SessionID, LanguageKey}, Me.LanguageTransMesOperationCompleted, userState)
        End Sub

        Private Sub OnLanguageTransMesOperationCompleted(ByVal arg As Object)
            If (Not (Me.LanguageTransMesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LanguageTransMesCompleted(Me, New LanguageTransMesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LanguageListGet(ByVal SessionID As String) As csDtoLanguageList
            ' There is no ByRef parameter, so only index 0 is used.
            Dim results() As Object = Me.Invoke("LanguageListGet", New Object() {SessionID})
            Return CType(results(0),csDtoLanguageList)
        End Function
        
        Public Function BeginLanguageListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LanguageListGet", New Object() {SessionID}, callback, asyncState)
        End Function
        
        Public Function EndLanguageListGet(ByVal asyncResult As System.IAsyncResult) As csDtoLanguageList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' There are no ByRef parameters, so only the return value at index 0 is read.
            Return CType(results(0),csDtoLanguageList)
        End Function
        
        Public Overloads Sub LanguageListGetAsync(ByVal SessionID As String)
            ' Passes Nothing as userState.
            Me.LanguageListGetAsync(SessionID, Nothing)
        End Sub
        
        Public Overloads Sub LanguageListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            ' Created once and reused for every LanguageListGet async call.
            If (Me.LanguageListGetOperationCompleted Is Nothing) Then
                Me.LanguageListGetOperationCompleted = AddressOf Me.OnLanguageListGetOperationCompleted
            End If
            Me.InvokeAsync("LanguageListGet", New Object() {SessionID}, Me.LanguageListGetOperationCompleted, userState)
        End Sub

        Private Sub OnLanguageListGetOperationCompleted(ByVal arg As Object)
            ' With no handler, the returned language list is discarded.
            If (Not (Me.LanguageListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LanguageListGetCompleted(Me, New LanguageListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub LanguageSet(ByVal SessionID As String, ByVal Language As LS_LANGUAGE)
            ' There is no return value, but Invoke still waits for the response. A server fault is
            ' raised as SoapException, and the empty result array is ignored.
            Me.Invoke("LanguageSet", New Object() {SessionID, Language})
        End Sub
        
        Public Function BeginLanguageSet(ByVal SessionID As String, ByVal Language As LS_LANGUAGE, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The language is sent as a LS_LANGUAGE value. It is serialized by its XML enumeration
            ' name, not its number.
            Return Me.BeginInvoke("LanguageSet", New Object() {SessionID, Language}, callback, asyncState)
        End Function
        
        Public Sub EndLanguageSet(ByVal asyncResult As System.IAsyncResult)
            ' EndInvoke is called only to finish the call and surface its failure. There is
            ' nothing to return.
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub LanguageSetAsync(ByVal SessionID As String, ByVal Language As LS_LANGUAGE)
            ' Passes Nothing as userState. Completion can only be matched through any event raised
            ' for it.
            Me.LanguageSetAsync(SessionID, Language, Nothing)
        End Sub
        
    End Class

End Namespace
