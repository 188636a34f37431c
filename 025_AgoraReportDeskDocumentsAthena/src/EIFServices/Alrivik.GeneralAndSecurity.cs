/*
 * Calls a SOAP web service over HTTP to read version and system settings, start and end sessions,
 * reset, and log users on, off and validate them. Each operation comes as a blocking method that
 * returns the reply, a pair of Async overloads that start the same call and return at once, and a
 * private handler that raises the matching completed event. The blocking methods pack their
 * arguments into an object array for Invoke and unpack the returned array: slot 0 holds the return
 * value, and later slots hold ref parameters in declaration order. Session calls take a SessionID
 * string, which SessionStart fills in through its ref parameter, so SessionStart normally comes
 * first. Warning 1591 covers public members without XML documentation; it is switched off here and
 * restored after the class.
 */
#pragma warning disable 1591

namespace Agora.ReportDesk.Documents.Athena.EIFServices {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    public partial class Alrivik : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// The first argument becomes the SOAPAction header. Wrapped style puts the parameters
        /// inside an element named after the operation in RequestNamespace, and Literal use
        /// serializes them by schema rather than by SOAP encoding. The other operations in this
        /// class use the same attribute settings.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/VersionFentenoBase", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string VersionFentenoBase() {
            // Invoke posts the request to the proxy's Url and blocks until the reply is read. A
            // SOAP fault comes back as a thrown SoapException, so the cast on the next line only
            // runs when the call succeeds.
            object[] results = this.Invoke("VersionFentenoBase", new object[0]);
            // The operation has no ref parameters, so the results array holds only the return
            // value, in slot 0.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Passes null as userState, so completion handlers cannot tell calls apart by state.
        /// </summary>
        public void VersionFentenoBaseAsync() {
            this.VersionFentenoBaseAsync(null);
        }
        
        /// <summary>
        /// A non-null userState is the key for this pending call, and CancelAsync(userState) can
        /// cancel the call through that key. Two calls pending at the same time need different
        /// states.
        /// </summary>
        public void VersionFentenoBaseAsync(object userState) {
            // The callback delegate is built on first use and kept in a field, so repeated calls
            // share one delegate. Every Async overload in this class does the same.
            if ((this.VersionFentenoBaseOperationCompleted == null)) {
                this.VersionFentenoBaseOperationCompleted = new System.Threading.SendOrPostCallback(this.OnVersionFentenoBaseOperationCompleted);
            }
            // InvokeAsync returns at once, and the outcome arrives through
            // VersionFentenoBaseCompleted. The base class posts completion through the
            // synchronization context that was current when the call started. In Windows Forms, a
            // call started on the UI thread therefore raises the event on that thread.
            this.InvokeAsync("VersionFentenoBase", new object[0], this.VersionFentenoBaseOperationCompleted, userState);
        }
        
        /// <summary>
        /// Receives the InvokeCompletedEventArgs built by the base class. When no handler is
        /// attached to the event, the result and any error are dropped without notice.
        /// </summary>
        private void OnVersionFentenoBaseOperationCompleted(object arg) {
            if ((this.VersionFentenoBaseCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The whole Results array is passed on, so the event args read the string from
                // slot 0, as the blocking method does. A failed call has Error set instead of
                // throwing.
                this.VersionFentenoBaseCompletedEvent(this, new VersionFentenoBaseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Reset sends only the Password argument and returns nothing, so a fault exception is the
        /// only sign that the call failed.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/Reset", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void Reset(string Password) {
            // The returned array is ignored because a void operation with no ref parameters has no
            // values to copy back.
            this.Invoke("Reset", new object[] {
                    Password});
        }
        
        /// <summary>
        /// Calls the fuller overload with a null userState.
        /// </summary>
        public void ResetAsync(string Password) {
            this.ResetAsync(Password, null);
        }
        
        public void ResetAsync(string Password, object userState) {
            if ((this.ResetOperationCompleted == null)) {
                this.ResetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnResetOperationCompleted);
            }
            // Password goes into the request body exactly as the caller passed it.
            this.InvokeAsync("Reset", new object[] {
                        Password}, this.ResetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for Reset.
        /// </summary>
        private void OnResetOperationCompleted(object arg) {
            if ((this.ResetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Uses plain AsyncCompletedEventArgs because Reset returns no values. Handlers
                // should check Error and Cancelled, since nothing else reports a failure.
                this.ResetCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// SessionID and ErrorMessage are ref, so their current values are sent and the service's
        /// values replace them. A caller can pass an empty SessionID and read the new one
        /// afterwards.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionStart", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LS_SESSION_START SessionStart(ref string SessionID, string ClientReference, LS_SESSION_CONTROL SessionControl, string DevKey, ref string ErrorMessage) {
            // The order of the array must match the parameter order in the method signature,
            // because the serializer maps positions to the wrapped request elements.
            object[] results = this.Invoke("SessionStart", new object[] {
                        SessionID,
                        ClientReference,
                        SessionControl,
                        DevKey,
                        ErrorMessage});
            // The results are laid out as [0] return, [1] SessionID, [2] ErrorMessage, matching
            // the order of the ref parameters. Example: a reply of {status, "abc", ""} leaves
            // SessionID as "abc" and ErrorMessage as empty.
            SessionID = ((string)(results[1]));
            ErrorMessage = ((string)(results[2]));
            // The return value is cast last, after both ref outputs have been written back.
            return ((LS_SESSION_START)(results[0]));
        }
        
        /// <summary>
        /// The async form takes the ref parameters by value, because ref cannot outlive the method
        /// call. Their returned values arrive in the completed event's Results array instead.
        /// </summary>
        public void SessionStartAsync(string SessionID, string ClientReference, LS_SESSION_CONTROL SessionControl, string DevKey, string ErrorMessage) {
            this.SessionStartAsync(SessionID, ClientReference, SessionControl, DevKey, ErrorMessage, null);
        }
        
        /// <summary>
        /// Sends the same five values as the blocking form, plus userState to identify this call.
        /// </summary>
        public void SessionStartAsync(string SessionID, string ClientReference, LS_SESSION_CONTROL SessionControl, string DevKey, string ErrorMessage, object userState) {
            if ((this.SessionStartOperationCompleted == null)) {
                this.SessionStartOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSessionStartOperationCompleted);
            }
            // The values are copied into the array now, so changing the caller's variables after
            // this call has no effect on the request.
            this.InvokeAsync("SessionStart", new object[] {
                        SessionID,
                        ClientReference,
                        SessionControl,
                        DevKey,
                        ErrorMessage}, this.SessionStartOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for SessionStart.
        /// </summary>
        private void OnSessionStartOperationCompleted(object arg) {
            if ((this.SessionStartCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The event args receive the full Results array, so slots 1 and 2 still hold the
                // returned SessionID and ErrorMessage.
                this.SessionStartCompletedEvent(this, new SessionStartCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// SessionIdGet takes no SessionID argument, unlike the other session-based calls.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionIdGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string SessionIdGet() {
            // With no arguments, the empty array still has to be passed so that Invoke serializes
            // an empty wrapper element.
            object[] results = this.Invoke("SessionIdGet", new object[0]);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Calls the fuller overload with a null userState.
        /// </summary>
        public void SessionIdGetAsync() {
            this.SessionIdGetAsync(null);
        }
        
        /// <summary>
        /// Async form of SessionIdGet.
        /// </summary>
        public void SessionIdGetAsync(object userState) {
            if ((this.SessionIdGetOperationCompleted == null)) {
                this.SessionIdGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSessionIdGetOperationCompleted);
            }
            this.InvokeAsync("SessionIdGet", new object[0], this.SessionIdGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for SessionIdGet.
        /// </summary>
        private void OnSessionIdGetOperationCompleted(object arg) {
            if ((this.SessionIdGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SessionIdGetCompletedEvent(this, new SessionIdGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Ends the session named by SessionID and returns the service's status value.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionTerminate", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LS_SESSION_TERMINATE SessionTerminate(string SessionID) {
            // SessionID is passed by value here, so the caller's copy is left unchanged even after
            // the session ends.
            object[] results = this.Invoke("SessionTerminate", new object[] {
                        SessionID});
            return ((LS_SESSION_TERMINATE)(results[0]));
        }
        
        /// <summary>
        /// Calls the fuller overload with a null userState.
        /// </summary>
        public void SessionTerminateAsync(string SessionID) {
            this.SessionTerminateAsync(SessionID, null);
        }
        
        /// <summary>
        /// Async form of SessionTerminate.
        /// </summary>
        public void SessionTerminateAsync(string SessionID, object userState) {
            if ((this.SessionTerminateOperationCompleted == null)) {
                this.SessionTerminateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSessionTerminateOperationCompleted);
            }
            this.InvokeAsync("SessionTerminate", new object[] {
                        SessionID}, this.SessionTerminateOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for SessionTerminate.
        /// </summary>
        private void OnSessionTerminateOperationCompleted(object arg) {
            if ((this.SessionTerminateCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SessionTerminateCompletedEvent(this, new SessionTerminateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Returns one object deserialized from the reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemAssemblyDetailsGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoSystemAssembly SystemAssemblyDetailsGet(string SessionID) {
            object[] results = this.Invoke("SystemAssemblyDetailsGet", new object[] {
                        SessionID});
            // When the reply has no element for the return value, the cast yields null rather than
            // throwing, so callers should check for null.
            return ((csDtoSystemAssembly)(results[0]));
        }
        
        /// <summary>
        /// Calls the fuller overload with a null userState.
        /// </summary>
        public void SystemAssemblyDetailsGetAsync(string SessionID) {
            this.SystemAssemblyDetailsGetAsync(SessionID, null);
        }
        
        /// <summary>
        /// Async form of SystemAssemblyDetailsGet.
        /// </summary>
        public void SystemAssemblyDetailsGetAsync(string SessionID, object userState) {
            if ((this.SystemAssemblyDetailsGetOperationCompleted == null)) {
                this.SystemAssemblyDetailsGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSystemAssemblyDetailsGetOperationCompleted);
            }
            this.InvokeAsync("SystemAssemblyDetailsGet", new object[] {
                        SessionID}, this.SystemAssemblyDetailsGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for SystemAssemblyDetailsGet.
        /// </summary>
        private void OnSystemAssemblyDetailsGetOperationCompleted(object arg) {
            if ((this.SystemAssemblyDetailsGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SystemAssemblyDetailsGetCompletedEvent(this, new SystemAssemblyDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same pattern as SystemAssemblyDetailsGet: SessionID in, one object out in slot 0.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemSerialisationDetailsGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoSystemSerialisation SystemSerialisationDetailsGet(string SessionID) {
            object[] results = this.Invoke("SystemSerialisationDetailsGet", new object[] {
                        SessionID});
            // A missing return element gives null here as well.
            return ((csDtoSystemSerialisation)(results[0]));
        }
        
        /// <summary>
        /// Calls the fuller overload with a null userState.
        /// </summary>
        public void SystemSerialisationDetailsGetAsync(string SessionID) {
            this.SystemSerialisationDetailsGetAsync(SessionID, null);
        }
        
        /// <summary>
        /// Async form of SystemSerialisationDetailsGet.
        /// </summary>
        public void SystemSerialisationDetailsGetAsync(string SessionID, object userState) {
            if ((this.SystemSerialisationDetailsGetOperationCompleted == null)) {
                this.SystemSerialisationDetailsGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSystemSerialisationDetailsGetOperationCompleted);
            }
            this.InvokeAsync("SystemSerialisationDetailsGet", new object[] {
                        SessionID}, this.SystemSerialisationDetailsGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for SystemSerialisationDetailsGet.
        /// </summary>
        private void OnSystemSerialisationDetailsGetOperationCompleted(object arg) {
            if ((this.SystemSerialisationDetailsGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SystemSerialisationDetailsGetCompletedEvent(this, new SystemSerialisationDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Reads the service's email settings for the given session as one object.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemEmailSettingsGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoSystemEmail SystemEmailSettingsGet(string SessionID) {
            object[] results = this.Invoke("SystemEmailSettingsGet", new object[] {
                        SessionID});
            // A missing return element gives null here as well.
            return ((csDtoSystemEmail)(results[0]));
        }
        
        /// <summary>
        /// Calls the fuller overload with a null userState.
        /// </summary>
        public void SystemEmailSettingsGetAsync(string SessionID) {
            this.SystemEmailSettingsGetAsync(SessionID, null);
        }
        
        /// <summary>
        /// Async form of SystemEmailSettingsGet.
        /// </summary>
        public void SystemEmailSettingsGetAsync(string SessionID, object userState) {
            if ((this.SystemEmailSettingsGetOperationCompleted == null)) {
                this.SystemEmailSettingsGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSystemEmailSettingsGetOperationCompleted);
            }
            this.InvokeAsync("SystemEmailSettingsGet", new object[] {
                        SessionID}, this.SystemEmailSettingsGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for SystemEmailSettingsGet.
        /// </summary>
        private void OnSystemEmailSettingsGetOperationCompleted(object arg) {
            if ((this.SystemEmailSettingsGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SystemEmailSettingsGetCompletedEvent(this, new SystemEmailSettingsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Returns the same settings type that SystemDataLinkSettingsSet accepts, so a caller can
        /// read the settings, change fields and send them back.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemDataLinkSettingsGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoSystemDataLinkSettings SystemDataLinkSettingsGet(string SessionID) {
            object[] results = this.Invoke("SystemDataLinkSettingsGet", new object[] {
                        SessionID});
            // The reply is deserialized into a new object, so it is separate from any settings
            // object the caller already holds.
            return ((csDtoSystemDataLinkSettings)(results[0]));
        }
        
        /// <summary>
        /// Calls the fuller overload with a null userState.
        /// </summary>
        public void SystemDataLinkSettingsGetAsync(string SessionID) {
            this.SystemDataLinkSettingsGetAsync(SessionID, null);
        }
        
        /// <summary>
        /// Async form of SystemDataLinkSettingsGet.
        /// </summary>
        public void SystemDataLinkSettingsGetAsync(string SessionID, object userState) {
            if ((this.SystemDataLinkSettingsGetOperationCompleted == null)) {
                this.SystemDataLinkSettingsGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSystemDataLinkSettingsGetOperationCompleted);
            }
            this.InvokeAsync("SystemDataLinkSettingsGet", new object[] {
                        SessionID}, this.SystemDataLinkSettingsGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for SystemDataLinkSettingsGet.
        /// </summary>
        private void OnSystemDataLinkSettingsGetOperationCompleted(object arg) {
            if ((this.SystemDataLinkSettingsGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SystemDataLinkSettingsGetCompletedEvent(this, new SystemDataLinkSettingsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Settings is ref: the caller's object is sent, and the service's version comes back in
        /// its place.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemDataLinkSettingsSet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SystemDataLinkSettingsSet(string SessionID, ref csDtoSystemDataLinkSettings Settings) {
            // Settings is serialized as it stands when this line runs.
            object[] results = this.Invoke("SystemDataLinkSettingsSet", new object[] {
                        SessionID,
                        Settings});
            // The method is void, so slot 0 holds the returned Settings, not a return value. After
            // the call, the caller's variable points to the newly deserialized object. Other
            // references to the old object keep the values that were sent.
            Settings = ((csDtoSystemDataLinkSettings)(results[0]));
        }
        
        /// <summary>
        /// Settings is passed by value in the async form, and the updated settings come back
        /// through the completed event.
        /// </summary>
        public void SystemDataLinkSettingsSetAsync(string SessionID, csDtoSystemDataLinkSettings Settings) {
            this.SystemDataLinkSettingsSetAsync(SessionID, Settings, null);
        }
        
        /// <summary>
        /// Async form of SystemDataLinkSettingsSet.
        /// </summary>
        public void SystemDataLinkSettingsSetAsync(string SessionID, csDtoSystemDataLinkSettings Settings, object userState) {
            if ((this.SystemDataLinkSettingsSetOperationCompleted == null)) {
                this.SystemDataLinkSettingsSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSystemDataLinkSettingsSetOperationCompleted);
            }
            this.InvokeAsync("SystemDataLinkSettingsSet", new object[] {
                        SessionID,
                        Settings}, this.SystemDataLinkSettingsSetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for SystemDataLinkSettingsSet.
        /// </summary>
        private void OnSystemDataLinkSettingsSetOperationCompleted(object arg) {
            if ((this.SystemDataLinkSettingsSetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Unlike Reset, this void operation passes Results on, because slot 0 carries the
                // returned settings.
                this.SystemDataLinkSettingsSetCompletedEvent(this, new SystemDataLinkSettingsSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Logs a user on within a session. TimeoutMinutes is sent as an integer, and Mode is
        /// serialized by its enum member name. Message and DeveloperMessage are ref, so they come
        /// back filled in by the service.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserLogon", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LS_USER_VALIDATE UserLogon(string SessionID, string UserCode, string UserPassword, int TimeoutMinutes, LS_USER_VALIDATE_MODE Mode, ref string Message, ref string DeveloperMessage) {
            // The seven values must stay in signature order, because each position maps to a
            // wrapped request element.
            object[] results = this.Invoke("UserLogon", new object[] {
                        SessionID,
                        UserCode,
                        UserPassword,
                        TimeoutMinutes,
                        Mode,
                        Message,
                        DeveloperMessage});
            // The results are laid out as [0] validation result, [1] Message, [2]
            // DeveloperMessage. For example, the reply {result, "Welcome", ""} sets Message to
            // "Welcome" and DeveloperMessage to empty.
            Message = ((string)(results[1]));
            DeveloperMessage = ((string)(results[2]));
            // The returned value is whatever the service sent. The proxy itself never decides
            // whether the logon succeeded.
            return ((LS_USER_VALIDATE)(results[0]));
        }
        
        /// <summary>
        /// Message and DeveloperMessage are by value here, and their returned values are in Results
        /// slots 1 and 2 of the completed event.
        /// </summary>
        public void UserLogonAsync(string SessionID, string UserCode, string UserPassword, int TimeoutMinutes, LS_USER_VALIDATE_MODE Mode, string Message, string DeveloperMessage) {
            this.UserLogonAsync(SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage, null);
        }
        
        /// <summary>
        /// Async form of UserLogon.
        /// </summary>
        public void UserLogonAsync(string SessionID, string UserCode, string UserPassword, int TimeoutMinutes, LS_USER_VALIDATE_MODE Mode, string Message, string DeveloperMessage, object userState) {
            if ((this.UserLogonOperationCompleted == null)) {
                this.UserLogonOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserLogonOperationCompleted);
            }
            // The user code and password are written into the request body as given.
            this.InvokeAsync("UserLogon", new object[] {
                        SessionID,
                        UserCode,
                        UserPassword,
                        TimeoutMinutes,
                        Mode,
                        Message,
                        DeveloperMessage}, this.UserLogonOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for UserLogon.
        /// </summary>
        private void OnUserLogonOperationCompleted(object arg) {
            if ((this.UserLogonCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserLogonCompletedEvent(this, new UserLogonCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Returns a bool success flag. Hash and ErrorMessage are ref, so a caller can pass them
        /// empty and read the service's values afterwards.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserSingleSignOnHash", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool UserSingleSignOnHash(string SessionID, string Validate, ref string Hash, ref string ErrorMessage) {
            // Validate is sent by value, and only Hash and ErrorMessage come back.
            object[] results = this.Invoke("UserSingleSignOnHash", new object[] {
                        SessionID,
                        Validate,
                        Hash,
                        ErrorMessage});
            // The results are laid out as [0] bool, [1] Hash, [2] ErrorMessage, following the
            // order of the ref parameters.
            Hash = ((string)(results[1]));
            ErrorMessage = ((string)(results[2]));
            // Unboxes the flag from slot 0. The ref outputs have already been copied back by this
            // point, so they are set even when the flag is false.
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Hash and ErrorMessage are by value here, and their returned values arrive in the
        /// completed event's Results.
        /// </summary>
        public void UserSingleSignOnHashAsync(string SessionID, string Validate, string Hash, string ErrorMessage) {
            this.UserSingleSignOnHashAsync(SessionID, Validate, Hash, ErrorMessage, null);
        }
        
        /// <summary>
        /// Async form of UserSingleSignOnHash.
        /// </summary>
        public void UserSingleSignOnHashAsync(string SessionID, string Validate, string Hash, string ErrorMessage, object userState) {
            if ((this.UserSingleSignOnHashOperationCompleted == null)) {
                this.UserSingleSignOnHashOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserSingleSignOnHashOperationCompleted);
            }
            this.InvokeAsync("UserSingleSignOnHash", new object[] {
                        SessionID,
                        Validate,
                        Hash,
                        ErrorMessage}, this.UserSingleSignOnHashOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for UserSingleSignOnHash.
        /// </summary>
        private void OnUserSingleSignOnHashOperationCompleted(object arg) {
            if ((this.UserSingleSignOnHashCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserSingleSignOnHashCompletedEvent(this, new UserSingleSignOnHashCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Returns a bool and fills Message and DeveloperMessage from the reply. It needs both the
        /// SessionID and the UserCode.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserLogoff", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool UserLogoff(string SessionID, string UserCode, ref string Message, ref string DeveloperMessage) {
            // The four values are sent in signature order.
            object[] results = this.Invoke("UserLogoff", new object[] {
                        SessionID,
                        UserCode,
                        Message,
                        DeveloperMessage});
            // The results are laid out as [0] bool, [1] Message, [2] DeveloperMessage.
            Message = ((string)(results[1]));
            DeveloperMessage = ((string)(results[2]));
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Calls the fuller overload with a null userState.
        /// </summary>
        public void UserLogoffAsync(string SessionID, string UserCode, string Message, string DeveloperMessage) {
            this.UserLogoffAsync(SessionID, UserCode, Message, DeveloperMessage, null);
        }
        
        /// <summary>
        /// Async form of UserLogoff.
        /// </summary>
        public void UserLogoffAsync(string SessionID, string UserCode, string Message, string DeveloperMessage, object userState) {
            if ((this.UserLogoffOperationCompleted == null)) {
                this.UserLogoffOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserLogoffOperationCompleted);
            }
            this.InvokeAsync("UserLogoff", new object[] {
                        SessionID,
                        UserCode,
                        Message,
                        DeveloperMessage}, this.UserLogoffOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for UserLogoff.
        /// </summary>
        private void OnUserLogoffOperationCompleted(object arg) {
            if ((this.UserLogoffCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserLogoffCompletedEvent(this, new UserLogoffCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Validates the user without the timeout argument that UserLogon takes, and adds a
        /// LastAttempt flag. Only Message is ref.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserValidate", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LS_USER_VALIDATE UserValidate(string SessionID, string UserCode, string UserPassword, LS_USER_VALIDATE_MODE Mode, bool LastAttempt, ref string Message) {
            // The six values are sent in signature order, including the bool LastAttempt.
            object[] results = this.Invoke("UserValidate", new object[] {
                        SessionID,
                        UserCode,
                        UserPassword,
                        Mode,
                        LastAttempt,
                        Message});
            // With one ref parameter, the array holds [0] result and [1] Message, so there is no
            // slot 2.
            Message = ((string)(results[1]));
            return ((LS_USER_VALIDATE)(results[0]));
        }
        
        /// <summary>
        /// Message is by value here, and its returned value is in Results slot 1 of the completed
        /// event.
        /// </summary>
        public void UserValidateAsync(string SessionID, string UserCode, string UserPassword, LS_USER_VALIDATE_MODE Mode, bool LastAttempt, string Message) {
            this.UserValidateAsync(SessionID, UserCode, UserPassword, Mode, LastAttempt, Message, null);
        }
        
        /// <summary>
        /// Async form of UserValidate.
        /// </summary>
        public void UserValidateAsync(string SessionID, string UserCode, string UserPassword, LS_USER_VALIDATE_MODE Mode, bool LastAttempt, string Message, object userState) {
            if ((this.UserValidateOperationCompleted == null)) {
                this.UserValidateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserValidateOperationCompleted);
            }
            this.InvokeAsync("UserValidate", new object[] {
                        SessionID,
                        UserCode,
                        UserPassword,
                        Mode,
                        LastAttempt,
                        Message}, this.UserValidateOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for UserValidate.
        /// </summary>
        private void OnUserValidateOperationCompleted(object arg) {
            if ((this.UserValidateCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserValidateCompletedEvent(this, new UserValidateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Sends the old password and two copies of the new one as separate values. The proxy does
        /// not compare them itself, so any check that they match happens on the service side.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserPasswordChange", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool UserPasswordChange(string SessionID, string UserCode, string OldPassword, string NewPassword1, string NewPassword2, bool LastAttempt, ref string ErrorMessage) {
            // The seven values are sent in signature order.
            object[] results = this.Invoke("UserPasswordChange", new object[] {
                        SessionID,
                        UserCode,
                        OldPassword,
                        NewPassword1,
                        NewPassword2,
                        LastAttempt,
                        ErrorMessage});
            // ErrorMessage is the only ref parameter, so it sits in slot 1, after the bool in slot
            // 0.
            ErrorMessage = ((string)(results[1]));
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// ErrorMessage is by value here, and its returned value comes back in the completed
        /// event's Results.
        /// </summary>
        public void UserPasswordChangeAsync(string SessionID, string UserCode, string OldPassword, string NewPassword1, string NewPassword2, bool LastAttempt, string ErrorMessage) {
            this.UserPasswordChangeAsync(SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage, null);
        }
        
        /// <summary>
        /// Async form of UserPasswordChange.
        /// </summary>
        public void UserPasswordChangeAsync(string SessionID, string UserCode, string OldPassword, string NewPassword1, string NewPassword2, bool LastAttempt, string ErrorMessage, object userState) {
            if ((this.UserPasswordChangeOperationCompleted == null)) {
                this.UserPasswordChangeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserPasswordChangeOperationCompleted);
            }
            this.InvokeAsync("UserPasswordChange", new object[] {
                        SessionID,
                        UserCode,
                        OldPassword,
                        NewPassword1,
                        NewPassword2,
                        LastAttempt,
                        ErrorMessage}, this.UserPasswordChangeOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for UserPasswordChange.
        /// </summary>
        private void OnUserPasswordChangeOperationCompleted(object arg) {
            if ((this.UserPasswordChangeCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserPasswordChangeCompletedEvent(this, new UserPasswordChangeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Looks up one user by code within a session and returns the deserialized item.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserFind", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoUserItem UserFind(string SessionID, string UserCode) {
            object[] results = this.Invoke("UserFind", new object[] {
                        SessionID,
                        UserCode});
            // When the reply has no user element, the cast yields null, so callers should check
            // for null before use.
            return ((csDtoUserItem)(results[0]));
        }
        
        /// <summary>
        /// Calls the fuller overload with a null userState.
        /// </summary>
        public void UserFindAsync(string SessionID, string UserCode) {
            this.UserFindAsync(SessionID, UserCode, null);
        }
        
        /// <summary>
        /// Async form of UserFind.
        /// </summary>
        public void UserFindAsync(string SessionID, string UserCode, object userState) {
            if ((this.UserFindOperationCompleted == null)) {
                this.UserFindOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUserFindOperationCompleted);
            }
            this.InvokeAsync("UserFind", new object[] {
                        SessionID,
                        UserCode}, this.UserFindOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion handler for UserFind; the item is in slot 0 of the Results array passed to
        /// the event args.
        /// </summary>
        private void OnUserFindOperationCompleted(object arg) {
            if ((this.UserFindCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UserFindCompletedEvent(this, new UserFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }
}

#pragma warning restore 1591
