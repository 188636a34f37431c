Namespace Global.Agora.WS.Stubs.Alrivik
    Partial Public Class Alrivik
        Inherits Global.System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' This is the event-based form, so the result arrives through UserLogonCompleted and never
        ''' through the parameters. Message and DeveloperMessage are sent as inputs only.
        ''' </summary>
        Public Overloads Sub UserLogonAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal Message As String, ByVal DeveloperMessage As String, ByVal userState As Object)
            ' The completion delegate is created on the first async call and cached in its field,
            ' so later calls reuse one delegate. Every Async method below follows this pattern.
            If (Me.UserLogonOperationCompleted Is Nothing) Then
                Me.UserLogonOperationCompleted = AddressOf Me.OnUserLogonOperationCompleted
            End If
            ' The string names the proxy method whose SOAP attribute describes the message. The
            ' array must list the values in that method's parameter order, because they are
            ' serialized by position. userState is returned in the completed event args and is the
            ' key CancelAsync takes to cancel this call.
            Me.InvokeAsync("UserLogon", New Object() {SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage}, Me.UserLogonOperationCompleted, userState)
        End Sub

        Private Sub OnUserLogonOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the completion is dropped along with any error, so a
            ' failed async logon goes unnoticed. The same applies to every handler below.
            If (Not (Me.UserLogonCompletedEvent) Is Nothing) Then
                ' arg always comes from InvokeAsync as InvokeCompletedEventArgs. Results has the
                ' same layout as the synchronous call, with the return value first and then the
                ' ByRef values.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserLogonCompleted(Me, New UserLogonCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserSingleSignOnHash", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserSingleSignOnHash(ByVal SessionID As String, ByVal Validate As String, ByRef Hash As String, ByRef ErrorMessage As String) As Boolean
            ' Request and response both carry Hash and ErrorMessage because a ByRef parameter
            ' travels both ways in a wrapped SOAP call. The response array puts the Boolean return
            ' at index 0 and then the ByRef values in declaration order, so 1 is Hash and 2 is
            ' ErrorMessage. Reordering the parameters moves these indexes.
            Dim results() As Object = Me.Invoke("UserSingleSignOnHash", New Object() {SessionID, Validate, Hash, ErrorMessage})
            ' This always overwrites what the caller passed in. If the response holds no Hash
            ' element, the caller's variable becomes Nothing.
            Hash = CType(results(1), String)
            ErrorMessage = CType(results(2), String)
            ' CType of Nothing to Boolean yields False, so a missing return element reads as a
            ' failed call.
            Return CType(results(0), Boolean)
        End Function

        ''' <summary>
        ''' Begin takes Hash and ErrorMessage ByVal only to fill the request. Their returned values
        ''' reach the caller only through the matching End call.
        ''' </summary>
        Public Function BeginUserSingleSignOnHash(ByVal SessionID As String, ByVal Validate As String, ByVal Hash As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserSingleSignOnHash", New Object() {SessionID, Validate, Hash, ErrorMessage}, callback, asyncState)
        End Function

        ''' <summary>
        ''' asyncResult must be the value returned by BeginUserSingleSignOnHash on this same
        ''' instance. EndInvoke blocks until the call finishes, and any fault or transport failure
        ''' is rethrown here instead of in Begin.
        ''' </summary>
        Public Function EndUserSingleSignOnHash(ByVal asyncResult As System.IAsyncResult, ByRef Hash As String, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Hash = CType(results(1), String)
            ErrorMessage = CType(results(2), String)
            Return CType(results(0), Boolean)
        End Function

        ''' <summary>
        ''' Passing Nothing as userState leaves concurrent calls of this operation indistinguishable
        ''' in the completed event, and they cannot be cancelled one by one.
        ''' </summary>
        Public Overloads Sub UserSingleSignOnHashAsync(ByVal SessionID As String, ByVal Validate As String, ByVal Hash As String, ByVal ErrorMessage As String)
            Me.UserSingleSignOnHashAsync(SessionID, Validate, Hash, ErrorMessage, Nothing)
        End Sub

        Public Overloads Sub UserSingleSignOnHashAsync(ByVal SessionID As String, ByVal Validate As String, ByVal Hash As String, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserSingleSignOnHashOperationCompleted Is Nothing) Then
                Me.UserSingleSignOnHashOperationCompleted = AddressOf Me.OnUserSingleSignOnHashOperationCompleted
            End If
            Me.InvokeAsync("UserSingleSignOnHash", New Object() {SessionID, Validate, Hash, ErrorMessage}, Me.UserSingleSignOnHashOperationCompleted, userState)
        End Sub

        Private Sub OnUserSingleSignOnHashOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserSingleSignOnHashCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keeps the synchronous layout: the Boolean at 0, Hash at 1 and
                ' ErrorMessage at 2.
                RaiseEvent UserSingleSignOnHashCompleted(Me, New UserSingleSignOnHashCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserLogoff", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserLogoff(ByVal SessionID As String, ByVal UserCode As String, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
            ' The layout matches UserSingleSignOnHash: index 0 is the Boolean result, 1 is Message
            ' and 2 is DeveloperMessage. Invoke blocks the calling thread and throws on a SOAP
            ' fault or a transport failure, so the caller's ByRef values stay unchanged in that
            ' case.
            Dim results() As Object = Me.Invoke("UserLogoff", New Object() {SessionID, UserCode, Message, DeveloperMessage})
            Message = CType(results(1), String)
            DeveloperMessage = CType(results(2), String)
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginUserLogoff(ByVal SessionID As String, ByVal UserCode As String, ByVal Message As String, ByVal DeveloperMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserLogoff", New Object() {SessionID, UserCode, Message, DeveloperMessage}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Only an IAsyncResult from BeginUserLogoff on this instance is valid here. Message and
        ''' DeveloperMessage are read from the same positions as in the synchronous call.
        ''' </summary>
        Public Function EndUserLogoff(ByVal asyncResult As System.IAsyncResult, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Message = CType(results(1), String)
            DeveloperMessage = CType(results(2), String)
            Return CType(results(0), Boolean)
        End Function

        Public Overloads Sub UserLogoffAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal Message As String, ByVal DeveloperMessage As String)
            Me.UserLogoffAsync(SessionID, UserCode, Message, DeveloperMessage, Nothing)
        End Sub

        Public Overloads Sub UserLogoffAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal Message As String, ByVal DeveloperMessage As String, ByVal userState As Object)
            If (Me.UserLogoffOperationCompleted Is Nothing) Then
                Me.UserLogoffOperationCompleted = AddressOf Me.OnUserLogoffOperationCompleted
            End If
            ' The values are listed in UserLogoff's parameter order. Message and DeveloperMessage
            ' are sent, and their returned values appear only in the event args.
            Me.InvokeAsync("UserLogoff", New Object() {SessionID, UserCode, Message, DeveloperMessage}, Me.UserLogoffOperationCompleted, userState)
        End Sub

        Private Sub OnUserLogoffOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserLogoffCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the Boolean at 0, Message at 1 and DeveloperMessage at 2.
                RaiseEvent UserLogoffCompleted(Me, New UserLogoffCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserValidate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserValidate(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByRef Message As String) As LS_USER_VALIDATE
            ' Only Message is ByRef, so the response array has two entries: the validation result
            ' at 0 and Message at 1. Mode and LastAttempt are sent as given, and this proxy does
            ' not interpret them.
            Dim results() As Object = Me.Invoke("UserValidate", New Object() {SessionID, UserCode, UserPassword, Mode, LastAttempt, Message})
            Message = CType(results(1), String)
            ' CType of Nothing to an enum yields its zero value, so a missing return element comes
            ' back as that member and not as an error.
            Return CType(results(0), LS_USER_VALIDATE)
        End Function

        Public Function BeginUserValidate(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByVal Message As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserValidate", New Object() {SessionID, UserCode, UserPassword, Mode, LastAttempt, Message}, callback, asyncState)
        End Function

        ''' <summary>
        ''' The same two-entry layout as UserValidate applies. The call must pair with
        ''' BeginUserValidate on this instance.
        ''' </summary>
        Public Function EndUserValidate(ByVal asyncResult As System.IAsyncResult, ByRef Message As String) As LS_USER_VALIDATE
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Message = CType(results(1), String)
            Return CType(results(0), LS_USER_VALIDATE)
        End Function

        Public Overloads Sub UserValidateAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByVal Message As String)
            Me.UserValidateAsync(SessionID, UserCode, UserPassword, Mode, LastAttempt, Message, Nothing)
        End Sub

        Public Overloads Sub UserValidateAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByVal Message As String, ByVal userState As Object)
            If (Me.UserValidateOperationCompleted Is Nothing) Then
                Me.UserValidateOperationCompleted = AddressOf Me.OnUserValidateOperationCompleted
            End If
            ' The array order must match UserValidate's signature, because the values are mapped
            ' to message parts by position.
            Me.InvokeAsync("UserValidate", New Object() {SessionID, UserCode, UserPassword, Mode, LastAttempt, Message}, Me.UserValidateOperationCompleted, userState)
        End Sub

        Private Sub OnUserValidateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserValidateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the validation result at 0 and Message at 1.
                RaiseEvent UserValidateCompleted(Me, New UserValidateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserPasswordChange", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByRef ErrorMessage As String) As Boolean
            ' Both new passwords are sent exactly as given, and this proxy does not compare them.
            ' Index 1 is the only ByRef value, ErrorMessage. A missing return element reads as
            ' False.
            Dim results() As Object = Me.Invoke("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage})
            ErrorMessage = CType(results(1), String)
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginUserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage}, callback, asyncState)
        End Function

        ''' <summary>
        ''' ErrorMessage is read from index 1, as in the synchronous call. A fault raised by the
        ''' service surfaces here as an exception, not in ErrorMessage.
        ''' </summary>
        Public Function EndUserPasswordChange(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1), String)
            Return CType(results(0), Boolean)
        End Function

        Public Overloads Sub UserPasswordChangeAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String)
            Me.UserPasswordChangeAsync(SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage, Nothing)
        End Sub

        Public Overloads Sub UserPasswordChangeAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserPasswordChangeOperationCompleted Is Nothing) Then
                Me.UserPasswordChangeOperationCompleted = AddressOf Me.OnUserPasswordChangeOperationCompleted
            End If
            ' The values go into the array in the same order as the synchronous method's
            ' parameters, so the shared SOAP description serializes them correctly.
            Me.InvokeAsync("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage}, Me.UserPasswordChangeOperationCompleted, userState)
        End Sub

        Private Sub OnUserPasswordChangeOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserPasswordChangeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the Boolean at 0 and ErrorMessage at 1.
                RaiseEvent UserPasswordChangeCompleted(Me, New UserPasswordChangeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserFind(ByVal SessionID As String, ByVal UserCode As String) As csDtoUserItem
            ' The call has no ByRef parameters, so the array holds only the item at index 0. If
            ' the response carries no item, the cast yields Nothing, and callers must check for it
            ' before use.
            Dim results() As Object = Me.Invoke("UserFind", New Object() {SessionID, UserCode})
            Return CType(results(0), csDtoUserItem)
        End Function

        Public Function BeginUserFind(ByVal SessionID As String, ByVal UserCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserFind", New Object() {SessionID, UserCode}, callback, asyncState)
        End Function

        Public Function EndUserFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The result has the same single-entry layout, and Nothing is possible here too.
            Return CType(results(0), csDtoUserItem)
        End Function

        Public Overloads Sub UserFindAsync(ByVal SessionID As String, ByVal UserCode As String)
            Me.UserFindAsync(SessionID, UserCode, Nothing)
        End Sub

        Public Overloads Sub UserFindAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal userState As Object)
            If (Me.UserFindOperationCompleted Is Nothing) Then
                Me.UserFindOperationCompleted = AddressOf Me.OnUserFindOperationCompleted
            End If
            Me.InvokeAsync("UserFind", New Object() {SessionID, UserCode}, Me.UserFindOperationCompleted, userState)
        End Sub

        Private Sub OnUserFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds only the found item, which may be Nothing.
                RaiseEvent UserFindCompleted(Me, New UserFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserListGet(ByVal SessionID As String) As csDtoUserList
            ' SessionID is the only argument, so the whole list comes back at index 0. It is
            ' Nothing if the response carries no list element.
            Dim results() As Object = Me.Invoke("UserListGet", New Object() {SessionID})
            Return CType(results(0), csDtoUserList)
        End Function

        Public Function BeginUserListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserListGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndUserListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), csDtoUserList)
        End Function

        Public Overloads Sub UserListGetAsync(ByVal SessionID As String)
            Me.UserListGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub UserListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.UserListGetOperationCompleted Is Nothing) Then
                Me.UserListGetOperationCompleted = AddressOf Me.OnUserListGetOperationCompleted
            End If
            Me.InvokeAsync("UserListGet", New Object() {SessionID}, Me.UserListGetOperationCompleted, userState)
        End Sub

        Private Sub OnUserListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserListGetCompleted(Me, New UserListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecItem
            ' Only the item is returned, at index 0. A response without one yields Nothing, not an
            ' exception.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityFind", New Object() {SessionID, Code})
            Return CType(results(0), csDtoUserRemoteSecItem)
        End Function

        Public Function BeginUserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityFind", New Object() {SessionID, Code}, callback, asyncState)
        End Function

        Public Function EndUserRemoteSecurityFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), csDtoUserRemoteSecItem)
        End Function

        Public Overloads Sub UserRemoteSecurityFindAsync(ByVal SessionID As String, ByVal Code As String)
            Me.UserRemoteSecurityFindAsync(SessionID, Code, Nothing)
        End Sub

        Public Overloads Sub UserRemoteSecurityFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityFindOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityFindOperationCompleted = AddressOf Me.OnUserRemoteSecurityFindOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityFind", New Object() {SessionID, Code}, Me.UserRemoteSecurityFindOperationCompleted, userState)
        End Sub

        Private Sub OnUserRemoteSecurityFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserRemoteSecurityFindCompleted(Me, New UserRemoteSecurityFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserRemoteSecurityListGet(ByVal SessionID As String) As csDtoUserRemoteSecList
            ' The list comes back at index 0, and an absent element yields Nothing.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityListGet", New Object() {SessionID})
            Return CType(results(0), csDtoUserRemoteSecList)
        End Function

        Public Function BeginUserRemoteSecurityListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityListGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndUserRemoteSecurityListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), csDtoUserRemoteSecList)
        End Function

        Public Overloads Sub UserRemoteSecurityListGetAsync(ByVal SessionID As String)
            Me.UserRemoteSecurityListGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub UserRemoteSecurityListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityListGetOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityListGetOperationCompleted = AddressOf Me.OnUserRemoteSecurityListGetOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityListGet", New Object() {SessionID}, Me.UserRemoteSecurityListGetOperationCompleted, userState)
        End Sub

        Private Sub OnUserRemoteSecurityListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserRemoteSecurityListGetCompleted(Me, New UserRemoteSecurityListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityGroupFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecGroupItem
            ' The group item comes back at index 0, and Nothing is possible when the response
            ' holds none.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupFind", New Object() {SessionID, Code})
            Return CType(results(0), csDtoUserRemoteSecGroupItem)
        End Function

        Public Function BeginUserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityGroupFind", New Object() {SessionID, Code}, callback, asyncState)
        End Function

        Public Function EndUserRemoteSecurityGroupFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecGroupItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), csDtoUserRemoteSecGroupItem)
        End Function

        Public Overloads Sub UserRemoteSecurityGroupFindAsync(ByVal SessionID As String, ByVal Code As String)
            Me.UserRemoteSecurityGroupFindAsync(SessionID, Code, Nothing)
        End Sub

        Public Overloads Sub UserRemoteSecurityGroupFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityGroupFindOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityGroupFindOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupFindOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityGroupFind", New Object() {SessionID, Code}, Me.UserRemoteSecurityGroupFindOperationCompleted, userState)
        End Sub

        Private Sub OnUserRemoteSecurityGroupFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityGroupFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserRemoteSecurityGroupFindCompleted(Me, New UserRemoteSecurityGroupFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

    End Class

End Namespace
