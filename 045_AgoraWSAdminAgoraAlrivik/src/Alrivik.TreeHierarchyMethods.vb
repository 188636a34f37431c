' Client proxy methods that forward tree-hierarchy and query operations to a SOAP web service,
' each request carrying a session identifier as its first argument. Each operation comes in up to
' three calling styles that share one SOAP action name: a blocking call through Invoke, a
' Begin/End pair over IAsyncResult, and an event-based ...Async method that finishes by raising a
' ...Completed event. For the blocking and End calls, element 0 of the returned object array is
' the operation's return value, and later elements hold the server's values for ByRef parameters,
' which are written back to the caller's variables in argument order. The event-based style
' creates one completion delegate per operation on first use, keeps it in a field and reuses it,
' so concurrent calls of the same operation can be told apart only by their userState.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Namespace Agora.Alrivik


Partial Public Class Alrivik
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    '''<remarks/>
    Public Function EndTreeHierarchyFind(ByVal asyncResult As System.IAsyncResult) As csDtoTreeHierarchyItem
        ' EndInvoke blocks until the operation begun on this proxy finishes, and it rethrows any
        ' fault that operation raised, so asyncResult must be the IAsyncResult returned when the
        ' find was started.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Element 0 is the found item; this operation has no ByRef parameters, so no other element
        ' is read, and a Nothing element stays Nothing after the cast.
        Return CType(results(0),csDtoTreeHierarchyItem)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyFindAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer)
        ' With Nothing as userState, the completion event's UserState is Nothing, so a caller
        ' running several finds at once cannot match completions to requests through it.
        Me.TreeHierarchyFindAsync(SessionID, Category, NodeID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyFindAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer, ByVal userState As Object)
        ' The delegate is built only on the first async call and then kept in the field, so every
        ' later call passes the same instance instead of allocating a new one.
        If (Me.TreeHierarchyFindOperationCompleted Is Nothing) Then
            Me.TreeHierarchyFindOperationCompleted = AddressOf Me.OnTreeHierarchyFindOperationCompleted
        End If
        ' InvokeAsync returns at once; the cached delegate runs when the response arrives and
        ' receives InvokeCompletedEventArgs holding results, error, cancellation flag and
        ' userState.
        Me.InvokeAsync("TreeHierarchyFind", New Object() {SessionID, Category, NodeID}, Me.TreeHierarchyFindOperationCompleted, userState)
    End Sub
    
    Private Sub OnTreeHierarchyFindOperationCompleted(ByVal arg As Object)
        ' Tests the event's hidden backing field, which VB names after the event with an Event
        ' suffix, so that the cast and the new event-args object are skipped when nobody has
        ' subscribed.
        If (Not (Me.TreeHierarchyFindCompletedEvent) Is Nothing) Then
            ' The cast relies on InvokeAsync handing its callback an InvokeCompletedEventArgs.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The whole Results array is forwarded even when Error is set or Cancelled is true, so
            ' handlers should check those before reading a result.
            RaiseEvent TreeHierarchyFindCompleted(Me, New TreeHierarchyFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyFindSiblings", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TreeHierarchyFindSiblings(ByVal SessionID As String, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
        ' Invoke sends the request and blocks for the response; Category and ParentID are sent as
        ' inputs and, being ByRef, are also read back from the response.
        Dim results() As Object = Me.Invoke("TreeHierarchyFindSiblings", New Object() {SessionID, Category, ParentID})
        ' Elements 1 and 2 follow the ByRef parameter order. For example, calling with Category 3
        ' and ParentID 7 sends {SessionID, 3, 7}; if the response carries 3 and 12, the caller's
        ' variables end as 3 and 12, replacing what was passed.
        Category = CType(results(1),Integer)
        ParentID = CType(results(2),Integer)
        ' Element 0 holds the sibling list; the ByRef values are already written back before it is
        ' returned.
        Return CType(results(0),csDtoTreeHierarchyList)
    End Function
    
    '''<remarks/>
    Public Function BeginTreeHierarchyFindSiblings(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Category and ParentID are taken by value here, so the server's values for them can be
        ' obtained only through the ByRef arguments of EndTreeHierarchyFindSiblings.
        Return Me.BeginInvoke("TreeHierarchyFindSiblings", New Object() {SessionID, Category, ParentID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTreeHierarchyFindSiblings(ByVal asyncResult As System.IAsyncResult, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
        ' Must receive the IAsyncResult from BeginTreeHierarchyFindSiblings on this proxy; it
        ' blocks while the call is still running and rethrows its fault.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Same layout as the blocking call: element 0 the list, 1 Category, 2 ParentID.
        Category = CType(results(1),Integer)
        ParentID = CType(results(2),Integer)
        Return CType(results(0),csDtoTreeHierarchyList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyFindSiblingsAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer)
        ' Forwards Nothing as userState, so the completion event cannot say which of several
        ' pending calls finished.
        Me.TreeHierarchyFindSiblingsAsync(SessionID, Category, ParentID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyFindSiblingsAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal userState As Object)
        ' Lazily creates and caches the completion delegate, as the other event-based methods do.
        If (Me.TreeHierarchyFindSiblingsOperationCompleted Is Nothing) Then
            Me.TreeHierarchyFindSiblingsOperationCompleted = AddressOf Me.OnTreeHierarchyFindSiblingsOperationCompleted
        End If
        ' Category and ParentID are sent by value; their returned values reach subscribers only
        ' inside the Results array carried by the completion event args.
        Me.InvokeAsync("TreeHierarchyFindSiblings", New Object() {SessionID, Category, ParentID}, Me.TreeHierarchyFindSiblingsOperationCompleted, userState)
    End Sub
    
    Private Sub OnTreeHierarchyFindSiblingsOperationCompleted(ByVal arg As Object)
        ' Skips building event args when the event has no subscribers.
        If (Not (Me.TreeHierarchyFindSiblingsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results is passed whole, so the list and both returned integers stay in the same 0,
            ' 1, 2 order for the event-args class.
            RaiseEvent TreeHierarchyFindSiblingsCompleted(Me, New TreeHierarchyFindSiblingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyFindChildren", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TreeHierarchyFindChildren(ByVal SessionID As String, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
        ' Same shape as TreeHierarchyFindSiblings under another SOAP action; ParentID is sent and
        ' then overwritten from element 2.
        Dim results() As Object = Me.Invoke("TreeHierarchyFindChildren", New Object() {SessionID, Category, ParentID})
        ' Category and ParentID take the values the server returned, which may differ from those
        ' passed in.
        Category = CType(results(1),Integer)
        ParentID = CType(results(2),Integer)
        Return CType(results(0),csDtoTreeHierarchyList)
    End Function
    
    '''<remarks/>
    Public Function BeginTreeHierarchyFindChildren(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Values are passed by value, so the returned Category and ParentID surface only through
        ' EndTreeHierarchyFindChildren.
        Return Me.BeginInvoke("TreeHierarchyFindChildren", New Object() {SessionID, Category, ParentID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTreeHierarchyFindChildren(ByVal asyncResult As System.IAsyncResult, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
        ' Blocks until the children call completes and rethrows its fault; asyncResult must come
        ' from BeginTreeHierarchyFindChildren on this proxy.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Element order matches the blocking call: list, then Category, then ParentID.
        Category = CType(results(1),Integer)
        ParentID = CType(results(2),Integer)
        Return CType(results(0),csDtoTreeHierarchyList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyFindChildrenAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer)
        ' Overload that passes Nothing as userState.
        Me.TreeHierarchyFindChildrenAsync(SessionID, Category, ParentID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyFindChildrenAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal userState As Object)
        ' The completion delegate is allocated once and reused on every later call.
        If (Me.TreeHierarchyFindChildrenOperationCompleted Is Nothing) Then
            Me.TreeHierarchyFindChildrenOperationCompleted = AddressOf Me.OnTreeHierarchyFindChildrenOperationCompleted
        End If
        ' Returns immediately; completion is reported through TreeHierarchyFindChildrenCompleted.
        Me.InvokeAsync("TreeHierarchyFindChildren", New Object() {SessionID, Category, ParentID}, Me.TreeHierarchyFindChildrenOperationCompleted, userState)
    End Sub
    
    Private Sub OnTreeHierarchyFindChildrenOperationCompleted(ByVal arg As Object)
        ' No event args are built when no handler is attached.
        If (Not (Me.TreeHierarchyFindChildrenCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Error and Cancelled are copied into the event args alongside the results.
            RaiseEvent TreeHierarchyFindChildrenCompleted(Me, New TreeHierarchyFindChildrenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TreeHierarchyDelete(ByVal SessionID As String, ByRef List As csDtoTreeHierarchyList) As Boolean
        ' The list is sent as input and the caller's variable is then replaced by the list
        ' deserialized from element 1, so afterwards it refers to a new object rather than the one
        ' passed in.
        Dim results() As Object = Me.Invoke("TreeHierarchyDelete", New Object() {SessionID, List})
        List = CType(results(1),csDtoTreeHierarchyList)
        ' Element 0 is the Boolean outcome; CType turns a Nothing element into False.
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginTreeHierarchyDelete(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The list is taken by value, so the server's returned list is available only through
        ' EndTreeHierarchyDelete.
        Return Me.BeginInvoke("TreeHierarchyDelete", New Object() {SessionID, List}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTreeHierarchyDelete(ByVal asyncResult As System.IAsyncResult, ByRef List As csDtoTreeHierarchyList) As Boolean
        ' Blocks until the delete finishes, rethrows its fault, and reads the same two elements as
        ' the blocking call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Replaces the caller's list reference with the deserialized list from element 1.
        List = CType(results(1),csDtoTreeHierarchyList)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyDeleteAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList)
        ' Overload that passes Nothing as userState.
        Me.TreeHierarchyDeleteAsync(SessionID, List, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyDeleteAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal userState As Object)
        ' Creates the completion delegate once and keeps it for later calls.
        If (Me.TreeHierarchyDeleteOperationCompleted Is Nothing) Then
            Me.TreeHierarchyDeleteOperationCompleted = AddressOf Me.OnTreeHierarchyDeleteOperationCompleted
        End If
        ' The list sent here is a snapshot taken at serialization; the returned list is available
        ' only in the completion event's results.
        Me.InvokeAsync("TreeHierarchyDelete", New Object() {SessionID, List}, Me.TreeHierarchyDeleteOperationCompleted, userState)
    End Sub
    
    Private Sub OnTreeHierarchyDeleteOperationCompleted(ByVal arg As Object)
        ' Avoids work when no handler is subscribed.
        If (Not (Me.TreeHierarchyDeleteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Raised with results, error and cancellation state unchanged from
            ' InvokeCompletedEventArgs.
            RaiseEvent TreeHierarchyDeleteCompleted(Me, New TreeHierarchyDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyDeleteAll", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TreeHierarchyDeleteAll(ByVal SessionID As String, ByVal Category As Integer) As Boolean
        ' Only Category is sent with the session and there are no ByRef parameters, so only the
        ' Boolean in element 0 is read.
        Dim results() As Object = Me.Invoke("TreeHierarchyDeleteAll", New Object() {SessionID, Category})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginTreeHierarchyDeleteAll(ByVal SessionID As String, ByVal Category As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The IAsyncResult returned here is the one EndTreeHierarchyDeleteAll must receive.
        Return Me.BeginInvoke("TreeHierarchyDeleteAll", New Object() {SessionID, Category}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTreeHierarchyDeleteAll(ByVal asyncResult As System.IAsyncResult) As Boolean
        ' Blocks until completion and rethrows any fault; element 0 is the only result.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyDeleteAllAsync(ByVal SessionID As String, ByVal Category As Integer)
        ' Overload that passes Nothing as userState.
        Me.TreeHierarchyDeleteAllAsync(SessionID, Category, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyDeleteAllAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal userState As Object)
        ' Delegate cached on first use.
        If (Me.TreeHierarchyDeleteAllOperationCompleted Is Nothing) Then
            Me.TreeHierarchyDeleteAllOperationCompleted = AddressOf Me.OnTreeHierarchyDeleteAllOperationCompleted
        End If
        ' Returns immediately; the outcome arrives through TreeHierarchyDeleteAllCompleted.
        Me.InvokeAsync("TreeHierarchyDeleteAll", New Object() {SessionID, Category}, Me.TreeHierarchyDeleteAllOperationCompleted, userState)
    End Sub
    
    Private Sub OnTreeHierarchyDeleteAllOperationCompleted(ByVal arg As Object)
        ' Skips the cast and allocation when no handler is attached.
        If (Not (Me.TreeHierarchyDeleteAllCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The Boolean stays in element 0 of the forwarded Results array.
            RaiseEvent TreeHierarchyDeleteAllCompleted(Me, New TreeHierarchyDeleteAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyAdd", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TreeHierarchyAdd(ByVal SessionID As String, ByRef List As csDtoTreeHierarchyList) As Boolean
        ' Same request and response layout as TreeHierarchyDelete: the list goes out, and element
        ' 1 replaces the caller's reference while element 0 gives the Boolean.
        Dim results() As Object = Me.Invoke("TreeHierarchyAdd", New Object() {SessionID, List})
        ' The caller gets the list as the server sent it back, which may differ from what was
        ' sent.
        List = CType(results(1),csDtoTreeHierarchyList)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginTreeHierarchyAdd(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The list is passed by value, so the returned list comes back only through
        ' EndTreeHierarchyAdd.
        Return Me.BeginInvoke("TreeHierarchyAdd", New Object() {SessionID, List}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTreeHierarchyAdd(ByVal asyncResult As System.IAsyncResult, ByRef List As csDtoTreeHierarchyList) As Boolean
        ' Blocks until the add finishes and rethrows its fault; asyncResult must come from
        ' BeginTreeHierarchyAdd on this proxy.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Element 1 replaces the caller's list, as in the blocking call.
        List = CType(results(1),csDtoTreeHierarchyList)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyAddAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList)
        ' Overload that passes Nothing as userState.
        Me.TreeHierarchyAddAsync(SessionID, List, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyAddAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal userState As Object)
        ' Completion delegate cached on first use.
        If (Me.TreeHierarchyAddOperationCompleted Is Nothing) Then
            Me.TreeHierarchyAddOperationCompleted = AddressOf Me.OnTreeHierarchyAddOperationCompleted
        End If
        ' Returns immediately; completion is reported through TreeHierarchyAddCompleted.
        Me.InvokeAsync("TreeHierarchyAdd", New Object() {SessionID, List}, Me.TreeHierarchyAddOperationCompleted, userState)
    End Sub
    
    Private Sub OnTreeHierarchyAddOperationCompleted(ByVal arg As Object)
        ' No event args are built when no handler is attached.
        If (Not (Me.TreeHierarchyAddCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Error and Cancelled are passed through, so handlers should check them before reading
            ' results.
            RaiseEvent TreeHierarchyAddCompleted(Me, New TreeHierarchyAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function TreeHierarchyUpdate(ByVal SessionID As String, ByRef List As csDtoTreeHierarchyList) As Boolean
        ' Same layout as TreeHierarchyAdd and TreeHierarchyDelete: the list is sent, replaced from
        ' element 1, and the Boolean comes from element 0.
        Dim results() As Object = Me.Invoke("TreeHierarchyUpdate", New Object() {SessionID, List})
        ' After this line the caller holds the list the server returned, not the object passed in.
        List = CType(results(1),csDtoTreeHierarchyList)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginTreeHierarchyUpdate(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The list is passed by value; the returned list comes back only through
        ' EndTreeHierarchyUpdate.
        Return Me.BeginInvoke("TreeHierarchyUpdate", New Object() {SessionID, List}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndTreeHierarchyUpdate(ByVal asyncResult As System.IAsyncResult, ByRef List As csDtoTreeHierarchyList) As Boolean
        ' Blocks until completion and rethrows any fault raised by the update.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Element 1 replaces the caller's list, matching the blocking call.
        List = CType(results(1),csDtoTreeHierarchyList)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyUpdateAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList)
        ' Overload that passes Nothing as userState.
        Me.TreeHierarchyUpdateAsync(SessionID, List, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub TreeHierarchyUpdateAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal userState As Object)
        ' Completion delegate cached on first use.
        If (Me.TreeHierarchyUpdateOperationCompleted Is Nothing) Then
            Me.TreeHierarchyUpdateOperationCompleted = AddressOf Me.OnTreeHierarchyUpdateOperationCompleted
        End If
        ' Returns immediately; the result comes through TreeHierarchyUpdateCompleted.
        Me.InvokeAsync("TreeHierarchyUpdate", New Object() {SessionID, List}, Me.TreeHierarchyUpdateOperationCompleted, userState)
    End Sub
    
    Private Sub OnTreeHierarchyUpdateOperationCompleted(ByVal arg As Object)
        ' Skips building event args when there is no handler.
        If (Not (Me.TreeHierarchyUpdateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Forwards results, error, cancellation and userState unchanged.
            RaiseEvent TreeHierarchyUpdateCompleted(Me, New TreeHierarchyUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecute", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryExecute(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
        ' pRecordSet is serialized into the request as well as read back, so whatever record set
        ' the caller passes is also sent; element 0 becomes the feedback list and element 1
        ' replaces the caller's record set.
        Dim results() As Object = Me.Invoke("QueryExecute", New Object() {SessionID, Query, pRecordSet})
        ' Replaces the caller's record set reference with the one deserialized from the response.
        pRecordSet = CType(results(1),csDtoRecordSet)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Function BeginQueryExecute(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal pRecordSet As csDtoRecordSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The record set is passed by value, so the returned one is available only through
        ' EndQueryExecute.
        Return Me.BeginInvoke("QueryExecute", New Object() {SessionID, Query, pRecordSet}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndQueryExecute(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
        ' Blocks until the query call completes and rethrows its fault; asyncResult must come from
        ' BeginQueryExecute on this proxy.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Element 1 is the record set and element 0 the feedback list, as in the blocking call.
        pRecordSet = CType(results(1),csDtoRecordSet)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub QueryExecuteAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal pRecordSet As csDtoRecordSet)
        ' Overload that passes Nothing as userState.
        Me.QueryExecuteAsync(SessionID, Query, pRecordSet, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub QueryExecuteAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal pRecordSet As csDtoRecordSet, ByVal userState As Object)
        ' Completion delegate cached on first use.
        If (Me.QueryExecuteOperationCompleted Is Nothing) Then
            Me.QueryExecuteOperationCompleted = AddressOf Me.OnQueryExecuteOperationCompleted
        End If
        ' Returns immediately; the feedback list and record set arrive in the completion event's
        ' results.
        Me.InvokeAsync("QueryExecute", New Object() {SessionID, Query, pRecordSet}, Me.QueryExecuteOperationCompleted, userState)
    End Sub
    
    Private Sub OnQueryExecuteOperationCompleted(ByVal arg As Object)
        ' No event args are built when no handler is attached.
        If (Not (Me.QueryExecuteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The Results array keeps the feedback list at 0 and the record set at 1.
            RaiseEvent QueryExecuteCompleted(Me, New QueryExecuteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteSQL", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryExecuteSQL(ByVal SessionID As String, ByVal SQLstatement As String, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
        ' Same layout as QueryExecute, with the statement text sent in place of a query item; the
        ' record set is both sent and replaced from element 1.
        Dim results() As Object = Me.Invoke("QueryExecuteSQL", New Object() {SessionID, SQLstatement, pRecordSet})
        pRecordSet = CType(results(1),csDtoRecordSet)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Function BeginQueryExecuteSQL(ByVal SessionID As String, ByVal SQLstatement As String, ByVal pRecordSet As csDtoRecordSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The record set is passed by value; the returned one surfaces only through
        ' EndQueryExecuteSQL.
        Return Me.BeginInvoke("QueryExecuteSQL", New Object() {SessionID, SQLstatement, pRecordSet}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndQueryExecuteSQL(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
        ' Blocks until completion and rethrows any fault raised by the statement call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Element 1 replaces the caller's record set and element 0 is returned as feedback.
        pRecordSet = CType(results(1),csDtoRecordSet)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub QueryExecuteSQLAsync(ByVal SessionID As String, ByVal SQLstatement As String, ByVal pRecordSet As csDtoRecordSet)
        ' Overload that passes Nothing as userState.
        Me.QueryExecuteSQLAsync(SessionID, SQLstatement, pRecordSet, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub QueryExecuteSQLAsync(ByVal SessionID As String, ByVal SQLstatement As String, ByVal pRecordSet As csDtoRecordSet, ByVal userState As Object)
        ' Completion delegate cached on first use.
        If (Me.QueryExecuteSQLOperationCompleted Is Nothing) Then
            Me.QueryExecuteSQLOperationCompleted = AddressOf Me.OnQueryExecuteSQLOperationCompleted
        End If
        ' Returns immediately; completion is reported through QueryExecuteSQLCompleted.
        Me.InvokeAsync("QueryExecuteSQL", New Object() {SessionID, SQLstatement, pRecordSet}, Me.QueryExecuteSQLOperationCompleted, userState)
    End Sub
    
    Private Sub OnQueryExecuteSQLOperationCompleted(ByVal arg As Object)
        ' Skips the cast and allocation when nobody has subscribed.
        If (Not (Me.QueryExecuteSQLCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Error and Cancelled are forwarded, so handlers should check them before reading
            ' results.
            RaiseEvent QueryExecuteSQLCompleted(Me, New QueryExecuteSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryPageGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function QueryPageGet(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByRef pRecordSet As csDtoRecordSet, ByRef PageWasReady As Boolean) As csDtoQueryFeedBackList
        ' Five values are sent, including the current pRecordSet and PageWasReady; the response
        ' gives the feedback list in element 0, the record set in 1 and the flag in 2.
        Dim results() As Object = Me.Invoke("QueryPageGet", New Object() {SessionID, Handle, PageNo, pRecordSet, PageWasReady})
        pRecordSet = CType(results(1),csDtoRecordSet)
        ' The flag is overwritten by the server's value. For example, with PageNo 2 and
        ' PageWasReady passed as False, the caller's variable afterwards holds whatever element 2
        ' contains, False or True.
        PageWasReady = CType(results(2),Boolean)
        Return CType(results(0),csDtoQueryFeedBackList)
    End Function
    
    '''<remarks/>
    Public Function BeginQueryPageGet(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByVal pRecordSet As csDtoRecordSet, ByVal PageWasReady As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' pRecordSet and PageWasReady are passed by value here, so their returned values come back
        ' only in the results read through EndInvoke for this call.
        Return Me.BeginInvoke("QueryPageGet", New Object() {SessionID, Handle, PageNo, pRecordSet, PageWasReady}, callback, asyncState)
    End Function
    
End Class
End Namespace
