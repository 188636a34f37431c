using Sample1.Agora.WS;
using Sample1;

using System;

namespace Sample1.Agora.WS
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    public delegate void QueryDeparseSQLCompletedEventHandler(object sender, QueryDeparseSQLCompletedEventArgs e);

    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class QueryDeparseSQLCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs
    {
        private object[] results;

        internal QueryDeparseSQLCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState)
        {
            this.results = results;
        }
        
        /// <remarks/>
        public csDtoQueryFeedBackList Result {
            get {
                // Throws if the call failed or was cancelled, so check Error and Cancelled before
                // reading this property.
                this.RaiseExceptionIfNecessary();
                return ((csDtoQueryFeedBackList)(this.results[0]));
            }
        }

        public csDtoQueryItem Query
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((csDtoQueryItem)(this.results[1]));
            }
        }
    }

    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    public delegate void QueryDeparseSQLBatchCompletedEventHandler(object sender, QueryDeparseSQLBatchCompletedEventArgs e);

    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class QueryDeparseSQLBatchCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs
    {
        private object[] results;

        internal QueryDeparseSQLBatchCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public csDtoQueryFeedBackList Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((csDtoQueryFeedBackList)(this.results[0]));
            }
        }

        public csDtoQuerySqlList pQuerySqlList
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return ((csDtoQuerySqlList)(this.results[1]));
            }
        }

        public csDtoQueryList pQueryList
        {
            get
            {
                // Like the other getters, this throws on failure or cancellation before reading
                // the array.
                this.RaiseExceptionIfNecessary();
                return ((csDtoQueryList)(this.results[2]));
            }
        }
    }
}
