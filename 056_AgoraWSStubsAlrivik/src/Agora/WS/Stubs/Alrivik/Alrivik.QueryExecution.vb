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
        Public Overloads Sub TreeHierarchyDeleteAllAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal userState As Object)
            ' The delegate is created once and cached, so later calls reuse it. It is posted
            ' through the synchronization context captured when InvokeAsync is called, so under a
            ' UI context the completion event is raised on the UI thread.
            If (Me.TreeHierarchyDeleteAllOperationCompleted Is Nothing) Then
                Me.TreeHierarchyDeleteAllOperationCompleted = AddressOf Me.OnTreeHierarchyDeleteAllOperationCompleted
            End If
            ' The operation name must equal the name of an attributed method on this class. The
            ' base class takes the SOAP action, namespaces and parameter shape from that method's
            ' attribute.
            Me.InvokeAsync("TreeHierarchyDeleteAll", New Object() {SessionID, Category}, Me.TreeHierarchyDeleteAllOperationCompleted, userState)
        End Sub
        
        Private Sub OnTreeHierarchyDeleteAllOperationCompleted(ByVal arg As Object)
            ' The event's hidden backing field is Nothing while no handler is attached. In that
            ' case the outcome of the call, including any error, is dropped without notice.
            If (Not (Me.TreeHierarchyDeleteAllCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are passed on without being read. A failed or
                ' cancelled call therefore reaches the handler instead of throwing here.
                RaiseEvent TreeHierarchyDeleteAllCompleted(Me, New TreeHierarchyDeleteAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyAdd", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyAdd(ByVal SessionID As String, ByRef List As csDtoTreeHierarchyList) As Boolean
            ' This blocks the calling thread until the response arrives or the proxy's Timeout
            ' passes. A SOAP fault from the service is thrown here as an exception, and no value
            ' is assigned to List.
            Dim results() As Object = Me.Invoke("TreeHierarchyAdd", New Object() {SessionID, List})
            ' List is replaced by the object deserialized from the response. The caller's variable
            ' then points to a new instance, and the one it held before is left unchanged by the
            ' service.
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginTreeHierarchyAdd(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' List is taken ByVal here. The list as the service returns it is available only
            ' through EndTreeHierarchyAdd.
            Return Me.BeginInvoke("TreeHierarchyAdd", New Object() {SessionID, List}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndTreeHierarchyAdd(ByVal asyncResult As System.IAsyncResult, ByRef List As csDtoTreeHierarchyList) As Boolean
            ' EndInvoke waits if the call has not finished yet. It also rethrows any failure from
            ' the background call, before List is touched.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyAddAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList)
            ' Nothing is passed as userState, so the handler cannot use UserState to tell
            ' overlapping calls of this operation apart.
            Me.TreeHierarchyAddAsync(SessionID, List, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyAddAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal userState As Object)
            If (Me.TreeHierarchyAddOperationCompleted Is Nothing) Then
                Me.TreeHierarchyAddOperationCompleted = AddressOf Me.OnTreeHierarchyAddOperationCompleted
            End If
            ' userState comes back unchanged in the event args. It is also the token CancelAsync
            ' uses to cancel this particular call.
            Me.InvokeAsync("TreeHierarchyAdd", New Object() {SessionID, List}, Me.TreeHierarchyAddOperationCompleted, userState)
        End Sub
        
        Private Sub OnTreeHierarchyAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyAddCompleted(Me, New TreeHierarchyAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyUpdate(ByVal SessionID As String, ByRef List As csDtoTreeHierarchyList) As Boolean
            Dim results() As Object = Me.Invoke("TreeHierarchyUpdate", New Object() {SessionID, List})
            ' As with the add call, the service's version of the list replaces the caller's
            ' reference after the call returns.
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginTreeHierarchyUpdate(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Only the request is started here. The returned list and the result flag come from
            ' EndTreeHierarchyUpdate.
            Return Me.BeginInvoke("TreeHierarchyUpdate", New Object() {SessionID, List}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndTreeHierarchyUpdate(ByVal asyncResult As System.IAsyncResult, ByRef List As csDtoTreeHierarchyList) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyUpdateAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList)
            Me.TreeHierarchyUpdateAsync(SessionID, List, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TreeHierarchyUpdateAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal userState As Object)
            If (Me.TreeHierarchyUpdateOperationCompleted Is Nothing) Then
                Me.TreeHierarchyUpdateOperationCompleted = AddressOf Me.OnTreeHierarchyUpdateOperationCompleted
            End If
            ' The arguments are copied into the request array at this point. Changes to List after
            ' this call are not sent.
            Me.InvokeAsync("TreeHierarchyUpdate", New Object() {SessionID, List}, Me.TreeHierarchyUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnTreeHierarchyUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyUpdateCompleted(Me, New TreeHierarchyUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecute", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryExecute(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            ' pRecordSet is sent in the request as well as replaced from the response. Any content
            ' it holds adds to the message.
            Dim results() As Object = Me.Invoke("QueryExecute", New Object() {SessionID, Query, pRecordSet})
            ' Index 1 is the only ByRef parameter; the feedback list at index 0 is the return
            ' value.
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryExecute(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal pRecordSet As csDtoRecordSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The record set produced by the service is not written back here. Read it through
            ' EndQueryExecute.
            Return Me.BeginInvoke("QueryExecute", New Object() {SessionID, Query, pRecordSet}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryExecute(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryExecuteAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal pRecordSet As csDtoRecordSet)
            Me.QueryExecuteAsync(SessionID, Query, pRecordSet, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryExecuteAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal pRecordSet As csDtoRecordSet, ByVal userState As Object)
            If (Me.QueryExecuteOperationCompleted Is Nothing) Then
                Me.QueryExecuteOperationCompleted = AddressOf Me.OnQueryExecuteOperationCompleted
            End If
            ' The record set the service returns ends up in the event args results, not in the
            ' pRecordSet argument passed here.
            Me.InvokeAsync("QueryExecute", New Object() {SessionID, Query, pRecordSet}, Me.QueryExecuteOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryExecuteOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryExecuteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryExecuteCompleted(Me, New QueryExecuteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteBatch", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryExecuteBatch(ByVal SessionID As String, ByVal QueryList As csDtoQueryList) As csDtoRecordSetList
            ' With no ByRef parameters, the response array carries only the return value at index
            ' 0.
            Dim results() As Object = Me.Invoke("QueryExecuteBatch", New Object() {SessionID, QueryList})
            Return CType(results(0),csDtoRecordSetList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryExecuteBatch(ByVal SessionID As String, ByVal QueryList As csDtoQueryList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryExecuteBatch", New Object() {SessionID, QueryList}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryExecuteBatch(ByVal asyncResult As System.IAsyncResult) As csDtoRecordSetList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Failures of the background call are rethrown by EndInvoke before this cast runs.
            Return CType(results(0),csDtoRecordSetList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryExecuteBatchAsync(ByVal SessionID As String, ByVal QueryList As csDtoQueryList)
            Me.QueryExecuteBatchAsync(SessionID, QueryList, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryExecuteBatchAsync(ByVal SessionID As String, ByVal QueryList As csDtoQueryList, ByVal userState As Object)
            If (Me.QueryExecuteBatchOperationCompleted Is Nothing) Then
                Me.QueryExecuteBatchOperationCompleted = AddressOf Me.OnQueryExecuteBatchOperationCompleted
            End If
            ' A batch goes out as a single request, and one completion event follows for the whole
            ' batch.
            Me.InvokeAsync("QueryExecuteBatch", New Object() {SessionID, QueryList}, Me.QueryExecuteBatchOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryExecuteBatchOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryExecuteBatchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryExecuteBatchCompleted(Me, New QueryExecuteBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteSQL", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryExecuteSQL(ByVal SessionID As String, ByVal SQLstatement As String, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            ' The SQL text is sent as given. This proxy does not check or alter it.
            Dim results() As Object = Me.Invoke("QueryExecuteSQL", New Object() {SessionID, SQLstatement, pRecordSet})
            ' The record set returned by the service replaces the caller's variable. Index 0 holds
            ' the feedback list.
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryExecuteSQL(ByVal SessionID As String, ByVal SQLstatement As String, ByVal pRecordSet As csDtoRecordSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryExecuteSQL", New Object() {SessionID, SQLstatement, pRecordSet}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryExecuteSQL(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryExecuteSQLAsync(ByVal SessionID As String, ByVal SQLstatement As String, ByVal pRecordSet As csDtoRecordSet)
            Me.QueryExecuteSQLAsync(SessionID, SQLstatement, pRecordSet, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryExecuteSQLAsync(ByVal SessionID As String, ByVal SQLstatement As String, ByVal pRecordSet As csDtoRecordSet, ByVal userState As Object)
            If (Me.QueryExecuteSQLOperationCompleted Is Nothing) Then
                Me.QueryExecuteSQLOperationCompleted = AddressOf Me.OnQueryExecuteSQLOperationCompleted
            End If
            ' Because a single cached delegate serves all calls of this operation, the handler
            ' separates concurrent SQL calls only by userState.
            Me.InvokeAsync("QueryExecuteSQL", New Object() {SessionID, SQLstatement, pRecordSet}, Me.QueryExecuteSQLOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryExecuteSQLOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryExecuteSQLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryExecuteSQLCompleted(Me, New QueryExecuteSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteSQLBatch", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryExecuteSQLBatch(ByVal SessionID As String, ByRef QuerySqlList As csDtoQuerySqlList) As csDtoRecordSetList
            ' The query list is sent in full and may come back changed. It is read from index 1
            ' after the call.
            Dim results() As Object = Me.Invoke("QueryExecuteSQLBatch", New Object() {SessionID, QuerySqlList})
            ' The caller's list variable is overwritten with the service's copy, so entries the
            ' service changed appear only through the new reference.
            QuerySqlList = CType(results(1),csDtoQuerySqlList)
            Return CType(results(0),csDtoRecordSetList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryExecuteSQLBatch(ByVal SessionID As String, ByVal QuerySqlList As csDtoQuerySqlList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryExecuteSQLBatch", New Object() {SessionID, QuerySqlList}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryExecuteSQLBatch(ByVal asyncResult As System.IAsyncResult, ByRef QuerySqlList As csDtoQuerySqlList) As csDtoRecordSetList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' As with the blocking call, the query list comes back at index 1 and the record set
            ' list at index 0.
            QuerySqlList = CType(results(1),csDtoQuerySqlList)
            Return CType(results(0),csDtoRecordSetList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryExecuteSQLBatchAsync(ByVal SessionID As String, ByVal QuerySqlList As csDtoQuerySqlList)
            Me.QueryExecuteSQLBatchAsync(SessionID, QuerySqlList, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryExecuteSQLBatchAsync(ByVal SessionID As String, ByVal QuerySqlList As csDtoQuerySqlList, ByVal userState As Object)
            If (Me.QueryExecuteSQLBatchOperationCompleted Is Nothing) Then
                Me.QueryExecuteSQLBatchOperationCompleted = AddressOf Me.OnQueryExecuteSQLBatchOperationCompleted
            End If
            ' Changes made by the service to the query list arrive in the event args results. The
            ' object passed in here is not updated.
            Me.InvokeAsync("QueryExecuteSQLBatch", New Object() {SessionID, QuerySqlList}, Me.QueryExecuteSQLBatchOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryExecuteSQLBatchOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryExecuteSQLBatchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryExecuteSQLBatchCompleted(Me, New QueryExecuteSQLBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryLookupSQLGrouping", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryLookupSQLGrouping(ByVal SessionID As String, ByRef pQuerySqlList As csDtoQuerySqlList, ByVal TargetParmTag As String, ByVal Delimiter As String) As csDtoQueryLookupSQLGroupingList
            ' TargetParmTag and Delimiter are sent only. The query list is the one value returned
            ' besides the grouping result.
            Dim results() As Object = Me.Invoke("QueryLookupSQLGrouping", New Object() {SessionID, pQuerySqlList, TargetParmTag, Delimiter})
            ' Index 1 is the query list, because it is the only ByRef parameter. Index 0 is the
            ' grouping list.
            pQuerySqlList = CType(results(1),csDtoQuerySqlList)
            Return CType(results(0),csDtoQueryLookupSQLGroupingList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryLookupSQLGrouping(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal TargetParmTag As String, ByVal Delimiter As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryLookupSQLGrouping", New Object() {SessionID, pQuerySqlList, TargetParmTag, Delimiter}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryLookupSQLGrouping(ByVal asyncResult As System.IAsyncResult, ByRef pQuerySqlList As csDtoQuerySqlList) As csDtoQueryLookupSQLGroupingList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The return value is at index 0 and the query list at index 1, the same layout as the
            ' blocking call.
            pQuerySqlList = CType(results(1),csDtoQuerySqlList)
            Return CType(results(0),csDtoQueryLookupSQLGroupingList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryLookupSQLGroupingAsync(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal TargetParmTag As String, ByVal Delimiter As String)
            Me.QueryLookupSQLGroupingAsync(SessionID, pQuerySqlList, TargetParmTag, Delimiter, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryLookupSQLGroupingAsync(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal TargetParmTag As String, ByVal Delimiter As String, ByVal userState As Object)
            If (Me.QueryLookupSQLGroupingOperationCompleted Is Nothing) Then
                Me.QueryLookupSQLGroupingOperationCompleted = AddressOf Me.OnQueryLookupSQLGroupingOperationCompleted
            End If
            ' The argument order here must match QueryLookupSQLGrouping, so the tag and the
            ' delimiter stay in third and fourth place.
            Me.InvokeAsync("QueryLookupSQLGrouping", New Object() {SessionID, pQuerySqlList, TargetParmTag, Delimiter}, Me.QueryLookupSQLGroupingOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryLookupSQLGroupingOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryLookupSQLGroupingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryLookupSQLGroupingCompleted(Me, New QueryLookupSQLGroupingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryPageGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryPageGet(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByRef pRecordSet As csDtoRecordSet, ByRef PageWasReady As Boolean) As csDtoQueryFeedBackList
            ' The array is serialized by position against this method's parameters, so its order
            ' must match the signature. pRecordSet and PageWasReady are sent to the service as
            ' well as read back, so whatever the caller passes in goes out with the request.
            Dim results() As Object = Me.Invoke("QueryPageGet", New Object() {SessionID, Handle, PageNo, pRecordSet, PageWasReady})
            ' The response array holds the return value at index 0, then each ByRef parameter in
            ' declared order: pRecordSet at 1 and PageWasReady at 2. Adding or reordering ByRef
            ' parameters shifts these indices and breaks the casts.
            pRecordSet = CType(results(1),csDtoRecordSet)
            PageWasReady = CType(results(2),Boolean)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryPageGet(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByVal pRecordSet As csDtoRecordSet, ByVal PageWasReady As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' PageWasReady and pRecordSet are taken ByVal. The values passed are only sent; the
            ' service's values come from EndQueryPageGet.
            Return Me.BeginInvoke("QueryPageGet", New Object() {SessionID, Handle, PageNo, pRecordSet, PageWasReady}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryPageGet(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet, ByRef PageWasReady As Boolean) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The layout is the same as the blocking call: 0 is the feedback list, 1 the record
            ' set and 2 the ready flag. Begin took both values ByVal, so this is the only place
            ' the service's copies reach the caller.
            pRecordSet = CType(results(1),csDtoRecordSet)
            PageWasReady = CType(results(2),Boolean)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryPageGetAsync(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByVal pRecordSet As csDtoRecordSet, ByVal PageWasReady As Boolean)
            Me.QueryPageGetAsync(SessionID, Handle, PageNo, pRecordSet, PageWasReady, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryPageGetAsync(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByVal pRecordSet As csDtoRecordSet, ByVal PageWasReady As Boolean, ByVal userState As Object)
            If (Me.QueryPageGetOperationCompleted Is Nothing) Then
                Me.QueryPageGetOperationCompleted = AddressOf Me.OnQueryPageGetOperationCompleted
            End If
            ' The ready flag and the record set returned by the service appear in the event args
            ' results. The arguments passed here are not updated.
            Me.InvokeAsync("QueryPageGet", New Object() {SessionID, Handle, PageNo, pRecordSet, PageWasReady}, Me.QueryPageGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryPageGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryPageGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryPageGetCompleted(Me, New QueryPageGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryPageHandleClose", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryPageHandleClose(ByVal SessionID As String, ByVal Handle As String) As csDtoQueryFeedBackList
            ' Only the feedback list comes back. The handle string is sent but is not returned or
            ' changed.
            Dim results() As Object = Me.Invoke("QueryPageHandleClose", New Object() {SessionID, Handle})
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryPageHandleClose(ByVal SessionID As String, ByVal Handle As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Only the request is started here. Any failure surfaces at EndQueryPageHandleClose.
            Return Me.BeginInvoke("QueryPageHandleClose", New Object() {SessionID, Handle}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryPageHandleClose(ByVal asyncResult As System.IAsyncResult) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryPageHandleCloseAsync(ByVal SessionID As String, ByVal Handle As String)
            Me.QueryPageHandleCloseAsync(SessionID, Handle, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryPageHandleCloseAsync(ByVal SessionID As String, ByVal Handle As String, ByVal userState As Object)
            If (Me.QueryPageHandleCloseOperationCompleted Is Nothing) Then
                Me.QueryPageHandleCloseOperationCompleted = AddressOf Me.OnQueryPageHandleCloseOperationCompleted
            End If
            ' userState identifies this close request in the completion event and in CancelAsync.
            Me.InvokeAsync("QueryPageHandleClose", New Object() {SessionID, Handle}, Me.QueryPageHandleCloseOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryPageHandleCloseOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryPageHandleCloseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are handed on unread. The handler has to check
                ' Error and Cancelled before trusting the feedback list.
                RaiseEvent QueryPageHandleCloseCompleted(Me, New QueryPageHandleCloseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
    
End Namespace
