' Acts as the client side of a SOAP administration service. Each public operation puts its
' arguments into an Object array and passes that array, with the operation's name, to the
' inherited SoapHttpClientProtocol machinery. That machinery posts a document/literal request to
' Url and returns the decoded reply as an Object array, with the return value first and the ByRef
' values after it. Every operation can be called four ways: as a blocking call, as a Begin/End
' pair built on IAsyncResult, or through two ...Async overloads. The ...Async overloads send
' completion through a cached SendOrPostCallback to a private handler, which raises the matching
' ...Completed event. The Url and UseDefaultCredentials properties share a flag, so that default
' credentials switched on automatically for a localhost endpoint on a high port are switched off
' again when Url moves elsewhere.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

''' <summary>
''' The binding attribute names the SOAP binding and the XML namespace that every per-method
''' attribute below repeats. If the service namespace changes, every one of those strings must
''' change with it, or the server will not recognise the request elements. DebuggerStepThrough makes
''' the debugger step over these members, so a breakpoint must be set inside one of them on purpose
''' to watch a call being built. DesignerCategory "code" makes the IDE open this component-derived
''' class in the code view rather than in a designer.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="AdminSoap", [Namespace]:="http://www.vendor.example/Agora.WS/Admin")>  _
Public Class Admin
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Holds one SendOrPostCallback field per operation. Each field starts as Nothing and is filled
    ''' on the first ...Async call for its operation with a delegate to the matching private
    ''' On...OperationCompleted handler, so later calls reuse that one delegate instead of building
    ''' a new one each time. The fields belong to the instance, and each handler raises this
    ''' instance's events, so two proxies never deliver completions to each other's subscribers.
    ''' </summary>
    Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback

    Private AdminSessionReportGetOperationCompleted As System.Threading.SendOrPostCallback

    Private AdminTuneSetOperationCompleted As System.Threading.SendOrPostCallback

    Private AdminWorkersMaxGetOperationCompleted As System.Threading.SendOrPostCallback

    Private PingOperationCompleted As System.Threading.SendOrPostCallback

    Private ProductListGetOperationCompleted As System.Threading.SendOrPostCallback

    Private UserListGetOperationCompleted As System.Threading.SendOrPostCallback

    Private UserFindMappingOperationCompleted As System.Threading.SendOrPostCallback

    Private UserFindOperationCompleted As System.Threading.SendOrPostCallback

    Private UserPasswordChangeOperationCompleted As System.Threading.SendOrPostCallback

    Private UserCreateOperationCompleted As System.Threading.SendOrPostCallback

    Private UserUpdateOperationCompleted As System.Threading.SendOrPostCallback

    Private UserDeleteOperationCompleted As System.Threading.SendOrPostCallback

    ''' <summary>
    ''' The three logon-clearing operations are Subs with no return value. Their cached callbacks
    ''' still point at handlers, but those handlers build plain AsyncCompletedEventArgs rather than
    ''' a result-carrying type, because there is no result to carry.
    ''' </summary>
    Private UserClearLogonForOperationCompleted As System.Threading.SendOrPostCallback

    Private UserClearLogonOperationCompleted As System.Threading.SendOrPostCallback

    Private UserClearLogonAllOperationCompleted As System.Threading.SendOrPostCallback

    Private UserAllocationListGetOperationCompleted As System.Threading.SendOrPostCallback

    Private UserAllocationListSetOperationCompleted As System.Threading.SendOrPostCallback

    Private UserAllocationAdjustOperationCompleted As System.Threading.SendOrPostCallback

    Private UserProfileListGetOperationCompleted As System.Threading.SendOrPostCallback

    Private UserProfileFindOperationCompleted As System.Threading.SendOrPostCallback

    Private UserProfileCreateOperationCompleted As System.Threading.SendOrPostCallback

    Private UserProfileUpdateOperationCompleted As System.Threading.SendOrPostCallback

    Private UserProfileDeleteOperationCompleted As System.Threading.SendOrPostCallback

    Private UserRemoteSecurityFindOperationCompleted As System.Threading.SendOrPostCallback

    Private UserRemoteSecurityListGetOperationCompleted As System.Threading.SendOrPostCallback

    Private UserRemoteSecurityCreateOperationCompleted As System.Threading.SendOrPostCallback

    Private UserRemoteSecurityUpdateOperationCompleted As System.Threading.SendOrPostCallback

    Private UserRemoteSecurityDeleteOperationCompleted As System.Threading.SendOrPostCallback

    Private UserRemoteSecurityGroupFindOperationCompleted As System.Threading.SendOrPostCallback

    Private UserRemoteSecurityGroupListGetOperationCompleted As System.Threading.SendOrPostCallback

    Private UserRemoteSecurityGroupCreateOperationCompleted As System.Threading.SendOrPostCallback

    Private UserRemoteSecurityGroupUpdateOperationCompleted As System.Threading.SendOrPostCallback

    Private UserRemoteSecurityGroupDeleteOperationCompleted As System.Threading.SendOrPostCallback

    Private SecurityViewFindByCodeOperationCompleted As System.Threading.SendOrPostCallback

    Private SecurityViewFindByBitPositionOperationCompleted As System.Threading.SendOrPostCallback

    Private SecurityViewListGetOperationCompleted As System.Threading.SendOrPostCallback

    Private SecurityViewDeleteByCodeOperationCompleted As System.Threading.SendOrPostCallback

    Private SecurityViewDeleteByBitPositionOperationCompleted As System.Threading.SendOrPostCallback

    Private SecurityViewCreateOperationCompleted As System.Threading.SendOrPostCallback

    Private SecurityViewUpdateOperationCompleted As System.Threading.SendOrPostCallback

    ''' <summary>
    ''' Records whether the UseDefaultCredentials choice counts as deliberate, either because a
    ''' caller assigned the property or because the constructor found a non-local address. It is
    ''' False only when the constructor switched default credentials on by itself for a local
    ''' endpoint. While it is False, the Url setter switches those credentials back off when the
    ''' address stops being local.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean

    ''' <summary>
    ''' Sets the built-in service address and decides the credential flag from it. That address
    ''' names localhost but gives no port, so Uri.Port reports the HTTP default of 80. Because 80 is
    ''' below 1024, IsLocalFileSystemWebService returns False and the Else branch runs: default
    ''' credentials stay at the base class setting and the flag is marked as deliberate. A caller
    ''' who needs another endpoint must assign Url after construction.
    ''' </summary>
    Public Sub New()
        MyBase.New
        ' This assignment goes through the shadowing Url property, so its setter tests the
        ' previous, still unset base address before the new one is stored.
        Me.Url = "http://localhost/Agora.WS/Admin.asmx"
        ' Only an address whose host is localhost and whose port is 1024 or higher counts as local
        ' here. For example, with a localhost address on port 8080 this test is True: default
        ' credentials are switched on and the flag stays False. A later move of Url to another
        ' host would then undo that setting.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            ' This assignment goes through the shadowing UseDefaultCredentials property, whose
            ' setter marks the flag True. That is why the flag has to be reset to False on the
            ' next line, so the automatic choice is not mistaken for a caller's choice.
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' A non-local starting address means the constructor leaves credentials alone. Marking
            ' the flag True here stops the Url setter from ever resetting them on the caller's
            ' behalf.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub

    ''' <summary>
    ''' Shadows the base Url property instead of overriding it. The credential reset below therefore
    ''' runs only when the property is set through a variable typed as Admin; an assignment made
    ''' through a SoapHttpClientProtocol or WebClientProtocol reference goes straight to the base
    ''' setter and skips the check.
    ''' </summary>
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' The credential reset needs all three conditions at once: the current address is
            ' local, no caller has set UseDefaultCredentials, and the new address is not local.
            ' For example, after construction with a localhost address on port 8080 the flag is
            ' False; assigning an address on another host makes the first and third tests True, so
            ' default credentials are turned off. Moving from one local port to another local port
            ' leaves them on.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                ' Writes to the base property rather than the shadowing one, so the flag stays
                ' False. The reset remains automatic, and a caller's later explicit choice still
                ' takes precedence.
                MyBase.UseDefaultCredentials = false
            End If
            ' The address is stored only after the credential decision, because the test above
            ' must read the old address from MyBase.Url. If the address were stored first, the
            ' test would compare the new address with itself and the first and third conditions
            ' could never both hold.
            MyBase.Url = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base property so that every assignment made through this class counts as a
    ''' deliberate choice. After that, changing Url never alters credentials again for the life of
    ''' this instance.
    ''' </summary>
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            MyBase.UseDefaultCredentials = value
            ' The flag is set even when the value is False, so switching default credentials off
            ' explicitly also stops the Url setter from acting on its own later.
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property

    ''' <summary>
    ''' Each operation has one public event with its own handler delegate type. VB backs each event
    ''' with a hidden field named after the event plus "Event", and the On...OperationCompleted
    ''' handlers test that field for Nothing, so no event arguments are built when there are no
    ''' subscribers. Subscribers run when InvokeAsync reports completion, on the synchronization
    ''' context that was current when the ...Async method was called, which is the UI thread for a
    ''' call started from a form.
    ''' </summary>
    Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler

    Public Event AdminSessionReportGetCompleted As AdminSessionReportGetCompletedEventHandler

    Public Event AdminTuneSetCompleted As AdminTuneSetCompletedEventHandler

    Public Event AdminWorkersMaxGetCompleted As AdminWorkersMaxGetCompletedEventHandler

    Public Event PingCompleted As PingCompletedEventHandler

    Public Event ProductListGetCompleted As ProductListGetCompletedEventHandler

    Public Event UserListGetCompleted As UserListGetCompletedEventHandler

    Public Event UserFindMappingCompleted As UserFindMappingCompletedEventHandler

    Public Event UserFindCompleted As UserFindCompletedEventHandler

    Public Event UserPasswordChangeCompleted As UserPasswordChangeCompletedEventHandler

    Public Event UserCreateCompleted As UserCreateCompletedEventHandler

    Public Event UserUpdateCompleted As UserUpdateCompletedEventHandler

    Public Event UserDeleteCompleted As UserDeleteCompletedEventHandler

    ''' <summary>
    ''' The three logon-clearing events deliver only an error, a cancel flag and the user state. A
    ''' handler should read Error to learn whether the call failed, since there is no result to
    ''' inspect.
    ''' </summary>
    Public Event UserClearLogonForCompleted As UserClearLogonForCompletedEventHandler

    Public Event UserClearLogonCompleted As UserClearLogonCompletedEventHandler

    Public Event UserClearLogonAllCompleted As UserClearLogonAllCompletedEventHandler

    Public Event UserAllocationListGetCompleted As UserAllocationListGetCompletedEventHandler

    Public Event UserAllocationListSetCompleted As UserAllocationListSetCompletedEventHandler

    Public Event UserAllocationAdjustCompleted As UserAllocationAdjustCompletedEventHandler

    Public Event UserProfileListGetCompleted As UserProfileListGetCompletedEventHandler

    Public Event UserProfileFindCompleted As UserProfileFindCompletedEventHandler

    Public Event UserProfileCreateCompleted As UserProfileCreateCompletedEventHandler

    Public Event UserProfileUpdateCompleted As UserProfileUpdateCompletedEventHandler

    Public Event UserProfileDeleteCompleted As UserProfileDeleteCompletedEventHandler

    Public Event UserRemoteSecurityFindCompleted As UserRemoteSecurityFindCompletedEventHandler

    Public Event UserRemoteSecurityListGetCompleted As UserRemoteSecurityListGetCompletedEventHandler

    Public Event UserRemoteSecurityCreateCompleted As UserRemoteSecurityCreateCompletedEventHandler

    Public Event UserRemoteSecurityUpdateCompleted As UserRemoteSecurityUpdateCompletedEventHandler

    Public Event UserRemoteSecurityDeleteCompleted As UserRemoteSecurityDeleteCompletedEventHandler

    Public Event UserRemoteSecurityGroupFindCompleted As UserRemoteSecurityGroupFindCompletedEventHandler

    Public Event UserRemoteSecurityGroupListGetCompleted As UserRemoteSecurityGroupListGetCompletedEventHandler

    Public Event UserRemoteSecurityGroupCreateCompleted As UserRemoteSecurityGroupCreateCompletedEventHandler

    Public Event UserRemoteSecurityGroupUpdateCompleted As UserRemoteSecurityGroupUpdateCompletedEventHandler

    Public Event UserRemoteSecurityGroupDeleteCompleted As UserRemoteSecurityGroupDeleteCompletedEventHandler

    Public Event SecurityViewFindByCodeCompleted As SecurityViewFindByCodeCompletedEventHandler

    Public Event SecurityViewFindByBitPositionCompleted As SecurityViewFindByBitPositionCompletedEventHandler

    Public Event SecurityViewListGetCompleted As SecurityViewListGetCompletedEventHandler

    Public Event SecurityViewDeleteByCodeCompleted As SecurityViewDeleteByCodeCompletedEventHandler

    Public Event SecurityViewDeleteByBitPositionCompleted As SecurityViewDeleteByBitPositionCompletedEventHandler

    Public Event SecurityViewCreateCompleted As SecurityViewCreateCompletedEventHandler

    Public Event SecurityViewUpdateCompleted As SecurityViewUpdateCompletedEventHandler

    ''' <summary>
    ''' The first attribute argument is sent as the SOAPAction header. Wrapped places the parameters
    ''' inside a request element named after the operation, and Literal serialises them by XML
    ''' schema rules in the service namespace. Invoke finds this method's metadata from the string
    ''' name passed to it, so that string and the method name must stay identical; renaming one
    ''' without the other breaks every variant of the call.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/HelloWorld", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function HelloWorld() As String
        ' New Object(-1) {} is a zero-length array, because a VB array bound gives the upper index
        ' and -1 therefore leaves no elements. That matches an operation with no parameters.
        ' Invoke blocks until the reply arrives, and a SOAP fault returned by the server is thrown
        ' as a SoapException from this line.
        Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
        ' Index 0 of the reply array always holds the operation's return value. Any ByRef
        ' arguments of other operations follow from index 1 onwards, in the order they are
        ' declared.
        Return CType(results(0),String)
    End Function

    ''' <summary>
    ''' Starts the same request without blocking and returns the IAsyncResult that must later be
    ''' passed to EndHelloWorld. The callback, if one is given, runs when the reply arrives, and
    ''' asyncState comes back through IAsyncResult.AsyncState so the callback can tell calls apart.
    ''' </summary>
    Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
    End Function

    Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke waits if the call is still running and then rethrows any error the request
        ' met. Failures therefore surface here, not in BeginHelloWorld, and each Begin call needs
        ' exactly one End call with its IAsyncResult.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function

    ''' <summary>
    ''' Passes Nothing as the user state, so the completion event reports UserState as Nothing and
    ''' cannot be linked to a particular call by that value.
    ''' </summary>
    Public Overloads Sub HelloWorldAsync()
        Me.HelloWorldAsync(Nothing)
    End Sub

    ''' <summary>
    ''' Uses the event-based pattern: InvokeAsync returns at once, and on completion hands the
    ''' cached delegate an InvokeCompletedEventArgs holding the results, error, cancel flag and user
    ''' state. Each pending call should get its own userState object so that CancelAsync and event
    ''' handlers can tell calls apart.
    ''' </summary>
    Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
        ' Creates the delegate lazily on the first call. Every later call with this instance
        ' reuses the same delegate and therefore reaches the same handler.
        If (Me.HelloWorldOperationCompleted Is Nothing) Then
            Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
        End If
        Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Runs once the exchange has finished. The argument is the InvokeCompletedEventArgs built by
    ''' InvokeAsync, which is why the cast below holds. The whole results array, not just index 0,
    ''' is passed on, and the event arguments object is responsible for unpacking it.
    ''' </summary>
    Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
        ' Tests the hidden backing field of HelloWorldCompleted. With no subscribers, the reply,
        ' or the error, is dropped without any trace.
        If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Has no parameters at all, so no session identifier travels with this request. The reply
    ''' element is deserialised into a csDtoAdminReportList.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/AdminSessionReportGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function AdminSessionReportGet() As csDtoAdminReportList
        ' The zero-length argument array must match the parameterless signature. Adding a
        ' parameter to this method without adding it to the array would send a request with fewer
        ' values than the metadata describes.
        Dim results() As Object = Me.Invoke("AdminSessionReportGet", New Object(-1) {})
        Return CType(results(0),csDtoAdminReportList)
    End Function

    Public Function BeginAdminSessionReportGet(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("AdminSessionReportGet", New Object(-1) {}, callback, asyncState)
    End Function

    ''' <summary>
    ''' EndInvoke returns the same reply layout as the blocking call, so index 0 again holds the
    ''' report list.
    ''' </summary>
    Public Function EndAdminSessionReportGet(ByVal asyncResult As System.IAsyncResult) As csDtoAdminReportList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoAdminReportList)
    End Function

    Public Overloads Sub AdminSessionReportGetAsync()
        Me.AdminSessionReportGetAsync(Nothing)
    End Sub

    ''' <summary>
    ''' The request content is the same for every call, so the user state is the only means of
    ''' telling two overlapping report requests apart in the completion handler.
    ''' </summary>
    Public Overloads Sub AdminSessionReportGetAsync(ByVal userState As Object)
        If (Me.AdminSessionReportGetOperationCompleted Is Nothing) Then
            Me.AdminSessionReportGetOperationCompleted = AddressOf Me.OnAdminSessionReportGetOperationCompleted
        End If
        Me.InvokeAsync("AdminSessionReportGet", New Object(-1) {}, Me.AdminSessionReportGetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The results array goes into AdminSessionReportGetCompletedEventArgs unchanged, together with
    ''' the error, cancel flag and user state taken from the completion arguments.
    ''' </summary>
    Private Sub OnAdminSessionReportGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.AdminSessionReportGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent AdminSessionReportGetCompleted(Me, New AdminSessionReportGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Sends Password and pSessionControl in that order. pSessionControl is ByRef, so the reply
    ''' carries a second part that replaces the caller's reference after the call. For example, a
    ''' reply of {True, X} makes the function return True and leaves the caller's variable pointing
    ''' at X.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/AdminTuneSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function AdminTuneSet(ByVal Password As String, ByRef pSessionControl As csSessionControl) As Boolean
        ' The argument array is built from the current pSessionControl, so the object the caller
        ' passes in is what gets serialised into the request.
        Dim results() As Object = Me.Invoke("AdminTuneSet", New Object() {Password, pSessionControl})
        ' This assignment happens before the return, so the caller sees the server's version of
        ' pSessionControl whatever the Boolean turns out to be, including False.
        pSessionControl = CType(results(1),csSessionControl)
        ' CType from an Object that is Nothing to Boolean yields False in VB, so a reply part that
        ' deserialised as Nothing would read as False here rather than raising an error.
        Return CType(results(0),Boolean)
    End Function

    ''' <summary>
    ''' In this variant pSessionControl is ByVal, so the server's version is not written back here.
    ''' It is only available through the ByRef argument of EndAdminTuneSet.
    ''' </summary>
    Public Function BeginAdminTuneSet(ByVal Password As String, ByVal pSessionControl As csSessionControl, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("AdminTuneSet", New Object() {Password, pSessionControl}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Reads the same two-slot reply as the blocking call: the Boolean from index 0 and the updated
    ''' pSessionControl from index 1.
    ''' </summary>
    Public Function EndAdminTuneSet(ByVal asyncResult As System.IAsyncResult, ByRef pSessionControl As csSessionControl) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        pSessionControl = CType(results(1),csSessionControl)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub AdminTuneSetAsync(ByVal Password As String, ByVal pSessionControl As csSessionControl)
        Me.AdminTuneSetAsync(Password, pSessionControl, Nothing)
    End Sub

    ''' <summary>
    ''' This overload also takes pSessionControl ByVal. The server's version stays inside the
    ''' results array given to AdminTuneSetCompletedEventArgs, and the caller's variable is not
    ''' changed by the call.
    ''' </summary>
    Public Overloads Sub AdminTuneSetAsync(ByVal Password As String, ByVal pSessionControl As csSessionControl, ByVal userState As Object)
        If (Me.AdminTuneSetOperationCompleted Is Nothing) Then
            Me.AdminTuneSetOperationCompleted = AddressOf Me.OnAdminTuneSetOperationCompleted
        End If
        Me.InvokeAsync("AdminTuneSet", New Object() {Password, pSessionControl}, Me.AdminTuneSetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The two-element results array, holding the Boolean and the session control object, is handed
    ''' over whole so that the event arguments can expose both values.
    ''' </summary>
    Private Sub OnAdminTuneSetOperationCompleted(ByVal arg As Object)
        If (Not (Me.AdminTuneSetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent AdminTuneSetCompleted(Me, New AdminTuneSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Returns an Integer. The worker limit comes only from the server's reply; nothing here caches
    ''' it, so every call makes a full round trip.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/AdminWorkersMaxGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function AdminWorkersMaxGet() As Integer
        Dim results() As Object = Me.Invoke("AdminWorkersMaxGet", New Object(-1) {})
        ' CType of Nothing to Integer gives 0 in VB, so an empty reply part would read as zero
        ' rather than fail.
        Return CType(results(0),Integer)
    End Function

    Public Function BeginAdminWorkersMaxGet(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("AdminWorkersMaxGet", New Object(-1) {}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Takes the Integer from index 0, just as the blocking form does, after EndInvoke has rethrown
    ''' any failure.
    ''' </summary>
    Public Function EndAdminWorkersMaxGet(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function

    Public Overloads Sub AdminWorkersMaxGetAsync()
        Me.AdminWorkersMaxGetAsync(Nothing)
    End Sub

    ''' <summary>
    ''' Overlapping calls share the same cached delegate. The userState is what lets a handler match
    ''' each Integer it receives to the request that asked for it.
    ''' </summary>
    Public Overloads Sub AdminWorkersMaxGetAsync(ByVal userState As Object)
        If (Me.AdminWorkersMaxGetOperationCompleted Is Nothing) Then
            Me.AdminWorkersMaxGetOperationCompleted = AddressOf Me.OnAdminWorkersMaxGetOperationCompleted
        End If
        Me.InvokeAsync("AdminWorkersMaxGet", New Object(-1) {}, Me.AdminWorkersMaxGetOperationCompleted, userState)
    End Sub

    Private Sub OnAdminWorkersMaxGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.AdminWorkersMaxGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent AdminWorkersMaxGetCompleted(Me, New AdminWorkersMaxGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Sends a single string, TestBuffer, and receives a string back. Nothing in this proxy
    ''' compares the reply with what was sent, so a caller that wants a round-trip check must
    ''' compare the two itself.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/Ping", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function Ping(ByVal TestBuffer As String) As String
        ' A Nothing TestBuffer is still placed in the array and handed to the serializer. How it
        ' is represented in the request is decided by the serializer, not by this method.
        Dim results() As Object = Me.Invoke("Ping", New Object() {TestBuffer})
        Return CType(results(0),String)
    End Function

    Public Function BeginPing(ByVal TestBuffer As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("Ping", New Object() {TestBuffer}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Ends a Ping begun with BeginPing. Because EndInvoke rethrows transport and SOAP errors, a
    ''' failed ping shows up here as an exception rather than as a special return value.
    ''' </summary>
    Public Function EndPing(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function

    Public Overloads Sub PingAsync(ByVal TestBuffer As String)
        Me.PingAsync(TestBuffer, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous ping suits a periodic connectivity check from a UI thread, since
    ''' InvokeAsync does not block and the event arrives on the caller's synchronization context.
    ''' </summary>
    Public Overloads Sub PingAsync(ByVal TestBuffer As String, ByVal userState As Object)
        If (Me.PingOperationCompleted Is Nothing) Then
            Me.PingOperationCompleted = AddressOf Me.OnPingOperationCompleted
        End If
        Me.InvokeAsync("Ping", New Object() {TestBuffer}, Me.PingOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Builds PingCompletedEventArgs from the results array, so the echoed string is still inside
    ''' that array when handlers run.
    ''' </summary>
    Private Sub OnPingOperationCompleted(ByVal arg As Object)
        If (Not (Me.PingCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent PingCompleted(Me, New PingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Sends a session identifier and four Boolean switches, in this order: GetIcons,
    ''' BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections. The array positions are paired
    ''' with the signature's parameters when the request is written, so reordering this signature
    ''' without reordering the array would send each value under another parameter's element name.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/ProductListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ProductListGet(ByVal SessionID As String, ByVal GetIcons As Boolean, ByVal BeforeLogonMode As Boolean, ByVal ActiveConnectionsOnly As Boolean, ByVal RemoveSubConnections As Boolean) As csDtoProductList
        ' The four Booleans are boxed into the Object array. Each is written as its own element,
        ' so a swapped pair of flags would still produce a valid request and go unnoticed.
        Dim results() As Object = Me.Invoke("ProductListGet", New Object() {SessionID, GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections})
        Return CType(results(0),csDtoProductList)
    End Function

    Public Function BeginProductListGet(ByVal SessionID As String, ByVal GetIcons As Boolean, ByVal BeforeLogonMode As Boolean, ByVal ActiveConnectionsOnly As Boolean, ByVal RemoveSubConnections As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ProductListGet", New Object() {SessionID, GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Returns the csDtoProductList from index 0. This operation has no ByRef parameters, so the
    ''' reply array has nothing after the return value.
    ''' </summary>
    Public Function EndProductListGet(ByVal asyncResult As System.IAsyncResult) As csDtoProductList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoProductList)
    End Function

    Public Overloads Sub ProductListGetAsync(ByVal SessionID As String, ByVal GetIcons As Boolean, ByVal BeforeLogonMode As Boolean, ByVal ActiveConnectionsOnly As Boolean, ByVal RemoveSubConnections As Boolean)
        Me.ProductListGetAsync(SessionID, GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections, Nothing)
    End Sub

    ''' <summary>
    ''' The same five arguments are rebuilt into a new array for InvokeAsync. A caller should not
    ''' change any objects it still holds until the completion event fires.
    ''' </summary>
    Public Overloads Sub ProductListGetAsync(ByVal SessionID As String, ByVal GetIcons As Boolean, ByVal BeforeLogonMode As Boolean, ByVal ActiveConnectionsOnly As Boolean, ByVal RemoveSubConnections As Boolean, ByVal userState As Object)
        If (Me.ProductListGetOperationCompleted Is Nothing) Then
            Me.ProductListGetOperationCompleted = AddressOf Me.OnProductListGetOperationCompleted
        End If
        Me.InvokeAsync("ProductListGet", New Object() {SessionID, GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections}, Me.ProductListGetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The product list reaches subscribers through ProductListGetCompletedEventArgs, built from
    ''' the results array.
    ''' </summary>
    Private Sub OnProductListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.ProductListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ProductListGetCompleted(Me, New ProductListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Passes SessionID and the GetUserMappingDetails flag, and receives a csDtoUserAdminList.
    ''' Whether the flag changes the size or content of the reply is up to the server; this proxy
    ''' just forwards it.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserListGet(ByVal SessionID As String, ByVal GetUserMappingDetails As Boolean) As csDtoUserAdminList
        ' Two arguments, in signature order. The flag is boxed as a Boolean and written as its own
        ' element.
        Dim results() As Object = Me.Invoke("UserListGet", New Object() {SessionID, GetUserMappingDetails})
        Return CType(results(0),csDtoUserAdminList)
    End Function

    Public Function BeginUserListGet(ByVal SessionID As String, ByVal GetUserMappingDetails As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserListGet", New Object() {SessionID, GetUserMappingDetails}, callback, asyncState)
    End Function

    ''' <summary>
    ''' The list comes back at index 0 as a csDtoUserAdminList. The cast fails only if the reply
    ''' part is not of that type.
    ''' </summary>
    Public Function EndUserListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserAdminList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserAdminList)
    End Function

    Public Overloads Sub UserListGetAsync(ByVal SessionID As String, ByVal GetUserMappingDetails As Boolean)
        Me.UserListGetAsync(SessionID, GetUserMappingDetails, Nothing)
    End Sub

    ''' <summary>
    ''' Uses the same lazy delegate set-up as the other operations; the only per-call data kept
    ''' locally is the userState passed in.
    ''' </summary>
    Public Overloads Sub UserListGetAsync(ByVal SessionID As String, ByVal GetUserMappingDetails As Boolean, ByVal userState As Object)
        If (Me.UserListGetOperationCompleted Is Nothing) Then
            Me.UserListGetOperationCompleted = AddressOf Me.OnUserListGetOperationCompleted
        End If
        Me.InvokeAsync("UserListGet", New Object() {SessionID, GetUserMappingDetails}, Me.UserListGetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Hands the list to UserListGetCompletedEventArgs, together with any error reported by
    ''' InvokeAsync.
    ''' </summary>
    Private Sub OnUserListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserListGetCompleted(Me, New UserListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Looks up a mapping by three strings: session, user code and user profile code. They are sent
    ''' in that order, and the reply is a csDtoUserAdminProductMapping.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserFindMapping", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserFindMapping(ByVal SessionID As String, ByVal UserCode As String, ByVal UserProfileCode As String) As csDtoUserAdminProductMapping
        ' UserCode and UserProfileCode are placed side by side in the array, so swapping them at
        ' the call site still produces a valid request with the values under the wrong element
        ' names.
        Dim results() As Object = Me.Invoke("UserFindMapping", New Object() {SessionID, UserCode, UserProfileCode})
        Return CType(results(0),csDtoUserAdminProductMapping)
    End Function

    Public Function BeginUserFindMapping(ByVal SessionID As String, ByVal UserCode As String, ByVal UserProfileCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserFindMapping", New Object() {SessionID, UserCode, UserProfileCode}, callback, asyncState)
    End Function

    ''' <summary>
    ''' The mapping object is read from index 0 after EndInvoke has rethrown any fault.
    ''' </summary>
    Public Function EndUserFindMapping(ByVal asyncResult As System.IAsyncResult) As csDtoUserAdminProductMapping
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserAdminProductMapping)
    End Function

    Public Overloads Sub UserFindMappingAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserProfileCode As String)
        Me.UserFindMappingAsync(SessionID, UserCode, UserProfileCode, Nothing)
    End Sub

    ''' <summary>
    ''' Uses the same three-string argument order as the blocking call, rebuilt for the asynchronous
    ''' request.
    ''' </summary>
    Public Overloads Sub UserFindMappingAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserProfileCode As String, ByVal userState As Object)
        If (Me.UserFindMappingOperationCompleted Is Nothing) Then
            Me.UserFindMappingOperationCompleted = AddressOf Me.OnUserFindMappingOperationCompleted
        End If
        Me.InvokeAsync("UserFindMapping", New Object() {SessionID, UserCode, UserProfileCode}, Me.UserFindMappingOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The mapping result reaches subscribers inside UserFindMappingCompletedEventArgs.
    ''' </summary>
    Private Sub OnUserFindMappingOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserFindMappingCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserFindMappingCompleted(Me, New UserFindMappingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Sends SessionID, UserCode and GetUserMappingDetails, and receives a single
    ''' csDtoUserAdminItem. Unlike UserListGet, this operation targets one user by code.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserFind(ByVal SessionID As String, ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean) As csDtoUserAdminItem
        ' The Boolean flag is the last element, which matches its position in the signature.
        Dim results() As Object = Me.Invoke("UserFind", New Object() {SessionID, UserCode, GetUserMappingDetails})
        Return CType(results(0),csDtoUserAdminItem)
    End Function

    Public Function BeginUserFind(ByVal SessionID As String, ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserFind", New Object() {SessionID, UserCode, GetUserMappingDetails}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Index 0 holds the csDtoUserAdminItem. A Nothing reply part passes through the cast as
    ''' Nothing, so callers should test the result before using it.
    ''' </summary>
    Public Function EndUserFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserAdminItem
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserAdminItem)
    End Function

    Public Overloads Sub UserFindAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean)
        Me.UserFindAsync(SessionID, UserCode, GetUserMappingDetails, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous lookup keeps the same argument order and adds only the userState, which
    ''' InvokeAsync carries through to the event.
    ''' </summary>
    Public Overloads Sub UserFindAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean, ByVal userState As Object)
        If (Me.UserFindOperationCompleted Is Nothing) Then
            Me.UserFindOperationCompleted = AddressOf Me.OnUserFindOperationCompleted
        End If
        Me.InvokeAsync("UserFind", New Object() {SessionID, UserCode, GetUserMappingDetails}, Me.UserFindOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The found item, or the error, is delivered through UserFindCompletedEventArgs.
    ''' </summary>
    Private Sub OnUserFindOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserFindCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserFindCompleted(Me, New UserFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Sends seven values: session, user code, old password, two new-password fields, the
    ''' LastAttempt flag and ErrorMessage. ErrorMessage is ByRef, so whatever text the caller holds
    ''' is sent, and the reply's second part replaces it. Nothing in this proxy compares
    ''' NewPassword1 with NewPassword2; both travel unchanged.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserPasswordChange", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByRef ErrorMessage As String) As Boolean
        ' ErrorMessage is included in the request even though the caller usually reads it only
        ' afterwards. It must stay last in the array to match the signature.
        Dim results() As Object = Me.Invoke("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage})
        ' ErrorMessage is overwritten from index 1 before the Boolean is returned. A caller can
        ' therefore always read the server's message, whether the change succeeded or not.
        ErrorMessage = CType(results(1),String)
        Return CType(results(0),Boolean)
    End Function

    ''' <summary>
    ''' Here ErrorMessage is ByVal, so the returned message can only be read through
    ''' EndUserPasswordChange.
    ''' </summary>
    Public Function BeginUserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Reads the same two-slot reply: success at index 0 and the message at index 1, which is
    ''' written into the caller's ByRef variable.
    ''' </summary>
    Public Function EndUserPasswordChange(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ErrorMessage = CType(results(1),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserPasswordChangeAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String)
        Me.UserPasswordChangeAsync(SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous overload sends the same seven values. The returned message is not written
    ''' back to any caller variable; it stays in the results array given to
    ''' UserPasswordChangeCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub UserPasswordChangeAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserPasswordChangeOperationCompleted Is Nothing) Then
            Me.UserPasswordChangeOperationCompleted = AddressOf Me.OnUserPasswordChangeOperationCompleted
        End If
        Me.InvokeAsync("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage}, Me.UserPasswordChangeOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Subscribers receive the Boolean and the message through
    ''' UserPasswordChangeCompletedEventArgs, both coming from the same results array.
    ''' </summary>
    Private Sub OnUserPasswordChangeOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserPasswordChangeCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserPasswordChangeCompleted(Me, New UserPasswordChangeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Has two ByRef parameters, so the reply has three parts: {Boolean, csDtoUserAdminItem,
    ''' String}. The item sent is replaced by the one the server returns, and ErrorMessage is
    ''' replaced by the server's text.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserCreate", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserCreate(ByVal SessionID As String, ByRef pUserAdminItem As csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
        ' The item and the message travel in this order after SessionID. The reply uses the same
        ' order for its ByRef parts, starting at index 1.
        Dim results() As Object = Me.Invoke("UserCreate", New Object() {SessionID, pUserAdminItem, ErrorMessage})
        ' Replaces the caller's item reference with the returned one, so any fields the server
        ' filled in become visible to the caller through the same variable.
        pUserAdminItem = CType(results(1),csDtoUserAdminItem)
        ' ErrorMessage comes from index 2, the second ByRef slot. Reading it from index 1 would
        ' attempt to cast the user item to a String.
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    ''' <summary>
    ''' In this variant both the item and ErrorMessage are ByVal; their server versions are only
    ''' available from EndUserCreate.
    ''' </summary>
    Public Function BeginUserCreate(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserCreate", New Object() {SessionID, pUserAdminItem, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Writes both ByRef arguments from indexes 1 and 2 before returning the Boolean from index 0,
    ''' just as the blocking form does.
    ''' </summary>
    Public Function EndUserCreate(ByVal asyncResult As System.IAsyncResult, ByRef pUserAdminItem As csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        pUserAdminItem = CType(results(1),csDtoUserAdminItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserCreateAsync(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String)
        Me.UserCreateAsync(SessionID, pUserAdminItem, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous create sends the same three values. The returned item and message stay
    ''' inside the results array given to UserCreateCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub UserCreateAsync(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserCreateOperationCompleted Is Nothing) Then
            Me.UserCreateOperationCompleted = AddressOf Me.OnUserCreateOperationCompleted
        End If
        Me.InvokeAsync("UserCreate", New Object() {SessionID, pUserAdminItem, ErrorMessage}, Me.UserCreateOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The three-part results array is passed on whole, so the event arguments can expose the
    ''' Boolean, the item and the message.
    ''' </summary>
    Private Sub OnUserCreateOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserCreateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserCreateCompleted(Me, New UserCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Uses the same three-part reply layout as UserCreate: the Boolean at index 0, the returned
    ''' csDtoUserAdminItem at index 1 and ErrorMessage at index 2.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserUpdate(ByVal SessionID As String, ByRef pUserAdminItem As csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.Invoke("UserUpdate", New Object() {SessionID, pUserAdminItem, ErrorMessage})
        ' The caller's item variable is replaced by the server's version of the item after the
        ' update.
        pUserAdminItem = CType(results(1),csDtoUserAdminItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserUpdate(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserUpdate", New Object() {SessionID, pUserAdminItem, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Copies indexes 1 and 2 into the ByRef arguments before returning the outcome, in the same
    ''' order as the blocking call.
    ''' </summary>
    Public Function EndUserUpdate(ByVal asyncResult As System.IAsyncResult, ByRef pUserAdminItem As csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        pUserAdminItem = CType(results(1),csDtoUserAdminItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserUpdateAsync(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String)
        Me.UserUpdateAsync(SessionID, pUserAdminItem, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' The returned item and message are left in the results array for
    ''' UserUpdateCompletedEventArgs, not written back to the arguments.
    ''' </summary>
    Public Overloads Sub UserUpdateAsync(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserUpdateOperationCompleted Is Nothing) Then
            Me.UserUpdateOperationCompleted = AddressOf Me.OnUserUpdateOperationCompleted
        End If
        Me.InvokeAsync("UserUpdate", New Object() {SessionID, pUserAdminItem, ErrorMessage}, Me.UserUpdateOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises UserUpdateCompleted with the three-part results array, the error, the cancel flag and
    ''' the user state.
    ''' </summary>
    Private Sub OnUserUpdateOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserUpdateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserUpdateCompleted(Me, New UserUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Identifies the user only by code and returns a Boolean. There is no ErrorMessage slot, so a
    ''' False reply carries no explanation.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserDelete(ByVal SessionID As String, ByVal UserCode As String) As Boolean
        Dim results() As Object = Me.Invoke("UserDelete", New Object() {SessionID, UserCode})
        ' A reply part that came back as Nothing converts to False here, which a caller cannot
        ' tell apart from a refusal.
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserDelete(ByVal SessionID As String, ByVal UserCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserDelete", New Object() {SessionID, UserCode}, callback, asyncState)
    End Function

    ''' <summary>
    ''' The Boolean outcome is read from index 0 once EndInvoke has confirmed that the call did not
    ''' fault.
    ''' </summary>
    Public Function EndUserDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserDeleteAsync(ByVal SessionID As String, ByVal UserCode As String)
        Me.UserDeleteAsync(SessionID, UserCode, Nothing)
    End Sub

    ''' <summary>
    ''' The deletion request is sent asynchronously with the same two strings. The userState
    ''' identifies which deletion a completion event belongs to.
    ''' </summary>
    Public Overloads Sub UserDeleteAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal userState As Object)
        If (Me.UserDeleteOperationCompleted Is Nothing) Then
            Me.UserDeleteOperationCompleted = AddressOf Me.OnUserDeleteOperationCompleted
        End If
        Me.InvokeAsync("UserDelete", New Object() {SessionID, UserCode}, Me.UserDeleteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The Boolean outcome reaches subscribers through UserDeleteCompletedEventArgs.
    ''' </summary>
    Private Sub OnUserDeleteOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserDeleteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserDeleteCompleted(Me, New UserDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' A Sub, so the reply array Invoke returns is ignored. AppId is an LS_APPLICATION enumeration
    ''' value, which the XML serializer writes by default as the member's name rather than its
    ''' number, so renaming a member changes what the server receives.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserClearLogonFor", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub UserClearLogonFor(ByVal SessionID As String, ByVal UserCode As String, ByVal AppId As LS_APPLICATION)
        ' A failure still surfaces as an exception from Invoke, even though no result is read.
        Me.Invoke("UserClearLogonFor", New Object() {SessionID, UserCode, AppId})
    End Sub

    Public Function BeginUserClearLogonFor(ByVal SessionID As String, ByVal UserCode As String, ByVal AppId As LS_APPLICATION, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserClearLogonFor", New Object() {SessionID, UserCode, AppId}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Has no result to return, but it must still be called, because EndInvoke is where any fault
    ''' from the request is rethrown.
    ''' </summary>
    Public Sub EndUserClearLogonFor(ByVal asyncResult As System.IAsyncResult)
        Me.EndInvoke(asyncResult)
    End Sub

    Public Overloads Sub UserClearLogonForAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal AppId As LS_APPLICATION)
        Me.UserClearLogonForAsync(SessionID, UserCode, AppId, Nothing)
    End Sub

    ''' <summary>
    ''' Sends session, user code and AppId. Completion reports only success or failure, through the
    ''' shared AsyncCompletedEventArgs type.
    ''' </summary>
    Public Overloads Sub UserClearLogonForAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal AppId As LS_APPLICATION, ByVal userState As Object)
        If (Me.UserClearLogonForOperationCompleted Is Nothing) Then
            Me.UserClearLogonForOperationCompleted = AddressOf Me.OnUserClearLogonForOperationCompleted
        End If
        Me.InvokeAsync("UserClearLogonFor", New Object() {SessionID, UserCode, AppId}, Me.UserClearLogonForOperationCompleted, userState)
    End Sub

    Private Sub OnUserClearLogonForOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserClearLogonForCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' AsyncCompletedEventArgs takes no results, so only the error, the cancel flag and the
            ' user state are passed. Handlers should check Error, and Cancelled for a call stopped
            ' by CancelAsync.
            RaiseEvent UserClearLogonForCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Like UserClearLogonFor but without AppId. Only the session and the user code are sent, and
    ''' nothing is returned.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserClearLogon", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub UserClearLogon(ByVal SessionID As String, ByVal UserCode As String)
        Me.Invoke("UserClearLogon", New Object() {SessionID, UserCode})
    End Sub

    Public Function BeginUserClearLogon(ByVal SessionID As String, ByVal UserCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserClearLogon", New Object() {SessionID, UserCode}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Calling this is the only way to learn whether a call begun with BeginUserClearLogon failed.
    ''' </summary>
    Public Sub EndUserClearLogon(ByVal asyncResult As System.IAsyncResult)
        Me.EndInvoke(asyncResult)
    End Sub

    Public Overloads Sub UserClearLogonAsync(ByVal SessionID As String, ByVal UserCode As String)
        Me.UserClearLogonAsync(SessionID, UserCode, Nothing)
    End Sub

    ''' <summary>
    ''' Sends two strings and reports completion without results, in the same way as the other
    ''' Sub-style operations.
    ''' </summary>
    Public Overloads Sub UserClearLogonAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal userState As Object)
        If (Me.UserClearLogonOperationCompleted Is Nothing) Then
            Me.UserClearLogonOperationCompleted = AddressOf Me.OnUserClearLogonOperationCompleted
        End If
        Me.InvokeAsync("UserClearLogon", New Object() {SessionID, UserCode}, Me.UserClearLogonOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Builds plain AsyncCompletedEventArgs, so handlers see only the error, cancel state and user
    ''' state for this call.
    ''' </summary>
    Private Sub OnUserClearLogonOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserClearLogonCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserClearLogonCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes only SessionID; the request names no user and no application. It returns nothing.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserClearLogonAll", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub UserClearLogonAll(ByVal SessionID As String)
        ' The single-element argument array matches the one-parameter signature.
        Me.Invoke("UserClearLogonAll", New Object() {SessionID})
    End Sub

    Public Function BeginUserClearLogonAll(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserClearLogonAll", New Object() {SessionID}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Rethrows any failure of the call started by BeginUserClearLogonAll; there is no other value
    ''' to read.
    ''' </summary>
    Public Sub EndUserClearLogonAll(ByVal asyncResult As System.IAsyncResult)
        Me.EndInvoke(asyncResult)
    End Sub

    Public Overloads Sub UserClearLogonAllAsync(ByVal SessionID As String)
        Me.UserClearLogonAllAsync(SessionID, Nothing)
    End Sub

    ''' <summary>
    ''' Runs the same one-argument request asynchronously. The event reports only whether it failed
    ''' or was cancelled.
    ''' </summary>
    Public Overloads Sub UserClearLogonAllAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.UserClearLogonAllOperationCompleted Is Nothing) Then
            Me.UserClearLogonAllOperationCompleted = AddressOf Me.OnUserClearLogonAllOperationCompleted
        End If
        Me.InvokeAsync("UserClearLogonAll", New Object() {SessionID}, Me.UserClearLogonAllOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Like the other two logon-clearing handlers, this raises its event with
    ''' AsyncCompletedEventArgs and no results.
    ''' </summary>
    Private Sub OnUserClearLogonAllOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserClearLogonAllCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserClearLogonAllCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Sends session, product code, a Short module identifier and an LS_APPLICATION value, and
    ''' receives a String array. ModuleId is a Short, so values outside -32768 to 32767 cannot be
    ''' passed at all.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserAllocationListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserAllocationListGet(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION) As String()
        Dim results() As Object = Me.Invoke("UserAllocationListGet", New Object() {SessionID, ProductCode, ModuleId, AppId})
        ' The reply is cast to a String array. An empty array and Nothing are different outcomes,
        ' so a caller should check for both before iterating.
        Return CType(results(0),String())
    End Function

    Public Function BeginUserAllocationListGet(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserAllocationListGet", New Object() {SessionID, ProductCode, ModuleId, AppId}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Returns the String array from index 0 after EndInvoke has rethrown any fault.
    ''' </summary>
    Public Function EndUserAllocationListGet(ByVal asyncResult As System.IAsyncResult) As String()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String())
    End Function

    Public Overloads Sub UserAllocationListGetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION)
        Me.UserAllocationListGetAsync(SessionID, ProductCode, ModuleId, AppId, Nothing)
    End Sub

    ''' <summary>
    ''' Uses the same four arguments in the same order; the array of user entries arrives in
    ''' UserAllocationListGetCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub UserAllocationListGetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal userState As Object)
        If (Me.UserAllocationListGetOperationCompleted Is Nothing) Then
            Me.UserAllocationListGetOperationCompleted = AddressOf Me.OnUserAllocationListGetOperationCompleted
        End If
        Me.InvokeAsync("UserAllocationListGet", New Object() {SessionID, ProductCode, ModuleId, AppId}, Me.UserAllocationListGetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The String array reaches subscribers inside the results array passed to
    ''' UserAllocationListGetCompletedEventArgs.
    ''' </summary>
    Private Sub OnUserAllocationListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserAllocationListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserAllocationListGetCompleted(Me, New UserAllocationListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Has the same first four arguments as UserAllocationListGet, plus UserList, which is ByRef.
    ''' The array the caller sends is replaced by the one in the reply, so its length and contents
    ''' after the call reflect the server's answer, not what was sent.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserAllocationListSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserAllocationListSet(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByRef UserList() As String) As Boolean
        ' The caller's array is placed as the fifth element. The server reads it from there, and
        ' its returned version comes back at index 1.
        Dim results() As Object = Me.Invoke("UserAllocationListSet", New Object() {SessionID, ProductCode, ModuleId, AppId, UserList})
        ' Replaces the caller's array reference before the Boolean is returned. Code that still
        ' holds the old array in another variable will not see the server's changes.
        UserList = CType(results(1),String())
        Return CType(results(0),Boolean)
    End Function

    ''' <summary>
    ''' UserList is ByVal here; the server's array is available only through
    ''' EndUserAllocationListSet.
    ''' </summary>
    Public Function BeginUserAllocationListSet(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal UserList() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserAllocationListSet", New Object() {SessionID, ProductCode, ModuleId, AppId, UserList}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Reads the Boolean from index 0 and the replacement array from index 1, in the same order as
    ''' the blocking form.
    ''' </summary>
    Public Function EndUserAllocationListSet(ByVal asyncResult As System.IAsyncResult, ByRef UserList() As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        UserList = CType(results(1),String())
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserAllocationListSetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal UserList() As String)
        Me.UserAllocationListSetAsync(SessionID, ProductCode, ModuleId, AppId, UserList, Nothing)
    End Sub

    ''' <summary>
    ''' The returned array is not written back to the caller's argument; it stays in the results
    ''' array given to UserAllocationListSetCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub UserAllocationListSetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal UserList() As String, ByVal userState As Object)
        If (Me.UserAllocationListSetOperationCompleted Is Nothing) Then
            Me.UserAllocationListSetOperationCompleted = AddressOf Me.OnUserAllocationListSetOperationCompleted
        End If
        Me.InvokeAsync("UserAllocationListSet", New Object() {SessionID, ProductCode, ModuleId, AppId, UserList}, Me.UserAllocationListSetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Passes the two-part results array, the Boolean and the returned user list, on to
    ''' subscribers.
    ''' </summary>
    Private Sub OnUserAllocationListSetOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserAllocationListSetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserAllocationListSetCompleted(Me, New UserAllocationListSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Sends the same four identifying values as the other allocation operations, followed by an
    ''' Integer, NewMaxUserCount, and gets a Boolean back. No range check on the count happens here;
    ''' any Integer, including zero or a negative number, is sent as it is.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserAllocationAdjust", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserAllocationAdjust(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal NewMaxUserCount As Integer) As Boolean
        ' NewMaxUserCount is the last element, matching the signature. It is boxed as an Integer.
        Dim results() As Object = Me.Invoke("UserAllocationAdjust", New Object() {SessionID, ProductCode, ModuleId, AppId, NewMaxUserCount})
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserAllocationAdjust(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal NewMaxUserCount As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserAllocationAdjust", New Object() {SessionID, ProductCode, ModuleId, AppId, NewMaxUserCount}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Returns the Boolean from index 0. There are no ByRef parameters, so the reply has no further
    ''' slots.
    ''' </summary>
    Public Function EndUserAllocationAdjust(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserAllocationAdjustAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal NewMaxUserCount As Integer)
        Me.UserAllocationAdjustAsync(SessionID, ProductCode, ModuleId, AppId, NewMaxUserCount, Nothing)
    End Sub

    ''' <summary>
    ''' Sends the five arguments asynchronously; the outcome arrives in
    ''' UserAllocationAdjustCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub UserAllocationAdjustAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal NewMaxUserCount As Integer, ByVal userState As Object)
        If (Me.UserAllocationAdjustOperationCompleted Is Nothing) Then
            Me.UserAllocationAdjustOperationCompleted = AddressOf Me.OnUserAllocationAdjustOperationCompleted
        End If
        Me.InvokeAsync("UserAllocationAdjust", New Object() {SessionID, ProductCode, ModuleId, AppId, NewMaxUserCount}, Me.UserAllocationAdjustOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Delivers the Boolean outcome of the adjustment, or the error, to subscribers.
    ''' </summary>
    Private Sub OnUserAllocationAdjustOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserAllocationAdjustCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserAllocationAdjustCompleted(Me, New UserAllocationAdjustCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes only the session identifier and returns every profile the server includes in a
    ''' csDtoUserProfileList.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserProfileListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserProfileListGet(ByVal SessionID As String) As csDtoUserProfileList
        ' A one-element array, as used by the other session-only list operations.
        Dim results() As Object = Me.Invoke("UserProfileListGet", New Object() {SessionID})
        Return CType(results(0),csDtoUserProfileList)
    End Function

    Public Function BeginUserProfileListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserProfileListGet", New Object() {SessionID}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Casts index 0 to csDtoUserProfileList after EndInvoke has rethrown any failure.
    ''' </summary>
    Public Function EndUserProfileListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserProfileList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserProfileList)
    End Function

    Public Overloads Sub UserProfileListGetAsync(ByVal SessionID As String)
        Me.UserProfileListGetAsync(SessionID, Nothing)
    End Sub

    ''' <summary>
    ''' Requests the profile list asynchronously; the list reaches subscribers through
    ''' UserProfileListGetCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub UserProfileListGetAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.UserProfileListGetOperationCompleted Is Nothing) Then
            Me.UserProfileListGetOperationCompleted = AddressOf Me.OnUserProfileListGetOperationCompleted
        End If
        Me.InvokeAsync("UserProfileListGet", New Object() {SessionID}, Me.UserProfileListGetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises the profile-list event with the whole results array.
    ''' </summary>
    Private Sub OnUserProfileListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserProfileListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserProfileListGetCompleted(Me, New UserProfileListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Looks up one profile by Code and returns a csDtoUserProfileItem.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserProfileFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserProfileFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserProfileItem
        ' Session and code are sent in this order; swapping them at the call site would still send
        ' a valid request.
        Dim results() As Object = Me.Invoke("UserProfileFind", New Object() {SessionID, Code})
        Return CType(results(0),csDtoUserProfileItem)
    End Function

    Public Function BeginUserProfileFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserProfileFind", New Object() {SessionID, Code}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Returns the item at index 0. A Nothing result passes through the cast unchanged, so callers
    ''' should test it.
    ''' </summary>
    Public Function EndUserProfileFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserProfileItem
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserProfileItem)
    End Function

    Public Overloads Sub UserProfileFindAsync(ByVal SessionID As String, ByVal Code As String)
        Me.UserProfileFindAsync(SessionID, Code, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous lookup uses the same two strings; the userState separates lookups of
    ''' different codes.
    ''' </summary>
    Public Overloads Sub UserProfileFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.UserProfileFindOperationCompleted Is Nothing) Then
            Me.UserProfileFindOperationCompleted = AddressOf Me.OnUserProfileFindOperationCompleted
        End If
        Me.InvokeAsync("UserProfileFind", New Object() {SessionID, Code}, Me.UserProfileFindOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The profile item reaches subscribers inside UserProfileFindCompletedEventArgs.
    ''' </summary>
    Private Sub OnUserProfileFindOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserProfileFindCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserProfileFindCompleted(Me, New UserProfileFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Has the same three-part reply as UserCreate, but carries a csDtoUserProfileItem: the Boolean
    ''' at index 0, the returned profile at index 1 and ErrorMessage at index 2.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserProfileCreate", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserProfileCreate(ByVal SessionID As String, ByRef pUserProfileItem As csDtoUserProfileItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.Invoke("UserProfileCreate", New Object() {SessionID, pUserProfileItem, ErrorMessage})
        ' The caller's profile reference is replaced by the server's version, whatever the
        ' outcome.
        pUserProfileItem = CType(results(1),csDtoUserProfileItem)
        ' Reads the message from the second ByRef slot, index 2.
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserProfileCreate(ByVal SessionID As String, ByVal pUserProfileItem As csDtoUserProfileItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserProfileCreate", New Object() {SessionID, pUserProfileItem, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Writes both ByRef arguments from the reply before returning the Boolean.
    ''' </summary>
    Public Function EndUserProfileCreate(ByVal asyncResult As System.IAsyncResult, ByRef pUserProfileItem As csDtoUserProfileItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        pUserProfileItem = CType(results(1),csDtoUserProfileItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserProfileCreateAsync(ByVal SessionID As String, ByVal pUserProfileItem As csDtoUserProfileItem, ByVal ErrorMessage As String)
        Me.UserProfileCreateAsync(SessionID, pUserProfileItem, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' The returned profile and message stay in the results array for
    ''' UserProfileCreateCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub UserProfileCreateAsync(ByVal SessionID As String, ByVal pUserProfileItem As csDtoUserProfileItem, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserProfileCreateOperationCompleted Is Nothing) Then
            Me.UserProfileCreateOperationCompleted = AddressOf Me.OnUserProfileCreateOperationCompleted
        End If
        Me.InvokeAsync("UserProfileCreate", New Object() {SessionID, pUserProfileItem, ErrorMessage}, Me.UserProfileCreateOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Passes all three reply parts on to subscribers.
    ''' </summary>
    Private Sub OnUserProfileCreateOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserProfileCreateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserProfileCreateCompleted(Me, New UserProfileCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' The update counterpart of UserProfileCreate, with an identical argument order and reply
    ''' layout.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserProfileUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserProfileUpdate(ByVal SessionID As String, ByRef pUserProfileItem As csDtoUserProfileItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.Invoke("UserProfileUpdate", New Object() {SessionID, pUserProfileItem, ErrorMessage})
        ' The caller's variable ends up holding the profile object from the reply, not the one
        ' that was sent.
        pUserProfileItem = CType(results(1),csDtoUserProfileItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserProfileUpdate(ByVal SessionID As String, ByVal pUserProfileItem As csDtoUserProfileItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserProfileUpdate", New Object() {SessionID, pUserProfileItem, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Fills the profile from index 1 and the message from index 2, then returns index 0.
    ''' </summary>
    Public Function EndUserProfileUpdate(ByVal asyncResult As System.IAsyncResult, ByRef pUserProfileItem As csDtoUserProfileItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        pUserProfileItem = CType(results(1),csDtoUserProfileItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserProfileUpdateAsync(ByVal SessionID As String, ByVal pUserProfileItem As csDtoUserProfileItem, ByVal ErrorMessage As String)
        Me.UserProfileUpdateAsync(SessionID, pUserProfileItem, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' Leaves the returned values inside UserProfileUpdateCompletedEventArgs rather than writing
    ''' them to the arguments.
    ''' </summary>
    Public Overloads Sub UserProfileUpdateAsync(ByVal SessionID As String, ByVal pUserProfileItem As csDtoUserProfileItem, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserProfileUpdateOperationCompleted Is Nothing) Then
            Me.UserProfileUpdateOperationCompleted = AddressOf Me.OnUserProfileUpdateOperationCompleted
        End If
        Me.InvokeAsync("UserProfileUpdate", New Object() {SessionID, pUserProfileItem, ErrorMessage}, Me.UserProfileUpdateOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises UserProfileUpdateCompleted with the full results array.
    ''' </summary>
    Private Sub OnUserProfileUpdateOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserProfileUpdateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserProfileUpdateCompleted(Me, New UserProfileUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Identifies the profile by Code and, unlike UserDelete, also carries a ByRef ErrorMessage.
    ''' The reply therefore has two parts: {Boolean, String}.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserProfileDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserProfileDelete(ByVal SessionID As String, ByVal Code As String, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.Invoke("UserProfileDelete", New Object() {SessionID, Code, ErrorMessage})
        ' With only one ByRef parameter, ErrorMessage sits at index 1, not at index 2 as in the
        ' create and update operations.
        ErrorMessage = CType(results(1),String)
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserProfileDelete(ByVal SessionID As String, ByVal Code As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserProfileDelete", New Object() {SessionID, Code, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Reads the message from index 1 and the outcome from index 0.
    ''' </summary>
    Public Function EndUserProfileDelete(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ErrorMessage = CType(results(1),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserProfileDeleteAsync(ByVal SessionID As String, ByVal Code As String, ByVal ErrorMessage As String)
        Me.UserProfileDeleteAsync(SessionID, Code, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' ErrorMessage is sent ByVal; the server's message is reachable only through
    ''' UserProfileDeleteCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub UserProfileDeleteAsync(ByVal SessionID As String, ByVal Code As String, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserProfileDeleteOperationCompleted Is Nothing) Then
            Me.UserProfileDeleteOperationCompleted = AddressOf Me.OnUserProfileDeleteOperationCompleted
        End If
        Me.InvokeAsync("UserProfileDelete", New Object() {SessionID, Code, ErrorMessage}, Me.UserProfileDeleteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Passes the Boolean and the message on in the two-part results array.
    ''' </summary>
    Private Sub OnUserProfileDeleteOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserProfileDeleteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserProfileDeleteCompleted(Me, New UserProfileDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Looks up one csDtoUserRemoteSecItem by Code within the given session.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserRemoteSecurityFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecItem
        ' The same two-string layout as the other find-by-code operations.
        Dim results() As Object = Me.Invoke("UserRemoteSecurityFind", New Object() {SessionID, Code})
        Return CType(results(0),csDtoUserRemoteSecItem)
    End Function

    Public Function BeginUserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserRemoteSecurityFind", New Object() {SessionID, Code}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Casts index 0 to csDtoUserRemoteSecItem after EndInvoke has rethrown any fault.
    ''' </summary>
    Public Function EndUserRemoteSecurityFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecItem
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserRemoteSecItem)
    End Function

    Public Overloads Sub UserRemoteSecurityFindAsync(ByVal SessionID As String, ByVal Code As String)
        Me.UserRemoteSecurityFindAsync(SessionID, Code, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous lookup passes the same two strings; the userState identifies the request.
    ''' </summary>
    Public Overloads Sub UserRemoteSecurityFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityFindOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityFindOperationCompleted = AddressOf Me.OnUserRemoteSecurityFindOperationCompleted
        End If
        Me.InvokeAsync("UserRemoteSecurityFind", New Object() {SessionID, Code}, Me.UserRemoteSecurityFindOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The found item reaches subscribers through UserRemoteSecurityFindCompletedEventArgs.
    ''' </summary>
    Private Sub OnUserRemoteSecurityFindOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityFindCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityFindCompleted(Me, New UserRemoteSecurityFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes only SessionID and returns a csDtoUserRemoteSecList.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserRemoteSecurityListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityListGet(ByVal SessionID As String) As csDtoUserRemoteSecList
        Dim results() As Object = Me.Invoke("UserRemoteSecurityListGet", New Object() {SessionID})
        Return CType(results(0),csDtoUserRemoteSecList)
    End Function

    Public Function BeginUserRemoteSecurityListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserRemoteSecurityListGet", New Object() {SessionID}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Reads the list from index 0; there are no ByRef slots.
    ''' </summary>
    Public Function EndUserRemoteSecurityListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserRemoteSecList)
    End Function

    Public Overloads Sub UserRemoteSecurityListGetAsync(ByVal SessionID As String)
        Me.UserRemoteSecurityListGetAsync(SessionID, Nothing)
    End Sub

    ''' <summary>
    ''' Requests the list asynchronously and reports it through the matching completion event.
    ''' </summary>
    Public Overloads Sub UserRemoteSecurityListGetAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityListGetOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityListGetOperationCompleted = AddressOf Me.OnUserRemoteSecurityListGetOperationCompleted
        End If
        Me.InvokeAsync("UserRemoteSecurityListGet", New Object() {SessionID}, Me.UserRemoteSecurityListGetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises the list event with the whole results array.
    ''' </summary>
    Private Sub OnUserRemoteSecurityListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityListGetCompleted(Me, New UserRemoteSecurityListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Follows the three-part create layout with csDtoUserRemoteSecItem. This parameter has no "p"
    ''' prefix, unlike its user and profile counterparts, but it is still ByRef and is still
    ''' replaced from index 1.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserRemoteSecurityCreate", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityCreate(ByVal SessionID As String, ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.Invoke("UserRemoteSecurityCreate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage})
        ' The caller's item becomes the server's returned item.
        UserRemoteSecItem = CType(results(1),csDtoUserRemoteSecItem)
        ' The message comes from index 2, the second ByRef slot.
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserRemoteSecurityCreate(ByVal SessionID As String, ByVal UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserRemoteSecurityCreate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Writes the item and the message back through ByRef before returning the outcome.
    ''' </summary>
    Public Function EndUserRemoteSecurityCreate(ByVal asyncResult As System.IAsyncResult, ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        UserRemoteSecItem = CType(results(1),csDtoUserRemoteSecItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserRemoteSecurityCreateAsync(ByVal SessionID As String, ByVal UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal ErrorMessage As String)
        Me.UserRemoteSecurityCreateAsync(SessionID, UserRemoteSecItem, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' The returned item and message stay in UserRemoteSecurityCreateCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub UserRemoteSecurityCreateAsync(ByVal SessionID As String, ByVal UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityCreateOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityCreateOperationCompleted = AddressOf Me.OnUserRemoteSecurityCreateOperationCompleted
        End If
        Me.InvokeAsync("UserRemoteSecurityCreate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage}, Me.UserRemoteSecurityCreateOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Passes the three-part reply on to subscribers.
    ''' </summary>
    Private Sub OnUserRemoteSecurityCreateOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityCreateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityCreateCompleted(Me, New UserRemoteSecurityCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' The update counterpart of UserRemoteSecurityCreate, with the same argument order and
    ''' three-part reply.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserRemoteSecurityUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityUpdate(ByVal SessionID As String, ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.Invoke("UserRemoteSecurityUpdate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage})
        ' Replaces the caller's item with the server's version after the update.
        UserRemoteSecItem = CType(results(1),csDtoUserRemoteSecItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserRemoteSecurityUpdate(ByVal SessionID As String, ByVal UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserRemoteSecurityUpdate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Fills both ByRef arguments from indexes 1 and 2, then returns index 0.
    ''' </summary>
    Public Function EndUserRemoteSecurityUpdate(ByVal asyncResult As System.IAsyncResult, ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        UserRemoteSecItem = CType(results(1),csDtoUserRemoteSecItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserRemoteSecurityUpdateAsync(ByVal SessionID As String, ByVal UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal ErrorMessage As String)
        Me.UserRemoteSecurityUpdateAsync(SessionID, UserRemoteSecItem, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous update does not change the caller's item or message variables.
    ''' </summary>
    Public Overloads Sub UserRemoteSecurityUpdateAsync(ByVal SessionID As String, ByVal UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityUpdateOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityUpdateOperationCompleted = AddressOf Me.OnUserRemoteSecurityUpdateOperationCompleted
        End If
        Me.InvokeAsync("UserRemoteSecurityUpdate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage}, Me.UserRemoteSecurityUpdateOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises the update event with the full results array.
    ''' </summary>
    Private Sub OnUserRemoteSecurityUpdateOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityUpdateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityUpdateCompleted(Me, New UserRemoteSecurityUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Deletes by Code and returns only a Boolean. Unlike UserProfileDelete it has no ErrorMessage
    ''' slot.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserRemoteSecurityDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityDelete(ByVal SessionID As String, ByVal Code As String) As Boolean
        Dim results() As Object = Me.Invoke("UserRemoteSecurityDelete", New Object() {SessionID, Code})
        ' A Nothing reply part converts to False here.
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserRemoteSecurityDelete(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserRemoteSecurityDelete", New Object() {SessionID, Code}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Returns the Boolean from index 0 once the call has completed without a fault.
    ''' </summary>
    Public Function EndUserRemoteSecurityDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserRemoteSecurityDeleteAsync(ByVal SessionID As String, ByVal Code As String)
        Me.UserRemoteSecurityDeleteAsync(SessionID, Code, Nothing)
    End Sub

    ''' <summary>
    ''' Sends the same two strings asynchronously.
    ''' </summary>
    Public Overloads Sub UserRemoteSecurityDeleteAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityDeleteOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityDeleteOperationCompleted = AddressOf Me.OnUserRemoteSecurityDeleteOperationCompleted
        End If
        Me.InvokeAsync("UserRemoteSecurityDelete", New Object() {SessionID, Code}, Me.UserRemoteSecurityDeleteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The Boolean reaches subscribers through UserRemoteSecurityDeleteCompletedEventArgs.
    ''' </summary>
    Private Sub OnUserRemoteSecurityDeleteOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityDeleteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityDeleteCompleted(Me, New UserRemoteSecurityDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Looks up one csDtoUserRemoteSecGroupItem by Code, with the same two-string request as the
    ''' item lookup.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserRemoteSecurityGroupFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecGroupItem
        Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupFind", New Object() {SessionID, Code})
        Return CType(results(0),csDtoUserRemoteSecGroupItem)
    End Function

    Public Function BeginUserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserRemoteSecurityGroupFind", New Object() {SessionID, Code}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Casts index 0 to the group item type.
    ''' </summary>
    Public Function EndUserRemoteSecurityGroupFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecGroupItem
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserRemoteSecGroupItem)
    End Function

    Public Overloads Sub UserRemoteSecurityGroupFindAsync(ByVal SessionID As String, ByVal Code As String)
        Me.UserRemoteSecurityGroupFindAsync(SessionID, Code, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous group lookup is identified by its userState.
    ''' </summary>
    Public Overloads Sub UserRemoteSecurityGroupFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityGroupFindOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityGroupFindOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupFindOperationCompleted
        End If
        Me.InvokeAsync("UserRemoteSecurityGroupFind", New Object() {SessionID, Code}, Me.UserRemoteSecurityGroupFindOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Delivers the group item through UserRemoteSecurityGroupFindCompletedEventArgs.
    ''' </summary>
    Private Sub OnUserRemoteSecurityGroupFindOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityGroupFindCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityGroupFindCompleted(Me, New UserRemoteSecurityGroupFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes only SessionID and returns a csDtoUserRemoteSecGroupList.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserRemoteSecurityGroupListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityGroupListGet(ByVal SessionID As String) As csDtoUserRemoteSecGroupList
        Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupListGet", New Object() {SessionID})
        Return CType(results(0),csDtoUserRemoteSecGroupList)
    End Function

    Public Function BeginUserRemoteSecurityGroupListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserRemoteSecurityGroupListGet", New Object() {SessionID}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Reads the group list from index 0.
    ''' </summary>
    Public Function EndUserRemoteSecurityGroupListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecGroupList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoUserRemoteSecGroupList)
    End Function

    Public Overloads Sub UserRemoteSecurityGroupListGetAsync(ByVal SessionID As String)
        Me.UserRemoteSecurityGroupListGetAsync(SessionID, Nothing)
    End Sub

    ''' <summary>
    ''' Requests the group list without blocking the caller.
    ''' </summary>
    Public Overloads Sub UserRemoteSecurityGroupListGetAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityGroupListGetOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityGroupListGetOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupListGetOperationCompleted
        End If
        Me.InvokeAsync("UserRemoteSecurityGroupListGet", New Object() {SessionID}, Me.UserRemoteSecurityGroupListGetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises the group-list event with the results array.
    ''' </summary>
    Private Sub OnUserRemoteSecurityGroupListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityGroupListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityGroupListGetCompleted(Me, New UserRemoteSecurityGroupListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' The three-part create layout again, here carrying csDtoUserRemoteSecGroupItem. The group
    ''' item is ByRef and is replaced from index 1.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserRemoteSecurityGroupCreate", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityGroupCreate(ByVal SessionID As String, ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupCreate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage})
        ' The caller's group item becomes the server's version.
        UserRemoteSecGroupItem = CType(results(1),csDtoUserRemoteSecGroupItem)
        ' The message comes from the second ByRef slot, index 2.
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserRemoteSecurityGroupCreate(ByVal SessionID As String, ByVal UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserRemoteSecurityGroupCreate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Writes both returned values back through ByRef before returning the outcome.
    ''' </summary>
    Public Function EndUserRemoteSecurityGroupCreate(ByVal asyncResult As System.IAsyncResult, ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        UserRemoteSecGroupItem = CType(results(1),csDtoUserRemoteSecGroupItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserRemoteSecurityGroupCreateAsync(ByVal SessionID As String, ByVal UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByVal ErrorMessage As String)
        Me.UserRemoteSecurityGroupCreateAsync(SessionID, UserRemoteSecGroupItem, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' The returned group item and message stay inside the event arguments.
    ''' </summary>
    Public Overloads Sub UserRemoteSecurityGroupCreateAsync(ByVal SessionID As String, ByVal UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityGroupCreateOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityGroupCreateOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupCreateOperationCompleted
        End If
        Me.InvokeAsync("UserRemoteSecurityGroupCreate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage}, Me.UserRemoteSecurityGroupCreateOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Passes all three reply parts on to subscribers.
    ''' </summary>
    Private Sub OnUserRemoteSecurityGroupCreateOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityGroupCreateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityGroupCreateCompleted(Me, New UserRemoteSecurityGroupCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' The group update, with the same argument order and reply layout as the group create.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserRemoteSecurityGroupUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityGroupUpdate(ByVal SessionID As String, ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupUpdate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage})
        ' The caller's variable ends up holding the group item from the reply.
        UserRemoteSecGroupItem = CType(results(1),csDtoUserRemoteSecGroupItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserRemoteSecurityGroupUpdate(ByVal SessionID As String, ByVal UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserRemoteSecurityGroupUpdate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Fills the group item and the message from indexes 1 and 2.
    ''' </summary>
    Public Function EndUserRemoteSecurityGroupUpdate(ByVal asyncResult As System.IAsyncResult, ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        UserRemoteSecGroupItem = CType(results(1),csDtoUserRemoteSecGroupItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserRemoteSecurityGroupUpdateAsync(ByVal SessionID As String, ByVal UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByVal ErrorMessage As String)
        Me.UserRemoteSecurityGroupUpdateAsync(SessionID, UserRemoteSecGroupItem, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' Leaves the returned values in UserRemoteSecurityGroupUpdateCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub UserRemoteSecurityGroupUpdateAsync(ByVal SessionID As String, ByVal UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityGroupUpdateOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityGroupUpdateOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupUpdateOperationCompleted
        End If
        Me.InvokeAsync("UserRemoteSecurityGroupUpdate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage}, Me.UserRemoteSecurityGroupUpdateOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises the group update event with the full results array.
    ''' </summary>
    Private Sub OnUserRemoteSecurityGroupUpdateOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityGroupUpdateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityGroupUpdateCompleted(Me, New UserRemoteSecurityGroupUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Deletes a group by Code and returns only a Boolean, without an ErrorMessage slot.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/UserRemoteSecurityGroupDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UserRemoteSecurityGroupDelete(ByVal SessionID As String, ByVal Code As String) As Boolean
        Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupDelete", New Object() {SessionID, Code})
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginUserRemoteSecurityGroupDelete(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UserRemoteSecurityGroupDelete", New Object() {SessionID, Code}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Reads the Boolean once EndInvoke has confirmed there was no fault.
    ''' </summary>
    Public Function EndUserRemoteSecurityGroupDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub UserRemoteSecurityGroupDeleteAsync(ByVal SessionID As String, ByVal Code As String)
        Me.UserRemoteSecurityGroupDeleteAsync(SessionID, Code, Nothing)
    End Sub

    ''' <summary>
    ''' Sends the group deletion asynchronously.
    ''' </summary>
    Public Overloads Sub UserRemoteSecurityGroupDeleteAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.UserRemoteSecurityGroupDeleteOperationCompleted Is Nothing) Then
            Me.UserRemoteSecurityGroupDeleteOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupDeleteOperationCompleted
        End If
        Me.InvokeAsync("UserRemoteSecurityGroupDelete", New Object() {SessionID, Code}, Me.UserRemoteSecurityGroupDeleteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The Boolean reaches subscribers through the group delete event arguments.
    ''' </summary>
    Private Sub OnUserRemoteSecurityGroupDeleteOperationCompleted(ByVal arg As Object)
        If (Not (Me.UserRemoteSecurityGroupDeleteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UserRemoteSecurityGroupDeleteCompleted(Me, New UserRemoteSecurityGroupDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' One of two ways to fetch a csDtoSecurityViewItem; this one sends a string Code, while
    ''' SecurityViewFindByBitPosition sends a Short instead.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/SecurityViewFindByCode", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SecurityViewFindByCode(ByVal SessionID As String, ByVal Code As String) As csDtoSecurityViewItem
        Dim results() As Object = Me.Invoke("SecurityViewFindByCode", New Object() {SessionID, Code})
        Return CType(results(0),csDtoSecurityViewItem)
    End Function

    Public Function BeginSecurityViewFindByCode(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SecurityViewFindByCode", New Object() {SessionID, Code}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Casts index 0 to csDtoSecurityViewItem; a Nothing result passes through unchanged.
    ''' </summary>
    Public Function EndSecurityViewFindByCode(ByVal asyncResult As System.IAsyncResult) As csDtoSecurityViewItem
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoSecurityViewItem)
    End Function

    Public Overloads Sub SecurityViewFindByCodeAsync(ByVal SessionID As String, ByVal Code As String)
        Me.SecurityViewFindByCodeAsync(SessionID, Code, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous lookup by code, identified by its userState.
    ''' </summary>
    Public Overloads Sub SecurityViewFindByCodeAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.SecurityViewFindByCodeOperationCompleted Is Nothing) Then
            Me.SecurityViewFindByCodeOperationCompleted = AddressOf Me.OnSecurityViewFindByCodeOperationCompleted
        End If
        Me.InvokeAsync("SecurityViewFindByCode", New Object() {SessionID, Code}, Me.SecurityViewFindByCodeOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Delivers the view item through SecurityViewFindByCodeCompletedEventArgs.
    ''' </summary>
    Private Sub OnSecurityViewFindByCodeOperationCompleted(ByVal arg As Object)
        If (Not (Me.SecurityViewFindByCodeCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SecurityViewFindByCodeCompleted(Me, New SecurityViewFindByCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' BitPosition is a Short and is sent without any range check here. For example, 5 and -1 are
    ''' both passed to the server unchanged, and any rule about valid positions is left to it.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/SecurityViewFindByBitPosition", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SecurityViewFindByBitPosition(ByVal SessionID As String, ByVal BitPosition As Short) As csDtoSecurityViewItem
        ' The Short is boxed and written as its own element after SessionID.
        Dim results() As Object = Me.Invoke("SecurityViewFindByBitPosition", New Object() {SessionID, BitPosition})
        Return CType(results(0),csDtoSecurityViewItem)
    End Function

    Public Function BeginSecurityViewFindByBitPosition(ByVal SessionID As String, ByVal BitPosition As Short, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SecurityViewFindByBitPosition", New Object() {SessionID, BitPosition}, callback, asyncState)
    End Function

    ''' <summary>
    ''' The reply has the same type as the find-by-code variant, so callers can handle both results
    ''' with the same code.
    ''' </summary>
    Public Function EndSecurityViewFindByBitPosition(ByVal asyncResult As System.IAsyncResult) As csDtoSecurityViewItem
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoSecurityViewItem)
    End Function

    Public Overloads Sub SecurityViewFindByBitPositionAsync(ByVal SessionID As String, ByVal BitPosition As Short)
        Me.SecurityViewFindByBitPositionAsync(SessionID, BitPosition, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous lookup by bit position, with the same two arguments.
    ''' </summary>
    Public Overloads Sub SecurityViewFindByBitPositionAsync(ByVal SessionID As String, ByVal BitPosition As Short, ByVal userState As Object)
        If (Me.SecurityViewFindByBitPositionOperationCompleted Is Nothing) Then
            Me.SecurityViewFindByBitPositionOperationCompleted = AddressOf Me.OnSecurityViewFindByBitPositionOperationCompleted
        End If
        Me.InvokeAsync("SecurityViewFindByBitPosition", New Object() {SessionID, BitPosition}, Me.SecurityViewFindByBitPositionOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Delivers the view item through SecurityViewFindByBitPositionCompletedEventArgs.
    ''' </summary>
    Private Sub OnSecurityViewFindByBitPositionOperationCompleted(ByVal arg As Object)
        If (Not (Me.SecurityViewFindByBitPositionCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SecurityViewFindByBitPositionCompleted(Me, New SecurityViewFindByBitPositionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes only SessionID and returns a csDtoSecurityViewList.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/SecurityViewListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SecurityViewListGet(ByVal SessionID As String) As csDtoSecurityViewList
        Dim results() As Object = Me.Invoke("SecurityViewListGet", New Object() {SessionID})
        Return CType(results(0),csDtoSecurityViewList)
    End Function

    Public Function BeginSecurityViewListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SecurityViewListGet", New Object() {SessionID}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Reads the view list from index 0.
    ''' </summary>
    Public Function EndSecurityViewListGet(ByVal asyncResult As System.IAsyncResult) As csDtoSecurityViewList
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),csDtoSecurityViewList)
    End Function

    Public Overloads Sub SecurityViewListGetAsync(ByVal SessionID As String)
        Me.SecurityViewListGetAsync(SessionID, Nothing)
    End Sub

    ''' <summary>
    ''' Requests the view list without blocking the caller.
    ''' </summary>
    Public Overloads Sub SecurityViewListGetAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.SecurityViewListGetOperationCompleted Is Nothing) Then
            Me.SecurityViewListGetOperationCompleted = AddressOf Me.OnSecurityViewListGetOperationCompleted
        End If
        Me.InvokeAsync("SecurityViewListGet", New Object() {SessionID}, Me.SecurityViewListGetOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises the view list event with the results array.
    ''' </summary>
    Private Sub OnSecurityViewListGetOperationCompleted(ByVal arg As Object)
        If (Not (Me.SecurityViewListGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SecurityViewListGetCompleted(Me, New SecurityViewListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Deletes a view by Code and returns only a Boolean.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/SecurityViewDeleteByCode", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SecurityViewDeleteByCode(ByVal SessionID As String, ByVal Code As String) As Boolean
        Dim results() As Object = Me.Invoke("SecurityViewDeleteByCode", New Object() {SessionID, Code})
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginSecurityViewDeleteByCode(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SecurityViewDeleteByCode", New Object() {SessionID, Code}, callback, asyncState)
    End Function

    ''' <summary>
    ''' A Nothing reply part converts to False in this cast, just as in the blocking form.
    ''' </summary>
    Public Function EndSecurityViewDeleteByCode(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub SecurityViewDeleteByCodeAsync(ByVal SessionID As String, ByVal Code As String)
        Me.SecurityViewDeleteByCodeAsync(SessionID, Code, Nothing)
    End Sub

    ''' <summary>
    ''' Sends the deletion asynchronously with session and code.
    ''' </summary>
    Public Overloads Sub SecurityViewDeleteByCodeAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
        If (Me.SecurityViewDeleteByCodeOperationCompleted Is Nothing) Then
            Me.SecurityViewDeleteByCodeOperationCompleted = AddressOf Me.OnSecurityViewDeleteByCodeOperationCompleted
        End If
        Me.InvokeAsync("SecurityViewDeleteByCode", New Object() {SessionID, Code}, Me.SecurityViewDeleteByCodeOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' The Boolean reaches subscribers through SecurityViewDeleteByCodeCompletedEventArgs.
    ''' </summary>
    Private Sub OnSecurityViewDeleteByCodeOperationCompleted(ByVal arg As Object)
        If (Not (Me.SecurityViewDeleteByCodeCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SecurityViewDeleteByCodeCompleted(Me, New SecurityViewDeleteByCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Deletes by a Short bit position rather than a code. Like the find variant, it sends the
    ''' value without a local range check.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/SecurityViewDeleteByBitPosition", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SecurityViewDeleteByBitPosition(ByVal SessionID As String, ByVal BitPosition As Short) As Boolean
        Dim results() As Object = Me.Invoke("SecurityViewDeleteByBitPosition", New Object() {SessionID, BitPosition})
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginSecurityViewDeleteByBitPosition(ByVal SessionID As String, ByVal BitPosition As Short, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SecurityViewDeleteByBitPosition", New Object() {SessionID, BitPosition}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Returns the Boolean from index 0.
    ''' </summary>
    Public Function EndSecurityViewDeleteByBitPosition(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub SecurityViewDeleteByBitPositionAsync(ByVal SessionID As String, ByVal BitPosition As Short)
        Me.SecurityViewDeleteByBitPositionAsync(SessionID, BitPosition, Nothing)
    End Sub

    ''' <summary>
    ''' Sends the bit-position deletion asynchronously.
    ''' </summary>
    Public Overloads Sub SecurityViewDeleteByBitPositionAsync(ByVal SessionID As String, ByVal BitPosition As Short, ByVal userState As Object)
        If (Me.SecurityViewDeleteByBitPositionOperationCompleted Is Nothing) Then
            Me.SecurityViewDeleteByBitPositionOperationCompleted = AddressOf Me.OnSecurityViewDeleteByBitPositionOperationCompleted
        End If
        Me.InvokeAsync("SecurityViewDeleteByBitPosition", New Object() {SessionID, BitPosition}, Me.SecurityViewDeleteByBitPositionOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Delivers the outcome through SecurityViewDeleteByBitPositionCompletedEventArgs.
    ''' </summary>
    Private Sub OnSecurityViewDeleteByBitPositionOperationCompleted(ByVal arg As Object)
        If (Not (Me.SecurityViewDeleteByBitPositionCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SecurityViewDeleteByBitPositionCompleted(Me, New SecurityViewDeleteByBitPositionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' The three-part create layout, carrying csDtoSecurityViewItem in pSecViewItem, which is ByRef
    ''' and replaced from index 1.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/SecurityViewCreate", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SecurityViewCreate(ByVal SessionID As String, ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.Invoke("SecurityViewCreate", New Object() {SessionID, pSecViewItem, ErrorMessage})
        ' The caller's view item becomes the one the server returned.
        pSecViewItem = CType(results(1),csDtoSecurityViewItem)
        ' The message is read from the second ByRef slot, index 2.
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginSecurityViewCreate(ByVal SessionID As String, ByVal pSecViewItem As csDtoSecurityViewItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SecurityViewCreate", New Object() {SessionID, pSecViewItem, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Writes the view item and the message back through ByRef, then returns the outcome.
    ''' </summary>
    Public Function EndSecurityViewCreate(ByVal asyncResult As System.IAsyncResult, ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        pSecViewItem = CType(results(1),csDtoSecurityViewItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub SecurityViewCreateAsync(ByVal SessionID As String, ByVal pSecViewItem As csDtoSecurityViewItem, ByVal ErrorMessage As String)
        Me.SecurityViewCreateAsync(SessionID, pSecViewItem, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' The returned item and message remain inside SecurityViewCreateCompletedEventArgs.
    ''' </summary>
    Public Overloads Sub SecurityViewCreateAsync(ByVal SessionID As String, ByVal pSecViewItem As csDtoSecurityViewItem, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.SecurityViewCreateOperationCompleted Is Nothing) Then
            Me.SecurityViewCreateOperationCompleted = AddressOf Me.OnSecurityViewCreateOperationCompleted
        End If
        Me.InvokeAsync("SecurityViewCreate", New Object() {SessionID, pSecViewItem, ErrorMessage}, Me.SecurityViewCreateOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Passes the three reply parts on to subscribers.
    ''' </summary>
    Private Sub OnSecurityViewCreateOperationCompleted(ByVal arg As Object)
        If (Not (Me.SecurityViewCreateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SecurityViewCreateCompleted(Me, New SecurityViewCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' The update counterpart of SecurityViewCreate, with an identical argument order and reply
    ''' layout.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Admin/SecurityViewUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Admin", ResponseNamespace:="http://www.vendor.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SecurityViewUpdate(ByVal SessionID As String, ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.Invoke("SecurityViewUpdate", New Object() {SessionID, pSecViewItem, ErrorMessage})
        ' Replaces the caller's view item with the server's version.
        pSecViewItem = CType(results(1),csDtoSecurityViewItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Function BeginSecurityViewUpdate(ByVal SessionID As String, ByVal pSecViewItem As csDtoSecurityViewItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SecurityViewUpdate", New Object() {SessionID, pSecViewItem, ErrorMessage}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Fills both ByRef arguments from indexes 1 and 2 before returning index 0.
    ''' </summary>
    Public Function EndSecurityViewUpdate(ByVal asyncResult As System.IAsyncResult, ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        pSecViewItem = CType(results(1),csDtoSecurityViewItem)
        ErrorMessage = CType(results(2),String)
        Return CType(results(0),Boolean)
    End Function

    Public Overloads Sub SecurityViewUpdateAsync(ByVal SessionID As String, ByVal pSecViewItem As csDtoSecurityViewItem, ByVal ErrorMessage As String)
        Me.SecurityViewUpdateAsync(SessionID, pSecViewItem, ErrorMessage, Nothing)
    End Sub

    ''' <summary>
    ''' The asynchronous update leaves the caller's variables untouched.
    ''' </summary>
    Public Overloads Sub SecurityViewUpdateAsync(ByVal SessionID As String, ByVal pSecViewItem As csDtoSecurityViewItem, ByVal ErrorMessage As String, ByVal userState As Object)
        If (Me.SecurityViewUpdateOperationCompleted Is Nothing) Then
            Me.SecurityViewUpdateOperationCompleted = AddressOf Me.OnSecurityViewUpdateOperationCompleted
        End If
        Me.InvokeAsync("SecurityViewUpdate", New Object() {SessionID, pSecViewItem, ErrorMessage}, Me.SecurityViewUpdateOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises SecurityViewUpdateCompleted with the full results array.
    ''' </summary>
    Private Sub OnSecurityViewUpdateOperationCompleted(ByVal arg As Object)
        If (Not (Me.SecurityViewUpdateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SecurityViewUpdateCompleted(Me, New SecurityViewUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Shadows the base method only to expose it on this type, and forwards the user state
    ''' unchanged. A pending ...Async call started with the same userState then completes with
    ''' Cancelled set, and its event handler should not read results. Calls started with Begin...
    ''' are not affected by this method.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub

    ''' <summary>
    ''' Decides whether an address points at a localhost service on a high port; the constructor and
    ''' the Url setter use the answer to manage default credentials. It returns False for Nothing or
    ''' an empty string before building a Uri, so an unset address never counts as local.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' New Uri throws UriFormatException for a relative or malformed address, so Url must
        ' always be given an absolute URI, or setting it will fail inside this check.
        Dim wsUri As System.Uri = New System.Uri(url)
        ' The host comparison ignores case but matches only the literal name localhost, so a
        ' loopback IP address or the machine's own name does not count. Worked examples: localhost
        ' on port 8080 gives 8080 >= 1024, so True; localhost with no port gives 80, so False;
        ' another host on port 8080 gives False.
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class
