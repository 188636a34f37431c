/*
 * Exposes the remote service's table lookup, tree, language and dictionary operations as ordinary
 * C# methods, sending each call as a SOAP document/literal request through the inherited
 * SoapHttpClientProtocol plumbing. Each operation has a blocking method and two Async overloads.
 * The blocking method calls Invoke and unpacks the returned object array: index 0 holds the return
 * value, and later indexes hold the ref parameters in their declared order. The Async overloads
 * call InvokeAsync with a SendOrPostCallback that is created on first use, stored in a
 * per-operation field and reused. A completion handler then wraps the InvokeCompletedEventArgs in
 * typed event args and raises the operation's event, but only if that event has a subscriber.
 */
using System.ComponentModel;
using System.Diagnostics;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;


namespace Agora.ReportDesk.Documents.Athena.EIFServices {
    public partial class Alrivik : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// The SOAP action and both namespaces in this attribute must match the service contract
        /// exactly. Literal plus Wrapped means the four arguments travel as child elements of a
        /// single request element named after the operation, so renaming a parameter or editing any
        /// of these strings breaks the exchange. Invoke blocks the calling thread until the reply
        /// arrives, and a SOAP fault from the server surfaces as a thrown exception, not as a
        /// return value.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/TableLookupHiddenGet", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public csDtoQueryFeedBackList TableLookupHiddenGet(string SessionID, csDtoQueryItem pQueryItem, ref csDtoLookup pLookup, bool ShowHiddenTables) {
            // The array order must follow the declared parameter order, because the arguments are
            // serialized by position against this method's signature. pLookup is sent with its
            // current contents and is also part of the reply.
            object[] results = this.Invoke("TableLookupHiddenGet", new object[] {
                        SessionID,
                        pQueryItem,
                        pLookup,
                        ShowHiddenTables});
            // pLookup is a ref parameter, so its returned value sits at results[1] and replaces
            // the caller's variable with the object read from the reply.
            pLookup = ((csDtoLookup)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Passes a null user state, so a handler of TableLookupHiddenGetCompletedEvent cannot tell
        /// this call apart from other TableLookupHiddenGet calls still in flight.
        /// </summary>
        public void TableLookupHiddenGetAsync(string SessionID, csDtoQueryItem pQueryItem, csDtoLookup pLookup, bool ShowHiddenTables) {
            this.TableLookupHiddenGetAsync(SessionID, pQueryItem, pLookup, ShowHiddenTables, null);
        }
        
        /// <summary>
        /// Unlike the blocking form, pLookup is passed by value here. The updated lookup reaches
        /// the caller only through the results array handed to
        /// TableLookupHiddenGetCompletedEventArgs in OnTableLookupHiddenGetOperationCompleted.
        /// </summary>
        public void TableLookupHiddenGetAsync(string SessionID, csDtoQueryItem pQueryItem, csDtoLookup pLookup, bool ShowHiddenTables, object userState) {
            // The delegate is built only on the first async call and kept in the field, so every
            // later call reuses the same callback instead of allocating a new one.
            if ((this.TableLookupHiddenGetOperationCompleted == null)) {
                this.TableLookupHiddenGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTableLookupHiddenGetOperationCompleted);
            }
            // InvokeAsync returns at once. When the reply, a fault or a cancellation arrives, the
            // stored callback runs with an InvokeCompletedEventArgs that carries the userState
            // given here.
            this.InvokeAsync("TableLookupHiddenGet", new object[] {
                        SessionID,
                        pQueryItem,
                        pLookup,
                        ShowHiddenTables}, this.TableLookupHiddenGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Receives the completion for every TableLookupHiddenGetAsync call and forwards it as a
        /// typed event.
        /// </summary>
        private void OnTableLookupHiddenGetOperationCompleted(object arg) {
            // With no subscriber, the reply is discarded, including any error it carries, and
            // nothing is thrown to the caller.
            if ((this.TableLookupHiddenGetCompletedEvent != null)) {
                // The cast unwraps the raw results array, the error, the cancelled flag and the
                // user state, so they can be passed unchanged into the operation-specific event
                // args.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TableLookupHiddenGetCompletedEvent(this, new TableLookupHiddenGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Follows the same document/literal wrapped contract as the other operations. pQueryItem
        /// is sent by value and is not read back from the reply, while pTreeList goes out and comes
        /// back.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/TreeListGet", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public csDtoQueryFeedBackList TreeListGet(string SessionID, csDtoQueryItem pQueryItem, ref csDtoTreeList pTreeList) {
            object[] results = this.Invoke("TreeListGet", new object[] {
                        SessionID,
                        pQueryItem,
                        pTreeList});
            // The reply carries two values for this call: results[0] is the feedback list and
            // results[1] is the tree list that replaces the caller's variable. For example, a
            // caller that passes an empty list gets back whatever list the reply contains.
            pTreeList = ((csDtoTreeList)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Convenience overload that passes a null user state and then follows the same path as the
        /// five-argument form.
        /// </summary>
        public void TreeListGetAsync(string SessionID, csDtoQueryItem pQueryItem, csDtoTreeList pTreeList) {
            this.TreeListGetAsync(SessionID, pQueryItem, pTreeList, null);
        }
        
        /// <summary>
        /// pTreeList is a value parameter here, so the caller's variable is never reassigned. The
        /// returned tree list is available only in the event args raised by
        /// OnTreeListGetOperationCompleted.
        /// </summary>
        public void TreeListGetAsync(string SessionID, csDtoQueryItem pQueryItem, csDtoTreeList pTreeList, object userState) {
            if ((this.TreeListGetOperationCompleted == null)) {
                this.TreeListGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTreeListGetOperationCompleted);
            }
            // The operation name string must match the method name used for the blocking call so
            // that InvokeAsync can find the same SOAP mapping.
            this.InvokeAsync("TreeListGet", new object[] {
                        SessionID,
                        pQueryItem,
                        pTreeList}, this.TreeListGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises TreeListGetCompletedEvent only when it has a subscriber. Otherwise the completed
        /// call leaves no trace.
        /// </summary>
        private void OnTreeListGetOperationCompleted(object arg) {
            if ((this.TreeListGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TreeListGetCompletedEvent(this, new TreeListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Takes pCodePath as a plain string that is sent but never read back, while pTreeList is
        /// sent and then replaced from the reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/TreeBranchListGet", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public csDtoQueryFeedBackList TreeBranchListGet(string SessionID, csDtoQueryItem pQueryItem, string pCodePath, ref csDtoTreeList pTreeList) {
            object[] results = this.Invoke("TreeBranchListGet", new object[] {
                        SessionID,
                        pQueryItem,
                        pCodePath,
                        pTreeList});
            // pCodePath is not a ref parameter, so it takes no slot in the results array and the
            // returned tree list sits at results[1], directly after the feedback list.
            pTreeList = ((csDtoTreeList)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Forwards to the overload below with a null user state.
        /// </summary>
        public void TreeBranchListGetAsync(string SessionID, csDtoQueryItem pQueryItem, string pCodePath, csDtoTreeList pTreeList) {
            this.TreeBranchListGetAsync(SessionID, pQueryItem, pCodePath, pTreeList, null);
        }
        
        /// <summary>
        /// Every argument here is by value. The branch list the server sends back can only be read
        /// from TreeBranchListGetCompletedEventArgs.
        /// </summary>
        public void TreeBranchListGetAsync(string SessionID, csDtoQueryItem pQueryItem, string pCodePath, csDtoTreeList pTreeList, object userState) {
            if ((this.TreeBranchListGetOperationCompleted == null)) {
                this.TreeBranchListGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTreeBranchListGetOperationCompleted);
            }
            this.InvokeAsync("TreeBranchListGet", new object[] {
                        SessionID,
                        pQueryItem,
                        pCodePath,
                        pTreeList}, this.TreeBranchListGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the raw completion in TreeBranchListGetCompletedEventArgs only if someone
        /// subscribes to TreeBranchListGetCompletedEvent.
        /// </summary>
        private void OnTreeBranchListGetOperationCompleted(object arg) {
            if ((this.TreeBranchListGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TreeBranchListGetCompletedEvent(this, new TreeBranchListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Both pQueryItem and pTreeRecursiveList are ref parameters, so the reply returns three
        /// values. DepthLimit is a short and travels in one direction only.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/TreeRecursiveGet", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList TreeRecursiveGet(string SessionID, ref csDtoQueryItem pQueryItem, ref csDtoTreeRecursiveList pTreeRecursiveList, short DepthLimit) {
            object[] results = this.Invoke("TreeRecursiveGet", new object[] {
                        SessionID,
                        pQueryItem,
                        pTreeRecursiveList,
                        DepthLimit});
            // The results slots follow declared order among ref parameters. results[1] is
            // pQueryItem because it comes before pTreeRecursiveList in the signature, so
            // reordering the parameters would swap these casts and fail at run time.
            pQueryItem = ((csDtoQueryItem)(results[1]));
            // results[2] holds the recursive list that replaces the caller's variable.
            pTreeRecursiveList = ((csDtoTreeRecursiveList)(results[2]));
            // The feedback list always comes first in the array, regardless of how many ref
            // parameters follow.
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Null user state overload that delegates to the full form below.
        /// </summary>
        public void TreeRecursiveGetAsync(string SessionID, csDtoQueryItem pQueryItem, csDtoTreeRecursiveList pTreeRecursiveList, short DepthLimit) {
            this.TreeRecursiveGetAsync(SessionID, pQueryItem, pTreeRecursiveList, DepthLimit, null);
        }
        
        /// <summary>
        /// The two values that are ref in the blocking form are passed by value here. Their updated
        /// versions from the reply appear only in the results array wrapped by
        /// TreeRecursiveGetCompletedEventArgs.
        /// </summary>
        public void TreeRecursiveGetAsync(string SessionID, csDtoQueryItem pQueryItem, csDtoTreeRecursiveList pTreeRecursiveList, short DepthLimit, object userState) {
            if ((this.TreeRecursiveGetOperationCompleted == null)) {
                this.TreeRecursiveGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTreeRecursiveGetOperationCompleted);
            }
            this.InvokeAsync("TreeRecursiveGet", new object[] {
                        SessionID,
                        pQueryItem,
                        pTreeRecursiveList,
                        DepthLimit}, this.TreeRecursiveGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Skips the wrapping entirely when TreeRecursiveGetCompletedEvent has no handlers.
        /// </summary>
        private void OnTreeRecursiveGetOperationCompleted(object arg) {
            if ((this.TreeRecursiveGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TreeRecursiveGetCompletedEvent(this, new TreeRecursiveGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Returns a bool instead of a feedback list, and pTransList is both sent and replaced from
        /// the reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/LanguageTransKeysGet", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public bool LanguageTransKeysGet(string SessionID, ref csDtoTranslateList pTransList) {
            object[] results = this.Invoke("LanguageTransKeysGet", new object[] {
                        SessionID,
                        pTransList});
            // results[1] carries the translate list, while the bool result sits at results[0].
            pTransList = ((csDtoTranslateList)(results[1]));
            // The cast unboxes the bool held in the object array.
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Delegates with a null user state, so concurrent calls cannot be distinguished in the
        /// completed event.
        /// </summary>
        public void LanguageTransKeysGetAsync(string SessionID, csDtoTranslateList pTransList) {
            this.LanguageTransKeysGetAsync(SessionID, pTransList, null);
        }
        
        /// <summary>
        /// pTransList is by value here, so the returned list and the bool result come back only
        /// through LanguageTransKeysGetCompletedEventArgs.
        /// </summary>
        public void LanguageTransKeysGetAsync(string SessionID, csDtoTranslateList pTransList, object userState) {
            if ((this.LanguageTransKeysGetOperationCompleted == null)) {
                this.LanguageTransKeysGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLanguageTransKeysGetOperationCompleted);
            }
            this.InvokeAsync("LanguageTransKeysGet", new object[] {
                        SessionID,
                        pTransList}, this.LanguageTransKeysGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the completion to LanguageTransKeysGetCompletedEvent when that event has
        /// subscribers.
        /// </summary>
        private void OnLanguageTransKeysGetOperationCompleted(object arg) {
            if ((this.LanguageTransKeysGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LanguageTransKeysGetCompletedEvent(this, new LanguageTransKeysGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// LanguageKey is a ref string, so the server can send back a different key value alongside
        /// the returned message string.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/LanguageTransMes", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public string LanguageTransMes(string SessionID, ref string LanguageKey) {
            object[] results = this.Invoke("LanguageTransMes", new object[] {
                        SessionID,
                        LanguageKey});
            // Overwrites the caller's LanguageKey with the value at results[1], which may differ
            // from the value that was sent.
            LanguageKey = ((string)(results[1]));
            // The message text is the primary return value and sits at index 0.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Uses a null user state and defers to the three-argument overload.
        /// </summary>
        public void LanguageTransMesAsync(string SessionID, string LanguageKey) {
            this.LanguageTransMesAsync(SessionID, LanguageKey, null);
        }
        
        /// <summary>
        /// LanguageKey is passed by value, so a changed key from the server is visible only in the
        /// event args and not in any caller variable.
        /// </summary>
        public void LanguageTransMesAsync(string SessionID, string LanguageKey, object userState) {
            if ((this.LanguageTransMesOperationCompleted == null)) {
                this.LanguageTransMesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLanguageTransMesOperationCompleted);
            }
            this.InvokeAsync("LanguageTransMes", new object[] {
                        SessionID,
                        LanguageKey}, this.LanguageTransMesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises LanguageTransMesCompletedEvent only if it has subscribers. Without one, both the
        /// message and any error are lost.
        /// </summary>
        private void OnLanguageTransMesOperationCompleted(object arg) {
            if ((this.LanguageTransMesCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LanguageTransMesCompletedEvent(this, new LanguageTransMesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Sends only the session identifier, and the reply contains nothing but the language list.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/LanguageListGet", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public csDtoLanguageList LanguageListGet(string SessionID) {
            object[] results = this.Invoke("LanguageListGet", new object[] {
                        SessionID});
            // No ref parameters exist, so results holds only the returned list at index 0.
            return ((csDtoLanguageList)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void LanguageListGetAsync(string SessionID) {
            this.LanguageListGetAsync(SessionID, null);
        }
        
        /// <summary>
        /// As with the blocking form, the only argument sent is SessionID.
        /// </summary>
        public void LanguageListGetAsync(string SessionID, object userState) {
            if ((this.LanguageListGetOperationCompleted == null)) {
                this.LanguageListGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLanguageListGetOperationCompleted);
            }
            this.InvokeAsync("LanguageListGet", new object[] {
                        SessionID}, this.LanguageListGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the completion for LanguageListGetCompletedEvent when a handler is attached.
        /// </summary>
        private void OnLanguageListGetOperationCompleted(object arg) {
            if ((this.LanguageListGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LanguageListGetCompletedEvent(this, new LanguageListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Declared void, so the blocking call returns nothing to inspect, and any failure on the
        /// server shows up only as an exception thrown from Invoke.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/LanguageSet", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public void LanguageSet(string SessionID, LS_LANGUAGE Language) {
            // The returned array is ignored because this operation has no return value and no ref
            // parameters.
            this.Invoke("LanguageSet", new object[] {
                        SessionID,
                        Language});
        }
        
        /// <summary>
        /// Starts the language change with a null user state.
        /// </summary>
        public void LanguageSetAsync(string SessionID, LS_LANGUAGE Language) {
            this.LanguageSetAsync(SessionID, Language, null);
        }
        
        /// <summary>
        /// Language is an LS_LANGUAGE value that is serialized as part of the request. The
        /// completion does not report which value was sent unless the caller encodes it in
        /// userState.
        /// </summary>
        public void LanguageSetAsync(string SessionID, LS_LANGUAGE Language, object userState) {
            if ((this.LanguageSetOperationCompleted == null)) {
                this.LanguageSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLanguageSetOperationCompleted);
            }
            this.InvokeAsync("LanguageSet", new object[] {
                        SessionID,
                        Language}, this.LanguageSetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Has no results to pass on, so it builds only the general AsyncCompletedEventArgs.
        /// </summary>
        private void OnLanguageSetOperationCompleted(object arg) {
            if ((this.LanguageSetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Subscribers learn whether the change worked only by checking Error and Cancelled
                // on these args, since there is no result payload.
                this.LanguageSetCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Returns an LS_LANGUAGE read from the reply, and sends only the session identifier.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/LanguageGet", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public LS_LANGUAGE LanguageGet(string SessionID) {
            object[] results = this.Invoke("LanguageGet", new object[] {
                        SessionID});
            // Casts the single result to LS_LANGUAGE. The reply must hold that enum type, not just
            // a number, or the cast throws.
            return ((LS_LANGUAGE)(results[0]));
        }
        
        /// <summary>
        /// Delegates with a null user state.
        /// </summary>
        public void LanguageGetAsync(string SessionID) {
            this.LanguageGetAsync(SessionID, null);
        }
        
        /// <summary>
        /// Sends only SessionID, with the completion routed through the lazily created
        /// LanguageGetOperationCompleted callback.
        /// </summary>
        public void LanguageGetAsync(string SessionID, object userState) {
            if ((this.LanguageGetOperationCompleted == null)) {
                this.LanguageGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnLanguageGetOperationCompleted);
            }
            this.InvokeAsync("LanguageGet", new object[] {
                        SessionID}, this.LanguageGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Passes the result to LanguageGetCompletedEventArgs only when LanguageGetCompletedEvent
        /// has subscribers.
        /// </summary>
        private void OnLanguageGetOperationCompleted(object arg) {
            if ((this.LanguageGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.LanguageGetCompletedEvent(this, new LanguageGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Code is sent by value alongside the session identifier, and the dictionary list is the
        /// only value in the reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/DictionaryListGet", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public csDtoDictionaryList DictionaryListGet(string SessionID, string Code) {
            object[] results = this.Invoke("DictionaryListGet", new object[] {
                        SessionID,
                        Code});
            // Only index 0 is read because neither parameter is ref.
            return ((csDtoDictionaryList)(results[0]));
        }
        
        /// <summary>
        /// Forwards to the overload with a user state, passing null.
        /// </summary>
        public void DictionaryListGetAsync(string SessionID, string Code) {
            this.DictionaryListGetAsync(SessionID, Code, null);
        }
        
        /// <summary>
        /// Both arguments are plain strings sent one way, and the list comes back only through
        /// DictionaryListGetCompletedEventArgs.
        /// </summary>
        public void DictionaryListGetAsync(string SessionID, string Code, object userState) {
            if ((this.DictionaryListGetOperationCompleted == null)) {
                this.DictionaryListGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDictionaryListGetOperationCompleted);
            }
            this.InvokeAsync("DictionaryListGet", new object[] {
                        SessionID,
                        Code}, this.DictionaryListGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards to DictionaryListGetCompletedEvent when a handler is attached.
        /// </summary>
        private void OnDictionaryListGetOperationCompleted(object arg) {
            if ((this.DictionaryListGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DictionaryListGetCompletedEvent(this, new DictionaryListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The operation name, the SOAP action string and the method name all use the same
        /// spelling, and all three must stay identical for the call to reach the service.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/DinctionaryFindDescription", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public string DinctionaryFindDescription(string SessionID, string Code) {
            object[] results = this.Invoke("DinctionaryFindDescription", new object[] {
                        SessionID,
                        Code});
            // The returned description is the only value in the reply, read as a string from index
            // 0.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Delegates with a null user state.
        /// </summary>
        public void DinctionaryFindDescriptionAsync(string SessionID, string Code) {
            this.DinctionaryFindDescriptionAsync(SessionID, Code, null);
        }
        
        /// <summary>
        /// The operation name passed to InvokeAsync must use the same spelling as the blocking
        /// method name, or no SOAP mapping is found.
        /// </summary>
        public void DinctionaryFindDescriptionAsync(string SessionID, string Code, object userState) {
            if ((this.DinctionaryFindDescriptionOperationCompleted == null)) {
                this.DinctionaryFindDescriptionOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDinctionaryFindDescriptionOperationCompleted);
            }
            this.InvokeAsync("DinctionaryFindDescription", new object[] {
                        SessionID,
                        Code}, this.DinctionaryFindDescriptionOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises DinctionaryFindDescriptionCompletedEvent only if it has subscribers.
        /// </summary>
        private void OnDinctionaryFindDescriptionOperationCompleted(object arg) {
            if ((this.DinctionaryFindDescriptionCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DinctionaryFindDescriptionCompletedEvent(this, new DinctionaryFindDescriptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// pDictionaryItem is ref, so after the call the caller holds the item from the reply
        /// together with the bool outcome.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/DictionaryUpdate", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public bool DictionaryUpdate(string SessionID, ref csDtoDictionaryItem pDictionaryItem) {
            object[] results = this.Invoke("DictionaryUpdate", new object[] {
                        SessionID,
                        pDictionaryItem});
            // Replaces the caller's item with the version at results[1]. Any values the server
            // assigned during the update become visible this way.
            pDictionaryItem = ((csDtoDictionaryItem)(results[1]));
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Passes a null user state to the full overload.
        /// </summary>
        public void DictionaryUpdateAsync(string SessionID, csDtoDictionaryItem pDictionaryItem) {
            this.DictionaryUpdateAsync(SessionID, pDictionaryItem, null);
        }
        
        /// <summary>
        /// The item is sent by value, so the caller's variable keeps the object it passed. The
        /// server's version is reachable only via DictionaryUpdateCompletedEventArgs.
        /// </summary>
        public void DictionaryUpdateAsync(string SessionID, csDtoDictionaryItem pDictionaryItem, object userState) {
            if ((this.DictionaryUpdateOperationCompleted == null)) {
                this.DictionaryUpdateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDictionaryUpdateOperationCompleted);
            }
            this.InvokeAsync("DictionaryUpdate", new object[] {
                        SessionID,
                        pDictionaryItem}, this.DictionaryUpdateOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the completion for DictionaryUpdateCompletedEvent only when that event has
        /// handlers.
        /// </summary>
        private void OnDictionaryUpdateOperationCompleted(object arg) {
            if ((this.DictionaryUpdateCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DictionaryUpdateCompletedEvent(this, new DictionaryUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Sends a Code and returns the server's bool outcome, with no ref parameters.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/DictionaryDelete", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public bool DictionaryDelete(string SessionID, string Code) {
            object[] results = this.Invoke("DictionaryDelete", new object[] {
                        SessionID,
                        Code});
            // Unboxes the bool from the first and only slot of the results array.
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Delegates with a null user state.
        /// </summary>
        public void DictionaryDeleteAsync(string SessionID, string Code) {
            this.DictionaryDeleteAsync(SessionID, Code, null);
        }
        
        /// <summary>
        /// The bool outcome of the asynchronous delete arrives only through
        /// DictionaryDeleteCompletedEventArgs.
        /// </summary>
        public void DictionaryDeleteAsync(string SessionID, string Code, object userState) {
            if ((this.DictionaryDeleteOperationCompleted == null)) {
                this.DictionaryDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDictionaryDeleteOperationCompleted);
            }
            this.InvokeAsync("DictionaryDelete", new object[] {
                        SessionID,
                        Code}, this.DictionaryDeleteOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards to DictionaryDeleteCompletedEvent if it has subscribers.
        /// </summary>
        private void OnDictionaryDeleteOperationCompleted(object arg) {
            if ((this.DictionaryDeleteCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DictionaryDeleteCompletedEvent(this, new DictionaryDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Category and NodeID are ints sent by value, and the reply holds a single hierarchy item.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/TreeHierarchyFind", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public csDtoTreeHierarchyItem TreeHierarchyFind(string SessionID, int Category, int NodeID) {
            // The two ints are boxed into the object array in declared order, Category first and
            // then NodeID. Swapping them would send each value under the other element name.
            object[] results = this.Invoke("TreeHierarchyFind", new object[] {
                        SessionID,
                        Category,
                        NodeID});
            // Only results[0] is read because no parameter is ref.
            return ((csDtoTreeHierarchyItem)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state.
        /// </summary>
        public void TreeHierarchyFindAsync(string SessionID, int Category, int NodeID) {
            this.TreeHierarchyFindAsync(SessionID, Category, NodeID, null);
        }
        
        /// <summary>
        /// The ints are boxed the same way as in the blocking call and passed to InvokeAsync with
        /// the shared callback.
        /// </summary>
        public void TreeHierarchyFindAsync(string SessionID, int Category, int NodeID, object userState) {
            if ((this.TreeHierarchyFindOperationCompleted == null)) {
                this.TreeHierarchyFindOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTreeHierarchyFindOperationCompleted);
            }
            this.InvokeAsync("TreeHierarchyFind", new object[] {
                        SessionID,
                        Category,
                        NodeID}, this.TreeHierarchyFindOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the completion for TreeHierarchyFindCompletedEvent only if it has handlers.
        /// </summary>
        private void OnTreeHierarchyFindOperationCompleted(object arg) {
            if ((this.TreeHierarchyFindCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TreeHierarchyFindCompletedEvent(this, new TreeHierarchyFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Category and ParentID are both ref ints, so the reply sends them back alongside the
        /// sibling list and may change either of them.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/TreeHierarchyFindSiblings", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public csDtoTreeHierarchyList TreeHierarchyFindSiblings(string SessionID, ref int Category, ref int ParentID) {
            object[] results = this.Invoke("TreeHierarchyFindSiblings", new object[] {
                        SessionID,
                        Category,
                        ParentID});
            // Unboxes the returned Category from results[1] and ParentID from results[2], matching
            // their order in the signature. For example, a caller that sent 3 and 7 ends up
            // holding whatever pair the reply contains.
            Category = ((int)(results[1]));
            ParentID = ((int)(results[2]));
            return ((csDtoTreeHierarchyList)(results[0]));
        }
        
        /// <summary>
        /// Delegates with a null user state.
        /// </summary>
        public void TreeHierarchyFindSiblingsAsync(string SessionID, int Category, int ParentID) {
            this.TreeHierarchyFindSiblingsAsync(SessionID, Category, ParentID, null);
        }
        
        /// <summary>
        /// The ints are passed by value, so any values the server returns for them appear only in
        /// TreeHierarchyFindSiblingsCompletedEventArgs.
        /// </summary>
        public void TreeHierarchyFindSiblingsAsync(string SessionID, int Category, int ParentID, object userState) {
            if ((this.TreeHierarchyFindSiblingsOperationCompleted == null)) {
                this.TreeHierarchyFindSiblingsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTreeHierarchyFindSiblingsOperationCompleted);
            }
            this.InvokeAsync("TreeHierarchyFindSiblings", new object[] {
                        SessionID,
                        Category,
                        ParentID}, this.TreeHierarchyFindSiblingsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises TreeHierarchyFindSiblingsCompletedEvent only when a subscriber exists.
        /// </summary>
        private void OnTreeHierarchyFindSiblingsOperationCompleted(object arg) {
            if ((this.TreeHierarchyFindSiblingsCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TreeHierarchyFindSiblingsCompletedEvent(this, new TreeHierarchyFindSiblingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Has the same parameter shape as the siblings call: two ref ints, with Category and
        /// ParentID both read back from the reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.renverex.com.au/Agora.WS/Alrivik/TreeHierarchyFindChildren", RequestNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", ResponseNamespace="http://www.renverex.com.au/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public csDtoTreeHierarchyList TreeHierarchyFindChildren(string SessionID, ref int Category, ref int ParentID) {
            object[] results = this.Invoke("TreeHierarchyFindChildren", new object[] {
                        SessionID,
                        Category,
                        ParentID});
            // results[1] and results[2] follow the declared order of the ref parameters, after the
            // returned list at index 0.
            Category = ((int)(results[1]));
            ParentID = ((int)(results[2]));
            return ((csDtoTreeHierarchyList)(results[0]));
        }
        
        /// <summary>
        /// Forwards to the overload below, passing null as the user state.
        /// </summary>
        public void TreeHierarchyFindChildrenAsync(string SessionID, int Category, int ParentID) {
            this.TreeHierarchyFindChildrenAsync(SessionID, Category, ParentID, null);
        }
        
        /// <summary>
        /// Category and ParentID go out by value, and the callback field is filled on the first
        /// async call before InvokeAsync uses it.
        /// </summary>
        public void TreeHierarchyFindChildrenAsync(string SessionID, int Category, int ParentID, object userState) {
            if ((this.TreeHierarchyFindChildrenOperationCompleted == null)) {
                this.TreeHierarchyFindChildrenOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTreeHierarchyFindChildrenOperationCompleted);
            }
            // The operation name must match TreeHierarchyFindChildren exactly, as in the blocking
            // method, so that the async request uses the same SOAP mapping.
            this.InvokeAsync("TreeHierarchyFindChildren", new object[] {
                        SessionID,
                        Category,
                        ParentID}, this.TreeHierarchyFindChildrenOperationCompleted, userState);
        }
    }
}
