/*
 * Turns the remote service's tree-hierarchy and query operations into client methods. Each
 * operation has a blocking form and an event-based asynchronous form. A blocking method puts its
 * arguments, in declaration order, into an object array and passes it to the base protocol's
 * Invoke. It then unpacks the returned array: slot 0 holds the operation's return value, and the
 * following slots hold the ref parameters in declaration order. An async method creates its
 * completion callback once, caches it in a per-operation field and starts InvokeAsync; the
 * callback then turns the base completion data into an operation-specific event-args object and
 * raises a per-operation event.
 */
#pragma warning disable 1591

namespace Agora.ReportDesk.Documents.Athena.EIFServices {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    
    public partial class Alrivik : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Called when an asynchronous FindChildren call finishes. The base protocol hands its
        /// InvokeCompletedEventArgs in as arg, and the cast below depends on that.
        /// </summary>
        private void OnTreeHierarchyFindChildrenOperationCompleted(object arg) {
            // When no handler is subscribed, nothing is raised and the outcome is dropped,
            // including any Error. Invoking a null delegate would throw instead.
            if ((this.TreeHierarchyFindChildrenCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are passed on unchanged. The
                // operation-specific args type reads the typed result out of the Results array.
                this.TreeHierarchyFindChildrenCompletedEvent(this, new TreeHierarchyFindChildrenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The SOAP action and namespaces must match the server's operation exactly. Wrapped
        /// literal style builds the request and response elements from the operation name and the
        /// parameter names, so renaming a parameter changes the XML sent on the wire.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyDelete", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool TreeHierarchyDelete(string SessionID, ref csDtoTreeHierarchyList List) {
            // Invoke blocks until the response arrives, and a SOAP fault is thrown as an
            // exception. The array must follow the declared parameter order, because arguments are
            // serialized by position.
            object[] results = this.Invoke("TreeHierarchyDelete", new object[] {
                        SessionID,
                        List});
            // Slot 1 is the ref List sent back by the server. The caller's variable now points at
            // the object deserialized from the response, so any other reference to the old list
            // does not see the server's changes.
            List = ((csDtoTreeHierarchyList)(results[1]));
            // Slot 0 is the return value. It is unboxed here, and the cast fails if the response
            // did not yield a bool.
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Passes a null userState, so the completed event cannot tell this call apart from other
        /// concurrent Delete calls.
        /// </summary>
        public void TreeHierarchyDeleteAsync(string SessionID, csDtoTreeHierarchyList List) {
            this.TreeHierarchyDeleteAsync(SessionID, List, null);
        }
        
        /// <summary>
        /// List is taken by value here, so the list the server returns can only be read from the
        /// completed event's arguments.
        /// </summary>
        public void TreeHierarchyDeleteAsync(string SessionID, csDtoTreeHierarchyList List, object userState) {
            // The callback delegate is built on the first async Delete and reused for every later
            // one on this instance.
            if ((this.TreeHierarchyDeleteOperationCompleted == null)) {
                this.TreeHierarchyDeleteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTreeHierarchyDeleteOperationCompleted);
            }
            // Returns at once. The base class later invokes the cached callback, through the
            // calling context's async operation, with the outcome.
            this.InvokeAsync("TreeHierarchyDelete", new object[] {
                        SessionID,
                        List}, this.TreeHierarchyDeleteOperationCompleted, userState);
        }
        
        /// <summary>
        /// Same pattern as the FindChildren handler: the completion data is forwarded only when a
        /// Delete subscriber exists.
        /// </summary>
        private void OnTreeHierarchyDeleteOperationCompleted(object arg) {
            if ((this.TreeHierarchyDeleteCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The args object receives the whole Results array, so both the bool and the
                // returned list are available to handlers.
                this.TreeHierarchyDeleteCompletedEvent(this, new TreeHierarchyDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same binding as the other operations, under the DeleteAll action.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyDeleteAll", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool TreeHierarchyDeleteAll(string SessionID, int Category) {
            // Two arguments in declared order: SessionID first, then Category.
            object[] results = this.Invoke("TreeHierarchyDeleteAll", new object[] {
                        SessionID,
                        Category});
            // Only slot 0 is read, because this operation has no ref parameters to unpack.
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Convenience overload with a null userState.
        /// </summary>
        public void TreeHierarchyDeleteAllAsync(string SessionID, int Category) {
            this.TreeHierarchyDeleteAllAsync(SessionID, Category, null);
        }
        
        /// <summary>
        /// Lazily creates the DeleteAll callback, then starts the call without blocking.
        /// </summary>
        public void TreeHierarchyDeleteAllAsync(string SessionID, int Category, object userState) {
            if ((this.TreeHierarchyDeleteAllOperationCompleted == null)) {
                this.TreeHierarchyDeleteAllOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTreeHierarchyDeleteAllOperationCompleted);
            }
            this.InvokeAsync("TreeHierarchyDeleteAll", new object[] {
                        SessionID,
                        Category}, this.TreeHierarchyDeleteAllOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises the DeleteAll completed event only if it has a subscriber.
        /// </summary>
        private void OnTreeHierarchyDeleteAllOperationCompleted(object arg) {
            if ((this.TreeHierarchyDeleteAllCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TreeHierarchyDeleteAllCompletedEvent(this, new TreeHierarchyDeleteAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Add action; request and response use the same wrapped literal shape as Delete.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyAdd", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool TreeHierarchyAdd(string SessionID, ref csDtoTreeHierarchyList List) {
            object[] results = this.Invoke("TreeHierarchyAdd", new object[] {
                        SessionID,
                        List});
            // Overwrites the caller's List with the response copy. Read it after the call rather
            // than relying on the object that was passed in.
            List = ((csDtoTreeHierarchyList)(results[1]));
            // Unboxes the bool result from slot 0.
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Forwards to the full overload with a null userState.
        /// </summary>
        public void TreeHierarchyAddAsync(string SessionID, csDtoTreeHierarchyList List) {
            this.TreeHierarchyAddAsync(SessionID, List, null);
        }
        
        /// <summary>
        /// The returned List is not written back to the argument; handlers must take it from the
        /// completed event's arguments.
        /// </summary>
        public void TreeHierarchyAddAsync(string SessionID, csDtoTreeHierarchyList List, object userState) {
            if ((this.TreeHierarchyAddOperationCompleted == null)) {
                this.TreeHierarchyAddOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTreeHierarchyAddOperationCompleted);
            }
            this.InvokeAsync("TreeHierarchyAdd", new object[] {
                        SessionID,
                        List}, this.TreeHierarchyAddOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards Add completion data when a handler is attached.
        /// </summary>
        private void OnTreeHierarchyAddOperationCompleted(object arg) {
            if ((this.TreeHierarchyAddCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TreeHierarchyAddCompletedEvent(this, new TreeHierarchyAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Update action; the binding is unchanged from Add and Delete.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyUpdate", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool TreeHierarchyUpdate(string SessionID, ref csDtoTreeHierarchyList List) {
            object[] results = this.Invoke("TreeHierarchyUpdate", new object[] {
                        SessionID,
                        List});
            // Slot 1 maps to List because it is the only ref parameter.
            List = ((csDtoTreeHierarchyList)(results[1]));
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload of the async Update.
        /// </summary>
        public void TreeHierarchyUpdateAsync(string SessionID, csDtoTreeHierarchyList List) {
            this.TreeHierarchyUpdateAsync(SessionID, List, null);
        }
        
        /// <summary>
        /// The callback field is checked and filled before InvokeAsync so that the completion never
        /// receives a null delegate.
        /// </summary>
        public void TreeHierarchyUpdateAsync(string SessionID, csDtoTreeHierarchyList List, object userState) {
            if ((this.TreeHierarchyUpdateOperationCompleted == null)) {
                this.TreeHierarchyUpdateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnTreeHierarchyUpdateOperationCompleted);
            }
            this.InvokeAsync("TreeHierarchyUpdate", new object[] {
                        SessionID,
                        List}, this.TreeHierarchyUpdateOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises the Update completed event with the forwarded completion data.
        /// </summary>
        private void OnTreeHierarchyUpdateOperationCompleted(object arg) {
            if ((this.TreeHierarchyUpdateCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.TreeHierarchyUpdateCompletedEvent(this, new TreeHierarchyUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// QueryExecute action. The response carries the feedback list plus the record set.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecute", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryExecute(string SessionID, csDtoQueryItem Query, ref csDtoRecordSet pRecordSet) {
            // Three arguments: session, query definition, then the record set that is sent in and
            // returned.
            object[] results = this.Invoke("QueryExecute", new object[] {
                        SessionID,
                        Query,
                        pRecordSet});
            // Slot 1 is pRecordSet, the first and only ref parameter.
            pRecordSet = ((csDtoRecordSet)(results[1]));
            // The feedback list in slot 0 is the method's return value, apart from the record set.
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// pRecordSet is passed by value; the updated set is available only through the completed
        /// event's arguments.
        /// </summary>
        public void QueryExecuteAsync(string SessionID, csDtoQueryItem Query, csDtoRecordSet pRecordSet) {
            this.QueryExecuteAsync(SessionID, Query, pRecordSet, null);
        }
        
        /// <summary>
        /// Sets up the QueryExecute callback on first use and starts the non-blocking call.
        /// </summary>
        public void QueryExecuteAsync(string SessionID, csDtoQueryItem Query, csDtoRecordSet pRecordSet, object userState) {
            if ((this.QueryExecuteOperationCompleted == null)) {
                this.QueryExecuteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryExecuteOperationCompleted);
            }
            this.InvokeAsync("QueryExecute", new object[] {
                        SessionID,
                        Query,
                        pRecordSet}, this.QueryExecuteOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises QueryExecuteCompleted when a subscriber exists.
        /// </summary>
        private void OnQueryExecuteOperationCompleted(object arg) {
            if ((this.QueryExecuteCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryExecuteCompletedEvent(this, new QueryExecuteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Batch form of QueryExecute, sending a whole query list in one request.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteBatch", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoRecordSetList QueryExecuteBatch(string SessionID, csDtoQueryList QueryList) {
            object[] results = this.Invoke("QueryExecuteBatch", new object[] {
                        SessionID,
                        QueryList});
            // The response has only slot 0, holding the record set list.
            return ((csDtoRecordSetList)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload of the batch call.
        /// </summary>
        public void QueryExecuteBatchAsync(string SessionID, csDtoQueryList QueryList) {
            this.QueryExecuteBatchAsync(SessionID, QueryList, null);
        }
        
        /// <summary>
        /// Caches the batch callback and starts the call.
        /// </summary>
        public void QueryExecuteBatchAsync(string SessionID, csDtoQueryList QueryList, object userState) {
            if ((this.QueryExecuteBatchOperationCompleted == null)) {
                this.QueryExecuteBatchOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryExecuteBatchOperationCompleted);
            }
            this.InvokeAsync("QueryExecuteBatch", new object[] {
                        SessionID,
                        QueryList}, this.QueryExecuteBatchOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards batch completion data to QueryExecuteBatch subscribers.
        /// </summary>
        private void OnQueryExecuteBatchOperationCompleted(object arg) {
            if ((this.QueryExecuteBatchCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryExecuteBatchCompletedEvent(this, new QueryExecuteBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// QueryExecuteSQL action. It takes a statement string instead of a query object.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteSQL", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryExecuteSQL(string SessionID, string SQLstatement, ref csDtoRecordSet pRecordSet) {
            object[] results = this.Invoke("QueryExecuteSQL", new object[] {
                        SessionID,
                        SQLstatement,
                        pRecordSet});
            // Slot 1 is the ref record set, and slot 0 is the feedback list.
            pRecordSet = ((csDtoRecordSet)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Async overload with a null userState.
        /// </summary>
        public void QueryExecuteSQLAsync(string SessionID, string SQLstatement, csDtoRecordSet pRecordSet) {
            this.QueryExecuteSQLAsync(SessionID, SQLstatement, pRecordSet, null);
        }
        
        /// <summary>
        /// The callback is reused across calls; only userState differs from one call to the next.
        /// </summary>
        public void QueryExecuteSQLAsync(string SessionID, string SQLstatement, csDtoRecordSet pRecordSet, object userState) {
            if ((this.QueryExecuteSQLOperationCompleted == null)) {
                this.QueryExecuteSQLOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryExecuteSQLOperationCompleted);
            }
            this.InvokeAsync("QueryExecuteSQL", new object[] {
                        SessionID,
                        SQLstatement,
                        pRecordSet}, this.QueryExecuteSQLOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises QueryExecuteSQLCompleted if anything is subscribed.
        /// </summary>
        private void OnQueryExecuteSQLOperationCompleted(object arg) {
            if ((this.QueryExecuteSQLCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryExecuteSQLCompletedEvent(this, new QueryExecuteSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Batch form of the SQL call.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteSQLBatch", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoRecordSetList QueryExecuteSQLBatch(string SessionID, ref csDtoQuerySqlList QuerySqlList) {
            object[] results = this.Invoke("QueryExecuteSQLBatch", new object[] {
                        SessionID,
                        QuerySqlList});
            // QuerySqlList comes back in slot 1 and overwrites the caller's variable.
            QuerySqlList = ((csDtoQuerySqlList)(results[1]));
            // Slot 0 holds the record set list that is returned.
            return ((csDtoRecordSetList)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload.
        /// </summary>
        public void QueryExecuteSQLBatchAsync(string SessionID, csDtoQuerySqlList QuerySqlList) {
            this.QueryExecuteSQLBatchAsync(SessionID, QuerySqlList, null);
        }
        
        /// <summary>
        /// The returned QuerySqlList is only reachable from the event args in this async form.
        /// </summary>
        public void QueryExecuteSQLBatchAsync(string SessionID, csDtoQuerySqlList QuerySqlList, object userState) {
            if ((this.QueryExecuteSQLBatchOperationCompleted == null)) {
                this.QueryExecuteSQLBatchOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryExecuteSQLBatchOperationCompleted);
            }
            this.InvokeAsync("QueryExecuteSQLBatch", new object[] {
                        SessionID,
                        QuerySqlList}, this.QueryExecuteSQLBatchOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards SQL batch completion data to its event.
        /// </summary>
        private void OnQueryExecuteSQLBatchOperationCompleted(object arg) {
            if ((this.QueryExecuteSQLBatchCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryExecuteSQLBatchCompletedEvent(this, new QueryExecuteSQLBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// QueryLookupSQLGrouping action with four request parts.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryLookupSQLGrouping", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryLookupSQLGroupingList QueryLookupSQLGrouping(string SessionID, ref csDtoQuerySqlList pQuerySqlList, string TargetParmTag, string Delimiter) {
            // Argument order: session, list, tag, delimiter. Reordering them would misplace the
            // XML elements.
            object[] results = this.Invoke("QueryLookupSQLGrouping", new object[] {
                        SessionID,
                        pQuerySqlList,
                        TargetParmTag,
                        Delimiter});
            // Because pQuerySqlList is the only ref parameter, it sits in slot 1 even though it is
            // the second of four arguments.
            pQuerySqlList = ((csDtoQuerySqlList)(results[1]));
            // Slot 0 holds the grouping list that is returned.
            return ((csDtoQueryLookupSQLGroupingList)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload of the grouping call.
        /// </summary>
        public void QueryLookupSQLGroupingAsync(string SessionID, csDtoQuerySqlList pQuerySqlList, string TargetParmTag, string Delimiter) {
            this.QueryLookupSQLGroupingAsync(SessionID, pQuerySqlList, TargetParmTag, Delimiter, null);
        }
        
        /// <summary>
        /// Caches the grouping callback and starts the call.
        /// </summary>
        public void QueryLookupSQLGroupingAsync(string SessionID, csDtoQuerySqlList pQuerySqlList, string TargetParmTag, string Delimiter, object userState) {
            if ((this.QueryLookupSQLGroupingOperationCompleted == null)) {
                this.QueryLookupSQLGroupingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryLookupSQLGroupingOperationCompleted);
            }
            this.InvokeAsync("QueryLookupSQLGrouping", new object[] {
                        SessionID,
                        pQuerySqlList,
                        TargetParmTag,
                        Delimiter}, this.QueryLookupSQLGroupingOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises QueryLookupSQLGroupingCompleted when subscribed.
        /// </summary>
        private void OnQueryLookupSQLGroupingOperationCompleted(object arg) {
            if ((this.QueryLookupSQLGroupingCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryLookupSQLGroupingCompletedEvent(this, new QueryLookupSQLGroupingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// QueryPageGet action. Its response carries two ref values.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryPageGet", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryPageGet(string SessionID, string Handle, int PageNo, ref csDtoRecordSet pRecordSet, ref bool PageWasReady) {
            // PageWasReady is sent with its current value as well, because ref parameters appear
            // in the request too.
            object[] results = this.Invoke("QueryPageGet", new object[] {
                        SessionID,
                        Handle,
                        PageNo,
                        pRecordSet,
                        PageWasReady});
            // Ref values follow declaration order after the return value. The array is [feedback,
            // recordSet, pageWasReady], so the record set is slot 1.
            pRecordSet = ((csDtoRecordSet)(results[1]));
            // Slot 2 is PageWasReady, unboxed to bool. A caller polling for a page reads this flag
            // after each call.
            PageWasReady = ((bool)(results[2]));
            // The feedback list from slot 0 is returned last, after both ref values are written.
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Both ref values are taken by value here; their updated values reach the caller only
        /// through the completed event's arguments.
        /// </summary>
        public void QueryPageGetAsync(string SessionID, string Handle, int PageNo, csDtoRecordSet pRecordSet, bool PageWasReady) {
            this.QueryPageGetAsync(SessionID, Handle, PageNo, pRecordSet, PageWasReady, null);
        }
        
        /// <summary>
        /// Lazily creates the page callback and starts the call with all five arguments.
        /// </summary>
        public void QueryPageGetAsync(string SessionID, string Handle, int PageNo, csDtoRecordSet pRecordSet, bool PageWasReady, object userState) {
            if ((this.QueryPageGetOperationCompleted == null)) {
                this.QueryPageGetOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryPageGetOperationCompleted);
            }
            this.InvokeAsync("QueryPageGet", new object[] {
                        SessionID,
                        Handle,
                        PageNo,
                        pRecordSet,
                        PageWasReady}, this.QueryPageGetOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises QueryPageGetCompleted, whose args hold the full three-slot Results array.
        /// </summary>
        private void OnQueryPageGetOperationCompleted(object arg) {
            if ((this.QueryPageGetCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryPageGetCompletedEvent(this, new QueryPageGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// QueryPageHandleClose action.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryPageHandleClose", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryPageHandleClose(string SessionID, string Handle) {
            object[] results = this.Invoke("QueryPageHandleClose", new object[] {
                        SessionID,
                        Handle});
            // Only slot 0 exists, so there is nothing else to unpack.
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload of the close call.
        /// </summary>
        public void QueryPageHandleCloseAsync(string SessionID, string Handle) {
            this.QueryPageHandleCloseAsync(SessionID, Handle, null);
        }
        
        /// <summary>
        /// Caches the close callback and starts the call.
        /// </summary>
        public void QueryPageHandleCloseAsync(string SessionID, string Handle, object userState) {
            if ((this.QueryPageHandleCloseOperationCompleted == null)) {
                this.QueryPageHandleCloseOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryPageHandleCloseOperationCompleted);
            }
            this.InvokeAsync("QueryPageHandleClose", new object[] {
                        SessionID,
                        Handle}, this.QueryPageHandleCloseOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards close completion data to its event.
        /// </summary>
        private void OnQueryPageHandleCloseOperationCompleted(object arg) {
            if ((this.QueryPageHandleCloseCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryPageHandleCloseCompletedEvent(this, new QueryPageHandleCloseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// QueryExecuteTemplate action.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteTemplate", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryExecuteTemplate(string SessionID, string TemplateCode, ref csDtoRecordSet pRecordSet) {
            object[] results = this.Invoke("QueryExecuteTemplate", new object[] {
                        SessionID,
                        TemplateCode,
                        pRecordSet});
            // pRecordSet is replaced from slot 1, as in QueryExecute.
            pRecordSet = ((csDtoRecordSet)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload.
        /// </summary>
        public void QueryExecuteTemplateAsync(string SessionID, string TemplateCode, csDtoRecordSet pRecordSet) {
            this.QueryExecuteTemplateAsync(SessionID, TemplateCode, pRecordSet, null);
        }
        
        /// <summary>
        /// Caches the template callback and starts the call.
        /// </summary>
        public void QueryExecuteTemplateAsync(string SessionID, string TemplateCode, csDtoRecordSet pRecordSet, object userState) {
            if ((this.QueryExecuteTemplateOperationCompleted == null)) {
                this.QueryExecuteTemplateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryExecuteTemplateOperationCompleted);
            }
            this.InvokeAsync("QueryExecuteTemplate", new object[] {
                        SessionID,
                        TemplateCode,
                        pRecordSet}, this.QueryExecuteTemplateOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises QueryExecuteTemplateCompleted when subscribed.
        /// </summary>
        private void OnQueryExecuteTemplateOperationCompleted(object arg) {
            if ((this.QueryExecuteTemplateCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryExecuteTemplateCompletedEvent(this, new QueryExecuteTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// QueryTemplateLoad action.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryTemplateLoad", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryTemplateLoad(string SessionID, string TemplateCode, ref csDtoQueryItem Query) {
            object[] results = this.Invoke("QueryTemplateLoad", new object[] {
                        SessionID,
                        TemplateCode,
                        Query});
            // Slot 1 holds the returned query item.
            Query = ((csDtoQueryItem)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload; the loaded query is available only through the event args.
        /// </summary>
        public void QueryTemplateLoadAsync(string SessionID, string TemplateCode, csDtoQueryItem Query) {
            this.QueryTemplateLoadAsync(SessionID, TemplateCode, Query, null);
        }
        
        /// <summary>
        /// Caches the load callback and starts the call.
        /// </summary>
        public void QueryTemplateLoadAsync(string SessionID, string TemplateCode, csDtoQueryItem Query, object userState) {
            if ((this.QueryTemplateLoadOperationCompleted == null)) {
                this.QueryTemplateLoadOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryTemplateLoadOperationCompleted);
            }
            this.InvokeAsync("QueryTemplateLoad", new object[] {
                        SessionID,
                        TemplateCode,
                        Query}, this.QueryTemplateLoadOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards load completion data to its event.
        /// </summary>
        private void OnQueryTemplateLoadOperationCompleted(object arg) {
            if ((this.QueryTemplateLoadCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryTemplateLoadCompletedEvent(this, new QueryTemplateLoadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// QueryValidate action.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryValidate", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryValidate(string SessionID, csDtoQueryItem Query) {
            object[] results = this.Invoke("QueryValidate", new object[] {
                        SessionID,
                        Query});
            // Returns the feedback list from slot 0.
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload of the validate call.
        /// </summary>
        public void QueryValidateAsync(string SessionID, csDtoQueryItem Query) {
            this.QueryValidateAsync(SessionID, Query, null);
        }
        
        /// <summary>
        /// Caches the validate callback and starts the call.
        /// </summary>
        public void QueryValidateAsync(string SessionID, csDtoQueryItem Query, object userState) {
            if ((this.QueryValidateOperationCompleted == null)) {
                this.QueryValidateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryValidateOperationCompleted);
            }
            this.InvokeAsync("QueryValidate", new object[] {
                        SessionID,
                        Query}, this.QueryValidateOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises QueryValidateCompleted when subscribed.
        /// </summary>
        private void OnQueryValidateOperationCompleted(object arg) {
            if ((this.QueryValidateCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryValidateCompletedEvent(this, new QueryValidateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// QueryValidateAndClean action.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryValidateAndClean", RequestNamespace="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace="http://www.vendor.example/Agora.WS/Alrivik", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public csDtoQueryFeedBackList QueryValidateAndClean(string sessionID, ref csDtoQueryItem query) {
            object[] results = this.Invoke("QueryValidateAndClean", new object[] {
                        sessionID,
                        query});
            // Replaces the caller's query with the version returned in slot 1, unlike
            // QueryValidate.
            query = ((csDtoQueryItem)(results[1]));
            return ((csDtoQueryFeedBackList)(results[0]));
        }
        
        /// <summary>
        /// Null-userState overload.
        /// </summary>
        public void QueryValidateAndCleanAsync(string sessionID, csDtoQueryItem query) {
            this.QueryValidateAndCleanAsync(sessionID, query, null);
        }
        
        /// <summary>
        /// Caches the callback; the returned query reaches handlers only through the event args.
        /// </summary>
        public void QueryValidateAndCleanAsync(string sessionID, csDtoQueryItem query, object userState) {
            if ((this.QueryValidateAndCleanOperationCompleted == null)) {
                this.QueryValidateAndCleanOperationCompleted = new System.Threading.SendOrPostCallback(this.OnQueryValidateAndCleanOperationCompleted);
            }
            this.InvokeAsync("QueryValidateAndClean", new object[] {
                        sessionID,
                        query}, this.QueryValidateAndCleanOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises QueryValidateAndCleanCompleted with the forwarded Results, Error, Cancelled and
        /// UserState.
        /// </summary>
        private void OnQueryValidateAndCleanOperationCompleted(object arg) {
            if ((this.QueryValidateAndCleanCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.QueryValidateAndCleanCompletedEvent(this, new QueryValidateAndCleanCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }
}

#pragma warning restore 1591
