' Gives client code typed access to a remote SOAP service whose operations are named for users,
' user profiles, allocations, remote security items and groups, and security views. Every
' operation appears in three forms: a blocking method, a Begin/End pair, and an event-based
' XxxAsync method whose outcome arrives through a matching XxxCompleted event. All three forms
' pass the operation's name and an ordered argument array to the SoapHttpClientProtocol base
' class. The base class sends the request to the address in Url and returns an object array: the
' return value comes first, followed by any updated ByRef arguments. The only instance state
' shared across calls is Url and the completion delegates each XxxAsync method caches on first
' use. An End call needs the IAsyncResult returned by its matching Begin call.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Agora.Admin
    
    ''' <summary>
    ''' The binding name and namespace, together with each method's SOAP action and namespaces,
    ''' decide how requests are labelled on the wire, so changing any of them changes what the
    ''' service receives. DebuggerStepThrough makes step-into skip these members. DesignerCategory
    ''' "code" keeps the class out of the visual designer. XmlInclude of Object() registers object
    ''' arrays with the XML serializer so they can be written where a member is typed as Object.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AdminSoap", [Namespace]:="http://www.renverex.example/Agora.WS/Admin"),  _
     System.Xml.Serialization.XmlInclude(GetType(Object())),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class Admin
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the completion callback for PingAsync. It stays Nothing until the first PingAsync
        ''' call creates it, and later calls reuse it. The other OperationCompleted fields below
        ''' work the same way for their own operations, and nothing outside the XxxAsync methods
        ''' assigns them.
        ''' </summary>
        Private PingOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' VersionBuildAsync fills this on first use with a delegate to
        ''' OnVersionBuildOperationCompleted.
        ''' </summary>
        Private VersionBuildOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VersionFentenoBaseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The handler cached here raises a plain AsyncCompletedEventArgs rather than a typed one,
        ''' because Reset returns no value.
        ''' </summary>
        Private ResetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AdminSessionReportGetOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Its handler passes on a Results array whose second slot holds the session-control object
        ''' the service sends back.
        ''' </summary>
        Private AdminTuneSetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AdminWorkersMaxGetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ServiceStartedAtOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ProductListGetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UserListGetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UserFindMappingOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UserFindOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Its handler receives a Results array whose second slot is the returned error text.
        ''' </summary>
        Private UserPasswordChangeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UserCreateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UserUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UserDeleteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Like Reset, UserClearLogonFor has no result, so the handler cached here raises an
        ''' AsyncCompletedEventArgs without Results.
        ''' </summary>
        Private UserClearLogonForOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' UserClearLogon returns nothing, so only Error, Cancelled and UserState reach its
        ''' Completed handlers.
        ''' </summary>
        Private UserClearLogonOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' UserClearLogonAll also completes with a result-less AsyncCompletedEventArgs.
        ''' </summary>
        Private UserClearLogonAllOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UserAllocationListGetOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Its handler passes on Results, where slot 1 holds the user list the service returns.
        ''' </summary>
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
        
        ''' <summary>
        ''' The handler cached here serves SecurityViewFindByBitPositionAsync, whose key argument is
        ''' a Short bit position rather than a code string.
        ''' </summary>
        Private SecurityViewFindByBitPositionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SecurityViewListGetOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SecurityViewDeleteByCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SecurityViewDeleteByBitPositionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SecurityViewCreateOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the last of the per-operation callback caches. Like the others, it is created
        ''' lazily and lives as long as the instance.
        ''' </summary>
        Private SecurityViewUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Points a new instance at a default endpoint on the local machine. To reach another host,
        ''' assign Url after construction and before the first call, because every Invoke,
        ''' BeginInvoke and InvokeAsync uses the Url current at that moment.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Changing this literal changes only the default. Any instance can still be redirected
            ' through Url at run time.
            Me.Url = "http://localhost/Agora.WS/Admin.asmx"
        End Sub
        
        ''' <summary>
        ''' Raised once per PingAsync call when the exchange completes, fails or is cancelled. It
        ''' fires through the synchronization context captured when PingAsync started. Declaring the
        ''' event also creates the hidden PingCompletedEvent field that OnPingOperationCompleted
        ''' tests.
        ''' </summary>
        Public Event PingCompleted As PingCompletedEventHandler
        
        ''' <summary>
        ''' Handlers receive VersionBuildCompletedEventArgs built from the raw Results array, error,
        ''' cancel flag and user state.
        ''' </summary>
        Public Event VersionBuildCompleted As VersionBuildCompletedEventHandler
        
        Public Event VersionFentenoBaseCompleted As VersionFentenoBaseCompletedEventHandler
        
        ''' <summary>
        ''' ResetCompleted is raised with a plain AsyncCompletedEventArgs, so its handlers can
        ''' inspect only Error, Cancelled and UserState.
        ''' </summary>
        Public Event ResetCompleted As ResetCompletedEventHandler
        
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event AdminSessionReportGetCompleted As AdminSessionReportGetCompletedEventHandler
        
        ''' <summary>
        ''' The event args for this event carry the whole Results array, including the returned
        ''' session-control object in slot 1.
        ''' </summary>
        Public Event AdminTuneSetCompleted As AdminTuneSetCompletedEventHandler
        
        Public Event AdminWorkersMaxGetCompleted As AdminWorkersMaxGetCompletedEventHandler
        
        Public Event ServiceStartedAtCompleted As ServiceStartedAtCompletedEventHandler
        
        Public Event ProductListGetCompleted As ProductListGetCompletedEventHandler
        
        Public Event UserListGetCompleted As UserListGetCompletedEventHandler
        
        Public Event UserFindMappingCompleted As UserFindMappingCompletedEventHandler
        
        Public Event UserFindCompleted As UserFindCompletedEventHandler
        
        ''' <summary>
        ''' The Results array passed with this event holds the Boolean outcome in slot 0 and the
        ''' returned error text in slot 1.
        ''' </summary>
        Public Event UserPasswordChangeCompleted As UserPasswordChangeCompletedEventHandler
        
        Public Event UserCreateCompleted As UserCreateCompletedEventHandler
        
        Public Event UserUpdateCompleted As UserUpdateCompletedEventHandler
        
        Public Event UserDeleteCompleted As UserDeleteCompletedEventHandler
        
        ''' <summary>
        ''' Like ResetCompleted, this event carries no result data, only Error, Cancelled and
        ''' UserState.
        ''' </summary>
        Public Event UserClearLogonForCompleted As UserClearLogonForCompletedEventHandler
        
        Public Event UserClearLogonCompleted As UserClearLogonCompletedEventHandler
        
        ''' <summary>
        ''' Raised with AsyncCompletedEventArgs once UserClearLogonAllAsync finishes. Whether the
        ''' call succeeded shows only through Error.
        ''' </summary>
        Public Event UserClearLogonAllCompleted As UserClearLogonAllCompletedEventHandler
        
        Public Event UserAllocationListGetCompleted As UserAllocationListGetCompletedEventHandler
        
        ''' <summary>
        ''' Its args carry Results with the Boolean in slot 0 and the returned user array in slot 1.
        ''' </summary>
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
        
        ''' <summary>
        ''' This is the last Completed event. It pairs with SecurityViewUpdateAsync, and its Results
        ''' hold the Boolean, the returned item and the error text in slots 0 to 2.
        ''' </summary>
        Public Event SecurityViewUpdateCompleted As SecurityViewUpdateCompletedEventHandler
        
        ''' <summary>
        ''' The action string, the namespaces, Literal use and Wrapped style together fix the
        ''' message shape. The request body is a Ping element holding one child per parameter, and
        ''' each child is named after its parameter. Renaming TestBuffer would therefore rename the
        ''' element the service receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/Ping", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Ping(ByVal TestBuffer As String) As String
            ' Invoke finds this method's SOAP metadata by the name string, so the string must stay
            ' equal to the method's own name. The call blocks until the reply arrives or the base
            ' Timeout runs out, and a fault reply surfaces as an exception rather than a result.
            Dim results() As Object = Me.Invoke("Ping", New Object() {TestBuffer})
            ' Slot 0 holds the deserialized return element. CType to String passes a Nothing value
            ' through unchanged, so callers should allow for Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Sends the same request without blocking. The returned IAsyncResult must later go to
        ''' EndPing. The callback, if given, runs once the exchange ends, and asyncState comes back
        ''' through IAsyncResult.AsyncState.
        ''' </summary>
        Public Function BeginPing(ByVal TestBuffer As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Ping", New Object() {TestBuffer}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' EndInvoke waits if the exchange is still running and rethrows any error it met.
        ''' Exceptions from a BeginPing call therefore appear here, not in BeginPing.
        ''' </summary>
        Public Function EndPing(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The result layout matches the blocking Ping: the reply string sits in slot 0.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. The Completed event then carries no token that
        ''' distinguishes this call from other calls started the same way.
        ''' </summary>
        Public Overloads Sub PingAsync(ByVal TestBuffer As String)
            Me.PingAsync(TestBuffer, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState travels untouched to PingCompleted and is also the token CancelAsync uses to
        ''' find this call.
        ''' </summary>
        Public Overloads Sub PingAsync(ByVal TestBuffer As String, ByVal userState As Object)
            ' Building the delegate only once means repeated PingAsync calls share one callback
            ' instead of allocating a new one each time.
            If (Me.PingOperationCompleted Is Nothing) Then
                Me.PingOperationCompleted = AddressOf Me.OnPingOperationCompleted
            End If
            ' InvokeAsync returns immediately. When the reply arrives, the base class calls the
            ' cached delegate with an InvokeCompletedEventArgs, posted through the synchronization
            ' context current at this call. On a UI thread, PingCompleted therefore fires back on
            ' that thread.
            Me.InvokeAsync("Ping", New Object() {TestBuffer}, Me.PingOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the outcome from the base class as Object and turns it into the typed
        ''' PingCompleted event.
        ''' </summary>
        Private Sub OnPingOperationCompleted(ByVal arg As Object)
            ' Testing the hidden PingCompletedEvent field skips building event args when no
            ' handler is attached. In that case the reply, or any error, is silently dropped.
            If (Not (Me.PingCompletedEvent) Is Nothing) Then
                ' The base class passes InvokeCompletedEventArgs typed as Object, so the cast
                ' recovers Results, Error, Cancelled and UserState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is passed on. It is the same array whose slot 0 the
                ' blocking Ping reads as its string.
                RaiseEvent PingCompleted(Me, New PingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no parameters, so the wrapped request element is empty. The reply still carries
        ''' one string in its response element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/VersionBuild", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VersionBuild() As String
            ' New Object(-1) {} has an upper bound of -1 and therefore length 0, giving an empty
            ' argument list for an operation without parameters.
            Dim results() As Object = Me.Invoke("VersionBuild", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Only callback and asyncState are taken because the operation itself needs no arguments.
        ''' The same empty array is sent.
        ''' </summary>
        Public Function BeginVersionBuild(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("VersionBuild", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Must receive the IAsyncResult from BeginVersionBuild. It returns slot 0 as a string, or
        ''' rethrows the exchange's error.
        ''' </summary>
        Public Function EndVersionBuild(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the call with no user state. Use the overload below to tag the call for
        ''' CancelAsync or for telling results apart.
        ''' </summary>
        Public Overloads Sub VersionBuildAsync()
            Me.VersionBuildAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Reuses the OnVersionBuildOperationCompleted delegate across calls once it has been
        ''' created.
        ''' </summary>
        Public Overloads Sub VersionBuildAsync(ByVal userState As Object)
            If (Me.VersionBuildOperationCompleted Is Nothing) Then
                Me.VersionBuildOperationCompleted = AddressOf Me.OnVersionBuildOperationCompleted
            End If
            Me.InvokeAsync("VersionBuild", New Object(-1) {}, Me.VersionBuildOperationCompleted, userState)
        End Sub
        
        Private Sub OnVersionBuildOperationCompleted(ByVal arg As Object)
            ' If no handler is attached to VersionBuildCompleted, the finished call has no visible
            ' effect.
            If (Not (Me.VersionBuildCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards Results, Error, Cancelled and UserState unchanged. No conversion of the
                ' reply happens here.
                RaiseEvent VersionBuildCompleted(Me, New VersionBuildCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as VersionBuild: no arguments and one string back. Use the name
        ''' VersionFentenoBase exactly as it is, since it forms both the action and the element name
        ''' on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/VersionFentenoBase", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VersionFentenoBase() As String
            ' Because the argument array is empty, the request element has no children. The reply
            ' string is read from slot 0 below.
            Dim results() As Object = Me.Invoke("VersionFentenoBase", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Begin form of VersionFentenoBase. Pair it with EndVersionFentenoBase on the same
        ''' instance.
        ''' </summary>
        Public Function BeginVersionFentenoBase(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("VersionFentenoBase", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Rethrows any failure of the exchange started by BeginVersionFentenoBase and otherwise
        ''' returns the reply string from slot 0.
        ''' </summary>
        Public Function EndVersionFentenoBase(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as user state, so CancelAsync cannot single out this call by a token of
        ''' its own.
        ''' </summary>
        Public Overloads Sub VersionFentenoBaseAsync()
            Me.VersionFentenoBaseAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' The completion delegate is created once and cached in
        ''' VersionFentenoBaseOperationCompleted.
        ''' </summary>
        Public Overloads Sub VersionFentenoBaseAsync(ByVal userState As Object)
            If (Me.VersionFentenoBaseOperationCompleted Is Nothing) Then
                Me.VersionFentenoBaseOperationCompleted = AddressOf Me.OnVersionFentenoBaseOperationCompleted
            End If
            ' Returns immediately. The outcome later arrives through the cached delegate on the
            ' captured synchronization context.
            Me.InvokeAsync("VersionFentenoBase", New Object(-1) {}, Me.VersionFentenoBaseOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for VersionFentenoBaseAsync.
        ''' </summary>
        Private Sub OnVersionFentenoBaseOperationCompleted(ByVal arg As Object)
            ' Does nothing if no handler is attached to VersionFentenoBaseCompleted.
            If (Not (Me.VersionFentenoBaseCompletedEvent) Is Nothing) Then
                ' The base class hands over InvokeCompletedEventArgs typed as Object, so the cast
                ' is needed to reach its four fields.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VersionFentenoBaseCompleted(Me, New VersionFentenoBaseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Declared as a Sub, so the reply is read for errors only and no return slot is used.
        ''' Failure shows up only as an exception. Password is sent as a child element named
        ''' Password.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/Reset", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub Reset(ByVal Password As String)
            ' The results array Invoke returns is discarded, because Reset has nothing to hand
            ' back.
            Me.Invoke("Reset", New Object() {Password})
        End Sub
        
        ''' <summary>
        ''' Begin form of Reset. It sends Password without waiting, and EndReset must still be
        ''' called with the returned IAsyncResult.
        ''' </summary>
        Public Function BeginReset(ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Reset", New Object() {Password}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Has no value to return, but it still waits for completion and rethrows any error.
        ''' Skipping it means a failed Reset started with BeginReset goes unnoticed.
        ''' </summary>
        Public Sub EndReset(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        ''' <summary>
        ''' Convenience overload with no user state. It delegates to the two-argument ResetAsync.
        ''' </summary>
        Public Overloads Sub ResetAsync(ByVal Password As String)
            Me.ResetAsync(Password, Nothing)
        End Sub
        
        Public Overloads Sub ResetAsync(ByVal Password As String, ByVal userState As Object)
            ' The Reset completion delegate is created on the first asynchronous call and stored
            ' for later ones.
            If (Me.ResetOperationCompleted Is Nothing) Then
                Me.ResetOperationCompleted = AddressOf Me.OnResetOperationCompleted
            End If
            Me.InvokeAsync("Reset", New Object() {Password}, Me.ResetOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Reset returns no value, so this handler has no Results to forward.
        ''' </summary>
        Private Sub OnResetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ResetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Uses the framework's AsyncCompletedEventArgs because there is no reply value to
                ' wrap. invokeArgs.Results is ignored.
                RaiseEvent ResetCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A parameterless operation that returns one string, with the same message shape as
        ''' VersionBuild.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/HelloWorld", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Blocks until the reply arrives. The empty array means the request element carries no
            ' children.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pairs with BeginHelloWorld. It waits if the call is still running and returns the reply
        ''' string from slot 0.
        ''' </summary>
        Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' The HelloWorldOperationCompleted cache is filled once, then reused by every later call
        ''' on this instance.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the raw outcome in HelloWorldCompletedEventArgs. Reading the string is
                ' left to that class.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a csDtoAdminReportList deserialized by the XML serializer from the response
        ''' element. No arguments are sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/AdminSessionReportGet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AdminSessionReportGet() As csDtoAdminReportList
            Dim results() As Object = Me.Invoke("AdminSessionReportGet", New Object(-1) {})
            ' CType only casts the already deserialized object. A Nothing here reaches the caller
            ' as Nothing.
            Return CType(results(0),csDtoAdminReportList)
        End Function
        
        Public Function BeginAdminSessionReportGet(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("AdminSessionReportGet", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the report list from slot 0 of the completed exchange, or rethrows its error.
        ''' </summary>
        Public Function EndAdminSessionReportGet(ByVal asyncResult As System.IAsyncResult) As csDtoAdminReportList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoAdminReportList)
        End Function
        
        Public Overloads Sub AdminSessionReportGetAsync()
            Me.AdminSessionReportGetAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the completion delegate on first use. userState lets the handler match the report
        ''' to the request that asked for it.
        ''' </summary>
        Public Overloads Sub AdminSessionReportGetAsync(ByVal userState As Object)
            If (Me.AdminSessionReportGetOperationCompleted Is Nothing) Then
                Me.AdminSessionReportGetOperationCompleted = AddressOf Me.OnAdminSessionReportGetOperationCompleted
            End If
            Me.InvokeAsync("AdminSessionReportGet", New Object(-1) {}, Me.AdminSessionReportGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnAdminSessionReportGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.AdminSessionReportGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The report object stays inside Results. Handlers obtain it through
                ' AdminSessionReportGetCompletedEventArgs.
                RaiseEvent AdminSessionReportGetCompleted(Me, New AdminSessionReportGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' pSessionControl is in/out. Its current value is serialized into the request, and after
        ''' the reply the caller's variable is replaced by the object the service sends back.
        ''' Password travels alongside it as a separate element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/AdminTuneSet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AdminTuneSet(ByVal Password As String, ByRef pSessionControl As csSessionControl) As Boolean
            ' The array order, Password then pSessionControl, must follow the parameter order,
            ' because Invoke pairs array slots with the method's parameters by position.
            Dim results() As Object = Me.Invoke("AdminTuneSet", New Object() {Password, pSessionControl})
            ' Example: for a reply of True plus a session-control element, results is {True,
            ' controlObject}. Slot 1 overwrites the caller's variable with a freshly deserialized
            ' instance, not the one passed in.
            pSessionControl = CType(results(1),csSessionControl)
            ' Slot 0 is the Boolean return, distinct from the ByRef value taken from slot 1.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The Begin form takes pSessionControl ByVal, so it can only send the value. The updated
        ''' object comes back through EndAdminTuneSet's ByRef parameter.
        ''' </summary>
        Public Function BeginAdminTuneSet(ByVal Password As String, ByVal pSessionControl As csSessionControl, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("AdminTuneSet", New Object() {Password, pSessionControl}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Restores the ByRef semantics of the blocking form. pSessionControl receives slot 1 and
        ''' the Boolean comes from slot 0.
        ''' </summary>
        Public Function EndAdminTuneSet(ByVal asyncResult As System.IAsyncResult, ByRef pSessionControl As csSessionControl) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pSessionControl = CType(results(1),csSessionControl)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The returned session control is not written back to the argument passed here. Handlers
        ''' find it in the event args' Results.
        ''' </summary>
        Public Overloads Sub AdminTuneSetAsync(ByVal Password As String, ByVal pSessionControl As csSessionControl)
            Me.AdminTuneSetAsync(Password, pSessionControl, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends the same two arguments as the blocking call, with the completion delegate created
        ''' on first use.
        ''' </summary>
        Public Overloads Sub AdminTuneSetAsync(ByVal Password As String, ByVal pSessionControl As csSessionControl, ByVal userState As Object)
            If (Me.AdminTuneSetOperationCompleted Is Nothing) Then
                Me.AdminTuneSetOperationCompleted = AddressOf Me.OnAdminTuneSetOperationCompleted
            End If
            Me.InvokeAsync("AdminTuneSet", New Object() {Password, pSessionControl}, Me.AdminTuneSetOperationCompleted, userState)
        End Sub
        
        Private Sub OnAdminTuneSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.AdminTuneSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed on whole, with the Boolean in slot 0 and the returned session
                ' control in slot 1.
                RaiseEvent AdminTuneSetCompleted(Me, New AdminTuneSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A parameterless operation whose reply is an integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/AdminWorkersMaxGet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AdminWorkersMaxGet() As Integer
            Dim results() As Object = Me.Invoke("AdminWorkersMaxGet", New Object(-1) {})
            ' CType unboxes the deserialized Integer from slot 0.
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginAdminWorkersMaxGet(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("AdminWorkersMaxGet", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for the exchange started by BeginAdminWorkersMaxGet and returns the integer from
        ''' slot 0.
        ''' </summary>
        Public Function EndAdminWorkersMaxGet(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub AdminWorkersMaxGetAsync()
            Me.AdminWorkersMaxGetAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached delegate routes the finished call to OnAdminWorkersMaxGetOperationCompleted.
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
                ' Forwards the raw outcome unchanged. The integer stays boxed inside Results.
                RaiseEvent AdminWorkersMaxGetCompleted(Me, New AdminWorkersMaxGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a Date. The serializer parses the dateTime text in the reply before CType
        ''' unboxes it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/ServiceStartedAt", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServiceStartedAt() As Date
            Dim results() As Object = Me.Invoke("ServiceStartedAt", New Object(-1) {})
            ' Slot 0 already holds a boxed Date by this point, so CType performs an unbox rather
            ' than a text parse.
            Return CType(results(0),Date)
        End Function
        
        Public Function BeginServiceStartedAt(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServiceStartedAt", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The End form of ServiceStartedAt. It returns the Date from slot 0 or rethrows the
        ''' exchange's error.
        ''' </summary>
        Public Function EndServiceStartedAt(ByVal asyncResult As System.IAsyncResult) As Date
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Date)
        End Function
        
        Public Overloads Sub ServiceStartedAtAsync()
            Me.ServiceStartedAtAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches OnServiceStartedAtOperationCompleted on first use and starts the call without
        ''' arguments.
        ''' </summary>
        Public Overloads Sub ServiceStartedAtAsync(ByVal userState As Object)
            If (Me.ServiceStartedAtOperationCompleted Is Nothing) Then
                Me.ServiceStartedAtOperationCompleted = AddressOf Me.OnServiceStartedAtOperationCompleted
            End If
            Me.InvokeAsync("ServiceStartedAt", New Object(-1) {}, Me.ServiceStartedAtOperationCompleted, userState)
        End Sub
        
        Private Sub OnServiceStartedAtOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServiceStartedAtCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Date reaches handlers inside Results via ServiceStartedAtCompletedEventArgs.
                RaiseEvent ServiceStartedAtCompleted(Me, New ServiceStartedAtCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends five values as sibling elements named after the parameters: SessionID, GetIcons,
        ''' BeforeLogonMode, ActiveConnectionsOnly and RemoveSubConnections. The reply is
        ''' deserialized into csDtoProductList.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/ProductListGet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductListGet(ByVal SessionID As String, ByVal GetIcons As Boolean, ByVal BeforeLogonMode As Boolean, ByVal ActiveConnectionsOnly As Boolean, ByVal RemoveSubConnections As Boolean) As csDtoProductList
            ' The argument array order must match the parameter list exactly. Swapping two of the
            ' Boolean flags here would send each value under the other flag's name.
            Dim results() As Object = Me.Invoke("ProductListGet", New Object() {SessionID, GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections})
            Return CType(results(0),csDtoProductList)
        End Function
        
        ''' <summary>
        ''' Takes the same five arguments plus callback and asyncState. The product list is obtained
        ''' later from EndProductListGet.
        ''' </summary>
        Public Function BeginProductListGet(ByVal SessionID As String, ByVal GetIcons As Boolean, ByVal BeforeLogonMode As Boolean, ByVal ActiveConnectionsOnly As Boolean, ByVal RemoveSubConnections As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ProductListGet", New Object() {SessionID, GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns slot 0 cast to csDtoProductList, or rethrows the error of the exchange begun by
        ''' BeginProductListGet.
        ''' </summary>
        Public Function EndProductListGet(ByVal asyncResult As System.IAsyncResult) As csDtoProductList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoProductList)
        End Function
        
        ''' <summary>
        ''' Forwards all five flags together with a Nothing user state.
        ''' </summary>
        Public Overloads Sub ProductListGetAsync(ByVal SessionID As String, ByVal GetIcons As Boolean, ByVal BeforeLogonMode As Boolean, ByVal ActiveConnectionsOnly As Boolean, ByVal RemoveSubConnections As Boolean)
            Me.ProductListGetAsync(SessionID, GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the ProductListGet completion delegate once and starts the call with the same
        ''' ordered array as the blocking form.
        ''' </summary>
        Public Overloads Sub ProductListGetAsync(ByVal SessionID As String, ByVal GetIcons As Boolean, ByVal BeforeLogonMode As Boolean, ByVal ActiveConnectionsOnly As Boolean, ByVal RemoveSubConnections As Boolean, ByVal userState As Object)
            If (Me.ProductListGetOperationCompleted Is Nothing) Then
                Me.ProductListGetOperationCompleted = AddressOf Me.OnProductListGetOperationCompleted
            End If
            Me.InvokeAsync("ProductListGet", New Object() {SessionID, GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections}, Me.ProductListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnProductListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers get the product list through ProductListGetCompletedEventArgs, which
                ' wraps the raw Results.
                RaiseEvent ProductListGetCompleted(Me, New ProductListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SessionID and the GetUserMappingDetails flag, and deserializes the reply into
        ''' csDtoUserAdminList.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserListGet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserListGet(ByVal SessionID As String, ByVal GetUserMappingDetails As Boolean) As csDtoUserAdminList
            ' SessionID comes first and the flag second, matching the parameter order that Invoke
            ' relies on.
            Dim results() As Object = Me.Invoke("UserListGet", New Object() {SessionID, GetUserMappingDetails})
            Return CType(results(0),csDtoUserAdminList)
        End Function
        
        Public Function BeginUserListGet(ByVal SessionID As String, ByVal GetUserMappingDetails As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserListGet", New Object() {SessionID, GetUserMappingDetails}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the user list from slot 0 of the finished exchange.
        ''' </summary>
        Public Function EndUserListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserAdminList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserAdminList)
        End Function
        
        Public Overloads Sub UserListGetAsync(ByVal SessionID As String, ByVal GetUserMappingDetails As Boolean)
            Me.UserListGetAsync(SessionID, GetUserMappingDetails, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the UserListGet completion delegate on the first call, then starts the request
        ''' asynchronously.
        ''' </summary>
        Public Overloads Sub UserListGetAsync(ByVal SessionID As String, ByVal GetUserMappingDetails As Boolean, ByVal userState As Object)
            If (Me.UserListGetOperationCompleted Is Nothing) Then
                Me.UserListGetOperationCompleted = AddressOf Me.OnUserListGetOperationCompleted
            End If
            Me.InvokeAsync("UserListGet", New Object() {SessionID, GetUserMappingDetails}, Me.UserListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The returned list stays inside Results for UserListGetCompletedEventArgs to
                ' expose.
                RaiseEvent UserListGetCompleted(Me, New UserListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends three strings, SessionID, UserCode and UserProfileCode, and returns the single
        ''' csDtoUserAdminProductMapping in the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserFindMapping", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserFindMapping(ByVal SessionID As String, ByVal UserCode As String, ByVal UserProfileCode As String) As csDtoUserAdminProductMapping
            ' The array order follows the parameters exactly, because each slot is sent under its
            ' parameter's name.
            Dim results() As Object = Me.Invoke("UserFindMapping", New Object() {SessionID, UserCode, UserProfileCode})
            Return CType(results(0),csDtoUserAdminProductMapping)
        End Function
        
        Public Function BeginUserFindMapping(ByVal SessionID As String, ByVal UserCode As String, ByVal UserProfileCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserFindMapping", New Object() {SessionID, UserCode, UserProfileCode}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for BeginUserFindMapping's exchange and casts slot 0 to the mapping type.
        ''' </summary>
        Public Function EndUserFindMapping(ByVal asyncResult As System.IAsyncResult) As csDtoUserAdminProductMapping
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserAdminProductMapping)
        End Function
        
        Public Overloads Sub UserFindMappingAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserProfileCode As String)
            Me.UserFindMappingAsync(SessionID, UserCode, UserProfileCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches OnUserFindMappingOperationCompleted on first use. userState is returned with the
        ''' event.
        ''' </summary>
        Public Overloads Sub UserFindMappingAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserProfileCode As String, ByVal userState As Object)
            If (Me.UserFindMappingOperationCompleted Is Nothing) Then
                Me.UserFindMappingOperationCompleted = AddressOf Me.OnUserFindMappingOperationCompleted
            End If
            Me.InvokeAsync("UserFindMapping", New Object() {SessionID, UserCode, UserProfileCode}, Me.UserFindMappingOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserFindMappingOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserFindMappingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the outcome unchanged. The mapping object sits in Results.
                RaiseEvent UserFindMappingCompleted(Me, New UserFindMappingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SessionID, UserCode and GetUserMappingDetails, and returns one csDtoUserAdminItem.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserFind", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserFind(ByVal SessionID As String, ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean) As csDtoUserAdminItem
            Dim results() As Object = Me.Invoke("UserFind", New Object() {SessionID, UserCode, GetUserMappingDetails})
            ' A Nothing in slot 0 passes through CType unchanged, so callers should test the
            ' result before using it.
            Return CType(results(0),csDtoUserAdminItem)
        End Function
        
        Public Function BeginUserFind(ByVal SessionID As String, ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserFind", New Object() {SessionID, UserCode, GetUserMappingDetails}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The End form of UserFind. It returns the item from slot 0 or rethrows the exchange's
        ''' error.
        ''' </summary>
        Public Function EndUserFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserAdminItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserAdminItem)
        End Function
        
        Public Overloads Sub UserFindAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean)
            Me.UserFindAsync(SessionID, UserCode, GetUserMappingDetails, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts UserFind asynchronously, with its completion delegate built once per instance.
        ''' </summary>
        Public Overloads Sub UserFindAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean, ByVal userState As Object)
            If (Me.UserFindOperationCompleted Is Nothing) Then
                Me.UserFindOperationCompleted = AddressOf Me.OnUserFindOperationCompleted
            End If
            Me.InvokeAsync("UserFind", New Object() {SessionID, UserCode, GetUserMappingDetails}, Me.UserFindOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The found item reaches handlers inside Results via UserFindCompletedEventArgs.
                RaiseEvent UserFindCompleted(Me, New UserFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends seven values, ErrorMessage among them because it is ByRef. The reply holds the
        ''' Boolean in results(0) and the returned error text in results(1), which overwrites the
        ''' caller's variable. This method does not compare NewPassword1 with NewPassword2; it sends
        ''' both as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserPasswordChange", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByRef ErrorMessage As String) As Boolean
            ' All seven arguments, including LastAttempt and the current ErrorMessage, go into the
            ' request in declaration order.
            Dim results() As Object = Me.Invoke("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage})
            ' Example: for a reply of {False, "text"}, ErrorMessage becomes "text" and the method
            ' returns False. Whatever the caller passed in ErrorMessage is replaced.
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ErrorMessage is ByVal here. The Begin form can only send it, and the returned text comes
        ''' back through EndUserPasswordChange.
        ''' </summary>
        Public Function BeginUserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Restores the in/out behaviour: ErrorMessage receives slot 1 and the Boolean comes from
        ''' slot 0.
        ''' </summary>
        Public Function EndUserPasswordChange(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Passes all seven values through with no user state.
        ''' </summary>
        Public Overloads Sub UserPasswordChangeAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String)
            Me.UserPasswordChangeAsync(SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage, Nothing)
        End Sub
        
        ''' <summary>
        ''' The ErrorMessage given here is sent but not updated. The returned text appears only in
        ''' the event args' Results.
        ''' </summary>
        Public Overloads Sub UserPasswordChangeAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserPasswordChangeOperationCompleted Is Nothing) Then
                Me.UserPasswordChangeOperationCompleted = AddressOf Me.OnUserPasswordChangeOperationCompleted
            End If
            Me.InvokeAsync("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage}, Me.UserPasswordChangeOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserPasswordChangeOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserPasswordChangeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results reaches handlers with the Boolean in slot 0 and the error text in slot
                ' 1.
                RaiseEvent UserPasswordChangeCompleted(Me, New UserPasswordChangeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both pUserAdminItem and ErrorMessage are in/out. They are sent with SessionID and then
        ''' replaced from the reply, so results holds three slots: Boolean, item, text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserCreate", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserCreate(ByVal SessionID As String, ByRef pUserAdminItem As csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
            ' The array order SessionID, item, message must track the parameter order. Slots 1 and
            ' 2 of the reply follow the same order of ByRef parameters.
            Dim results() As Object = Me.Invoke("UserCreate", New Object() {SessionID, pUserAdminItem, ErrorMessage})
            ' Example: for a reply of {True, itemObject, ""}, pUserAdminItem now refers to the
            ' deserialized itemObject, ErrorMessage becomes "", and True is returned.
            pUserAdminItem = CType(results(1),csDtoUserAdminItem)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Both in/out values are ByVal in the Begin form. Their returned versions are delivered by
        ''' EndUserCreate.
        ''' </summary>
        Public Function BeginUserCreate(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserCreate", New Object() {SessionID, pUserAdminItem, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Writes slot 1 to pUserAdminItem and slot 2 to ErrorMessage, then returns slot 0.
        ''' </summary>
        Public Function EndUserCreate(ByVal asyncResult As System.IAsyncResult, ByRef pUserAdminItem As csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pUserAdminItem = CType(results(1),csDtoUserAdminItem)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Starts UserCreate with no user state. The item passed in is not updated by the call.
        ''' </summary>
        Public Overloads Sub UserCreateAsync(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String)
            Me.UserCreateAsync(SessionID, pUserAdminItem, ErrorMessage, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the UserCreate completion delegate on first use and sends the same three values
        ''' as the blocking form.
        ''' </summary>
        Public Overloads Sub UserCreateAsync(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserCreateOperationCompleted Is Nothing) Then
                Me.UserCreateOperationCompleted = AddressOf Me.OnUserCreateOperationCompleted
            End If
            Me.InvokeAsync("UserCreate", New Object() {SessionID, pUserAdminItem, ErrorMessage}, Me.UserCreateOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserCreateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserCreateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers find the returned item in Results slot 1 and the error text in slot 2.
                RaiseEvent UserCreateCompleted(Me, New UserCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has the same three-slot reply layout as UserCreate: Boolean, updated csDtoUserAdminItem
        ''' and error text, with the last two written back into the ByRef arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserUpdate", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserUpdate(ByVal SessionID As String, ByRef pUserAdminItem As csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
            ' The request carries SessionID, the item and the current ErrorMessage, in parameter
            ' order.
            Dim results() As Object = Me.Invoke("UserUpdate", New Object() {SessionID, pUserAdminItem, ErrorMessage})
            ' The caller's item variable is replaced by the object from the reply, so any
            ' reference kept to the original no longer matches it.
            pUserAdminItem = CType(results(1),csDtoUserAdminItem)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Begin form of UserUpdate. The returned item and message are read through EndUserUpdate.
        ''' </summary>
        Public Function BeginUserUpdate(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserUpdate", New Object() {SessionID, pUserAdminItem, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes a BeginUserUpdate call, copying slots 1 and 2 into the ByRef arguments before
        ''' returning the Boolean.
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
        ''' Sends the update asynchronously. The delegate is created once and reused.
        ''' </summary>
        Public Overloads Sub UserUpdateAsync(ByVal SessionID As String, ByVal pUserAdminItem As csDtoUserAdminItem, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserUpdateOperationCompleted Is Nothing) Then
                Me.UserUpdateOperationCompleted = AddressOf Me.OnUserUpdateOperationCompleted
            End If
            Me.InvokeAsync("UserUpdate", New Object() {SessionID, pUserAdminItem, ErrorMessage}, Me.UserUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The updated item and message stay inside Results for
                ' UserUpdateCompletedEventArgs.
                RaiseEvent UserUpdateCompleted(Me, New UserUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SessionID and UserCode, and returns the Boolean reply. Unlike the profile delete,
        ''' it has no error-text output.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserDelete", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserDelete(ByVal SessionID As String, ByVal UserCode As String) As Boolean
            ' Only two arguments, so the reply has a single slot.
            Dim results() As Object = Me.Invoke("UserDelete", New Object() {SessionID, UserCode})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginUserDelete(ByVal SessionID As String, ByVal UserCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserDelete", New Object() {SessionID, UserCode}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean from slot 0 of the exchange begun by BeginUserDelete.
        ''' </summary>
        Public Function EndUserDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UserDeleteAsync(ByVal SessionID As String, ByVal UserCode As String)
            Me.UserDeleteAsync(SessionID, UserCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches OnUserDeleteOperationCompleted on first use before sending.
        ''' </summary>
        Public Overloads Sub UserDeleteAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal userState As Object)
            If (Me.UserDeleteOperationCompleted Is Nothing) Then
                Me.UserDeleteOperationCompleted = AddressOf Me.OnUserDeleteOperationCompleted
            End If
            Me.InvokeAsync("UserDelete", New Object() {SessionID, UserCode}, Me.UserDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean outcome reaches handlers via UserDeleteCompletedEventArgs.
                RaiseEvent UserDeleteCompleted(Me, New UserDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A Sub carrying SessionID, UserCode and an LS_APPLICATION value. The reply carries no
        ''' value, so failure shows only as an exception.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserClearLogonFor", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UserClearLogonFor(ByVal SessionID As String, ByVal UserCode As String, ByVal AppId As LS_APPLICATION)
            ' The results of Invoke are ignored because nothing comes back to read.
            Me.Invoke("UserClearLogonFor", New Object() {SessionID, UserCode, AppId})
        End Sub
        
        ''' <summary>
        ''' Begin form of UserClearLogonFor. The three arguments are sent in the same order as the
        ''' blocking form.
        ''' </summary>
        Public Function BeginUserClearLogonFor(ByVal SessionID As String, ByVal UserCode As String, ByVal AppId As LS_APPLICATION, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserClearLogonFor", New Object() {SessionID, UserCode, AppId}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Call this even though nothing is returned: it is where an error from the Begin call is
        ''' rethrown.
        ''' </summary>
        Public Sub EndUserClearLogonFor(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub UserClearLogonForAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal AppId As LS_APPLICATION)
            Me.UserClearLogonForAsync(SessionID, UserCode, AppId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the completion delegate once, then starts the call.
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
                ' No result exists to forward, so a plain AsyncCompletedEventArgs is raised and
                ' invokeArgs.Results is not used.
                RaiseEvent UserClearLogonForCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A Sub that sends SessionID and UserCode. Unlike UserClearLogonFor, it passes no
        ''' application value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserClearLogon", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UserClearLogon(ByVal SessionID As String, ByVal UserCode As String)
            ' The returned array is discarded, so only exceptions report failure.
            Me.Invoke("UserClearLogon", New Object() {SessionID, UserCode})
        End Sub
        
        Public Function BeginUserClearLogon(ByVal SessionID As String, ByVal UserCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserClearLogon", New Object() {SessionID, UserCode}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Rethrows any failure of the exchange started by BeginUserClearLogon.
        ''' </summary>
        Public Sub EndUserClearLogon(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub UserClearLogonAsync(ByVal SessionID As String, ByVal UserCode As String)
            Me.UserClearLogonAsync(SessionID, UserCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches OnUserClearLogonOperationCompleted on first use.
        ''' </summary>
        Public Overloads Sub UserClearLogonAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal userState As Object)
            If (Me.UserClearLogonOperationCompleted Is Nothing) Then
                Me.UserClearLogonOperationCompleted = AddressOf Me.OnUserClearLogonOperationCompleted
            End If
            Me.InvokeAsync("UserClearLogon", New Object() {SessionID, UserCode}, Me.UserClearLogonOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserClearLogonOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserClearLogonCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises the framework's AsyncCompletedEventArgs because the operation returns
                ' nothing.
                RaiseEvent UserClearLogonCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A Sub that sends only SessionID. There is no per-user argument, and no value comes back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserClearLogonAll", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UserClearLogonAll(ByVal SessionID As String)
            ' Invoke's result is discarded, as in the other Sub operations.
            Me.Invoke("UserClearLogonAll", New Object() {SessionID})
        End Sub
        
        Public Function BeginUserClearLogonAll(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserClearLogonAll", New Object() {SessionID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes a BeginUserClearLogonAll call and surfaces any error.
        ''' </summary>
        Public Sub EndUserClearLogonAll(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        Public Overloads Sub UserClearLogonAllAsync(ByVal SessionID As String)
            Me.UserClearLogonAllAsync(SessionID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Stores the completion delegate on first use and starts the call.
        ''' </summary>
        Public Overloads Sub UserClearLogonAllAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.UserClearLogonAllOperationCompleted Is Nothing) Then
                Me.UserClearLogonAllOperationCompleted = AddressOf Me.OnUserClearLogonAllOperationCompleted
            End If
            Me.InvokeAsync("UserClearLogonAll", New Object() {SessionID}, Me.UserClearLogonAllOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserClearLogonAllOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserClearLogonAllCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only Error, Cancelled and UserState are available to handlers of this event.
                RaiseEvent UserClearLogonAllCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SessionID, ProductCode, a Short ModuleId and an LS_APPLICATION value, and returns
        ''' a string array. ModuleId can only carry values from -32768 to 32767.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserAllocationListGet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserAllocationListGet(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION) As String()
            Dim results() As Object = Me.Invoke("UserAllocationListGet", New Object() {SessionID, ProductCode, ModuleId, AppId})
            ' CType casts slot 0 to String(). A Nothing array passes through unchanged, so callers
            ' should check it before indexing or looping.
            Return CType(results(0),String())
        End Function
        
        Public Function BeginUserAllocationListGet(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserAllocationListGet", New Object() {SessionID, ProductCode, ModuleId, AppId}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the string array from slot 0 of the finished exchange.
        ''' </summary>
        Public Function EndUserAllocationListGet(ByVal asyncResult As System.IAsyncResult) As String()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub UserAllocationListGetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION)
            Me.UserAllocationListGetAsync(SessionID, ProductCode, ModuleId, AppId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends the four arguments asynchronously, with the delegate cached on first use.
        ''' </summary>
        Public Overloads Sub UserAllocationListGetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal userState As Object)
            If (Me.UserAllocationListGetOperationCompleted Is Nothing) Then
                Me.UserAllocationListGetOperationCompleted = AddressOf Me.OnUserAllocationListGetOperationCompleted
            End If
            Me.InvokeAsync("UserAllocationListGet", New Object() {SessionID, ProductCode, ModuleId, AppId}, Me.UserAllocationListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserAllocationListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserAllocationListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The string array stays in Results for UserAllocationListGetCompletedEventArgs.
                RaiseEvent UserAllocationListGetCompleted(Me, New UserAllocationListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' UserList is in/out. The array passed in is sent, and the caller's variable is then
        ''' replaced by the array in the reply's slot 1, while slot 0 is the Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserAllocationListSet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserAllocationListSet(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByRef UserList() As String) As Boolean
            ' The five arguments go out in parameter order, with UserList last.
            Dim results() As Object = Me.Invoke("UserAllocationListSet", New Object() {SessionID, ProductCode, ModuleId, AppId, UserList})
            ' Example: for a reply of {True, {"a","b"}}, UserList now refers to a new two-element
            ' array, whatever length the array passed in had.
            UserList = CType(results(1),String())
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' UserList is ByVal here, so the array is only sent. The returned array comes back through
        ''' EndUserAllocationListSet.
        ''' </summary>
        Public Function BeginUserAllocationListSet(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal UserList() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserAllocationListSet", New Object() {SessionID, ProductCode, ModuleId, AppId, UserList}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Writes slot 1 into the ByRef UserList, then returns the Boolean in slot 0.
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
        ''' The array given here is sent but not replaced. The returned list is available only in
        ''' the event args' Results.
        ''' </summary>
        Public Overloads Sub UserAllocationListSetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal UserList() As String, ByVal userState As Object)
            If (Me.UserAllocationListSetOperationCompleted Is Nothing) Then
                Me.UserAllocationListSetOperationCompleted = AddressOf Me.OnUserAllocationListSetOperationCompleted
            End If
            Me.InvokeAsync("UserAllocationListSet", New Object() {SessionID, ProductCode, ModuleId, AppId, UserList}, Me.UserAllocationListSetOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserAllocationListSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserAllocationListSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers get the Boolean in slot 0 and the returned array in slot 1 of Results.
                RaiseEvent UserAllocationListSetCompleted(Me, New UserAllocationListSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the same four selectors as UserAllocationListGet plus an Integer NewMaxUserCount,
        ''' and returns a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserAllocationAdjust", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserAllocationAdjust(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal NewMaxUserCount As Integer) As Boolean
            ' The new maximum goes last in the array, matching its position in the parameter list.
            Dim results() As Object = Me.Invoke("UserAllocationAdjust", New Object() {SessionID, ProductCode, ModuleId, AppId, NewMaxUserCount})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginUserAllocationAdjust(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal NewMaxUserCount As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserAllocationAdjust", New Object() {SessionID, ProductCode, ModuleId, AppId, NewMaxUserCount}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean from the exchange started by BeginUserAllocationAdjust.
        ''' </summary>
        Public Function EndUserAllocationAdjust(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UserAllocationAdjustAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal NewMaxUserCount As Integer)
            Me.UserAllocationAdjustAsync(SessionID, ProductCode, ModuleId, AppId, NewMaxUserCount, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the adjustment asynchronously, with its completion delegate created once.
        ''' </summary>
        Public Overloads Sub UserAllocationAdjustAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal NewMaxUserCount As Integer, ByVal userState As Object)
            If (Me.UserAllocationAdjustOperationCompleted Is Nothing) Then
                Me.UserAllocationAdjustOperationCompleted = AddressOf Me.OnUserAllocationAdjustOperationCompleted
            End If
            Me.InvokeAsync("UserAllocationAdjust", New Object() {SessionID, ProductCode, ModuleId, AppId, NewMaxUserCount}, Me.UserAllocationAdjustOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserAllocationAdjustOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserAllocationAdjustCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean outcome is wrapped unchanged in
                ' UserAllocationAdjustCompletedEventArgs.
                RaiseEvent UserAllocationAdjustCompleted(Me, New UserAllocationAdjustCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SessionID only and returns a csDtoUserProfileList.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserProfileListGet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserProfileListGet(ByVal SessionID As String) As csDtoUserProfileList
            ' A one-element argument array: the request holds a single SessionID child.
            Dim results() As Object = Me.Invoke("UserProfileListGet", New Object() {SessionID})
            Return CType(results(0),csDtoUserProfileList)
        End Function
        
        Public Function BeginUserProfileListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserProfileListGet", New Object() {SessionID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the profile list from slot 0 of the completed exchange.
        ''' </summary>
        Public Function EndUserProfileListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserProfileList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserProfileList)
        End Function
        
        Public Overloads Sub UserProfileListGetAsync(ByVal SessionID As String)
            Me.UserProfileListGetAsync(SessionID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The UserProfileListGet completion delegate is built on first use.
        ''' </summary>
        Public Overloads Sub UserProfileListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.UserProfileListGetOperationCompleted Is Nothing) Then
                Me.UserProfileListGetOperationCompleted = AddressOf Me.OnUserProfileListGetOperationCompleted
            End If
            Me.InvokeAsync("UserProfileListGet", New Object() {SessionID}, Me.UserProfileListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserProfileListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserProfileListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The list reaches handlers inside Results.
                RaiseEvent UserProfileListGetCompleted(Me, New UserProfileListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up by Code with SessionID, and returns one csDtoUserProfileItem or whatever the
        ''' reply's slot 0 holds.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserProfileFind", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserProfileFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserProfileItem
            Dim results() As Object = Me.Invoke("UserProfileFind", New Object() {SessionID, Code})
            ' A Nothing reply value passes through CType unchanged.
            Return CType(results(0),csDtoUserProfileItem)
        End Function
        
        Public Function BeginUserProfileFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserProfileFind", New Object() {SessionID, Code}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pairs with BeginUserProfileFind and returns the item from slot 0.
        ''' </summary>
        Public Function EndUserProfileFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserProfileItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserProfileItem)
        End Function
        
        Public Overloads Sub UserProfileFindAsync(ByVal SessionID As String, ByVal Code As String)
            Me.UserProfileFindAsync(SessionID, Code, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches OnUserProfileFindOperationCompleted, then sends SessionID and Code.
        ''' </summary>
        Public Overloads Sub UserProfileFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.UserProfileFindOperationCompleted Is Nothing) Then
                Me.UserProfileFindOperationCompleted = AddressOf Me.OnUserProfileFindOperationCompleted
            End If
            Me.InvokeAsync("UserProfileFind", New Object() {SessionID, Code}, Me.UserProfileFindOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserProfileFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserProfileFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the raw outcome. The item sits in Results.
                RaiseEvent UserProfileFindCompleted(Me, New UserProfileFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same in/out pattern as UserCreate: the profile item and ErrorMessage are sent, then
        ''' replaced from reply slots 1 and 2, while slot 0 is the Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserProfileCreate", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserProfileCreate(ByVal SessionID As String, ByRef pUserProfileItem As csDtoUserProfileItem, ByRef ErrorMessage As String) As Boolean
            ' The argument order SessionID, item, message defines both the request order and the
            ' order of the ByRef slots in the reply.
            Dim results() As Object = Me.Invoke("UserProfileCreate", New Object() {SessionID, pUserProfileItem, ErrorMessage})
            ' After this line pUserProfileItem refers to the object deserialized from the reply,
            ' not the one the caller passed in.
            pUserProfileItem = CType(results(1),csDtoUserProfileItem)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Sends the profile item and message by value. The updated versions come from
        ''' EndUserProfileCreate.
        ''' </summary>
        Public Function BeginUserProfileCreate(ByVal SessionID As String, ByVal pUserProfileItem As csDtoUserProfileItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserProfileCreate", New Object() {SessionID, pUserProfileItem, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Copies slots 1 and 2 back into the ByRef arguments and returns slot 0.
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
        ''' The item passed here is not updated. Handlers read the returned item from Results slot
        ''' 1.
        ''' </summary>
        Public Overloads Sub UserProfileCreateAsync(ByVal SessionID As String, ByVal pUserProfileItem As csDtoUserProfileItem, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserProfileCreateOperationCompleted Is Nothing) Then
                Me.UserProfileCreateOperationCompleted = AddressOf Me.OnUserProfileCreateOperationCompleted
            End If
            Me.InvokeAsync("UserProfileCreate", New Object() {SessionID, pUserProfileItem, ErrorMessage}, Me.UserProfileCreateOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserProfileCreateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserProfileCreateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the Boolean, the returned profile item and the error text, in that
                ' order.
                RaiseEvent UserProfileCreateCompleted(Me, New UserProfileCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Mirrors UserProfileCreate: three reply slots, with the item and the message written back
        ''' into the ByRef arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserProfileUpdate", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserProfileUpdate(ByVal SessionID As String, ByRef pUserProfileItem As csDtoUserProfileItem, ByRef ErrorMessage As String) As Boolean
            ' The request carries SessionID, the profile item and the current message, in
            ' parameter order.
            Dim results() As Object = Me.Invoke("UserProfileUpdate", New Object() {SessionID, pUserProfileItem, ErrorMessage})
            pUserProfileItem = CType(results(1),csDtoUserProfileItem)
            ' ErrorMessage is overwritten by slot 2 even if the caller passed text in.
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginUserProfileUpdate(ByVal SessionID As String, ByVal pUserProfileItem As csDtoUserProfileItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserProfileUpdate", New Object() {SessionID, pUserProfileItem, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginUserProfileUpdate and restores both ByRef outputs from slots 1 and 2.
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
        ''' Starts the update asynchronously, with its delegate cached on first use.
        ''' </summary>
        Public Overloads Sub UserProfileUpdateAsync(ByVal SessionID As String, ByVal pUserProfileItem As csDtoUserProfileItem, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserProfileUpdateOperationCompleted Is Nothing) Then
                Me.UserProfileUpdateOperationCompleted = AddressOf Me.OnUserProfileUpdateOperationCompleted
            End If
            Me.InvokeAsync("UserProfileUpdate", New Object() {SessionID, pUserProfileItem, ErrorMessage}, Me.UserProfileUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserProfileUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserProfileUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers get the three-slot Results array through
                ' UserProfileUpdateCompletedEventArgs.
                RaiseEvent UserProfileUpdateCompleted(Me, New UserProfileUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike UserDelete, this delete also returns error text. ErrorMessage is in/out, so the
        ''' reply has two slots: the Boolean, then the message.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserProfileDelete", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserProfileDelete(ByVal SessionID As String, ByVal Code As String, ByRef ErrorMessage As String) As Boolean
            ' SessionID, Code and the current ErrorMessage are sent in that order.
            Dim results() As Object = Me.Invoke("UserProfileDelete", New Object() {SessionID, Code, ErrorMessage})
            ' Slot 1 holds the returned message here. There is no item output, so the message
            ' shifts down from slot 2 to slot 1.
            ErrorMessage = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginUserProfileDelete(ByVal SessionID As String, ByVal Code As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserProfileDelete", New Object() {SessionID, Code, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns slot 0 and writes slot 1 into the ByRef ErrorMessage.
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
        ''' The message passed here is sent but not updated. The returned text appears in Results
        ''' slot 1.
        ''' </summary>
        Public Overloads Sub UserProfileDeleteAsync(ByVal SessionID As String, ByVal Code As String, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserProfileDeleteOperationCompleted Is Nothing) Then
                Me.UserProfileDeleteOperationCompleted = AddressOf Me.OnUserProfileDeleteOperationCompleted
            End If
            Me.InvokeAsync("UserProfileDelete", New Object() {SessionID, Code, ErrorMessage}, Me.UserProfileDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserProfileDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserProfileDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean and the error text reach handlers through Results.
                RaiseEvent UserProfileDeleteCompleted(Me, New UserProfileDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SessionID and Code, and returns one csDtoUserRemoteSecItem from the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserRemoteSecurityFind", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecItem
            Dim results() As Object = Me.Invoke("UserRemoteSecurityFind", New Object() {SessionID, Code})
            ' CType only casts. The item was already built by the XML serializer.
            Return CType(results(0),csDtoUserRemoteSecItem)
        End Function
        
        Public Function BeginUserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityFind", New Object() {SessionID, Code}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the item from slot 0 of the exchange started by BeginUserRemoteSecurityFind.
        ''' </summary>
        Public Function EndUserRemoteSecurityFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserRemoteSecItem)
        End Function
        
        Public Overloads Sub UserRemoteSecurityFindAsync(ByVal SessionID As String, ByVal Code As String)
            Me.UserRemoteSecurityFindAsync(SessionID, Code, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the completion delegate on first use and starts the lookup.
        ''' </summary>
        Public Overloads Sub UserRemoteSecurityFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityFindOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityFindOperationCompleted = AddressOf Me.OnUserRemoteSecurityFindOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityFind", New Object() {SessionID, Code}, Me.UserRemoteSecurityFindOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserRemoteSecurityFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The found item stays inside Results for
                ' UserRemoteSecurityFindCompletedEventArgs.
                RaiseEvent UserRemoteSecurityFindCompleted(Me, New UserRemoteSecurityFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes SessionID only and returns a csDtoUserRemoteSecList.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserRemoteSecurityListGet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityListGet(ByVal SessionID As String) As csDtoUserRemoteSecList
            ' A single-element argument array, so the request has one child.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityListGet", New Object() {SessionID})
            Return CType(results(0),csDtoUserRemoteSecList)
        End Function
        
        Public Function BeginUserRemoteSecurityListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityListGet", New Object() {SessionID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the list from slot 0 of the completed exchange.
        ''' </summary>
        Public Function EndUserRemoteSecurityListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserRemoteSecList)
        End Function
        
        Public Overloads Sub UserRemoteSecurityListGetAsync(ByVal SessionID As String)
            Me.UserRemoteSecurityListGetAsync(SessionID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the delegate once and sends SessionID asynchronously.
        ''' </summary>
        Public Overloads Sub UserRemoteSecurityListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityListGetOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityListGetOperationCompleted = AddressOf Me.OnUserRemoteSecurityListGetOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityListGet", New Object() {SessionID}, Me.UserRemoteSecurityListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserRemoteSecurityListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The list reaches handlers via UserRemoteSecurityListGetCompletedEventArgs.
                RaiseEvent UserRemoteSecurityListGetCompleted(Me, New UserRemoteSecurityListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' UserRemoteSecItem and ErrorMessage are both in/out. The reply's slots are the Boolean,
        ''' then the returned item, then the message.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserRemoteSecurityCreate", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityCreate(ByVal SessionID As String, ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByRef ErrorMessage As String) As Boolean
            ' The parameter order fixes both the request element order and the positions of the
            ' returned ByRef values.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityCreate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage})
            ' The caller's item variable now points to the object deserialized from the reply.
            UserRemoteSecItem = CType(results(1),csDtoUserRemoteSecItem)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Begin form of UserRemoteSecurityCreate. Both in/out values are only sent here.
        ''' </summary>
        Public Function BeginUserRemoteSecurityCreate(ByVal SessionID As String, ByVal UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityCreate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Writes the item from slot 1 and the message from slot 2 into the ByRef arguments.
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
        ''' The item passed here is not updated. Handlers read the returned one from Results slot 1.
        ''' </summary>
        Public Overloads Sub UserRemoteSecurityCreateAsync(ByVal SessionID As String, ByVal UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityCreateOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityCreateOperationCompleted = AddressOf Me.OnUserRemoteSecurityCreateOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityCreate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage}, Me.UserRemoteSecurityCreateOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserRemoteSecurityCreateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityCreateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards Results with the Boolean, the item and the message in slots 0 to 2.
                RaiseEvent UserRemoteSecurityCreateCompleted(Me, New UserRemoteSecurityCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same three-slot layout as UserRemoteSecurityCreate, with the item and the message
        ''' replaced from the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserRemoteSecurityUpdate", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityUpdate(ByVal SessionID As String, ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByRef ErrorMessage As String) As Boolean
            ' SessionID, the item and the message are sent in parameter order.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityUpdate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage})
            ' After the reply, any reference the caller kept to the old item no longer matches the
            ' variable.
            UserRemoteSecItem = CType(results(1),csDtoUserRemoteSecItem)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Begin form of UserRemoteSecurityUpdate. The returned values are obtained through the End
        ''' form.
        ''' </summary>
        Public Function BeginUserRemoteSecurityUpdate(ByVal SessionID As String, ByVal UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityUpdate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Restores slots 1 and 2 into the ByRef arguments and returns the Boolean.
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
        ''' Starts the update asynchronously, with the completion delegate created once.
        ''' </summary>
        Public Overloads Sub UserRemoteSecurityUpdateAsync(ByVal SessionID As String, ByVal UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityUpdateOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityUpdateOperationCompleted = AddressOf Me.OnUserRemoteSecurityUpdateOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityUpdate", New Object() {SessionID, UserRemoteSecItem, ErrorMessage}, Me.UserRemoteSecurityUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserRemoteSecurityUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is forwarded unchanged to UserRemoteSecurityUpdateCompletedEventArgs.
                RaiseEvent UserRemoteSecurityUpdateCompleted(Me, New UserRemoteSecurityUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SessionID and Code, and returns a Boolean with no error-text output.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserRemoteSecurityDelete", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityDelete(ByVal SessionID As String, ByVal Code As String) As Boolean
            ' Two arguments out, one Boolean slot back.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityDelete", New Object() {SessionID, Code})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginUserRemoteSecurityDelete(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityDelete", New Object() {SessionID, Code}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean from slot 0 of the finished exchange.
        ''' </summary>
        Public Function EndUserRemoteSecurityDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UserRemoteSecurityDeleteAsync(ByVal SessionID As String, ByVal Code As String)
            Me.UserRemoteSecurityDeleteAsync(SessionID, Code, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches OnUserRemoteSecurityDeleteOperationCompleted on first use.
        ''' </summary>
        Public Overloads Sub UserRemoteSecurityDeleteAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityDeleteOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityDeleteOperationCompleted = AddressOf Me.OnUserRemoteSecurityDeleteOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityDelete", New Object() {SessionID, Code}, Me.UserRemoteSecurityDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserRemoteSecurityDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean reaches handlers inside Results.
                RaiseEvent UserRemoteSecurityDeleteCompleted(Me, New UserRemoteSecurityDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SessionID and Code, and returns one csDtoUserRemoteSecGroupItem.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserRemoteSecurityGroupFind", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecGroupItem
            Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupFind", New Object() {SessionID, Code})
            ' A Nothing in slot 0 passes through CType unchanged.
            Return CType(results(0),csDtoUserRemoteSecGroupItem)
        End Function
        
        Public Function BeginUserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityGroupFind", New Object() {SessionID, Code}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the group item from slot 0 of the exchange started by
        ''' BeginUserRemoteSecurityGroupFind.
        ''' </summary>
        Public Function EndUserRemoteSecurityGroupFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecGroupItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserRemoteSecGroupItem)
        End Function
        
        Public Overloads Sub UserRemoteSecurityGroupFindAsync(ByVal SessionID As String, ByVal Code As String)
            Me.UserRemoteSecurityGroupFindAsync(SessionID, Code, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the delegate on first use and sends the lookup.
        ''' </summary>
        Public Overloads Sub UserRemoteSecurityGroupFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityGroupFindOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityGroupFindOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupFindOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityGroupFind", New Object() {SessionID, Code}, Me.UserRemoteSecurityGroupFindOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserRemoteSecurityGroupFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityGroupFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The group item is carried inside Results.
                RaiseEvent UserRemoteSecurityGroupFindCompleted(Me, New UserRemoteSecurityGroupFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes SessionID only and returns a csDtoUserRemoteSecGroupList.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserRemoteSecurityGroupListGet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityGroupListGet(ByVal SessionID As String) As csDtoUserRemoteSecGroupList
            ' One argument, so the request element has a single child.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupListGet", New Object() {SessionID})
            Return CType(results(0),csDtoUserRemoteSecGroupList)
        End Function
        
        Public Function BeginUserRemoteSecurityGroupListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityGroupListGet", New Object() {SessionID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the group list from slot 0.
        ''' </summary>
        Public Function EndUserRemoteSecurityGroupListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecGroupList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserRemoteSecGroupList)
        End Function
        
        Public Overloads Sub UserRemoteSecurityGroupListGetAsync(ByVal SessionID As String)
            Me.UserRemoteSecurityGroupListGetAsync(SessionID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the completion delegate once, then sends SessionID.
        ''' </summary>
        Public Overloads Sub UserRemoteSecurityGroupListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityGroupListGetOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityGroupListGetOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupListGetOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityGroupListGet", New Object() {SessionID}, Me.UserRemoteSecurityGroupListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserRemoteSecurityGroupListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityGroupListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The group list reaches handlers via the typed event args.
                RaiseEvent UserRemoteSecurityGroupListGetCompleted(Me, New UserRemoteSecurityGroupListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' UserRemoteSecGroupItem and ErrorMessage are in/out. Reply slots hold the Boolean, the
        ''' returned group item and the message.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserRemoteSecurityGroupCreate", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityGroupCreate(ByVal SessionID As String, ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String) As Boolean
            ' The array order SessionID, group item, message must match the parameter order.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupCreate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage})
            ' The caller's group-item variable is replaced by the deserialized reply object.
            UserRemoteSecGroupItem = CType(results(1),csDtoUserRemoteSecGroupItem)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Begin form of UserRemoteSecurityGroupCreate. Both in/out values are sent by value.
        ''' </summary>
        Public Function BeginUserRemoteSecurityGroupCreate(ByVal SessionID As String, ByVal UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityGroupCreate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Copies slots 1 and 2 back into the ByRef arguments, then returns slot 0.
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
        ''' The group item passed here stays as it was. The returned one is in Results slot 1.
        ''' </summary>
        Public Overloads Sub UserRemoteSecurityGroupCreateAsync(ByVal SessionID As String, ByVal UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityGroupCreateOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityGroupCreateOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupCreateOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityGroupCreate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage}, Me.UserRemoteSecurityGroupCreateOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserRemoteSecurityGroupCreateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityGroupCreateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed on with its three slots intact.
                RaiseEvent UserRemoteSecurityGroupCreateCompleted(Me, New UserRemoteSecurityGroupCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same layout as UserRemoteSecurityGroupCreate: Boolean, updated group item and message.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserRemoteSecurityGroupUpdate", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityGroupUpdate(ByVal SessionID As String, ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String) As Boolean
            ' The three arguments are sent in parameter order.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupUpdate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage})
            UserRemoteSecGroupItem = CType(results(1),csDtoUserRemoteSecGroupItem)
            ' ErrorMessage is overwritten from slot 2 whatever the caller passed in.
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Begin form of UserRemoteSecurityGroupUpdate. The updated values come from the End form.
        ''' </summary>
        Public Function BeginUserRemoteSecurityGroupUpdate(ByVal SessionID As String, ByVal UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityGroupUpdate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Restores both ByRef outputs from the finished exchange before returning the Boolean.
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
        ''' Sends the update asynchronously, with the delegate built on first use.
        ''' </summary>
        Public Overloads Sub UserRemoteSecurityGroupUpdateAsync(ByVal SessionID As String, ByVal UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityGroupUpdateOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityGroupUpdateOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupUpdateOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityGroupUpdate", New Object() {SessionID, UserRemoteSecGroupItem, ErrorMessage}, Me.UserRemoteSecurityGroupUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserRemoteSecurityGroupUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityGroupUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean, the group item and the message reach handlers through Results.
                RaiseEvent UserRemoteSecurityGroupUpdateCompleted(Me, New UserRemoteSecurityGroupUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SessionID and Code, and returns a Boolean with no error-text output.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/UserRemoteSecurityGroupDelete", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityGroupDelete(ByVal SessionID As String, ByVal Code As String) As Boolean
            ' Two arguments out, one Boolean slot back.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupDelete", New Object() {SessionID, Code})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginUserRemoteSecurityGroupDelete(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityGroupDelete", New Object() {SessionID, Code}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean from slot 0 of the exchange begun by
        ''' BeginUserRemoteSecurityGroupDelete.
        ''' </summary>
        Public Function EndUserRemoteSecurityGroupDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UserRemoteSecurityGroupDeleteAsync(ByVal SessionID As String, ByVal Code As String)
            Me.UserRemoteSecurityGroupDeleteAsync(SessionID, Code, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the completion delegate on first use and starts the delete.
        ''' </summary>
        Public Overloads Sub UserRemoteSecurityGroupDeleteAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityGroupDeleteOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityGroupDeleteOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupDeleteOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityGroupDelete", New Object() {SessionID, Code}, Me.UserRemoteSecurityGroupDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnUserRemoteSecurityGroupDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityGroupDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the Boolean outcome inside Results.
                RaiseEvent UserRemoteSecurityGroupDeleteCompleted(Me, New UserRemoteSecurityGroupDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up a security view by its Code string. SecurityViewFindByBitPosition finds the
        ''' same item type by a Short position instead.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/SecurityViewFindByCode", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SecurityViewFindByCode(ByVal SessionID As String, ByVal Code As String) As csDtoSecurityViewItem
            ' SessionID and Code are sent as sibling elements named after the parameters.
            Dim results() As Object = Me.Invoke("SecurityViewFindByCode", New Object() {SessionID, Code})
            Return CType(results(0),csDtoSecurityViewItem)
        End Function
        
        Public Function BeginSecurityViewFindByCode(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SecurityViewFindByCode", New Object() {SessionID, Code}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the csDtoSecurityViewItem from slot 0, or rethrows the exchange's error.
        ''' </summary>
        Public Function EndSecurityViewFindByCode(ByVal asyncResult As System.IAsyncResult) As csDtoSecurityViewItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSecurityViewItem)
        End Function
        
        Public Overloads Sub SecurityViewFindByCodeAsync(ByVal SessionID As String, ByVal Code As String)
            Me.SecurityViewFindByCodeAsync(SessionID, Code, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the completion delegate on first use and sends the lookup.
        ''' </summary>
        Public Overloads Sub SecurityViewFindByCodeAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.SecurityViewFindByCodeOperationCompleted Is Nothing) Then
                Me.SecurityViewFindByCodeOperationCompleted = AddressOf Me.OnSecurityViewFindByCodeOperationCompleted
            End If
            Me.InvokeAsync("SecurityViewFindByCode", New Object() {SessionID, Code}, Me.SecurityViewFindByCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnSecurityViewFindByCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.SecurityViewFindByCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The found view item is carried inside Results.
                RaiseEvent SecurityViewFindByCodeCompleted(Me, New SecurityViewFindByCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up the same item type by a Short BitPosition, which can only hold values from
        ''' -32768 to 32767.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/SecurityViewFindByBitPosition", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SecurityViewFindByBitPosition(ByVal SessionID As String, ByVal BitPosition As Short) As csDtoSecurityViewItem
            ' BitPosition is boxed as a Short and serialized under the element name BitPosition.
            Dim results() As Object = Me.Invoke("SecurityViewFindByBitPosition", New Object() {SessionID, BitPosition})
            Return CType(results(0),csDtoSecurityViewItem)
        End Function
        
        Public Function BeginSecurityViewFindByBitPosition(ByVal SessionID As String, ByVal BitPosition As Short, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SecurityViewFindByBitPosition", New Object() {SessionID, BitPosition}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the view item from slot 0 of the completed exchange.
        ''' </summary>
        Public Function EndSecurityViewFindByBitPosition(ByVal asyncResult As System.IAsyncResult) As csDtoSecurityViewItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSecurityViewItem)
        End Function
        
        Public Overloads Sub SecurityViewFindByBitPositionAsync(ByVal SessionID As String, ByVal BitPosition As Short)
            Me.SecurityViewFindByBitPositionAsync(SessionID, BitPosition, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the delegate once and sends SessionID with the bit position.
        ''' </summary>
        Public Overloads Sub SecurityViewFindByBitPositionAsync(ByVal SessionID As String, ByVal BitPosition As Short, ByVal userState As Object)
            If (Me.SecurityViewFindByBitPositionOperationCompleted Is Nothing) Then
                Me.SecurityViewFindByBitPositionOperationCompleted = AddressOf Me.OnSecurityViewFindByBitPositionOperationCompleted
            End If
            Me.InvokeAsync("SecurityViewFindByBitPosition", New Object() {SessionID, BitPosition}, Me.SecurityViewFindByBitPositionOperationCompleted, userState)
        End Sub
        
        Private Sub OnSecurityViewFindByBitPositionOperationCompleted(ByVal arg As Object)
            If (Not (Me.SecurityViewFindByBitPositionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the view item inside Results.
                RaiseEvent SecurityViewFindByBitPositionCompleted(Me, New SecurityViewFindByBitPositionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes SessionID only and returns a csDtoSecurityViewList.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/SecurityViewListGet", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SecurityViewListGet(ByVal SessionID As String) As csDtoSecurityViewList
            ' A single-argument request whose reply is cast to the list type.
            Dim results() As Object = Me.Invoke("SecurityViewListGet", New Object() {SessionID})
            Return CType(results(0),csDtoSecurityViewList)
        End Function
        
        Public Function BeginSecurityViewListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SecurityViewListGet", New Object() {SessionID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the list from slot 0 of the exchange begun by BeginSecurityViewListGet.
        ''' </summary>
        Public Function EndSecurityViewListGet(ByVal asyncResult As System.IAsyncResult) As csDtoSecurityViewList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSecurityViewList)
        End Function
        
        Public Overloads Sub SecurityViewListGetAsync(ByVal SessionID As String)
            Me.SecurityViewListGetAsync(SessionID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches OnSecurityViewListGetOperationCompleted on first use.
        ''' </summary>
        Public Overloads Sub SecurityViewListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SecurityViewListGetOperationCompleted Is Nothing) Then
                Me.SecurityViewListGetOperationCompleted = AddressOf Me.OnSecurityViewListGetOperationCompleted
            End If
            Me.InvokeAsync("SecurityViewListGet", New Object() {SessionID}, Me.SecurityViewListGetOperationCompleted, userState)
        End Sub
        
        Private Sub OnSecurityViewListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SecurityViewListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The list reaches handlers through SecurityViewListGetCompletedEventArgs.
                RaiseEvent SecurityViewListGetCompleted(Me, New SecurityViewListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Deletes by Code and returns a Boolean. SecurityViewDeleteByBitPosition is the
        ''' Short-keyed counterpart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/SecurityViewDeleteByCode", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SecurityViewDeleteByCode(ByVal SessionID As String, ByVal Code As String) As Boolean
            ' Two arguments out and a single Boolean slot back.
            Dim results() As Object = Me.Invoke("SecurityViewDeleteByCode", New Object() {SessionID, Code})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginSecurityViewDeleteByCode(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SecurityViewDeleteByCode", New Object() {SessionID, Code}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean from slot 0 of the finished exchange.
        ''' </summary>
        Public Function EndSecurityViewDeleteByCode(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SecurityViewDeleteByCodeAsync(ByVal SessionID As String, ByVal Code As String)
            Me.SecurityViewDeleteByCodeAsync(SessionID, Code, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the completion delegate once and sends the delete.
        ''' </summary>
        Public Overloads Sub SecurityViewDeleteByCodeAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.SecurityViewDeleteByCodeOperationCompleted Is Nothing) Then
                Me.SecurityViewDeleteByCodeOperationCompleted = AddressOf Me.OnSecurityViewDeleteByCodeOperationCompleted
            End If
            Me.InvokeAsync("SecurityViewDeleteByCode", New Object() {SessionID, Code}, Me.SecurityViewDeleteByCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnSecurityViewDeleteByCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.SecurityViewDeleteByCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean outcome is wrapped unchanged.
                RaiseEvent SecurityViewDeleteByCodeCompleted(Me, New SecurityViewDeleteByCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Deletes by a Short BitPosition and returns a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/SecurityViewDeleteByBitPosition", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SecurityViewDeleteByBitPosition(ByVal SessionID As String, ByVal BitPosition As Short) As Boolean
            ' BitPosition goes out as a Short element after SessionID.
            Dim results() As Object = Me.Invoke("SecurityViewDeleteByBitPosition", New Object() {SessionID, BitPosition})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginSecurityViewDeleteByBitPosition(ByVal SessionID As String, ByVal BitPosition As Short, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SecurityViewDeleteByBitPosition", New Object() {SessionID, BitPosition}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean from the exchange started by BeginSecurityViewDeleteByBitPosition.
        ''' </summary>
        Public Function EndSecurityViewDeleteByBitPosition(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SecurityViewDeleteByBitPositionAsync(ByVal SessionID As String, ByVal BitPosition As Short)
            Me.SecurityViewDeleteByBitPositionAsync(SessionID, BitPosition, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the completion delegate on first use before sending.
        ''' </summary>
        Public Overloads Sub SecurityViewDeleteByBitPositionAsync(ByVal SessionID As String, ByVal BitPosition As Short, ByVal userState As Object)
            If (Me.SecurityViewDeleteByBitPositionOperationCompleted Is Nothing) Then
                Me.SecurityViewDeleteByBitPositionOperationCompleted = AddressOf Me.OnSecurityViewDeleteByBitPositionOperationCompleted
            End If
            Me.InvokeAsync("SecurityViewDeleteByBitPosition", New Object() {SessionID, BitPosition}, Me.SecurityViewDeleteByBitPositionOperationCompleted, userState)
        End Sub
        
        Private Sub OnSecurityViewDeleteByBitPositionOperationCompleted(ByVal arg As Object)
            If (Not (Me.SecurityViewDeleteByBitPositionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the Boolean outcome inside Results.
                RaiseEvent SecurityViewDeleteByBitPositionCompleted(Me, New SecurityViewDeleteByBitPositionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' pSecViewItem and ErrorMessage are in/out. Reply slots hold the Boolean, the returned
        ''' view item and the message, and the last two overwrite the caller's variables.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/SecurityViewCreate", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SecurityViewCreate(ByVal SessionID As String, ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
            ' SessionID, the view item and the message are sent in parameter order.
            Dim results() As Object = Me.Invoke("SecurityViewCreate", New Object() {SessionID, pSecViewItem, ErrorMessage})
            ' After this line pSecViewItem refers to the object deserialized from the reply.
            pSecViewItem = CType(results(1),csDtoSecurityViewItem)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Begin form of SecurityViewCreate. The returned item and message are read through
        ''' EndSecurityViewCreate.
        ''' </summary>
        Public Function BeginSecurityViewCreate(ByVal SessionID As String, ByVal pSecViewItem As csDtoSecurityViewItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SecurityViewCreate", New Object() {SessionID, pSecViewItem, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Writes slots 1 and 2 into the ByRef arguments and returns the Boolean from slot 0.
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
        ''' The item passed here is not updated. Handlers read the returned one from Results slot 1.
        ''' </summary>
        Public Overloads Sub SecurityViewCreateAsync(ByVal SessionID As String, ByVal pSecViewItem As csDtoSecurityViewItem, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.SecurityViewCreateOperationCompleted Is Nothing) Then
                Me.SecurityViewCreateOperationCompleted = AddressOf Me.OnSecurityViewCreateOperationCompleted
            End If
            Me.InvokeAsync("SecurityViewCreate", New Object() {SessionID, pSecViewItem, ErrorMessage}, Me.SecurityViewCreateOperationCompleted, userState)
        End Sub
        
        Private Sub OnSecurityViewCreateOperationCompleted(ByVal arg As Object)
            If (Not (Me.SecurityViewCreateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keeps its three slots: Boolean, view item and message.
                RaiseEvent SecurityViewCreateCompleted(Me, New SecurityViewCreateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same reply layout as SecurityViewCreate, with the view item and the message replaced
        ''' from the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.example/Agora.WS/Admin/SecurityViewUpdate", RequestNamespace:="http://www.renverex.example/Agora.WS/Admin", ResponseNamespace:="http://www.renverex.example/Agora.WS/Admin", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SecurityViewUpdate(ByVal SessionID As String, ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
            ' The three arguments go out in parameter order.
            Dim results() As Object = Me.Invoke("SecurityViewUpdate", New Object() {SessionID, pSecViewItem, ErrorMessage})
            pSecViewItem = CType(results(1),csDtoSecurityViewItem)
            ' ErrorMessage is overwritten by slot 2 even when the caller passed text in.
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Begin form of SecurityViewUpdate. The updated values come back only through the End
        ''' form.
        ''' </summary>
        Public Function BeginSecurityViewUpdate(ByVal SessionID As String, ByVal pSecViewItem As csDtoSecurityViewItem, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SecurityViewUpdate", New Object() {SessionID, pSecViewItem, ErrorMessage}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Restores slots 1 and 2 into the ByRef arguments, then returns the Boolean.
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
        ''' Sends the update asynchronously, with the delegate cached on first use.
        ''' </summary>
        Public Overloads Sub SecurityViewUpdateAsync(ByVal SessionID As String, ByVal pSecViewItem As csDtoSecurityViewItem, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.SecurityViewUpdateOperationCompleted Is Nothing) Then
                Me.SecurityViewUpdateOperationCompleted = AddressOf Me.OnSecurityViewUpdateOperationCompleted
            End If
            Me.InvokeAsync("SecurityViewUpdate", New Object() {SessionID, pSecViewItem, ErrorMessage}, Me.SecurityViewUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnSecurityViewUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.SecurityViewUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean, the view item and the message reach handlers through Results.
                RaiseEvent SecurityViewUpdateCompleted(Me, New SecurityViewUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base class's protected CancelAsync to make it public. Cancellation is
        ''' matched by the userState given to an XxxAsync call, and the cancelled call's Completed
        ''' event then reports Cancelled as True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
    End Class
    
End Namespace
