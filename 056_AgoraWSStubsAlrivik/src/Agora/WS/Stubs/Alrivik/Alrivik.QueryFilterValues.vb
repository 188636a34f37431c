Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Agora.WS.Stubs.Alrivik
	Partial Public Class Alrivik
		Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
		
        ''' <summary>
        ''' Each event fires only after the matching Async call finishes, and only if a handler is
        ''' attached at that moment.
        ''' </summary>
        Public Event TreeHierarchyFindChildrenCompleted As TreeHierarchyFindChildrenCompletedEventHandler
        Public Event TreeHierarchyDeleteCompleted As TreeHierarchyDeleteCompletedEventHandler
        Public Event TreeHierarchyDeleteAllCompleted As TreeHierarchyDeleteAllCompletedEventHandler
        Public Event TreeHierarchyAddCompleted As TreeHierarchyAddCompletedEventHandler
        Public Event TreeHierarchyUpdateCompleted As TreeHierarchyUpdateCompletedEventHandler
        Public Event QueryExecuteCompleted As QueryExecuteCompletedEventHandler
        Public Event QueryExecuteBatchCompleted As QueryExecuteBatchCompletedEventHandler
        Public Event QueryExecuteSQLCompleted As QueryExecuteSQLCompletedEventHandler
        Public Event QueryExecuteSQLBatchCompleted As QueryExecuteSQLBatchCompletedEventHandler
        Public Event QueryLookupSQLGroupingCompleted As QueryLookupSQLGroupingCompletedEventHandler
        Public Event QueryPageGetCompleted As QueryPageGetCompletedEventHandler
        Public Event QueryPageHandleCloseCompleted As QueryPageHandleCloseCompletedEventHandler
        Public Event QueryExecuteTemplateCompleted As QueryExecuteTemplateCompletedEventHandler
        Public Event QueryTemplateLoadCompleted As QueryTemplateLoadCompletedEventHandler
        Public Event QueryValidateCompleted As QueryValidateCompletedEventHandler
        Public Event QueryValidateAndCleanCompleted As QueryValidateAndCleanCompletedEventHandler
        Public Event QueryValidateSQLCompleted As QueryValidateSQLCompletedEventHandler
        Public Event QueryConvertQueryToSQLCompleted As QueryConvertQueryToSQLCompletedEventHandler
        Public Event QueryConvertSQLToQueryCompleted As QueryConvertSQLToQueryCompletedEventHandler
        Public Event QueryConvertSQLToQueryBatchCompleted As QueryConvertSQLToQueryBatchCompletedEventHandler
        Public Event QueryConvertSQLToQueryNoValidationCompleted As QueryConvertSQLToQueryNoValidationCompletedEventHandler
        Public Event QueryConvertSQLToQueryNoValidationBatchCompleted As QueryConvertSQLToQueryNoValidationBatchCompletedEventHandler
        Public Event StubsQueryLookupDynamicListCompleted As StubsQueryLookupDynamicListCompletedEventHandler
        Public Event StubsQueryLookupFixedListCompleted As StubsQueryLookupFixedListCompletedEventHandler
        Public Event StubsQueryLookupPeriodListCompleted As StubsQueryLookupPeriodListCompletedEventHandler
        Public Event StubsQueryLookupDateListCompleted As StubsQueryLookupDateListCompletedEventHandler
        Public Event StubsQueryLookupHierarchyListCompleted As StubsQueryLookupHierarchyListCompletedEventHandler
        Public Event QueryFieldDetailsGetCompleted As QueryFieldDetailsGetCompletedEventHandler
        Public Event QueryFieldDetailsListGetCompleted As QueryFieldDetailsListGetCompletedEventHandler
        Public Event QueryMandatoryFiltersGetCompleted As QueryMandatoryFiltersGetCompletedEventHandler
        Public Event QuerySuperFiltersGetCompleted As QuerySuperFiltersGetCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QuerySuperFieldValuesGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QuerySuperFieldValuesGet(ByVal SessionID As String, ByVal ProductCode As String, ByRef pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList) As csDtoQueryFeedBackList
            ' This name string must match the method's own name, because Invoke reads the SOAP
            ' action and namespaces from the attribute on the method with that name. The array
            ' must list the values in the same order as the parameters.
            Dim results() As Object = Me.Invoke("QuerySuperFieldValuesGet", New Object() {SessionID, ProductCode, pQuerySuperFieldValueList})
            ' Invoke returns the response parts in order: the return value at index 0, then each
            ' ByRef parameter in declaration order, so index 1 is the list sent back by the
            ' service. The caller's variable is replaced by this new object; the instance that was
            ' passed in is not updated in place.
            pQuerySuperFieldValueList = CType(results(1),csDtoQuerySuperFieldValueList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQuerySuperFieldValuesGet(ByVal SessionID As String, ByVal ProductCode As String, ByVal pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The list goes by value here. Its updated copy comes back only through the ByRef
            ' parameter of EndQuerySuperFieldValuesGet.
            Return Me.BeginInvoke("QuerySuperFieldValuesGet", New Object() {SessionID, ProductCode, pQuerySuperFieldValueList}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQuerySuperFieldValuesGet(ByVal asyncResult As System.IAsyncResult, ByRef pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList) As csDtoQueryFeedBackList
            ' EndInvoke rethrows any fault or transport error from the call. Call it once, with
            ' the IAsyncResult returned by the matching Begin method.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pQuerySuperFieldValueList = CType(results(1),csDtoQuerySuperFieldValueList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QuerySuperFieldValuesGetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList)
            ' Nothing goes as the user state, so handlers cannot tell two concurrent calls of this
            ' operation apart.
            Me.QuerySuperFieldValuesGetAsync(SessionID, ProductCode, pQuerySuperFieldValueList, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QuerySuperFieldValuesGetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList, ByVal userState As Object)
            ' The callback delegate is created on first use and reused for every later call, so it
            ' is never rebuilt per request.
            If (Me.QuerySuperFieldValuesGetOperationCompleted Is Nothing) Then
                Me.QuerySuperFieldValuesGetOperationCompleted = AddressOf Me.OnQuerySuperFieldValuesGetOperationCompleted
            End If
            ' The returned list is not copied back into the argument. It arrives only in the
            ' Results of the completion event. Completion is raised through the synchronization
            ' context captured here, so in Windows Forms the handler runs on the calling UI
            ' thread.
            Me.InvokeAsync("QuerySuperFieldValuesGet", New Object() {SessionID, ProductCode, pQuerySuperFieldValueList}, Me.QuerySuperFieldValuesGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnQuerySuperFieldValuesGetOperationCompleted(ByVal arg As Object)
            ' QuerySuperFieldValuesGetCompletedEvent is the hidden field Visual Basic creates
            ' behind the event. When no handler is attached, the result, including any error, is
            ' dropped without notice.
            If (Not (Me.QuerySuperFieldValuesGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QuerySuperFieldValuesGetCompleted(Me, New QuerySuperFieldValuesGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertFilterValuesToNeutral", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertFilterValuesToNeutral(ByVal SessionID As String, ByVal CurrentLanguage As LS_LANGUAGE, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            ' The values go in the order the service expects: session, language, then query item.
            Dim results() As Object = Me.Invoke("QueryConvertFilterValuesToNeutral", New Object() {SessionID, CurrentLanguage, pQueryItem})
            ' Index 1 holds the query item as returned with its filter values converted. It
            ' replaces the caller's object; index 0 holds the feedback list.
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryConvertFilterValuesToNeutral(ByVal SessionID As String, ByVal CurrentLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The query item goes by value. The converted item is available only from
            ' EndQueryConvertFilterValuesToNeutral.
            Return Me.BeginInvoke("QueryConvertFilterValuesToNeutral", New Object() {SessionID, CurrentLanguage, pQueryItem}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryConvertFilterValuesToNeutral(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            ' EndInvoke rethrows any error raised during the call, so the ByRef item is not
            ' assigned when it throws.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryConvertFilterValuesToNeutralAsync(ByVal SessionID As String, ByVal CurrentLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem)
            Me.QueryConvertFilterValuesToNeutralAsync(SessionID, CurrentLanguage, pQueryItem, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryConvertFilterValuesToNeutralAsync(ByVal SessionID As String, ByVal CurrentLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryConvertFilterValuesToNeutralOperationCompleted Is Nothing) Then
                Me.QueryConvertFilterValuesToNeutralOperationCompleted = AddressOf Me.OnQueryConvertFilterValuesToNeutralOperationCompleted
            End If
            ' The converted item is delivered only through the completion event's Results, not
            ' through this argument.
            Me.InvokeAsync("QueryConvertFilterValuesToNeutral", New Object() {SessionID, CurrentLanguage, pQueryItem}, Me.QueryConvertFilterValuesToNeutralOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryConvertFilterValuesToNeutralOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the result and any error are discarded.
            If (Not (Me.QueryConvertFilterValuesToNeutralCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertFilterValuesToNeutralCompleted(Me, New QueryConvertFilterValuesToNeutralCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertDescriptionsToCodePaths", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertDescriptionsToCodePaths(ByVal SessionID As String, ByVal SQLstatement As String, ByRef ConvertList As csDtoQueryConvertDescriptonList) As csDtoQueryFeedBackList
            ' The SQL text travels as a plain string element in the SOAP body. Only ConvertList
            ' comes back as an extra response part.
            Dim results() As Object = Me.Invoke("QueryConvertDescriptionsToCodePaths", New Object() {SessionID, SQLstatement, ConvertList})
            ' Index 1 is the convert list as sent back by the service. The caller's list is
            ' replaced, not modified in place.
            ConvertList = CType(results(1),csDtoQueryConvertDescriptonList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryConvertDescriptionsToCodePaths(ByVal SessionID As String, ByVal SQLstatement As String, ByVal ConvertList As csDtoQueryConvertDescriptonList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The list goes by value. Its updated copy comes only from
            ' EndQueryConvertDescriptionsToCodePaths.
            Return Me.BeginInvoke("QueryConvertDescriptionsToCodePaths", New Object() {SessionID, SQLstatement, ConvertList}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryConvertDescriptionsToCodePaths(ByVal asyncResult As System.IAsyncResult, ByRef ConvertList As csDtoQueryConvertDescriptonList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ConvertList = CType(results(1),csDtoQueryConvertDescriptonList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryConvertDescriptionsToCodePathsAsync(ByVal SessionID As String, ByVal SQLstatement As String, ByVal ConvertList As csDtoQueryConvertDescriptonList)
            Me.QueryConvertDescriptionsToCodePathsAsync(SessionID, SQLstatement, ConvertList, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryConvertDescriptionsToCodePathsAsync(ByVal SessionID As String, ByVal SQLstatement As String, ByVal ConvertList As csDtoQueryConvertDescriptonList, ByVal userState As Object)
            If (Me.QueryConvertDescriptionsToCodePathsOperationCompleted Is Nothing) Then
                Me.QueryConvertDescriptionsToCodePathsOperationCompleted = AddressOf Me.OnQueryConvertDescriptionsToCodePathsOperationCompleted
            End If
            ' The updated list arrives only in the completion event's Results.
            Me.InvokeAsync("QueryConvertDescriptionsToCodePaths", New Object() {SessionID, SQLstatement, ConvertList}, Me.QueryConvertDescriptionsToCodePathsOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryConvertDescriptionsToCodePathsOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the outcome of the call, including any error, is not
            ' reported anywhere.
            If (Not (Me.QueryConvertDescriptionsToCodePathsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertDescriptionsToCodePathsCompleted(Me, New QueryConvertDescriptionsToCodePathsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertFilterValuesToLanguage", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertFilterValuesToLanguage(ByVal SessionID As String, ByVal ToLanguage As LS_LANGUAGE, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryConvertFilterValuesToLanguage", New Object() {SessionID, ToLanguage, pQueryItem})
            ' Index 1 is the query item returned with its filter values in ToLanguage. It replaces
            ' the caller's object.
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Function BeginQueryConvertFilterValuesToLanguage(ByVal SessionID As String, ByVal ToLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The item goes by value. The converted copy comes only from
            ' EndQueryConvertFilterValuesToLanguage.
            Return Me.BeginInvoke("QueryConvertFilterValuesToLanguage", New Object() {SessionID, ToLanguage, pQueryItem}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndQueryConvertFilterValuesToLanguage(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        '''<remarks/>
        Public Overloads Sub QueryConvertFilterValuesToLanguageAsync(ByVal SessionID As String, ByVal ToLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem)
            Me.QueryConvertFilterValuesToLanguageAsync(SessionID, ToLanguage, pQueryItem, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QueryConvertFilterValuesToLanguageAsync(ByVal SessionID As String, ByVal ToLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryConvertFilterValuesToLanguageOperationCompleted Is Nothing) Then
                Me.QueryConvertFilterValuesToLanguageOperationCompleted = AddressOf Me.OnQueryConvertFilterValuesToLanguageOperationCompleted
            End If
            ' The converted item is returned only through the completion handler, not through this
            ' argument.
            Me.InvokeAsync("QueryConvertFilterValuesToLanguage", New Object() {SessionID, ToLanguage, pQueryItem}, Me.QueryConvertFilterValuesToLanguageOperationCompleted, userState)
        End Sub
        
    End Class
	
End Namespace
