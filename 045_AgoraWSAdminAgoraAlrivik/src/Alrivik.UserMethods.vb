' A SOAP client proxy that sends each remote operation to the web service through the
' SoapHttpClientProtocol base class and converts the reply back into typed values. The operations
' cover system serialisation and email settings, user logon, logoff and validation, password
' change, user lookup and listing, and remote security lookup. Most operations come in three
' forms: a blocking call through Invoke, a Begin/End pair built on IAsyncResult, and event-based
' Async overloads that route completion through a private handler to a public Completed event. In
' every reply array, index 0 holds the return value and later indices hold the ByRef parameters in
' declaration order. The only state kept between calls is one cached completion delegate per
' operation, created on the first Async call.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Namespace Agora.Alrivik


Partial Public Class Alrivik
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    '''<remarks/>
    Public Function EndSystemSerialisationDetailsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemSerialisation
        ' EndInvoke blocks until the call finishes if it is still running, and rethrows any SOAP
        ' fault or transport error from that call. The IAsyncResult must come from the matching
        ' Begin call for this same operation.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' This operation has no ByRef parameters, so the reply array carries only the return value
        ' at index 0. If the object there is not of the expected type, CType throws
        ' InvalidCastException.
        Return CType(results(0),csDtoSystemSerialisation)
    End Function
    
    '''<remarks/>
    Public Overloads Sub SystemSerialisationDetailsGetAsync(ByVal SessionID As String)
        ' Passing Nothing as userState makes UserState Nothing in the completed event. It also
        ' means CancelAsync cannot single out this call, because the base class tracks outstanding
        ' calls by their state object.
        Me.SystemSerialisationDetailsGetAsync(SessionID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub SystemSerialisationDetailsGetAsync(ByVal SessionID As String, ByVal userState As Object)
        ' The completion delegate is created only on the first Async call and then reused, so
        ' later calls do not allocate a new SendOrPostCallback.
        If (Me.SystemSerialisationDetailsGetOperationCompleted Is Nothing) Then
            Me.SystemSerialisationDetailsGetOperationCompleted = AddressOf Me.OnSystemSerialisationDetailsGetOperationCompleted
        End If
        ' InvokeAsync returns at once and runs the request in the background. It posts the
        ' delegate to the synchronization context captured here, so a UI caller receives the event
        ' on its own thread. A non-Nothing userState must be unique among calls still outstanding
        ' on this instance.
        Me.InvokeAsync("SystemSerialisationDetailsGet", New Object() {SessionID}, Me.SystemSerialisationDetailsGetOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Receives the completion object from InvokeAsync and turns it into the typed event for this
    ''' operation.
    ''' </summary>
    Private Sub OnSystemSerialisationDetailsGetOperationCompleted(ByVal arg As Object)
        ' The hidden backing field of the event is Nothing when no handler is attached. In that
        ' case the reply, including any error, is dropped without notice.
        If (Not (Me.SystemSerialisationDetailsGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error, Cancelled and UserState are passed through unchanged. A failed or
            ' cancelled call therefore still raises the event, and handlers must check Error and
            ' Cancelled before using the result.
            RaiseEvent SystemSerialisationDetailsGetCompleted(Me, New SystemSerialisationDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemEmailSettingsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SystemEmailSettingsGet(ByVal SessionID As String) As csDtoSystemEmail
        ' Invoke blocks the calling thread until the reply arrives. It finds the SOAP action and
        ' namespaces by locating the method of this name, so the string must match the method name
        ' exactly. The array order must also follow the declared parameter order.
        Dim results() As Object = Me.Invoke("SystemEmailSettingsGet", New Object() {SessionID})
        ' A server fault never gets here, because Invoke throws a SoapException before returning.
        Return CType(results(0),csDtoSystemEmail)
    End Function
    
    '''<remarks/>
    Public Function BeginSystemEmailSettingsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' BeginInvoke sends the request and returns immediately. The callback runs when the reply
        ' arrives, on a worker thread rather than the caller's context. asyncState is returned
        ' later as IAsyncResult.AsyncState.
        Return Me.BeginInvoke("SystemEmailSettingsGet", New Object() {SessionID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndSystemEmailSettingsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemEmail
        ' Each successful Begin call should be paired with exactly one End call, which collects
        ' the reply or rethrows its error.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoSystemEmail)
    End Function
    
    '''<remarks/>
    Public Overloads Sub SystemEmailSettingsGetAsync(ByVal SessionID As String)
        ' Convenience overload that forwards Nothing as the state object, with the same
        ' cancellation limits as the other state-less overloads.
        Me.SystemEmailSettingsGetAsync(SessionID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub SystemEmailSettingsGetAsync(ByVal SessionID As String, ByVal userState As Object)
        ' The same lazily created, cached delegate pattern is used here as for every other
        ' operation, one field per operation.
        If (Me.SystemEmailSettingsGetOperationCompleted Is Nothing) Then
            Me.SystemEmailSettingsGetOperationCompleted = AddressOf Me.OnSystemEmailSettingsGetOperationCompleted
        End If
        ' The parameter array passed here must have the same shape as the one in the blocking
        ' call, so that both forms send an identical request.
        Me.InvokeAsync("SystemEmailSettingsGet", New Object() {SessionID}, Me.SystemEmailSettingsGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnSystemEmailSettingsGetOperationCompleted(ByVal arg As Object)
        ' When no subscriber is attached, the finished call is dropped silently.
        If (Not (Me.SystemEmailSettingsGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The event args receive the whole Results array, not a single value.
            RaiseEvent SystemEmailSettingsGetCompleted(Me, New SystemEmailSettingsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserLogon", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserLogon(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByRef Message As String, ByRef DeveloperMessage As String) As LS_USER_VALIDATE
        ' Message and DeveloperMessage are ByRef, so their current values are serialised into the
        ' request as well. After the call they are replaced with the values the service returns.
        ' TimeoutMinutes and Mode are sent as an integer and an enum value.
        Dim results() As Object = Me.Invoke("UserLogon", New Object() {SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage})
        ' The reply array has three entries. Index 0 is the LS_USER_VALIDATE result, index 1 is
        ' Message and index 2 is DeveloperMessage, following the order of the ByRef parameters in
        ' the signature.
        Message = CType(results(1),String)
        DeveloperMessage = CType(results(2),String)
        ' The enum return value is read last, after both ByRef outputs have been written, so the
        ' caller sees all three together.
        Return CType(results(0),LS_USER_VALIDATE)
    End Function
    
    '''<remarks/>
    Public Function BeginUserLogon(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal Message As String, ByVal DeveloperMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' In the Begin form the two message parameters are ByVal, because only their outgoing
        ' values matter here. The returned messages come back through EndUserLogon.
        Return Me.BeginInvoke("UserLogon", New Object() {SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUserLogon(ByVal asyncResult As System.IAsyncResult, ByRef Message As String, ByRef DeveloperMessage As String) As LS_USER_VALIDATE
        ' EndUserLogon must receive the IAsyncResult from BeginUserLogon. Otherwise the indices
        ' below would not line up with this operation's reply.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Index 1 of the reply is Message and index 2 is DeveloperMessage, the same layout the
        ' blocking UserLogon reads.
        Message = CType(results(1),String)
        DeveloperMessage = CType(results(2),String)
        Return CType(results(0),LS_USER_VALIDATE)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UserLogonAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal Message As String, ByVal DeveloperMessage As String)
        ' Forwards Nothing as userState, so this logon cannot be cancelled on its own.
        Me.UserLogonAsync(SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UserLogonAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal Message As String, ByVal DeveloperMessage As String, ByVal userState As Object)
        If (Me.UserLogonOperationCompleted Is Nothing) Then
            Me.UserLogonOperationCompleted = AddressOf Me.OnUserLogonOperationCompleted
        End If
        ' In the Async form the returned Message and DeveloperMessage are not written back to any
        ' caller variable. They stay in the Results array at indices 1 and 2 and reach the handler
        ' through the completed event args.
        Me.InvokeAsync("UserLogon", New Object() {SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage}, Me.UserLogonOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserLogonOperationCompleted(ByVal arg As Object)
        ' The logon result is discarded unless a UserLogonCompleted handler is attached.
        If (Not (Me.UserLogonCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The args object receives all three reply slots, which keeps the message outputs
            ' available to the handler.
            RaiseEvent UserLogonCompleted(Me, New UserLogonCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserLogoff", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserLogoff(ByVal SessionID As String, ByVal UserCode As String, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
        ' Logoff sends four values, two of them ByRef messages, so the reply again has three
        ' entries: the Boolean result followed by Message and DeveloperMessage.
        Dim results() As Object = Me.Invoke("UserLogoff", New Object() {SessionID, UserCode, Message, DeveloperMessage})
        Message = CType(results(1),String)
        DeveloperMessage = CType(results(2),String)
        ' The result is read from index 0 and converted to Boolean.
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginUserLogoff(ByVal SessionID As String, ByVal UserCode As String, ByVal Message As String, ByVal DeveloperMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Message and DeveloperMessage are sent as plain input values. Their returned counterparts
        ' are read in EndUserLogoff.
        Return Me.BeginInvoke("UserLogoff", New Object() {SessionID, UserCode, Message, DeveloperMessage}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUserLogoff(ByVal asyncResult As System.IAsyncResult, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
        ' Any error from the logoff request is rethrown here rather than in BeginUserLogoff.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Message = CType(results(1),String)
        ' Index 2 holds DeveloperMessage, the second ByRef output.
        DeveloperMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UserLogoffAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal Message As String, ByVal DeveloperMessage As String)
        ' Uses Nothing as the state object.
        Me.UserLogoffAsync(SessionID, UserCode, Message, DeveloperMessage, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UserLogoffAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal Message As String, ByVal DeveloperMessage As String, ByVal userState As Object)
        If (Me.UserLogoffOperationCompleted Is Nothing) Then
            Me.UserLogoffOperationCompleted = AddressOf Me.OnUserLogoffOperationCompleted
        End If
        ' Completion is posted through the cached UserLogoffOperationCompleted delegate.
        Me.InvokeAsync("UserLogoff", New Object() {SessionID, UserCode, Message, DeveloperMessage}, Me.UserLogoffOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserLogoffOperationCompleted(ByVal arg As Object)
        ' The check is against the event's backing field. Replacing the event with a custom event
        ' declaration would remove that field and break this line.
        If (Not (Me.UserLogoffCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserLogoffCompleted(Me, New UserLogoffCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserValidate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserValidate(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByRef Message As String) As LS_USER_VALIDATE
        ' Only Message is ByRef here, so the reply array has two entries: the validation result at
        ' index 0 and Message at index 1. LastAttempt is sent as a plain Boolean.
        Dim results() As Object = Me.Invoke("UserValidate", New Object() {SessionID, UserCode, UserPassword, Mode, LastAttempt, Message})
        ' Message is overwritten with the service's reply, even when the call began with a
        ' caller-supplied value.
        Message = CType(results(1),String)
        Return CType(results(0),LS_USER_VALIDATE)
    End Function
    
    '''<remarks/>
    Public Function BeginUserValidate(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByVal Message As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Message travels as input only. EndUserValidate reads the returned value back.
        Return Me.BeginInvoke("UserValidate", New Object() {SessionID, UserCode, UserPassword, Mode, LastAttempt, Message}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUserValidate(ByVal asyncResult As System.IAsyncResult, ByRef Message As String) As LS_USER_VALIDATE
        ' EndUserValidate must get the IAsyncResult from BeginUserValidate, so that index 1 really
        ' is Message.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Message = CType(results(1),String)
        Return CType(results(0),LS_USER_VALIDATE)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UserValidateAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByVal Message As String)
        ' Forwards Nothing for userState.
        Me.UserValidateAsync(SessionID, UserCode, UserPassword, Mode, LastAttempt, Message, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UserValidateAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByVal Message As String, ByVal userState As Object)
        If (Me.UserValidateOperationCompleted Is Nothing) Then
            Me.UserValidateOperationCompleted = AddressOf Me.OnUserValidateOperationCompleted
        End If
        ' Six values are sent, the same as in the blocking call. The returned Message is reachable
        ' only through the completed event args.
        Me.InvokeAsync("UserValidate", New Object() {SessionID, UserCode, UserPassword, Mode, LastAttempt, Message}, Me.UserValidateOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserValidateOperationCompleted(ByVal arg As Object)
        ' Without a subscriber to UserValidateCompleted, the validation outcome is lost.
        If (Not (Me.UserValidateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserValidateCompleted(Me, New UserValidateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserPasswordChange", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByRef ErrorMessage As String) As Boolean
        ' Both NewPassword1 and NewPassword2 are sent unchanged, and no comparison is made on the
        ' client side. ErrorMessage is ByRef and comes back at index 1.
        Dim results() As Object = Me.Invoke("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage})
        ' ErrorMessage is read before the Boolean result at index 0, and both come from the same
        ' reply array.
        ErrorMessage = CType(results(1),String)
        ' The Boolean at index 0 is the change outcome, returned after ErrorMessage has been
        ' filled.
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginUserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' ErrorMessage goes out as input only. The returned text is collected by
        ' EndUserPasswordChange.
        Return Me.BeginInvoke("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUserPasswordChange(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
        ' The matching End call must be made even if only the error text is needed, because a
        ' fault is rethrown only there.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ErrorMessage = CType(results(1),String)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UserPasswordChangeAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String)
        ' Forwards Nothing for userState.
        Me.UserPasswordChangeAsync(SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UserPasswordChangeAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserPasswordChangeOperationCompleted Is Nothing) Then
            Me.UserPasswordChangeOperationCompleted = AddressOf Me.OnUserPasswordChangeOperationCompleted
        End If
        ' The password values are placed in the request in the same order as in the blocking call.
        ' Changing that order would send them under the wrong parameter names.
        Me.InvokeAsync("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage}, Me.UserPasswordChangeOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserPasswordChangeOperationCompleted(ByVal arg As Object)
        ' The change outcome is dropped if nothing is subscribed to UserPasswordChangeCompleted.
        If (Not (Me.UserPasswordChangeCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserPasswordChangeCompleted(Me, New UserPasswordChangeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserFind(ByVal SessionID As String, ByVal UserCode As String) As csDtoUserItem
        ' UserFind has no ByRef parameters, so the reply array holds only the found item at index
        ' 0.
        Dim results() As Object = Me.Invoke("UserFind", New Object() {SessionID, UserCode})
        ' The item is cast straight to csDtoUserItem. No other element of the reply is read.
        Return CType(results(0),csDtoUserItem)
    End Function
    
    '''<remarks/>
    Public Function BeginUserFind(ByVal SessionID As String, ByVal UserCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Sends SessionID and UserCode in that order, matching the blocking call.
        Return Me.BeginInvoke("UserFind", New Object() {SessionID, UserCode}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUserFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserItem
        ' Completes a BeginUserFind call and rethrows its error, if any.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserItem)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UserFindAsync(ByVal SessionID As String, ByVal UserCode As String)
        ' Forwards Nothing for userState.
        Me.UserFindAsync(SessionID, UserCode, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UserFindAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal userState As Object)
        If (Me.UserFindOperationCompleted Is Nothing) Then
            Me.UserFindOperationCompleted = AddressOf Me.OnUserFindOperationCompleted
        End If
        ' Completion goes through the cached UserFindOperationCompleted delegate on the caller's
        ' captured context.
        Me.InvokeAsync("UserFind", New Object() {SessionID, UserCode}, Me.UserFindOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserFindOperationCompleted(ByVal arg As Object)
        ' Nothing is raised if UserFindCompleted has no handler.
        If (Not (Me.UserFindCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserFindCompleted(Me, New UserFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserListGet(ByVal SessionID As String) As csDtoUserList
        ' Only the session identifier is sent, and the whole list comes back as a single
        ' csDtoUserList at index 0.
        Dim results() As Object = Me.Invoke("UserListGet", New Object() {SessionID})
        Return CType(results(0),csDtoUserList)
    End Function
    
    '''<remarks/>
    Public Function BeginUserListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The callback runs on completion. asyncState is returned through the IAsyncResult.
        Return Me.BeginInvoke("UserListGet", New Object() {SessionID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUserListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserList
        ' Blocks until the list arrives if the call has not yet finished.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UserListGetAsync(ByVal SessionID As String)
        ' Forwards Nothing for userState.
        Me.UserListGetAsync(SessionID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UserListGetAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.UserListGetOperationCompleted Is Nothing) Then
            Me.UserListGetOperationCompleted = AddressOf Me.OnUserListGetOperationCompleted
        End If
        ' Same request shape as UserListGet, dispatched in the background.
        Me.InvokeAsync("UserListGet", New Object() {SessionID}, Me.UserListGetOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserListGetOperationCompleted(ByVal arg As Object)
        ' The list reply is discarded without a UserListGetCompleted subscriber.
        If (Not (Me.UserListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserListGetCompleted(Me, New UserListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecItem
        ' The lookup key is sent under the parameter name Code, not UserCode, because the wrapped
        ' parameter style names request elements after the method parameters.
        Dim results() As Object = Me.Invoke("UserRemoteSecurityFind", New Object() {SessionID, Code})
        Return CType(results(0),csDtoUserRemoteSecItem)
    End Function
    
    '''<remarks/>
    Public Function BeginUserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Sends SessionID and Code in that order.
        Return Me.BeginInvoke("UserRemoteSecurityFind", New Object() {SessionID, Code}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUserRemoteSecurityFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecItem
        ' Completes a BeginUserRemoteSecurityFind call and returns index 0 as
        ' csDtoUserRemoteSecItem.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserRemoteSecItem)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UserRemoteSecurityFindAsync(ByVal SessionID As String, ByVal Code As String)
        ' Forwards Nothing for userState.
        Me.UserRemoteSecurityFindAsync(SessionID, Code, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UserRemoteSecurityFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityFindOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityFindOperationCompleted = AddressOf Me.OnUserRemoteSecurityFindOperationCompleted
        End If
        ' Posts completion through the cached UserRemoteSecurityFindOperationCompleted delegate.
        Me.InvokeAsync("UserRemoteSecurityFind", New Object() {SessionID, Code}, Me.UserRemoteSecurityFindOperationCompleted, userState)
    End Sub
    
    Private Sub OnUserRemoteSecurityFindOperationCompleted(ByVal arg As Object)
        ' The lookup result is dropped when no handler is attached.
        If (Not (Me.UserRemoteSecurityFindCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityFindCompleted(Me, New UserRemoteSecurityFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityListGet(ByVal SessionID As String) As csDtoUserRemoteSecList
        ' Returns the whole remote security list as one csDtoUserRemoteSecList at index 0.
        Dim results() As Object = Me.Invoke("UserRemoteSecurityListGet", New Object() {SessionID})
        Return CType(results(0),csDtoUserRemoteSecList)
    End Function
    
    '''<remarks/>
    Public Function BeginUserRemoteSecurityListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Non-blocking start of the list request. EndUserRemoteSecurityListGet collects the reply.
        Return Me.BeginInvoke("UserRemoteSecurityListGet", New Object() {SessionID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUserRemoteSecurityListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecList
        ' Rethrows any fault from the call and otherwise casts index 0 to the list type.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserRemoteSecList)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UserRemoteSecurityListGetAsync(ByVal SessionID As String)
        ' Forwards Nothing as userState to the two-argument overload of this operation.
        Me.UserRemoteSecurityListGetAsync(SessionID, Nothing)
    End Sub
    
End Class
End Namespace
