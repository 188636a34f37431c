Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Agora.WS.Stubs.Alrivik
    Partial Public Class Alrivik
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteTemplate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryExecuteTemplate(ByVal SessionID As String, ByVal TemplateCode As String, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            ' Invoke finds the operation by this string among this class's methods that carry
            ' SoapDocumentMethodAttribute, so the string has to match this method's name. The
            ' Begin and Async variants pass the same string and rely on this method's attribute,
            ' because they have none of their own. In wrapped literal style each parameter name
            ' becomes an XML element name, so renaming SessionID, TemplateCode or pRecordSet, or
            ' changing their case, changes the message sent. A SOAP fault is thrown here, and
            ' pRecordSet is then left as the caller passed it.
            Dim results() As Object = Me.Invoke("QueryExecuteTemplate", New Object() {SessionID, TemplateCode, pRecordSet})
            ' Slot 0 holds the return value. Later slots hold the ByRef parameters in declaration
            ' order. The caller's variable is replaced by the record set read from the response,
            ' and if the reply carries none it becomes Nothing.
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryExecuteTemplate(ByVal SessionID As String, ByVal TemplateCode As String, ByVal pRecordSet As csDtoRecordSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' pRecordSet is taken by value because the request only sends it. The updated record
            ' set comes back through EndQueryExecuteTemplate.
            Return Me.BeginInvoke("QueryExecuteTemplate", New Object() {SessionID, TemplateCode, pRecordSet}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryExecuteTemplate(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            ' EndInvoke rethrows any failure from the call. In that case pRecordSet is not
            ' assigned.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The slot layout is the same as the one Invoke returns.
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryExecuteTemplateAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal pRecordSet As csDtoRecordSet)
            ' With Nothing as userState, this call cannot be cancelled on its own through
            ' CancelAsync.
            Me.QueryExecuteTemplateAsync(SessionID, TemplateCode, pRecordSet, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryExecuteTemplateAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal pRecordSet As csDtoRecordSet, ByVal userState As Object)
            ' This check builds the delegate only once per instance.
            If (Me.QueryExecuteTemplateOperationCompleted Is Nothing) Then
                Me.QueryExecuteTemplateOperationCompleted = AddressOf Me.OnQueryExecuteTemplateOperationCompleted
            End If
            ' userState identifies this call among the pending ones. A userState that is already
            ' in use by an outstanding call is rejected, so concurrent calls each need their own.
            ' The pRecordSet passed here is never updated. The server's record set is only in the
            ' completion arguments.
            Me.InvokeAsync("QueryExecuteTemplate", New Object() {SessionID, TemplateCode, pRecordSet}, Me.QueryExecuteTemplateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raised through the synchronization context captured when the call began. With a UI
        ''' context, handlers run on that UI thread and not on a worker thread.
        ''' </summary>
        Private Sub OnQueryExecuteTemplateOperationCompleted(ByVal arg As Object)
            ' QueryExecuteTemplateCompletedEvent is the backing field VB creates for the event.
            ' With no subscriber, the result of the call is discarded without notice, and so is
            ' any error or cancellation.
            If (Not (Me.QueryExecuteTemplateCompletedEvent) Is Nothing) Then
                ' The cast always holds because this method is only handed to InvokeAsync as its
                ' completion callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results uses the Invoke layout: slot 0 is the feedback list and slot 1 is the
                ' record set.
                RaiseEvent QueryExecuteTemplateCompleted(Me, New QueryExecuteTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryTemplateLoad", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryTemplateLoad(ByVal SessionID As String, ByVal TemplateCode As String, ByRef Query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' Query is sent as well as received. Whatever the caller passes goes into the request
            ' before the loaded template replaces it.
            Dim results() As Object = Me.Invoke("QueryTemplateLoad", New Object() {SessionID, TemplateCode, Query})
            ' Slot 1 is the template read from the response. It is Nothing if the reply carries
            ' none.
            Query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryTemplateLoad(ByVal SessionID As String, ByVal TemplateCode As String, ByVal Query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The updated query is only available from EndQueryTemplateLoad.
            Return Me.BeginInvoke("QueryTemplateLoad", New Object() {SessionID, TemplateCode, Query}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryTemplateLoad(ByVal asyncResult As System.IAsyncResult, ByRef Query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' EndInvoke rethrows a failed call, so Query is then not assigned.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryTemplateLoadAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal Query As csDtoQueryItem)
            Me.QueryTemplateLoadAsync(SessionID, TemplateCode, Query, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryTemplateLoadAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal Query As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryTemplateLoadOperationCompleted Is Nothing) Then
                Me.QueryTemplateLoadOperationCompleted = AddressOf Me.OnQueryTemplateLoadOperationCompleted
            End If
            ' The Query passed here is not updated. The loaded template is in the completion
            ' arguments at slot 1.
            Me.InvokeAsync("QueryTemplateLoad", New Object() {SessionID, TemplateCode, Query}, Me.QueryTemplateLoadOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryTemplateLoadOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the loaded template and any error are dropped.
            If (Not (Me.QueryTemplateLoadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results slot 0 is the feedback list and slot 1 is the loaded query.
                RaiseEvent QueryTemplateLoadCompleted(Me, New QueryTemplateLoadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryValidate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryValidate(ByVal SessionID As String, ByVal Query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' Query is sent but only slot 0 is read. Any change the server makes to the query is
            ' not returned, unlike QueryValidateAndClean, which passes it ByRef.
            Dim results() As Object = Me.Invoke("QueryValidate", New Object() {SessionID, Query})
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryValidate(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryValidate", New Object() {SessionID, Query}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryValidate(ByVal asyncResult As System.IAsyncResult) As csDtoQueryFeedBackList
            ' EndInvoke rethrows any failure from the call. Only the feedback list comes back.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryValidateAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem)
            Me.QueryValidateAsync(SessionID, Query, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryValidateAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryValidateOperationCompleted Is Nothing) Then
                Me.QueryValidateOperationCompleted = AddressOf Me.OnQueryValidateOperationCompleted
            End If
            ' Only the feedback list comes back, in Results slot 0.
            Me.InvokeAsync("QueryValidate", New Object() {SessionID, Query}, Me.QueryValidateOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryValidateOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the validation feedback is dropped.
            If (Not (Me.QueryValidateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryValidateCompleted(Me, New QueryValidateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryValidateAndClean", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryValidateAndClean(ByVal sessionID As String, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' These parameter names are lower case, unlike SessionID and Query in the other
            ' operations. Because they become element names, the service expects sessionID and
            ' query spelled exactly this way.
            Dim results() As Object = Me.Invoke("QueryValidateAndClean", New Object() {sessionID, query})
            ' The cleaned query replaces the caller's. It becomes Nothing if the reply omits it.
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryValidateAndClean(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The query is sent by value. The cleaned query is read in EndQueryValidateAndClean.
            Return Me.BeginInvoke("QueryValidateAndClean", New Object() {sessionID, query}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryValidateAndClean(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryValidateAndCleanAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem)
            Me.QueryValidateAndCleanAsync(sessionID, query, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryValidateAndCleanAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryValidateAndCleanOperationCompleted Is Nothing) Then
                Me.QueryValidateAndCleanOperationCompleted = AddressOf Me.OnQueryValidateAndCleanOperationCompleted
            End If
            ' The cleaned query is in the completion arguments at slot 1, not in the query passed
            ' here.
            Me.InvokeAsync("QueryValidateAndClean", New Object() {sessionID, query}, Me.QueryValidateAndCleanOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryValidateAndCleanOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the cleaned query and any error are dropped.
            If (Not (Me.QueryValidateAndCleanCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryValidateAndCleanCompleted(Me, New QueryValidateAndCleanCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryValidateSQL", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryValidateSQL(ByVal SessionID As String, ByVal SqlStatement As String) As csDtoQueryFeedBackList
            ' Both inputs are plain strings. The statement is not returned, only feedback in slot
            ' 0.
            Dim results() As Object = Me.Invoke("QueryValidateSQL", New Object() {SessionID, SqlStatement})
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryValidateSQL(ByVal SessionID As String, ByVal SqlStatement As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryValidateSQL", New Object() {SessionID, SqlStatement}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryValidateSQL(ByVal asyncResult As System.IAsyncResult) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryValidateSQLAsync(ByVal SessionID As String, ByVal SqlStatement As String)
            Me.QueryValidateSQLAsync(SessionID, SqlStatement, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryValidateSQLAsync(ByVal SessionID As String, ByVal SqlStatement As String, ByVal userState As Object)
            If (Me.QueryValidateSQLOperationCompleted Is Nothing) Then
                Me.QueryValidateSQLOperationCompleted = AddressOf Me.OnQueryValidateSQLOperationCompleted
            End If
            ' Only the feedback list comes back, in Results slot 0.
            Me.InvokeAsync("QueryValidateSQL", New Object() {SessionID, SqlStatement}, Me.QueryValidateSQLOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryValidateSQLOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the feedback and any error are dropped.
            If (Not (Me.QueryValidateSQLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryValidateSQLCompleted(Me, New QueryValidateSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertQueryToSQL", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertQueryToSQL(ByVal SessionID As String, ByRef pQueryItem As csDtoQueryItem, ByRef SQLstatement As String) As csDtoQueryFeedBackList
            ' SQLstatement is sent in the request as well as read back. Whatever text the caller
            ' holds travels with the query.
            Dim results() As Object = Me.Invoke("QueryConvertQueryToSQL", New Object() {SessionID, pQueryItem, SQLstatement})
            ' Slot 1 is the query item as returned by the server. It replaces the one passed in.
            pQueryItem = CType(results(1),csDtoQueryItem)
            ' Slot 2 is the generated statement. It becomes Nothing if the reply omits it.
            SQLstatement = CType(results(2),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryConvertQueryToSQL(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal SQLstatement As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both values go out by value. The generated SQL is only read in
            ' EndQueryConvertQueryToSQL.
            Return Me.BeginInvoke("QueryConvertQueryToSQL", New Object() {SessionID, pQueryItem, SQLstatement}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryConvertQueryToSQL(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem, ByRef SQLstatement As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The slot order follows the ByRef parameter order: slot 1 is the query item and slot
            ' 2 is the SQL.
            pQueryItem = CType(results(1),csDtoQueryItem)
            SQLstatement = CType(results(2),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryConvertQueryToSQLAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal SQLstatement As String)
            Me.QueryConvertQueryToSQLAsync(SessionID, pQueryItem, SQLstatement, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryConvertQueryToSQLAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal SQLstatement As String, ByVal userState As Object)
            If (Me.QueryConvertQueryToSQLOperationCompleted Is Nothing) Then
                Me.QueryConvertQueryToSQLOperationCompleted = AddressOf Me.OnQueryConvertQueryToSQLOperationCompleted
            End If
            ' The generated SQL is in the completion arguments at slot 2, with the query item at
            ' slot 1.
            Me.InvokeAsync("QueryConvertQueryToSQL", New Object() {SessionID, pQueryItem, SQLstatement}, Me.QueryConvertQueryToSQLOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryConvertQueryToSQLOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the generated SQL and any error are dropped.
            If (Not (Me.QueryConvertQueryToSQLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertQueryToSQLCompleted(Me, New QueryConvertQueryToSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertSQLToQuery", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertSQLToQuery(ByVal SessionID As String, ByVal SqlStatement As String, ByRef Query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' Query is sent along with the statement. Only the returned query in slot 1 reaches
            ' the caller.
            Dim results() As Object = Me.Invoke("QueryConvertSQLToQuery", New Object() {SessionID, SqlStatement, Query})
            Query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryConvertSQLToQuery(ByVal SessionID As String, ByVal SqlStatement As String, ByVal Query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The converted query is only read in EndQueryConvertSQLToQuery.
            Return Me.BeginInvoke("QueryConvertSQLToQuery", New Object() {SessionID, SqlStatement, Query}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryConvertSQLToQuery(ByVal asyncResult As System.IAsyncResult, ByRef Query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryAsync(ByVal SessionID As String, ByVal SqlStatement As String, ByVal Query As csDtoQueryItem)
            Me.QueryConvertSQLToQueryAsync(SessionID, SqlStatement, Query, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryAsync(ByVal SessionID As String, ByVal SqlStatement As String, ByVal Query As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryConvertSQLToQueryOperationCompleted Is Nothing) Then
                Me.QueryConvertSQLToQueryOperationCompleted = AddressOf Me.OnQueryConvertSQLToQueryOperationCompleted
            End If
            ' The converted query is in the completion arguments at slot 1.
            Me.InvokeAsync("QueryConvertSQLToQuery", New Object() {SessionID, SqlStatement, Query}, Me.QueryConvertSQLToQueryOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryConvertSQLToQueryOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the converted query and any error are dropped.
            If (Not (Me.QueryConvertSQLToQueryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertSQLToQueryCompleted(Me, New QueryConvertSQLToQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertSQLToQueryBatch", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertSQLToQueryBatch(ByVal SessionID As String, ByRef pQuerySqlList As csDtoQuerySqlList, ByRef pQueryList As csDtoQueryList) As csDtoQueryFeedBackList
            ' Both lists are sent and both are replaced from the reply. Slot 1 is the SQL list and
            ' slot 2 is the query list.
            Dim results() As Object = Me.Invoke("QueryConvertSQLToQueryBatch", New Object() {SessionID, pQuerySqlList, pQueryList})
            pQuerySqlList = CType(results(1),csDtoQuerySqlList)
            pQueryList = CType(results(2),csDtoQueryList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryConvertSQLToQueryBatch(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal pQueryList As csDtoQueryList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both lists are sent by value. The updated lists are only read in
            ' EndQueryConvertSQLToQueryBatch.
            Return Me.BeginInvoke("QueryConvertSQLToQueryBatch", New Object() {SessionID, pQuerySqlList, pQueryList}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryConvertSQLToQueryBatch(ByVal asyncResult As System.IAsyncResult, ByRef pQuerySqlList As csDtoQuerySqlList, ByRef pQueryList As csDtoQueryList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Swapping slots 1 and 2 would make these casts throw, because the two list types
            ' differ.
            pQuerySqlList = CType(results(1),csDtoQuerySqlList)
            pQueryList = CType(results(2),csDtoQueryList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryBatchAsync(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal pQueryList As csDtoQueryList)
            Me.QueryConvertSQLToQueryBatchAsync(SessionID, pQuerySqlList, pQueryList, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryBatchAsync(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal pQueryList As csDtoQueryList, ByVal userState As Object)
            If (Me.QueryConvertSQLToQueryBatchOperationCompleted Is Nothing) Then
                Me.QueryConvertSQLToQueryBatchOperationCompleted = AddressOf Me.OnQueryConvertSQLToQueryBatchOperationCompleted
            End If
            ' The updated lists are in the completion arguments at slots 1 and 2. The objects
            ' passed here are not changed.
            Me.InvokeAsync("QueryConvertSQLToQueryBatch", New Object() {SessionID, pQuerySqlList, pQueryList}, Me.QueryConvertSQLToQueryBatchOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryConvertSQLToQueryBatchOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the converted lists and any error are dropped.
            If (Not (Me.QueryConvertSQLToQueryBatchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertSQLToQueryBatchCompleted(Me, New QueryConvertSQLToQueryBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertSQLToQueryNoValidation", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertSQLToQueryNoValidation(ByVal sessionID As String, ByRef sql As String, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' Here the SQL text is also returned and replaces the caller's string, in slot 1 ahead
            ' of the query in slot 2.
            Dim results() As Object = Me.Invoke("QueryConvertSQLToQueryNoValidation", New Object() {sessionID, sql, query})
            sql = CType(results(1),String)
            query = CType(results(2),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryConvertSQLToQueryNoValidation(ByVal sessionID As String, ByVal sql As String, ByVal query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both values go out by value. The returned SQL and query are only read in
            ' EndQueryConvertSQLToQueryNoValidation.
            Return Me.BeginInvoke("QueryConvertSQLToQueryNoValidation", New Object() {sessionID, sql, query}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryConvertSQLToQueryNoValidation(ByVal asyncResult As System.IAsyncResult, ByRef sql As String, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The order matches the declaration: slot 1 is sql and slot 2 is query.
            sql = CType(results(1),String)
            query = CType(results(2),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryNoValidationAsync(ByVal sessionID As String, ByVal sql As String, ByVal query As csDtoQueryItem)
            Me.QueryConvertSQLToQueryNoValidationAsync(sessionID, sql, query, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryNoValidationAsync(ByVal sessionID As String, ByVal sql As String, ByVal query As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryConvertSQLToQueryNoValidationOperationCompleted Is Nothing) Then
                Me.QueryConvertSQLToQueryNoValidationOperationCompleted = AddressOf Me.OnQueryConvertSQLToQueryNoValidationOperationCompleted
            End If
            ' The returned SQL is at slot 1 and the query at slot 2 of the completion arguments.
            Me.InvokeAsync("QueryConvertSQLToQueryNoValidation", New Object() {sessionID, sql, query}, Me.QueryConvertSQLToQueryNoValidationOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryConvertSQLToQueryNoValidationOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the returned SQL, the query and any error are dropped.
            If (Not (Me.QueryConvertSQLToQueryNoValidationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertSQLToQueryNoValidationCompleted(Me, New QueryConvertSQLToQueryNoValidationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertSQLToQueryNoValidationBatch", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertSQLToQueryNoValidationBatch(ByVal sessionID As String, ByRef sql() As String, ByRef query() As csDtoQueryItem) As csDtoQueryFeedBackList
            ' This operation blocks the calling thread until the reply arrives. Both arrays are
            ' replaced by the ones read from the response, not filled in place.
            Dim results() As Object = Me.Invoke("QueryConvertSQLToQueryNoValidationBatch", New Object() {sessionID, sql, query})
            ' If the reply omits the array, sql becomes Nothing. A value of any other type throws
            ' InvalidCastException.
            sql = CType(results(1),String())
            query = CType(results(2),csDtoQueryItem())
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
    End Class
    
End Namespace
