Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Agora.WS.Stubs.Alrivik
    Partial Public Class Alrivik
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Function BeginQueryConvertSQLToQueryNoValidationBatch(ByVal sessionID As String, ByVal sql() As String, ByVal query() As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The name string must match the service operation this class exposes, because the
            ' base class looks up the SOAP metadata by that name. The array order must match the
            ' operation's parameter order, which here is sessionID, sql, query.
            Return Me.BeginInvoke("QueryConvertSQLToQueryNoValidationBatch", New Object() {sessionID, sql, query}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' EndInvoke returns the same layout as Invoke. Index 0 holds the return value, and indexes
        ''' 1 and 2 hold the sql and query values the service sent back. Reordering these casts
        ''' assigns each value to the wrong output.
        ''' </summary>
        Public Function EndQueryConvertSQLToQueryNoValidationBatch(ByVal asyncResult As System.IAsyncResult, ByRef sql() As String, ByRef query() As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' sql and query go out with the request and are overwritten with the service's values
            ' on return. A caller that needs its original arrays must keep its own reference
            ' before calling.
            sql = CType(results(1),String())
            query = CType(results(2),csDtoQueryItem())
            ' CType throws InvalidCastException if the response element does not deserialize to
            ' this type. It is not converted silently.
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryConvertSQLToQueryNoValidationBatchAsync(ByVal sessionID As String, ByVal sql() As String, ByVal query() As csDtoQueryItem)
            Me.QueryConvertSQLToQueryNoValidationBatchAsync(sessionID, sql, query, Nothing)
        End Sub
        
        Public Overloads Sub QueryConvertSQLToQueryNoValidationBatchAsync(ByVal sessionID As String, ByVal sql() As String, ByVal query() As csDtoQueryItem, ByVal userState As Object)
            ' The delegate is built only once. Repeated calls then share one callback, and
            ' concurrent calls are told apart only by their userState.
            If (Me.QueryConvertSQLToQueryNoValidationBatchOperationCompleted Is Nothing) Then
                Me.QueryConvertSQLToQueryNoValidationBatchOperationCompleted = AddressOf Me.OnQueryConvertSQLToQueryNoValidationBatchOperationCompleted
            End If
            ' While calls are pending, userState must differ from that of every other pending
            ' call. The base class rejects a second simultaneous call that shares a state object.
            ' The completion callback runs on the synchronization context that was current here,
            ' which is the UI thread when this is called from a Windows Forms control.
            Me.InvokeAsync("QueryConvertSQLToQueryNoValidationBatch", New Object() {sessionID, sql, query}, Me.QueryConvertSQLToQueryNoValidationBatchOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryConvertSQLToQueryNoValidationBatchOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the result is dropped. That includes any error the call
            ' produced, so nothing reports a failure.
            If (Not (Me.QueryConvertSQLToQueryNoValidationBatchCompletedEvent) Is Nothing) Then
                ' Error, Cancelled and UserState are passed through as they are. Results keeps the
                ' same layout as the EndInvoke array.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertSQLToQueryNoValidationBatchCompleted(Me, New QueryConvertSQLToQueryNoValidationBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With Literal use and the Wrapped style, the request element is named after the
        ''' operation, and each parameter name becomes a child element name. Renaming a parameter,
        ''' or changing its letter case, changes the XML on the wire. The action URI and the
        ''' namespaces must equal the service's values exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/StubsQueryLookupDynamicList", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StubsQueryLookupDynamicList() As csDtoLookupDynamicList
            ' A zero-length array means the request carries no parameters. Adding an argument here
            ' without a matching parameter on the service breaks the request.
            Dim results() As Object = Me.Invoke("StubsQueryLookupDynamicList", New Object(-1) {})
            Return CType(results(0),csDtoLookupDynamicList)
        End Function
        
        Public Function BeginStubsQueryLookupDynamicList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' With no parameters, the begin/end pair only defers the call, and asyncState is
            ' handed back unchanged in the IAsyncResult.
            Return Me.BeginInvoke("StubsQueryLookupDynamicList", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndStubsQueryLookupDynamicList(ByVal asyncResult As System.IAsyncResult) As csDtoLookupDynamicList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoLookupDynamicList)
        End Function
        
        Public Overloads Sub StubsQueryLookupDynamicListAsync()
            ' Passing Nothing as userState means this call cannot be cancelled selectively through
            ' CancelAsync.
            Me.StubsQueryLookupDynamicListAsync(Nothing)
        End Sub
        
        Public Overloads Sub StubsQueryLookupDynamicListAsync(ByVal userState As Object)
            If (Me.StubsQueryLookupDynamicListOperationCompleted Is Nothing) Then
                Me.StubsQueryLookupDynamicListOperationCompleted = AddressOf Me.OnStubsQueryLookupDynamicListOperationCompleted
            End If
            Me.InvokeAsync("StubsQueryLookupDynamicList", New Object(-1) {}, Me.StubsQueryLookupDynamicListOperationCompleted, userState)
        End Sub
        
        Private Sub OnStubsQueryLookupDynamicListOperationCompleted(ByVal arg As Object)
            If (Not (Me.StubsQueryLookupDynamicListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StubsQueryLookupDynamicListCompleted(Me, New StubsQueryLookupDynamicListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/StubsQueryLookupFixedList", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StubsQueryLookupFixedList() As csDtoLookupFixedList
            Dim results() As Object = Me.Invoke("StubsQueryLookupFixedList", New Object(-1) {})
            Return CType(results(0),csDtoLookupFixedList)
        End Function
        
        Public Function BeginStubsQueryLookupFixedList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StubsQueryLookupFixedList", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndStubsQueryLookupFixedList(ByVal asyncResult As System.IAsyncResult) As csDtoLookupFixedList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoLookupFixedList)
        End Function
        
        Public Overloads Sub StubsQueryLookupFixedListAsync()
            Me.StubsQueryLookupFixedListAsync(Nothing)
        End Sub
        
        Public Overloads Sub StubsQueryLookupFixedListAsync(ByVal userState As Object)
            If (Me.StubsQueryLookupFixedListOperationCompleted Is Nothing) Then
                Me.StubsQueryLookupFixedListOperationCompleted = AddressOf Me.OnStubsQueryLookupFixedListOperationCompleted
            End If
            Me.InvokeAsync("StubsQueryLookupFixedList", New Object(-1) {}, Me.StubsQueryLookupFixedListOperationCompleted, userState)
        End Sub
        
        Private Sub OnStubsQueryLookupFixedListOperationCompleted(ByVal arg As Object)
            If (Not (Me.StubsQueryLookupFixedListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StubsQueryLookupFixedListCompleted(Me, New StubsQueryLookupFixedListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/StubsQueryLookupPeriodList", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StubsQueryLookupPeriodList() As csDtoLookupPeriodList
            Dim results() As Object = Me.Invoke("StubsQueryLookupPeriodList", New Object(-1) {})
            Return CType(results(0),csDtoLookupPeriodList)
        End Function
        
        Public Function BeginStubsQueryLookupPeriodList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StubsQueryLookupPeriodList", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndStubsQueryLookupPeriodList(ByVal asyncResult As System.IAsyncResult) As csDtoLookupPeriodList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoLookupPeriodList)
        End Function
        
        Public Overloads Sub StubsQueryLookupPeriodListAsync()
            Me.StubsQueryLookupPeriodListAsync(Nothing)
        End Sub
        
        Public Overloads Sub StubsQueryLookupPeriodListAsync(ByVal userState As Object)
            If (Me.StubsQueryLookupPeriodListOperationCompleted Is Nothing) Then
                Me.StubsQueryLookupPeriodListOperationCompleted = AddressOf Me.OnStubsQueryLookupPeriodListOperationCompleted
            End If
            Me.InvokeAsync("StubsQueryLookupPeriodList", New Object(-1) {}, Me.StubsQueryLookupPeriodListOperationCompleted, userState)
        End Sub
        
        Private Sub OnStubsQueryLookupPeriodListOperationCompleted(ByVal arg As Object)
            If (Not (Me.StubsQueryLookupPeriodListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StubsQueryLookupPeriodListCompleted(Me, New StubsQueryLookupPeriodListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/StubsQueryLookupDateList", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StubsQueryLookupDateList() As csDtoLookupDateList
            Dim results() As Object = Me.Invoke("StubsQueryLookupDateList", New Object(-1) {})
            Return CType(results(0),csDtoLookupDateList)
        End Function
        
        Public Function BeginStubsQueryLookupDateList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StubsQueryLookupDateList", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndStubsQueryLookupDateList(ByVal asyncResult As System.IAsyncResult) As csDtoLookupDateList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoLookupDateList)
        End Function
        
        Public Overloads Sub StubsQueryLookupDateListAsync()
            Me.StubsQueryLookupDateListAsync(Nothing)
        End Sub
        
        Public Overloads Sub StubsQueryLookupDateListAsync(ByVal userState As Object)
            If (Me.StubsQueryLookupDateListOperationCompleted Is Nothing) Then
                Me.StubsQueryLookupDateListOperationCompleted = AddressOf Me.OnStubsQueryLookupDateListOperationCompleted
            End If
            Me.InvokeAsync("StubsQueryLookupDateList", New Object(-1) {}, Me.StubsQueryLookupDateListOperationCompleted, userState)
        End Sub
        
        Private Sub OnStubsQueryLookupDateListOperationCompleted(ByVal arg As Object)
            If (Not (Me.StubsQueryLookupDateListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StubsQueryLookupDateListCompleted(Me, New StubsQueryLookupDateListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/StubsQueryLookupHierarchyList", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StubsQueryLookupHierarchyList() As csDtoLookupHierarchyList
            Dim results() As Object = Me.Invoke("StubsQueryLookupHierarchyList", New Object(-1) {})
            Return CType(results(0),csDtoLookupHierarchyList)
        End Function
        
        Public Function BeginStubsQueryLookupHierarchyList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StubsQueryLookupHierarchyList", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndStubsQueryLookupHierarchyList(ByVal asyncResult As System.IAsyncResult) As csDtoLookupHierarchyList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoLookupHierarchyList)
        End Function
        
        Public Overloads Sub StubsQueryLookupHierarchyListAsync()
            Me.StubsQueryLookupHierarchyListAsync(Nothing)
        End Sub
        
        Public Overloads Sub StubsQueryLookupHierarchyListAsync(ByVal userState As Object)
            If (Me.StubsQueryLookupHierarchyListOperationCompleted Is Nothing) Then
                Me.StubsQueryLookupHierarchyListOperationCompleted = AddressOf Me.OnStubsQueryLookupHierarchyListOperationCompleted
            End If
            Me.InvokeAsync("StubsQueryLookupHierarchyList", New Object(-1) {}, Me.StubsQueryLookupHierarchyListOperationCompleted, userState)
        End Sub
        
        Private Sub OnStubsQueryLookupHierarchyListOperationCompleted(ByVal arg As Object)
            If (Not (Me.StubsQueryLookupHierarchyListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StubsQueryLookupHierarchyListCompleted(Me, New StubsQueryLookupHierarchyListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFieldDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFieldDetailsGet(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByRef FieldItem As csDtoFieldItem) As csDtoQueryFeedBackList
            ' FieldItem is ByRef, so it is sent with the request as well as received. Whatever the
            ' caller passes goes to the service as input.
            Dim results() As Object = Me.Invoke("QueryFieldDetailsGet", New Object() {SessionID, Query, CodePath, FieldItem})
            ' Index 1 is the FieldItem the service returned. It replaces the caller's reference,
            ' even when the service sends back a null element.
            FieldItem = CType(results(1),csDtoFieldItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' The begin form takes FieldItem by value because the updated value only comes back
        ''' through EndQueryFieldDetailsGet.
        ''' </summary>
        Public Function BeginQueryFieldDetailsGet(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByVal FieldItem As csDtoFieldItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFieldDetailsGet", New Object() {SessionID, Query, CodePath, FieldItem}, callback, asyncState)
        End Function
        
        Public Function EndQueryFieldDetailsGet(ByVal asyncResult As System.IAsyncResult, ByRef FieldItem As csDtoFieldItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Leaving out the End call also loses the returned FieldItem and any exception the
            ' call raised.
            FieldItem = CType(results(1),csDtoFieldItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryFieldDetailsGetAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByVal FieldItem As csDtoFieldItem)
            Me.QueryFieldDetailsGetAsync(SessionID, Query, CodePath, FieldItem, Nothing)
        End Sub
        
        Public Overloads Sub QueryFieldDetailsGetAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByVal FieldItem As csDtoFieldItem, ByVal userState As Object)
            If (Me.QueryFieldDetailsGetOperationCompleted Is Nothing) Then
                Me.QueryFieldDetailsGetOperationCompleted = AddressOf Me.OnQueryFieldDetailsGetOperationCompleted
            End If
            Me.InvokeAsync("QueryFieldDetailsGet", New Object() {SessionID, Query, CodePath, FieldItem}, Me.QueryFieldDetailsGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryFieldDetailsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryFieldDetailsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryFieldDetailsGetCompleted(Me, New QueryFieldDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFieldDetailsListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFieldDetailsListGet(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByRef CodePathList As csDtoFieldCodePathList, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            ' CodePathList and pFieldList are both sent and returned. Index 1 maps to CodePathList
            ' and index 2 to pFieldList, following the parameter order.
            Dim results() As Object = Me.Invoke("QueryFieldDetailsListGet", New Object() {SessionID, Query, CodePathList, pFieldList})
            CodePathList = CType(results(1),csDtoFieldCodePathList)
            pFieldList = CType(results(2),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        ''' <summary>
        ''' Both lists travel by value here. Their updated forms are available only from
        ''' EndQueryFieldDetailsListGet.
        ''' </summary>
        Public Function BeginQueryFieldDetailsListGet(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePathList As csDtoFieldCodePathList, ByVal pFieldList As csDtoFieldList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFieldDetailsListGet", New Object() {SessionID, Query, CodePathList, pFieldList}, callback, asyncState)
        End Function
        
        Public Function EndQueryFieldDetailsListGet(ByVal asyncResult As System.IAsyncResult, ByRef CodePathList As csDtoFieldCodePathList, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            CodePathList = CType(results(1),csDtoFieldCodePathList)
            pFieldList = CType(results(2),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryFieldDetailsListGetAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePathList As csDtoFieldCodePathList, ByVal pFieldList As csDtoFieldList)
            Me.QueryFieldDetailsListGetAsync(SessionID, Query, CodePathList, pFieldList, Nothing)
        End Sub
        
        Public Overloads Sub QueryFieldDetailsListGetAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePathList As csDtoFieldCodePathList, ByVal pFieldList As csDtoFieldList, ByVal userState As Object)
            If (Me.QueryFieldDetailsListGetOperationCompleted Is Nothing) Then
                Me.QueryFieldDetailsListGetOperationCompleted = AddressOf Me.OnQueryFieldDetailsListGetOperationCompleted
            End If
            Me.InvokeAsync("QueryFieldDetailsListGet", New Object() {SessionID, Query, CodePathList, pFieldList}, Me.QueryFieldDetailsListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryFieldDetailsListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryFieldDetailsListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryFieldDetailsListGetCompleted(Me, New QueryFieldDetailsListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryMandatoryFiltersGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryMandatoryFiltersGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            ' pFieldList is sent as input and replaced by the service's list at index 1. The
            ' caller's list object is not updated in place.
            Dim results() As Object = Me.Invoke("QueryMandatoryFiltersGet", New Object() {SessionID, pQueryItem, pFieldList})
            pFieldList = CType(results(1),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQueryMandatoryFiltersGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryMandatoryFiltersGet", New Object() {SessionID, pQueryItem, pFieldList}, callback, asyncState)
        End Function
        
        Public Function EndQueryMandatoryFiltersGet(ByVal asyncResult As System.IAsyncResult, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pFieldList = CType(results(1),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QueryMandatoryFiltersGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList)
            Me.QueryMandatoryFiltersGetAsync(SessionID, pQueryItem, pFieldList, Nothing)
        End Sub
        
        Public Overloads Sub QueryMandatoryFiltersGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList, ByVal userState As Object)
            If (Me.QueryMandatoryFiltersGetOperationCompleted Is Nothing) Then
                Me.QueryMandatoryFiltersGetOperationCompleted = AddressOf Me.OnQueryMandatoryFiltersGetOperationCompleted
            End If
            Me.InvokeAsync("QueryMandatoryFiltersGet", New Object() {SessionID, pQueryItem, pFieldList}, Me.QueryMandatoryFiltersGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnQueryMandatoryFiltersGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryMandatoryFiltersGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryMandatoryFiltersGetCompleted(Me, New QueryMandatoryFiltersGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QuerySuperFiltersGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QuerySuperFiltersGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            ' This has the same layout as QueryMandatoryFiltersGet. Index 0 is the feedback list,
            ' and index 1 replaces pFieldList.
            Dim results() As Object = Me.Invoke("QuerySuperFiltersGet", New Object() {SessionID, pQueryItem, pFieldList})
            pFieldList = CType(results(1),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Function BeginQuerySuperFiltersGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QuerySuperFiltersGet", New Object() {SessionID, pQueryItem, pFieldList}, callback, asyncState)
        End Function
        
        Public Function EndQuerySuperFiltersGet(ByVal asyncResult As System.IAsyncResult, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pFieldList = CType(results(1),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function
        
        Public Overloads Sub QuerySuperFiltersGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList)
            Me.QuerySuperFiltersGetAsync(SessionID, pQueryItem, pFieldList, Nothing)
        End Sub
        
        Public Overloads Sub QuerySuperFiltersGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList, ByVal userState As Object)
            If (Me.QuerySuperFiltersGetOperationCompleted Is Nothing) Then
                Me.QuerySuperFiltersGetOperationCompleted = AddressOf Me.OnQuerySuperFiltersGetOperationCompleted
            End If
            Me.InvokeAsync("QuerySuperFiltersGet", New Object() {SessionID, pQueryItem, pFieldList}, Me.QuerySuperFiltersGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnQuerySuperFiltersGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QuerySuperFiltersGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QuerySuperFiltersGetCompleted(Me, New QuerySuperFiltersGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' userState must be the same object that was given to an event-based call. Calls started
        ''' without a userState are not matched by it. A cancelled call still raises its completion
        ''' event, with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
    End Class
    
    ''' <summary>
    ''' XmlType fixes the XML namespace for this type, and it must match the service's schema.
    ''' DebuggerStepThrough makes the debugger step over its members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQuerySuperFieldValueList
        
        ''' <summary>
        ''' This is the backing array for Item. It stays Nothing until something assigns it or the
        ''' deserializer fills it.
        ''' </summary>
        Private itemField() As csDtoQuerySuperFieldValueItem
        
        ''' <summary>
        ''' XmlSerializer writes each element of the array as a repeated Item element. A Nothing
        ''' array writes none.
        ''' </summary>
        Public Property Item() As csDtoQuerySuperFieldValueItem()
            Get
                ' This returns the stored array itself, not a copy, so changes made through the
                ' returned array show up in this object.
                Return Me.itemField
            End Get
            Set
                ' The caller's array is stored by reference, so later changes the caller makes to
                ' it are visible here.
                Me.itemField = value
            End Set
        End Property
    End Class
    
End Namespace
