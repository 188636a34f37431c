Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace Global.Agora.WS.Stubs.Alrivik
    Partial Public Class Alrivik
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The action URI and namespaces must match the service contract exactly. Invoke finds this
        ''' attribute through the method name string it is given, so every "Reset" literal below
        ''' must stay equal to this Sub's name. With wrapped literal binding, each parameter name
        ''' becomes an element name in the request, so renaming Password changes what the service
        ''' receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/Reset", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub Reset(ByVal Password As String)
            ' There is no return value and no ByRef argument, so the result array is not read. A
            ' fault from the service comes back as an exception thrown from this call.
            Me.Invoke("Reset", New Object() {Password})
        End Sub

        ''' <summary>
        ''' This returns at once and does not wait for the service. EndReset must be called with the
        ''' returned IAsyncResult to finish the call and see any failure.
        ''' </summary>
        Public Function BeginReset(ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Reset", New Object() {Password}, callback, asyncState)
        End Function

        Public Sub EndReset(ByVal asyncResult As System.IAsyncResult)
            ' Any failure of the call started by BeginReset is raised here, not in BeginReset.
            Me.EndInvoke(asyncResult)
        End Sub

        Public Overloads Sub ResetAsync(ByVal Password As String)
            ' Passing Nothing as userState means the completed event cannot tell this call apart
            ' from other Reset calls.
            Me.ResetAsync(Password, Nothing)
        End Sub

        Public Overloads Sub ResetAsync(ByVal Password As String, ByVal userState As Object)
            ' The delegate is created on first use and kept, so later calls reuse the same
            ' instance.
            If (Me.ResetOperationCompleted Is Nothing) Then
                Me.ResetOperationCompleted = AddressOf Me.OnResetOperationCompleted
            End If
            ' If a userState is still in use by a pending call, it is rejected. Overlapping calls
            ' need distinct state objects.
            Me.InvokeAsync("Reset", New Object() {Password}, Me.ResetOperationCompleted, userState)
        End Sub

        Private Sub OnResetOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the completion is dropped, and any error from the call
            ' goes unseen.
            If (Not (Me.ResetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Reset has no result, so plain AsyncCompletedEventArgs carries only the error,
                ' the cancel flag and the caller's state.
                RaiseEvent ResetCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SessionID and ErrorMessage are ByRef. Their current values are sent to the service, and
        ''' the values it returns replace them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionStart", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SessionStart(ByRef SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByRef ErrorMessage As String) As LS_SESSION_START
            ' The request array must follow the parameter order of the signature, ByRef values
            ' included.
            Dim results() As Object = Me.Invoke("SessionStart", New Object() {SessionID, ClientReference, SessionControl, DevKey, ErrorMessage})
            ' results(0) is always the return value, and the ByRef values follow in signature
            ' order: index 1 is SessionID and index 2 is ErrorMessage. Adding or reordering ByRef
            ' parameters shifts these indexes.
            SessionID = CType(results(1),String)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),LS_SESSION_START)
        End Function

        ''' <summary>
        ''' The ByRef parameters are ByVal here because the call has not finished yet. Their
        ''' returned values are only available from EndSessionStart.
        ''' </summary>
        Public Function BeginSessionStart(ByVal SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SessionStart", New Object() {SessionID, ClientReference, SessionControl, DevKey, ErrorMessage}, callback, asyncState)
        End Function

        ''' <summary>
        ''' This uses the same result layout as SessionStart: 0 is the return value, 1 is SessionID
        ''' and 2 is ErrorMessage.
        ''' </summary>
        Public Function EndSessionStart(ByVal asyncResult As System.IAsyncResult, ByRef SessionID As String, ByRef ErrorMessage As String) As LS_SESSION_START
            Dim results() As Object = Me.EndInvoke(asyncResult)
            SessionID = CType(results(1),String)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),LS_SESSION_START)
        End Function

        ''' <summary>
        ''' The event-based form cannot hand back ByRef values directly. SessionID and ErrorMessage
        ''' are only sent, and their new values arrive through the completed event.
        ''' </summary>
        Public Overloads Sub SessionStartAsync(ByVal SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByVal ErrorMessage As String)
            Me.SessionStartAsync(SessionID, ClientReference, SessionControl, DevKey, ErrorMessage, Nothing)
        End Sub

        Public Overloads Sub SessionStartAsync(ByVal SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.SessionStartOperationCompleted Is Nothing) Then
                Me.SessionStartOperationCompleted = AddressOf Me.OnSessionStartOperationCompleted
            End If
            ' The whole result array, including the returned SessionID and ErrorMessage, reaches
            ' SessionStartCompletedEventArgs through invokeArgs.Results.
            Me.InvokeAsync("SessionStart", New Object() {SessionID, ClientReference, SessionControl, DevKey, ErrorMessage}, Me.SessionStartOperationCompleted, userState)
        End Sub

        Private Sub OnSessionStartOperationCompleted(ByVal arg As Object)
            If (Not (Me.SessionStartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results is passed whole, with the same index layout as the blocking
                ' call.
                RaiseEvent SessionStartCompleted(Me, New SessionStartCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionIsValid", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SessionIsValid(ByVal SessionID As String) As String
            ' A call with a single input and no ByRef arguments, so only results(0) is meaningful.
            Dim results() As Object = Me.Invoke("SessionIsValid", New Object() {SessionID})
            Return CType(results(0),String)
        End Function

        Public Function BeginSessionIsValid(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SessionIsValid", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSessionIsValid(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        Public Overloads Sub SessionIsValidAsync(ByVal SessionID As String)
            Me.SessionIsValidAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SessionIsValidAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SessionIsValidOperationCompleted Is Nothing) Then
                Me.SessionIsValidOperationCompleted = AddressOf Me.OnSessionIsValidOperationCompleted
            End If
            Me.InvokeAsync("SessionIsValid", New Object() {SessionID}, Me.SessionIsValidOperationCompleted, userState)
        End Sub

        Private Sub OnSessionIsValidOperationCompleted(ByVal arg As Object)
            If (Not (Me.SessionIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SessionIsValidCompleted(Me, New SessionIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation takes no input, so no session is needed to call it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionIdGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SessionIdGet() As String
            ' New Object(-1) {} is an array with no elements, since an upper bound of -1 gives
            ' zero slots. Invoke still needs an array even when there are no parameters.
            Dim results() As Object = Me.Invoke("SessionIdGet", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Function BeginSessionIdGet(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same empty argument array as the blocking call; passing Nothing instead would
            ' not describe zero parameters.
            Return Me.BeginInvoke("SessionIdGet", New Object(-1) {}, callback, asyncState)
        End Function

        Public Function EndSessionIdGet(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        Public Overloads Sub SessionIdGetAsync()
            Me.SessionIdGetAsync(Nothing)
        End Sub

        Public Overloads Sub SessionIdGetAsync(ByVal userState As Object)
            If (Me.SessionIdGetOperationCompleted Is Nothing) Then
                Me.SessionIdGetOperationCompleted = AddressOf Me.OnSessionIdGetOperationCompleted
            End If
            ' The empty argument array is used here as well; the completed event alone delivers
            ' the returned string.
            Me.InvokeAsync("SessionIdGet", New Object(-1) {}, Me.SessionIdGetOperationCompleted, userState)
        End Sub

        Private Sub OnSessionIdGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SessionIdGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SessionIdGetCompleted(Me, New SessionIdGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' A session ID that the service no longer knows is reported through the returned value or
        ''' a fault, depending on the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionTerminate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SessionTerminate(ByVal SessionID As String) As LS_SESSION_TERMINATE
            Dim results() As Object = Me.Invoke("SessionTerminate", New Object() {SessionID})
            Return CType(results(0),LS_SESSION_TERMINATE)
        End Function

        Public Function BeginSessionTerminate(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SessionTerminate", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSessionTerminate(ByVal asyncResult As System.IAsyncResult) As LS_SESSION_TERMINATE
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),LS_SESSION_TERMINATE)
        End Function

        Public Overloads Sub SessionTerminateAsync(ByVal SessionID As String)
            Me.SessionTerminateAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SessionTerminateAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SessionTerminateOperationCompleted Is Nothing) Then
                Me.SessionTerminateOperationCompleted = AddressOf Me.OnSessionTerminateOperationCompleted
            End If
            Me.InvokeAsync("SessionTerminate", New Object() {SessionID}, Me.SessionTerminateOperationCompleted, userState)
        End Sub

        Private Sub OnSessionTerminateOperationCompleted(ByVal arg As Object)
            If (Not (Me.SessionTerminateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SessionTerminateCompleted(Me, New SessionTerminateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemAssemblyDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SystemAssemblyDetailsGet(ByVal SessionID As String) As csDtoSystemAssembly
            ' A missing object in the response gives Nothing here rather than an exception from
            ' the cast.
            Dim results() As Object = Me.Invoke("SystemAssemblyDetailsGet", New Object() {SessionID})
            Return CType(results(0),csDtoSystemAssembly)
        End Function

        Public Function BeginSystemAssemblyDetailsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SystemAssemblyDetailsGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSystemAssemblyDetailsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemAssembly
            ' EndInvoke throws if the call failed, so the cast is only reached on success.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSystemAssembly)
        End Function

        Public Overloads Sub SystemAssemblyDetailsGetAsync(ByVal SessionID As String)
            Me.SystemAssemblyDetailsGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SystemAssemblyDetailsGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SystemAssemblyDetailsGetOperationCompleted Is Nothing) Then
                Me.SystemAssemblyDetailsGetOperationCompleted = AddressOf Me.OnSystemAssemblyDetailsGetOperationCompleted
            End If
            Me.InvokeAsync("SystemAssemblyDetailsGet", New Object() {SessionID}, Me.SystemAssemblyDetailsGetOperationCompleted, userState)
        End Sub

        Private Sub OnSystemAssemblyDetailsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SystemAssemblyDetailsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SystemAssemblyDetailsGetCompleted(Me, New SystemAssemblyDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemSerialisationDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SystemSerialisationDetailsGet(ByVal SessionID As String) As csDtoSystemSerialisation
            Dim results() As Object = Me.Invoke("SystemSerialisationDetailsGet", New Object() {SessionID})
            Return CType(results(0),csDtoSystemSerialisation)
        End Function

        Public Function BeginSystemSerialisationDetailsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SystemSerialisationDetailsGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSystemSerialisationDetailsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemSerialisation
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSystemSerialisation)
        End Function

        Public Overloads Sub SystemSerialisationDetailsGetAsync(ByVal SessionID As String)
            Me.SystemSerialisationDetailsGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SystemSerialisationDetailsGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SystemSerialisationDetailsGetOperationCompleted Is Nothing) Then
                Me.SystemSerialisationDetailsGetOperationCompleted = AddressOf Me.OnSystemSerialisationDetailsGetOperationCompleted
            End If
            Me.InvokeAsync("SystemSerialisationDetailsGet", New Object() {SessionID}, Me.SystemSerialisationDetailsGetOperationCompleted, userState)
        End Sub

        Private Sub OnSystemSerialisationDetailsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SystemSerialisationDetailsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SystemSerialisationDetailsGetCompleted(Me, New SystemSerialisationDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemEmailSettingsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SystemEmailSettingsGet(ByVal SessionID As String) As csDtoSystemEmail
            ' As with the other getters, only results(0) is read because the call has no ByRef
            ' arguments.
            Dim results() As Object = Me.Invoke("SystemEmailSettingsGet", New Object() {SessionID})
            Return CType(results(0),csDtoSystemEmail)
        End Function

        Public Function BeginSystemEmailSettingsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SystemEmailSettingsGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSystemEmailSettingsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemEmail
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSystemEmail)
        End Function

        Public Overloads Sub SystemEmailSettingsGetAsync(ByVal SessionID As String)
            Me.SystemEmailSettingsGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SystemEmailSettingsGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SystemEmailSettingsGetOperationCompleted Is Nothing) Then
                Me.SystemEmailSettingsGetOperationCompleted = AddressOf Me.OnSystemEmailSettingsGetOperationCompleted
            End If
            Me.InvokeAsync("SystemEmailSettingsGet", New Object() {SessionID}, Me.SystemEmailSettingsGetOperationCompleted, userState)
        End Sub

        Private Sub OnSystemEmailSettingsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SystemEmailSettingsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SystemEmailSettingsGetCompleted(Me, New SystemEmailSettingsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The returned settings object can be edited and passed back to SystemDataLinkSettingsSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemDataLinkSettingsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SystemDataLinkSettingsGet(ByVal SessionID As String) As csDtoSystemDataLinkSettings
            Dim results() As Object = Me.Invoke("SystemDataLinkSettingsGet", New Object() {SessionID})
            Return CType(results(0),csDtoSystemDataLinkSettings)
        End Function

        Public Function BeginSystemDataLinkSettingsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SystemDataLinkSettingsGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSystemDataLinkSettingsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemDataLinkSettings
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSystemDataLinkSettings)
        End Function

        Public Overloads Sub SystemDataLinkSettingsGetAsync(ByVal SessionID As String)
            Me.SystemDataLinkSettingsGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SystemDataLinkSettingsGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SystemDataLinkSettingsGetOperationCompleted Is Nothing) Then
                Me.SystemDataLinkSettingsGetOperationCompleted = AddressOf Me.OnSystemDataLinkSettingsGetOperationCompleted
            End If
            Me.InvokeAsync("SystemDataLinkSettingsGet", New Object() {SessionID}, Me.SystemDataLinkSettingsGetOperationCompleted, userState)
        End Sub

        Private Sub OnSystemDataLinkSettingsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SystemDataLinkSettingsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SystemDataLinkSettingsGetCompleted(Me, New SystemDataLinkSettingsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Settings is ByRef. The object sent is replaced in the caller's variable by the object
        ''' the service returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemDataLinkSettingsSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SystemDataLinkSettingsSet(ByVal SessionID As String, ByRef Settings As csDtoSystemDataLinkSettings)
            ' Settings is serialised into the request at this point. Changes made to it afterwards
            ' by another thread are not sent.
            Dim results() As Object = Me.Invoke("SystemDataLinkSettingsSet", New Object() {SessionID, Settings})
            ' This is a Sub, so there is no return value at index 0. results(0) is the returned
            ' Settings. The caller's variable now refers to a new object, and the instance passed
            ' in is not updated.
            Settings = CType(results(0),csDtoSystemDataLinkSettings)
        End Sub

        ''' <summary>
        ''' Settings is ByVal here. The object the service returns is only available through
        ''' EndSystemDataLinkSettingsSet.
        ''' </summary>
        Public Function BeginSystemDataLinkSettingsSet(ByVal SessionID As String, ByVal Settings As csDtoSystemDataLinkSettings, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SystemDataLinkSettingsSet", New Object() {SessionID, Settings}, callback, asyncState)
        End Function

        Public Sub EndSystemDataLinkSettingsSet(ByVal asyncResult As System.IAsyncResult, ByRef Settings As csDtoSystemDataLinkSettings)
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' This uses the same layout as the blocking call: index 0 is the returned Settings.
            Settings = CType(results(0),csDtoSystemDataLinkSettings)
        End Sub

        ''' <summary>
        ''' The caller's Settings variable is never replaced in this form. The returned settings are
        ''' only reachable through the completed event.
        ''' </summary>
        Public Overloads Sub SystemDataLinkSettingsSetAsync(ByVal SessionID As String, ByVal Settings As csDtoSystemDataLinkSettings)
            Me.SystemDataLinkSettingsSetAsync(SessionID, Settings, Nothing)
        End Sub

        Public Overloads Sub SystemDataLinkSettingsSetAsync(ByVal SessionID As String, ByVal Settings As csDtoSystemDataLinkSettings, ByVal userState As Object)
            If (Me.SystemDataLinkSettingsSetOperationCompleted Is Nothing) Then
                Me.SystemDataLinkSettingsSetOperationCompleted = AddressOf Me.OnSystemDataLinkSettingsSetOperationCompleted
            End If
            Me.InvokeAsync("SystemDataLinkSettingsSet", New Object() {SessionID, Settings}, Me.SystemDataLinkSettingsSetOperationCompleted, userState)
        End Sub

        Private Sub OnSystemDataLinkSettingsSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SystemDataLinkSettingsSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The returned Settings travels as results(0) inside invokeArgs.Results.
                RaiseEvent SystemDataLinkSettingsSetCompleted(Me, New SystemDataLinkSettingsSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Message and DeveloperMessage are ByRef and are sent as inputs as well as outputs.
        ''' TimeoutMinutes is passed on unchecked, so zero or negative values reach the service as
        ''' given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserLogon", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserLogon(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByRef Message As String, ByRef DeveloperMessage As String) As LS_USER_VALIDATE
            ' Arguments are sent in signature order; Message and DeveloperMessage come back at
            ' indexes 1 and 2.
            Dim results() As Object = Me.Invoke("UserLogon", New Object() {SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage})
            ' Both messages are read before the return value is cast. All three come from the same
            ' result array, so this order only matters for readability.
            Message = CType(results(1),String)
            DeveloperMessage = CType(results(2),String)
            Return CType(results(0),LS_USER_VALIDATE)
        End Function

        ''' <summary>
        ''' Message and DeveloperMessage are ByVal here. Their returned values come from
        ''' EndUserLogon.
        ''' </summary>
        Public Function BeginUserLogon(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal Message As String, ByVal DeveloperMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserLogon", New Object() {SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage}, callback, asyncState)
        End Function

        ''' <summary>
        ''' This uses the same result layout as UserLogon: 0 is the return value, 1 is Message and 2
        ''' is DeveloperMessage.
        ''' </summary>
        Public Function EndUserLogon(ByVal asyncResult As System.IAsyncResult, ByRef Message As String, ByRef DeveloperMessage As String) As LS_USER_VALIDATE
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Message = CType(results(1),String)
            DeveloperMessage = CType(results(2),String)
            Return CType(results(0),LS_USER_VALIDATE)
        End Function

        Public Overloads Sub UserLogonAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal Message As String, ByVal DeveloperMessage As String)
            ' Nothing is passed as userState, so the completed event carries no state to tell
            ' overlapping logons apart.
            Me.UserLogonAsync(SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage, Nothing)
        End Sub

    End Class

End Namespace
