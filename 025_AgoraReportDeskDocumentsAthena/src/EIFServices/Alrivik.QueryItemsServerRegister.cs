/*
 * Client-side proxy for the query-editing and server-register operations of the Alrivik SOAP
 * service. Each operation has a blocking method that sends its arguments through Invoke and reads
 * the reply array. It also has two asynchronous overloads that start the same request through
 * InvokeAsync, and a private handler that raises the operation's own CompletedEvent. Most query
 * operations send a query item, get it back through a ref parameter and return a feedback list.
 * Each operation owns its own callback field and event, so completions of different operations
 * never share a handler.
 */
namespace Agora.ReportDesk.Documents.Athena.EIFServices {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    public partial class Alrivik : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// The SOAP action and namespaces must match the service contract. With Literal use and
        /// Wrapped style, the request is one element named after the operation, and its children
        /// are named after the C# parameters.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertDescriptionsToCodePaths", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryConvertDescriptionsToCodePaths(string SessionID, string SQLstatement, ref csDtoQueryConvertDescriptonList ConvertList) {
            // Blocks until the reply arrives. The array order must match the server's parameter
            // order, and a SOAP fault surfaces as an exception, not as a results array.
            object[] results = this.Invoke("QueryConvertDescriptionsToCodePaths", new object[] {
                        SessionID,
                        SQLstatement,
                        ConvertList});
            // The reply holds the return value first and then each ref parameter in declaration
            // order, so index 1 is the server's ConvertList. The caller's variable is replaced by
            // this newly deserialized object, not merged into the one sent.
            ConvertList = ((csDtoQueryConvertDescriptonList)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Starts the call with no user state, so the result arrives only through
        /// QueryConvertDescriptionsToCodePathsCompletedEvent.
        /// </summary>
        public void QueryConvertDescriptionsToCodePathsAsync(string SessionID, string SQLstatement, csDtoQueryConvertDescriptonList ConvertList) {
            this.QueryConvertDescriptionsToCodePathsAsync(SessionID, SQLstatement, ConvertList, null);
        }
        
        public void QueryConvertDescriptionsToCodePathsAsync(string SessionID, string SQLstatement, csDtoQueryConvertDescriptonList ConvertList, object userState) {
            // The callback delegate is created on first use and kept in its field, so later calls
            // reuse one instance instead of allocating a new one each time.
            if ((this.QueryConvertDescriptionsToCodePathsOperationCompleted == null)) {
                this.QueryConvertDescriptionsToCodePathsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryConvertDescriptionsToCodePathsOperationCompleted);
            }
            // Returns at once. ConvertList is passed by value here, so the server's updated list
            // reaches the caller only inside the completion results, at the same index 1 as in the
            // blocking call.
            this.InvokeAsync("QueryConvertDescriptionsToCodePaths", new object[] {
                        SessionID,
                        SQLstatement,
                        ConvertList}, this.QueryConvertDescriptionsToCodePathsOperationCompleted, userState);
        }
        
        private void OnQueryConvertDescriptionsToCodePathsOperationCompleted(object arg) {
            // The framework posts this handler through the synchronization context captured when
            // InvokeAsync started, so subscribers on a UI thread run there. With no subscriber,
            // the reply is dropped.
            if ((this.QueryConvertDescriptionsToCodePathsCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error and Cancelled are forwarded unchanged, so subscribers can tell a failed or
                // cancelled call from a completed one.
                this.QueryConvertDescriptionsToCodePathsCompletedEvent(this, new QueryConvertDescriptionsToCodePathsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertFilterValuesToLanguage", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryConvertFilterValuesToLanguage(string SessionID, LS_LANGUAGE ToLanguage, ref csDtoQueryItem pQueryItem) {
            // ToLanguage is an enum, so the serializer writes its member name into the request.
            // pQueryItem goes out as it stands and comes back as the server returns it.
            object[] results = this.Invoke("QueryConvertFilterValuesToLanguage", new object[] {
                        SessionID,
                        ToLanguage,
                        pQueryItem});
            // Replaces the caller's query item with the server's copy from index 1. Any reference
            // still held to the old item keeps its pre-call values, because the proxy never
            // changes that object.
            pQueryItem = ((csDtoQueryItem)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        public void QueryConvertFilterValuesToLanguageAsync(string SessionID, LS_LANGUAGE ToLanguage, csDtoQueryItem pQueryItem) {
            // Forwards with a null user state, which leaves subscribers no token to tell
            // overlapping calls of this operation apart.
            this.QueryConvertFilterValuesToLanguageAsync(SessionID, ToLanguage, pQueryItem, null);
        }
        
        public void QueryConvertFilterValuesToLanguageAsync(string SessionID, LS_LANGUAGE ToLanguage, csDtoQueryItem pQueryItem, object userState) {
            if ((this.QueryConvertFilterValuesToLanguageOperationCompleted == null)) {
                this.QueryConvertFilterValuesToLanguageOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryConvertFilterValuesToLanguageOperationCompleted);
            }
            this.InvokeAsync("QueryConvertFilterValuesToLanguage", new object[] {
                        SessionID,
                        ToLanguage,
                        pQueryItem}, this.QueryConvertFilterValuesToLanguageOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs once for each finished asynchronous call of this operation, whether it succeeded,
        /// failed or was cancelled.
        /// </summary>
        private void OnQueryConvertFilterValuesToLanguageOperationCompleted(object arg) {
            if ((this.QueryConvertFilterValuesToLanguageCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The sender is this proxy, so one handler can serve several proxy instances and
                // still know which one finished.
                this.QueryConvertFilterValuesToLanguageCompletedEvent(this, new QueryConvertFilterValuesToLanguageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFieldLookupGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryFieldLookupGet(string SessionID, csDtoQueryItem pQueryItem, string pCodePath, ref csDtoLookup pLookup) {
            // The query item and code path are input only; pLookup is the only argument read back
            // from the reply.
            object[] results = this.Invoke("QueryFieldLookupGet", new object[] {
                        SessionID,
                        pQueryItem,
                        pCodePath,
                        pLookup});
            // pLookup is the only ref parameter, so it sits at index 1. pQueryItem is not updated
            // here, even if the server changes its own copy.
            pLookup = ((csDtoLookup)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        public void QueryFieldLookupGetAsync(string SessionID, csDtoQueryItem pQueryItem, string pCodePath, csDtoLookup pLookup) {
            this.QueryFieldLookupGetAsync(SessionID, pQueryItem, pCodePath, pLookup, null);
        }
        
        /// <summary>
        /// The userState given here comes back unchanged in the completion event arguments. This
        /// lets the caller match replies to requests when several lookups are in flight.
        /// </summary>
        public void QueryFieldLookupGetAsync(string SessionID, csDtoQueryItem pQueryItem, string pCodePath, csDtoLookup pLookup, object userState) {
            if ((this.QueryFieldLookupGetOperationCompleted == null)) {
                this.QueryFieldLookupGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryFieldLookupGetOperationCompleted);
            }
            this.InvokeAsync("QueryFieldLookupGet", new object[] {
                        SessionID,
                        pQueryItem,
                        pCodePath,
                        pLookup}, this.QueryFieldLookupGetOperationCompleted, userState);
        }
        
        private void OnQueryFieldLookupGetOperationCompleted(object arg) {
            // arg is the framework's InvokeCompletedEventArgs; casting it exposes Results, Error,
            // Cancelled and UserState for the typed event arguments.
            if ((this.QueryFieldLookupGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryFieldLookupGetCompletedEvent(this, new QueryFieldLookupGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryBufferGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryBufferGet(string SessionID, csDtoQueryItem pQueryItem, ref string Buffer) {
            // Buffer is both sent and read back, so the caller's string is replaced by whatever
            // the server returns at index 1.
            object[] results = this.Invoke("QueryBufferGet", new object[] {
                        SessionID,
                        pQueryItem,
                        Buffer});
            Buffer = ((string)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Buffer is passed by value, so the asynchronous form cannot change the caller's string.
        /// Its new value is found in the completion results.
        /// </summary>
        public void QueryBufferGetAsync(string SessionID, csDtoQueryItem pQueryItem, string Buffer) {
            this.QueryBufferGetAsync(SessionID, pQueryItem, Buffer, null);
        }
        
        public void QueryBufferGetAsync(string SessionID, csDtoQueryItem pQueryItem, string Buffer, object userState) {
            if ((this.QueryBufferGetOperationCompleted == null)) {
                this.QueryBufferGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryBufferGetOperationCompleted);
            }
            // Returns before the reply arrives. Results come through QueryBufferGetCompletedEvent,
            // with the returned buffer as the second entry of the results array.
            this.InvokeAsync("QueryBufferGet", new object[] {
                        SessionID,
                        pQueryItem,
                        Buffer}, this.QueryBufferGetOperationCompleted, userState);
        }
        
        private void OnQueryBufferGetOperationCompleted(object arg) {
            // Checked before use, so a completion with no subscriber does nothing instead of
            // throwing a null reference.
            if ((this.QueryBufferGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryBufferGetCompletedEvent(this, new QueryBufferGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryBufferSet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryBufferSet(string SessionID, string Buffer, ref csDtoQueryItem pQueryItem) {
            // The reverse of QueryBufferGet: here the string is only input, and the query item is
            // the ref value, read back at index 1.
            object[] results = this.Invoke("QueryBufferSet", new object[] {
                        SessionID,
                        Buffer,
                        pQueryItem});
            pQueryItem = ((csDtoQueryItem)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        public void QueryBufferSetAsync(string SessionID, string Buffer, csDtoQueryItem pQueryItem) {
            this.QueryBufferSetAsync(SessionID, Buffer, pQueryItem, null);
        }
        
        public void QueryBufferSetAsync(string SessionID, string Buffer, csDtoQueryItem pQueryItem, object userState) {
            // Each operation has its own completion field, so this one never raises another
            // operation's event.
            if ((this.QueryBufferSetOperationCompleted == null)) {
                this.QueryBufferSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryBufferSetOperationCompleted);
            }
            // The query item is sent as it is now. The server's version arrives only through the
            // completion results.
            this.InvokeAsync("QueryBufferSet", new object[] {
                        SessionID,
                        Buffer,
                        pQueryItem}, this.QueryBufferSetOperationCompleted, userState);
        }
        
        private void OnQueryBufferSetOperationCompleted(object arg) {
            if ((this.QueryBufferSetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The event arguments receive the full results array, so both the feedback list
                // and the returned query item stay available to subscribers.
                this.QueryBufferSetCompletedEvent(this, new QueryBufferSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemAdd", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryOutputItemAdd(string sessionID, ref csDtoQueryItem query, string codepath) {
            // These parameter names are lower case (sessionID, query, codepath), and the wrapped
            // style takes element names from them. Renaming them would change the XML the server
            // receives.
            object[] results = this.Invoke("QueryOutputItemAdd", new object[] {
                        sessionID,
                        query,
                        codepath});
            query = ((csDtoQueryItem)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        public void QueryOutputItemAddAsync(string sessionID, csDtoQueryItem query, string codepath) {
            this.QueryOutputItemAddAsync(sessionID, query, codepath, null);
        }
        
        public void QueryOutputItemAddAsync(string sessionID, csDtoQueryItem query, string codepath, object userState) {
            if ((this.QueryOutputItemAddOperationCompleted == null)) {
                this.QueryOutputItemAddOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryOutputItemAddOperationCompleted);
            }
            // Starts the add without blocking. The caller's query variable stays unchanged, so the
            // updated item has to be taken from the completion event.
            this.InvokeAsync("QueryOutputItemAdd", new object[] {
                        sessionID,
                        query,
                        codepath}, this.QueryOutputItemAddOperationCompleted, userState);
        }
        
        private void OnQueryOutputItemAddOperationCompleted(object arg) {
            if ((this.QueryOutputItemAddCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryOutputItemAddCompletedEvent(this, new QueryOutputItemAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemsAdd", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryOutputItemsAdd(string sessionID, ref csDtoQueryItem query, string[] codepath) {
            // Same request shape as QueryOutputItemAdd, except codepath is an array, serialized as
            // a codepath element holding one entry per string. Several items can therefore go in
            // one round trip.
            object[] results = this.Invoke("QueryOutputItemsAdd", new object[] {
                        sessionID,
                        query,
                        codepath});
            query = ((csDtoQueryItem)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        public void QueryOutputItemsAddAsync(string sessionID, csDtoQueryItem query, string[] codepath) {
            this.QueryOutputItemsAddAsync(sessionID, query, codepath, null);
        }
        
        /// <summary>
        /// Accepts a caller token, so concurrent multi-add calls can be told apart in the
        /// completion event.
        /// </summary>
        public void QueryOutputItemsAddAsync(string sessionID, csDtoQueryItem query, string[] codepath, object userState) {
            if ((this.QueryOutputItemsAddOperationCompleted == null)) {
                this.QueryOutputItemsAddOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryOutputItemsAddOperationCompleted);
            }
            this.InvokeAsync("QueryOutputItemsAdd", new object[] {
                        sessionID,
                        query,
                        codepath}, this.QueryOutputItemsAddOperationCompleted, userState);
        }
        
        private void OnQueryOutputItemsAddOperationCompleted(object arg) {
            if ((this.QueryOutputItemsAddCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryOutputItemsAddCompletedEvent(this, new QueryOutputItemsAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFilterItemAdd", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryFilterItemAdd(string sessionID, ref csDtoQueryItem query, string codepath, ref int rowIndex, bool isNormalFilter) {
            // Five values go out in declaration order; isNormalFilter is input only.
            object[] results = this.Invoke("QueryFilterItemAdd", new object[] {
                        sessionID,
                        query,
                        codepath,
                        rowIndex,
                        isNormalFilter});
            // The results array holds the return value and then both ref parameters in their
            // declared order, so query is at index 1 and rowIndex at index 2. Swapping the two ref
            // parameters in the signature would swap these indices.
            query = ((csDtoQueryItem)(results[1]));
            // Unboxes the returned number. For example, a reply of 3 sets the caller's rowIndex to
            // 3, whatever value was sent.
            rowIndex = ((int)(results[2]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// rowIndex is by value in the asynchronous form, so the row index chosen by the server has
        /// to be read from the completion results.
        /// </summary>
        public void QueryFilterItemAddAsync(string sessionID, csDtoQueryItem query, string codepath, int rowIndex, bool isNormalFilter) {
            this.QueryFilterItemAddAsync(sessionID, query, codepath, rowIndex, isNormalFilter, null);
        }
        
        public void QueryFilterItemAddAsync(string sessionID, csDtoQueryItem query, string codepath, int rowIndex, bool isNormalFilter, object userState) {
            if ((this.QueryFilterItemAddOperationCompleted == null)) {
                this.QueryFilterItemAddOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryFilterItemAddOperationCompleted);
            }
            // Sends the row index as a plain value. The index the server settles on returns only
            // through the completion results, at position 2.
            this.InvokeAsync("QueryFilterItemAdd", new object[] {
                        sessionID,
                        query,
                        codepath,
                        rowIndex,
                        isNormalFilter}, this.QueryFilterItemAddOperationCompleted, userState);
        }
        
        private void OnQueryFilterItemAddOperationCompleted(object arg) {
            if ((this.QueryFilterItemAddCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The event arguments get the array with the feedback list, query and row index at
                // positions 0, 1 and 2.
                this.QueryFilterItemAddCompletedEvent(this, new QueryFilterItemAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFilterItemDelete", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryFilterItemDelete(string sessionID, ref csDtoQueryItem query, int index) {
            // The index is sent as given. The proxy does not check it against the query's rows, so
            // the server decides what an out-of-range value does.
            object[] results = this.Invoke("QueryFilterItemDelete", new object[] {
                        sessionID,
                        query,
                        index});
            query = ((csDtoQueryItem)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        public void QueryFilterItemDeleteAsync(string sessionID, csDtoQueryItem query, int index) {
            this.QueryFilterItemDeleteAsync(sessionID, query, index, null);
        }
        
        public void QueryFilterItemDeleteAsync(string sessionID, csDtoQueryItem query, int index, object userState) {
            if ((this.QueryFilterItemDeleteOperationCompleted == null)) {
                this.QueryFilterItemDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryFilterItemDeleteOperationCompleted);
            }
            // Like the blocking form, sends the index unchecked and gets the updated query only in
            // the completion results.
            this.InvokeAsync("QueryFilterItemDelete", new object[] {
                        sessionID,
                        query,
                        index}, this.QueryFilterItemDeleteOperationCompleted, userState);
        }
        
        private void OnQueryFilterItemDeleteOperationCompleted(object arg) {
            if ((this.QueryFilterItemDeleteCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryFilterItemDeleteCompletedEvent(this, new QueryFilterItemDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemDelete", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryOutputItemDelete(string sessionID, ref csDtoQueryItem query, int index) {
            // Same shape as QueryFilterItemDelete; the two differ only in SOAP action and
            // operation name.
            object[] results = this.Invoke("QueryOutputItemDelete", new object[] {
                        sessionID,
                        query,
                        index});
            query = ((csDtoQueryItem)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        public void QueryOutputItemDeleteAsync(string sessionID, csDtoQueryItem query, int index) {
            this.QueryOutputItemDeleteAsync(sessionID, query, index, null);
        }
        
        public void QueryOutputItemDeleteAsync(string sessionID, csDtoQueryItem query, int index, object userState) {
            if ((this.QueryOutputItemDeleteOperationCompleted == null)) {
                this.QueryOutputItemDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryOutputItemDeleteOperationCompleted);
            }
            this.InvokeAsync("QueryOutputItemDelete", new object[] {
                        sessionID,
                        query,
                        index}, this.QueryOutputItemDeleteOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises QueryOutputItemDeleteCompletedEvent only; a subscriber to the filter-delete event
        /// is not notified by this operation.
        /// </summary>
        private void OnQueryOutputItemDeleteOperationCompleted(object arg) {
            if ((this.QueryOutputItemDeleteCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryOutputItemDeleteCompletedEvent(this, new QueryOutputItemDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemsDelete", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryOutputItemsDelete(string sessionID, ref csDtoQueryItem query, int[] index) {
            // int[] index lets several positions go in one request, and the proxy sends them in
            // the order given.
            object[] results = this.Invoke("QueryOutputItemsDelete", new object[] {
                        sessionID,
                        query,
                        index});
            query = ((csDtoQueryItem)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        public void QueryOutputItemsDeleteAsync(string sessionID, csDtoQueryItem query, int[] index) {
            this.QueryOutputItemsDeleteAsync(sessionID, query, index, null);
        }
        
        public void QueryOutputItemsDeleteAsync(string sessionID, csDtoQueryItem query, int[] index, object userState) {
            if ((this.QueryOutputItemsDeleteOperationCompleted == null)) {
                this.QueryOutputItemsDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryOutputItemsDeleteOperationCompleted);
            }
            // The index array is passed as one argument, so the server receives all positions in a
            // single request.
            this.InvokeAsync("QueryOutputItemsDelete", new object[] {
                        sessionID,
                        query,
                        index}, this.QueryOutputItemsDeleteOperationCompleted, userState);
        }
        
        private void OnQueryOutputItemsDeleteOperationCompleted(object arg) {
            if ((this.QueryOutputItemsDeleteCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryOutputItemsDeleteCompletedEvent(this, new QueryOutputItemsDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterRecordSet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool ServerRegisterRecordSet(string SessionID, ref csDtoStoreServerItem pItem) {
            // Only two parameters go out: the session and the record. pItem is both the record to
            // store and, after the call, the server's version of it.
            object[] results = this.Invoke("ServerRegisterRecordSet", new object[] {
                        SessionID,
                        pItem});
            // The bool result is at index 0 and the record at index 1. The record is replaced even
            // when the result is false.
            pItem = ((csDtoStoreServerItem)(results[1]));
            return ((bool)(results[0]));
        }
        
        public void ServerRegisterRecordSetAsync(string SessionID, csDtoStoreServerItem pItem) {
            this.ServerRegisterRecordSetAsync(SessionID, pItem, null);
        }
        
        public void ServerRegisterRecordSetAsync(string SessionID, csDtoStoreServerItem pItem, object userState) {
            if ((this.ServerRegisterRecordSetOperationCompleted == null)) {
                this.ServerRegisterRecordSetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnServerRegisterRecordSetOperationCompleted);
            }
            // The stored record comes back in the completion results, at the same index 1 as in
            // the blocking call.
            this.InvokeAsync("ServerRegisterRecordSet", new object[] {
                        SessionID,
                        pItem}, this.ServerRegisterRecordSetOperationCompleted, userState);
        }
        
        private void OnServerRegisterRecordSetOperationCompleted(object arg) {
            if ((this.ServerRegisterRecordSetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ServerRegisterRecordSetCompletedEvent(this, new ServerRegisterRecordSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterRecordGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoStoreServerItem ServerRegisterRecordGet(string SessionID, string Group, string Code) {
            // There are no ref parameters, so the reply has a single entry: the record the server
            // returns for this group and code.
            object[] results = this.Invoke("ServerRegisterRecordGet", new object[] {
                        SessionID,
                        Group,
                        Code});
            return ((csDtoStoreServerItem)(results[0]));
        }
        
        public void ServerRegisterRecordGetAsync(string SessionID, string Group, string Code) {
            this.ServerRegisterRecordGetAsync(SessionID, Group, Code, null);
        }
        
        public void ServerRegisterRecordGetAsync(string SessionID, string Group, string Code, object userState) {
            if ((this.ServerRegisterRecordGetOperationCompleted == null)) {
                this.ServerRegisterRecordGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnServerRegisterRecordGetOperationCompleted);
            }
            this.InvokeAsync("ServerRegisterRecordGet", new object[] {
                        SessionID,
                        Group,
                        Code}, this.ServerRegisterRecordGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Handles completions of record reads only; the list read below uses its own field and
        /// handler.
        /// </summary>
        private void OnServerRegisterRecordGetOperationCompleted(object arg) {
            if ((this.ServerRegisterRecordGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ServerRegisterRecordGetCompletedEvent(this, new ServerRegisterRecordGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterListGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoStoreServerList ServerRegisterListGet(string SessionID, string Group, string Code) {
            // Same request as ServerRegisterRecordGet, but the reply at index 0 is a list instead
            // of one record.
            object[] results = this.Invoke("ServerRegisterListGet", new object[] {
                        SessionID,
                        Group,
                        Code});
            return ((csDtoStoreServerList)(results[0]));
        }
        
        public void ServerRegisterListGetAsync(string SessionID, string Group, string Code) {
            this.ServerRegisterListGetAsync(SessionID, Group, Code, null);
        }
        
        public void ServerRegisterListGetAsync(string SessionID, string Group, string Code, object userState) {
            if ((this.ServerRegisterListGetOperationCompleted == null)) {
                this.ServerRegisterListGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnServerRegisterListGetOperationCompleted);
            }
            // Takes the same group and code arguments as the record read, but reports through
            // ServerRegisterListGetCompletedEvent.
            this.InvokeAsync("ServerRegisterListGet", new object[] {
                        SessionID,
                        Group,
                        Code}, this.ServerRegisterListGetOperationCompleted, userState);
        }
        
        private void OnServerRegisterListGetOperationCompleted(object arg) {
            if ((this.ServerRegisterListGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ServerRegisterListGetCompletedEvent(this, new ServerRegisterListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterValueGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string ServerRegisterValueGet(string SessionID, string Group, string Code, string DefaultValue) {
            // DefaultValue travels to the server with the group and code. The proxy itself never
            // substitutes it, so the returned string is whatever the server sends.
            object[] results = this.Invoke("ServerRegisterValueGet", new object[] {
                        SessionID,
                        Group,
                        Code,
                        DefaultValue});
            // The return value is the only entry in the reply, read from index 0.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null user state to the five-argument overload in the other part of this
        /// class, which sets up ServerRegisterValueGetOperationCompleted.
        /// </summary>
        public void ServerRegisterValueGetAsync(string SessionID, string Group, string Code, string DefaultValue) {
            this.ServerRegisterValueGetAsync(SessionID, Group, Code, DefaultValue, null);
        }
    }
}
