/*
 * Exposes an Agora gateway session as an ADO.NET DbConnection. Open takes an internal connection
 * from the connection pool for the connection string and logs on through the gateway when the
 * session is not yet logged on. GetSchema answers metadata requests by querying products,
 * superfields, tables and field trees, and names each schema as "product-superfield-branch".
 * QueryExecute runs SQL and, for a paged result, keeps the page handle open so FetchPage can poll
 * later pages; the handle is closed after the last page or on any error. PopulateSchemaFromAlchemy
 * builds a reader schema table from a recordset, and Copy2Table fills a DataTable that uses that
 * schema.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using Agora.Engine;
using Agora.Gateway;
using LS_QUERY_FEEDBACK_CATEGORY = Agora.Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT;

namespace Agora.DataProvider.V20
{

	/// <summary>
	/// Every query and metadata call goes through mInternalConnection and mAgora, which stay null
	/// until Open succeeds, so Open must come first.
	/// </summary>
	public class LsAgConnection20 : System.Data.Common.DbConnection {

        public const int AGORA_ERROR = -1;
        /// <summary>
        /// FetchPage compares the TotalSeconds spent polling one page against this limit; once it
        /// is reached, the connection is marked Broken and the fetch fails.
        /// </summary>
        private const int TIMEOUT_IN_SECONDS = 20000;
        
		private string mConnectionString;
        /// <summary>
        /// Set by both constructors through Initialize to the instance returned by
        /// LsAgConnectionPool20.GetInstance; Open draws internal connections from it and
        /// shutdownPool shuts it down.
        /// </summary>
        private LsAgConnectionPool20 mConnectionPool;
        /// <summary>
        /// Null until Open; carries the gateway, credentials, State, the Fetching flag and the log
        /// that the other methods write to.
        /// </summary>
        public InternalConnection mInternalConnection;

		/// <summary>
		/// Copied from mInternalConnection.AgoraGateway in Open; QueryExecute, FetchPage,
		/// QueryFieldDetailsGet and CloseQueryHandle call the gateway through it.
		/// </summary>
		private Agora.Gateway.csAgora mAgora;

        private string mUsername;
        private string mPassword;
        
        private bool mDisposed = false;
         /// <summary>
         /// Page handle of the latest paged result from QueryExecute; CloseQueryHandle resets it to
         /// an empty string.
         /// </summary>
         private string mHandle;
         private string _currentSchema = "";
         private bool _isAnalysisServices = false;
         /// <summary>
         /// Taken from the gateway culture in Open, so it is null before the first successful Open.
         /// </summary>
         public Agora.Gateway.csCulture oCulture;
        //
        // Constructors
        //
		public LsAgConnection20() {
			this.Initialize();
		}

		/// <summary>
		/// The string is only stored here; nothing is parsed or checked until Open hands it to the
		/// pool.
		/// </summary>
		public LsAgConnection20(string pConnectionString) {
            this.Initialize();
            this.mConnectionString = pConnectionString;

        }

        private void Initialize() {
            this.mConnectionPool = LsAgConnectionPool20.GetInstance;
        }


        public bool IsAnalysisServices {
            set {
                _isAnalysisServices = value;
            }
        }


        //
        // GetSchema method support
        //
        public override System.Data.DataTable GetSchema(string collectionName) {

            // Only two collection names are answered; any other name returns an empty table with
            // no columns.
            System.Data.DataTable dt = new System.Data.DataTable();
            try
            {
                switch (collectionName)
                {
                    // This case reads the user name from mInternalConnection, so it needs a prior
                    // Open.
                    case "":
                        dt.Columns.Add("url");
                        dt.Columns.Add("username");
                        dt.Rows.Add(new string[] { "URL", this.mInternalConnection.Username });
                        break;
                    // This case does not touch the connection, so it works before Open and is
                    // called internally by quoteValue and the other GetSchema overload.
                    case "DataSourceInformation":
                        dt.Columns.Add("SchemaSeparator");
                        dt.Columns.Add("IdentifierOpenQuote");
                        dt.Columns.Add("IdentifierCloseQuote");
                        dt.Columns.Add("ParameterPrefix");
                        dt.Columns.Add("DataSourceProductName");
                        dt.Columns.Add("DataSourceProductVersion");
                        // The "-" separator is the character the other GetSchema overload uses to
                        // split schema names into product, superfield and branch; the brackets are
                        // the quotes used by quoteValue and stripped in the Tables case.
                        dt.Rows.Add(new object[] { "-", "[", "]", "@", "Agora Data Provider", "2.1.0.0" });
                        break;
                }
            }
            catch (Exception ex)
            {
                // The error is shown in a message box and then rethrown to the caller.
                System.Windows.Forms.MessageBox.Show("Get Schema Error: Collection = " + collectionName + "\n" + "Message: " + ex.Message);
                throw ex;
            }


            return dt;
        }

        public override System.Data.DataTable GetSchema(string collectionName, string[] restrictionValues){
            System.Data.DataTable dt = new System.Data.DataTable();
            Agora.Engine.csDtoQueryFeedBackList mQryFb = null;
            Agora.Engine.csDtoQueryItem mQry = null;
            // Resolves to "-" through the one-argument overload; it is used only to build the
            // default schema name in the Tables case.
            string sep = this.GetSchema("DataSourceInformation").Rows[0]["SchemaSeparator"].ToString();
            
            
            
            try {
                // Schema names passed in and returned have the form product-superfield-branch.
                // Unknown collection names fall through and return an empty table with no columns.
                switch(collectionName) {
                    case "":
                        dt.Columns.Add("Database");
                        dt.Columns.Add("URL");
                        dt.Columns.Add("User");

                        dt.Rows.Add(new String[] { "Vision", "URL", this.mInternalConnection.Username });
                        break;
                    case "Products":
                        dt.Columns.Add("Code");
                        dt.Columns.Add("Description");

                        Agora.Engine.csDtoProductList productList;

                        // The gateway returns every product; only those that IsValid accepts
                        // become rows, and a null Item array leaves the table with columns but no
                        // rows.
                        productList = this.mInternalConnection.AgoraGateway.Fenteno.Product.ListGet();

                        if (productList.Item != null) {
                            for (int i=0; (i < productList.Item.Length); i=(i + 1)) {
                                if (this.mInternalConnection.AgoraGateway.Fenteno.Product.IsValid(productList.Item[i].Code)) {
                                    dt.Rows.Add(new String[] { productList.Item[i].Code, productList.Item[i].Description });
                                }
                            }
                        }
                        break;
                    case "Superfields":
                        // Needs the product code as the first restriction; with an empty
                        // restriction array, the table comes back without columns or rows.
                        if (restrictionValues.Length > 0) {

                            dt.Columns.Add("Product");
                            dt.Columns.Add("SuperfieldCode");
                            dt.Columns.Add("SuperfieldValue");
                            dt.Columns.Add("Description");

                            string prod = restrictionValues[0];

                            mQry = new Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.LS_UNDEFINED, prod,"");

                            string superField;
                            // Returns the code of the product's first mandatory filter, or an
                            // empty string when there is none or the lookup fails.
                            superField = this.getSuperfieldCode(mQry);

                            Agora.Engine.csDtoQuerySuperFieldValueList mDTO = null ;


                            // SuperFieldValuesGet fills mDTO through the ref argument; only mDTO
                            // decides which rows are produced.
                            mQryFb = this.mInternalConnection.AgoraGateway.Fenteno.Query.SuperFieldValuesGet(prod, ref mDTO);

                            // One row per superfield value. When no values come back, a single row
                            // holds just the product and three empty strings.
                            if (mDTO != null && mDTO.Item != null) {
                                for (int i = 0; (i < mDTO.Item.Length); i = (i + 1)) {
                                    dt.Rows.Add(new String[] { prod, superField, mDTO.Item[i].Code, mDTO.Item[i].Description });
                                }
                            }
                            else
                            {
                                dt.Rows.Add(new String[] { prod, "","", "" });
                            }
                        }
                        break;
                    case "Tables":
                        dt.Columns.Add("TableCatalog");
                        dt.Columns.Add("SchemaName");
                        dt.Columns.Add("TableName");
                        dt.Columns.Add("TableType");

                        string superFieldValue = "";
                        // Needs at least two restrictions; the first is the composite schema name.
                        // With fewer, the table has columns but no rows.
                        if (restrictionValues.Length > 1) {
                            superFieldValue = restrictionValues[0];
                        
                            String x = restrictionValues[1];

                            // A missing or empty schema name is replaced by a fixed default built
                            // with the separator, and the default is shown to the user.
                            if ( (superFieldValue == null) || (superFieldValue == "")) {
                                superFieldValue = "SS4" + sep + "DbC" + sep + "DEM";
                                System.Windows.Forms.MessageBox.Show("Using " + superFieldValue);

                            }
                            // Brackets are removed so that a quoted name such as "[ABC-SF-01]"
                            // splits the same way as "ABC-SF-01".
                            superFieldValue = superFieldValue.Replace("[", "");
                            superFieldValue = superFieldValue.Replace("]", "");

                            // Splitting "ABC-SF-01" gives product "ABC", superfield "SF" and
                            // branch "01". A name with fewer than three parts throws an
                            // IndexOutOfRangeException here, which the catch below shows and
                            // rethrows.
                            String product = superFieldValue.Split('-')[0];
                            String superFieldCode = superFieldValue.Split('-')[1];
                            String prodBranch = superFieldValue.Split('-')[2];

                            mQry = new Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.LS_UNDEFINED, product, "");
                            // The superfield part of the input is replaced by the code looked up
                            // from the product's mandatory filters. With no mandatory filter,
                            // "ABC-SF-01" comes back as the schema name "ABC--01".
                            superFieldCode = this.getSuperfieldCode(mQry);

                            Agora.Engine.csDtoTableList tableList = mInternalConnection.AgoraGateway.Fenteno.Table.ListGet(product);

                            if (tableList.Item != null) {
                                for (int i = 0; (i < tableList.Item.Length); i = (i + 1)) {
                                    // One row per table of the product, named by its end-user
                                    // code; the catalog is always empty.
                                    dt.Rows.Add(new String[] { "", product + "-" + superFieldCode + "-" + prodBranch, tableList.Item[i].CodeEndUser, "TABLE" });
                                }
                            }
                            
                        }
                        break;
                    case "Columns":
                        dt.Columns.Add("TableCatalog");
                        dt.Columns.Add("SchemaName");
                        dt.Columns.Add("TableName");
                        dt.Columns.Add("ColumnName");
                        dt.Columns.Add("Ordinal");
                        dt.Columns.Add("NativeDataType");
                        dt.Columns.Add("CharacterMaximumLength");
                        dt.Columns.Add("NumericPrecision");
                        dt.Columns.Add("NumericScale");
                        dt.Columns.Add("IsNullable");
                        dt.Columns.Add("ColumnDefault");

                        // Restriction 0 is the composite schema name, used without stripping
                        // brackets, and restriction 1 is an internal table code or null. The array
                        // must hold at least two values.
                        String pTable = restrictionValues[0];
                        String pColumn = restrictionValues[1];

                        String pProduct = pTable.Split('-')[0];
                        String pBranch = pTable.Split('-')[2];
                        String pSuperfield = pTable.Split('-')[1];
                        mQry = new Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.LS_UNDEFINED, pProduct, "");
                        // As in the Tables case, the superfield part of the name is replaced by
                        // the looked-up mandatory filter code.
                        pSuperfield = this.getSuperfieldCode(mQry);

                        // With a superfield, the query is given a filter on that superfield with
                        // the branch value, so the field tree is read for that branch.
                        if (pSuperfield != "")
                        {
                            mQry.FilterList.Add(pSuperfield, pBranch, "", 0);
                        }
                        
                        // With a table code, all field nodes of that one table are listed. With
                        // null, every table of the product is scanned and only fields whose
                        // description matches restriction 2 are kept.
                        if (pColumn != null) {
                            mQry.TableCode = pColumn;


                            Agora.Engine.csDtoTreeList trees = null;

                            // Tree.ListGet fills trees through the ref argument and takes the
                            // query by ref, so mQry may come back changed.
                            mQryFb = this.mInternalConnection.AgoraGateway.Fenteno.Tree.ListGet(ref mQry, ref trees);

                            // When feedback is present, no rows are added for this table.
                            if (mQryFb.Item != null) {
                                for (int i = 0; (i < mQryFb.Item.Length); i = (i + 1)) {
                                    String error = mQryFb.Item[i].UserMessage + '\n';
                                }
                            }
                            else {
                                for (int i = 0; (i < trees.Item.Length); i = (i + 1)) {
                                    if (trees.Item[i].Category == Engine.csDtoTree.LS_TREE_NODE_CATEGORY.FIELD) {
                                        // The column name is the field's code path. The ordinal is
                                        // the node's index among all tree nodes, not only field
                                        // nodes: for nodes [group, field, field] the ordinals are
                                        // "1" and "2". The type is always nvarchar, with precision
                                        // and scale 0 and nullable "YES".
                                        dt.Rows.Add(new object[] { "", pProduct + "-" + pSuperfield + "-" + pBranch, pColumn, trees.Item[i].CodePath, Convert.ToString(i), "nvarchar", trees.Item[i].Length, Convert.ToString(0), Convert.ToString(0), "YES", "" });
                                    }
                                }
                            }
                        }
                        else {
                            // This scan reads restrictionValues[2] below, so it needs a third
                            // restriction value.
                            Agora.Engine.csDtoTableList tables = mInternalConnection.AgoraGateway.Fenteno.Table.ListGet(pProduct);

                            if (tables.Item != null) {
                                for (int i = 0; (i < tables.Item.Length); i = (i + 1)) {
                                    // pColumn is reused to carry the current table's internal code
                                    // into each row's TableName.
                                    pColumn = tables.Item[i].CodeInternal;
                                    // The same query object is reused for every table; only its
                                    // TableCode changes between passes, and the superfield filter
                                    // added above stays in place.
                                    mQry.TableCode = tables.Item[i].CodeInternal;

                                    Agora.Engine.csDtoTreeList trees = null;

                                    mQryFb = this.mInternalConnection.AgoraGateway.Fenteno.Tree.ListGet(ref mQry, ref trees);

                                    if (mQryFb.Item != null) {
                                        for (int j = 0; (j < mQryFb.Item.Length); j = (j + 1)) {
                                            String error = mQryFb.Item[j].UserMessage + '\n';
                                        }
                                    }
                                    else {
                                        for (int j = 0; (j < trees.Item.Length); j = (j + 1)) {
                                            // In this branch the row's column name is the field
                                            // description, while the single-table branch uses the
                                            // code path.
                                            if (trees.Item[j].Category == Engine.csDtoTree.LS_TREE_NODE_CATEGORY.FIELD && trees.Item[j].Description == restrictionValues[2]) {
                                                dt.Rows.Add(new object[] { "", pProduct + "-" + pSuperfield + "-" + pBranch, pColumn, trees.Item[j].Description, Convert.ToString(j), "nvarchar", trees.Item[j].Length, Convert.ToString(0), Convert.ToString(0), "YES", "" });
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        break;
                    case "UniqueKeyColumns":
                        // Needs at least the composite schema name. The optional second value is
                        // overwritten inside the loop, so every table of the product is always
                        // scanned.
                        if (restrictionValues.Length > 0) {

                            dt.Columns.Add("TableCatalog");
                            dt.Columns.Add("SchemaName");
                            dt.Columns.Add("TableName");
                            dt.Columns.Add("ColumnName");
                            dt.Columns.Add("Ordinal");

                            String pTable_c = restrictionValues[0];
                            String pColumn_c = restrictionValues.Length > 1 ? restrictionValues[1] : null;

                            String product_c = pTable_c.Split('-')[0];
                            String pBranch_c = pTable_c.Split('-')[2];
                            String pSuperfield_c = pTable_c.Split('-')[1];
                            mQry = new Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.LS_UNDEFINED, product_c, "");
                            // Same superfield lookup and branch filter as in the Columns case.
                            pSuperfield_c = this.getSuperfieldCode(mQry);

                            if (pSuperfield_c != "")
                            {
                                mQry.FilterList.Add(pSuperfield_c, pBranch_c, "", 0);
                            }
                            
                            Agora.Engine.csDtoTableList tables = mInternalConnection.AgoraGateway.Fenteno.Table.ListGet(product_c);

                            // Every field node of every table yields one row, with the description
                            // as column name and the node index among all nodes as ordinal.
                            if (tables != null) { 
                            if (tables.Item != null) {
                                for (int i = 0; (i < tables.Item.Length); i = (i + 1)) {
                                    pColumn_c = tables.Item[i].CodeInternal;
                                    mQry.TableCode = tables.Item[i].CodeInternal;

                                    Agora.Engine.csDtoTreeList trees = null;

                                    mQryFb = this.mInternalConnection.AgoraGateway.Fenteno.Tree.ListGet(ref mQry, ref trees);

                                    if (mQryFb.Item != null) {
                                        for (int j = 0; (j < mQryFb.Item.Length); j = (j + 1)) {
                                            String error = mQryFb.Item[j].UserMessage + '\n';
                                        }
                                    }
                                    else {
                                        for (int j = 0; (j < trees.Item.Length); j = (j + 1)) {
                                            if (trees.Item[j].Category == Engine.csDtoTree.LS_TREE_NODE_CATEGORY.FIELD) {
                                                dt.Rows.Add(new object[] { "", product_c + "-" + pSuperfield_c + "-" + pBranch_c, pColumn_c, trees.Item[j].Description, Convert.ToString(j) });
                                            }
                                        }
                                    }
                                }
                            }
                            }
                        }
                        break;
                }


            }
            catch (Exception ex) {
                System.Windows.Forms.MessageBox.Show("Get Schema Error: Collection = " + collectionName + "\n" + "Message: " + ex.Message);
                // Shown to the user, then rethrown unchanged.
                throw ex;
            }
             return dt;
        }

        /// <summary>
        /// Asks the gateway for the product's mandatory filters and returns the code path of the
        /// first one. Callers treat the empty string as meaning no superfield.
        /// </summary>
        private String getSuperfieldCode(csDtoQueryItem query) {
            Agora.Engine.csDtoFieldList mDTO = null;
            Agora.Engine.csDtoQueryFeedBackList mQryFb = null;

            try {
                mQryFb = this.mInternalConnection.AgoraGateway.Fenteno.Query.MandatoryFiltersGet(query, true, ref mDTO);
                if (mQryFb.Item != null) {
                    String error = "";
                    for (int i = 0; (i < mQryFb.Item.Length); i = (i + 1)) {
                        error = mQryFb.Item[i].UserMessage + '\n';
                    }
                    // This throw is caught just below, so feedback also ends as an empty string.
                    throw new Exception(error);
                }
                else {
                    if (mDTO == null) return "";
                    // A null or empty Item array raises an exception here, which the catch also
                    // turns into an empty string.
                    return mDTO.Item[0].CodePath;
                }
            }
            catch (Exception ex) {
                // Any failure, including a missing connection, yields an empty string and is never
                // rethrown.
                return "";
            }
        }

        /// <summary>
        /// Wraps the value in the provider's identifier quotes unless it already contains an
        /// opening quote: "abc" becomes "[abc]", while "[abc]" and "a[b" are returned unchanged.
        /// </summary>
        private String quoteValue(String value) {
            String startQuote = this.GetSchema("DataSourceInformation").Rows[0]["IdentifierOpenQuote"].ToString();
            String endQuote = this.GetSchema("DataSourceInformation").Rows[0]["IdentifierCloseQuote"].ToString();

            if (value.Contains(startQuote)) {
                return value;
            }
            else {
                return startQuote + value + endQuote;
            }
        }
        public Agora.Gateway.csAgora UnderlyingConnection {
            get {
                // Null until Open has run.
                return mAgora;
            }
        }

        protected override System.Data.Common.DbTransaction BeginDbTransaction(System.Data.IsolationLevel isolationLevel) {
            // The transaction is bound to this connection and receives the requested isolation
            // level.
            return new LsAgTransaction20(this, isolationLevel);
        }

        //
        // ChangeDatabase
        //
        public override void ChangeDatabase(string databaseName) {
            // Always throws, whatever name is passed.
            throw new System.NotImplementedException( "Change Database not supported by Agora"); 
        }

        //
        // Close
        // This method calls the driver Close method
        // Allows the connection to be reopened
        public override void Close() {
            // Does nothing when Open has never run. The internal connection reference is kept, so
            // State afterwards reports whatever state the internal connection has after its own
            // Close.
            if (this.mInternalConnection != null) {
                this.mInternalConnection.Log("LsAgConnection: Close");
                this.mInternalConnection.Close();
            }
        }

        /// <summary>
        /// Acts on the pool object rather than only on this connection's internal connection.
        /// </summary>
        public void shutdownPool() {
            if ((this.mConnectionPool != null)) {
                this.mConnectionPool.Shutdown();
            }
        }

        private void CloseQueryHandle(String handle) {
            
            // An empty handle means there is nothing to close. mHandle is cleared whichever handle
            // is passed, since FetchPage passes its own argument rather than mHandle.
            if (handle != "") {
                mAgora.Fenteno.Query.PageHandleClose(handle);
                mHandle = "";
            }

        }
        //
        // ConnectionString
        //
        public override string ConnectionString {
            get {
                return mConnectionString;
            }
            // Read only by Open, so a change has no effect on an internal connection that is
            // already open.
            set {
                this.mConnectionString = value;
            }
        }

        //
        // CreateDbCommand - Allocates an agoraCommand class
        //
        protected override System.Data.Common.DbCommand CreateDbCommand() {
            // Each command is tied to this connection and runs its queries through it.
            return new LsAgCommand20(this);
        }

        //
        // DataSource
        //
        public override string DataSource {
            get {
                return "Agora.DataProvider.V20";
            }
        }

        public override string Database {
            get {
                // The name is a text translated through the gateway culture, so this getter needs
                // an open connection.
                return mInternalConnection.AgoraGateway.Culture.TransMesPlus("@VISION");
            }
        }

        public override void Open() {
            try {
               
                // The pool supplies an internal connection for this connection string; the
                // gateway, culture and credentials are all taken from it in the lines that follow.
                mInternalConnection = mConnectionPool.get_Connection(mConnectionString);
                this.mInternalConnection.Log("LsAgConnection: OPEN");
                mAgora = mInternalConnection.AgoraGateway;
                this.oCulture = mAgora.Culture;

                 mPassword = mInternalConnection.Password;
                 mUsername = mInternalConnection.Username;

                // A pooled session that is already logged on skips logon; otherwise the stored
                // user name and password are validated.
                if (!mAgora.Users.LogonDone) {
                    string errorUser = "";
                    string errorPassword = "";
                    // Any result other than OK fails Open, with the user error text from the
                    // gateway as the message.
                    if (mAgora.Users.Logon(mUsername, mPassword, Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, ref errorUser, ref errorPassword) != Agora.Engine.csDtoUser.LS_USER_VALIDATE.OK) {
                        throw new Exception(errorUser);
                    }
                }
            }
            catch (Exception e) {
                // A failure after an internal connection was obtained marks it Broken. Every error
                // reaches the caller as an InvalidOperationException with the original as its
                // inner exception.
                if (mInternalConnection != null) {
                    mInternalConnection.State = ConnectionState.Broken;
                }

                throw new System.InvalidOperationException(e.Message, e);
            }
        }

        public override string ServerVersion {
            get {
                return "1.0";
            }
        }

        public override System.Data.ConnectionState State {
            get {
                // Closed before any Open. Otherwise it mirrors the internal connection, which the
                // query methods move between Fetching, Open and Broken.
                if (mInternalConnection == null) {
                    return System.Data.ConnectionState.Closed;
                }
                else {
                    return mInternalConnection.State;
                }
            }
        }


        /// <summary>
        /// Runs SQL through the gateway and returns the first page of results. A paged result
        /// leaves its handle open for FetchPage, and on any failure the stored handle is closed
        /// before the exception is rethrown.
        /// </summary>
        internal Engine.csDtoRecordSet QueryExecute(String SQL) {

            Agora.Engine.csDtoQueryFeedBackList mQryFb = null;
            Agora.Engine.csDtoRecordSet recordset = null;
            String error = "";
            String sql = "";
            DateTime startfetch;

            try {
                if (mInternalConnection == null) {
                    throw new System.Exception("No datasource connection exists");
                }

                this.mInternalConnection.Log("LsAgConnection: Fetching Query" + '\n' + SQL);

                // The state stays Fetching during the gateway call; it returns to Open only on
                // success, and a failure leaves it Fetching or Broken.
                mInternalConnection.State = ConnectionState.Fetching;

                sql = SQL;

                startfetch = System.DateTime.Now;

                // ExecuteSQL fills the recordset through the ref argument and returns feedback
                // only when something went wrong.
                mQryFb = this.mAgora.Fenteno.Query.ExecuteSQL(sql, ref recordset);
                this.mInternalConnection.Log("Page 1 fetch took " + DateTime.Now.Subtract(startfetch).Milliseconds + " milliseconds.)");
                // A non-null feedback list always means failure. Transport, security and system
                // errors also mark the session Broken, so the pool can tell it apart
                // from a plain query error. All messages are joined into one exception.
                if (mQryFb.Item != null) {
                    for (int i = 0; (i < mQryFb.Item.Length); i = (i + 1)) {
                        if ((mQryFb.Item[i].Category == LS_QUERY_FEEDBACK_CATEGORY.ERROR_USER_NOT_LOGGED_ON ||
                             mQryFb.Item[i].Category == LS_QUERY_FEEDBACK_CATEGORY.IS_ERR_SYSTEM ||
                             mQryFb.Item[i].Category == LS_QUERY_FEEDBACK_CATEGORY.ERROR_CONNECTION_FAILED)) {
                            mInternalConnection.State = ConnectionState.Broken;
                        }
                        error = error + mQryFb.Item[i].UserMessage + ":" +
                                        mQryFb.Item[i].DeveloperMessage + '\n';
                    }
                    throw new Exception(error);
                }
                else {
                    // An active page means more pages remain: the handle is kept and the internal
                    // connection is flagged as fetching until the last page or an error.
                    if (recordset.Page.Active) {
                        mHandle = recordset.Page.Handle;
                        mInternalConnection.Fetching = true;
                    }
                    mInternalConnection.State = System.Data.ConnectionState.Open;
                    return recordset;
                }

            }
            catch (Exception ex) {
                // Cleanup errors are swallowed so that the original query exception is the one
                // rethrown.
                try {
                    this.mInternalConnection.Fetching = false;
                    CloseQueryHandle(mHandle);
                }
                catch (Exception ex2) {
                }                    
                
                if (mInternalConnection != null) this.mInternalConnection.Log("LsAgConnection: Query Execute Exception: " + ex.Message);
                throw ex;
            }
           
        }


        /// <summary>
        /// Polls the gateway for one page of an open paged result until the page is ready, sleeping
        /// 5 ms between polls. The handle is closed after the last page, on gateway feedback, on
        /// timeout or on any other failure.
        /// </summary>
        internal Engine.csDtoRecordSet FetchPage(String Handle, int Page) {
            Agora.Engine.csDtoRecordSet recordset = null;
            Boolean pageDone = false;
            String error = "";
            DateTime startfetch;
            Agora.Engine.csDtoQueryFeedBackList mQryFb;
            long iterations = 0;

            try {
                startfetch = System.DateTime.Now;

                while (!(pageDone)) {
                    iterations++;
                    // Each call may return with pageDone still false; the loop then waits and asks
                    // again with the same handle and page number.
                    mQryFb = this.mAgora.Fenteno.Query.PageGet(Handle, Page, ref recordset, ref pageDone);

                    if (mQryFb.Item != null) {
                        // The handle is closed as soon as feedback arrives. The three
                        // session-level categories then mark the connection Broken, and all
                        // messages are joined into one exception.
                        this.mAgora.Fenteno.Query.PageHandleClose(Handle);
                        for (int i = 0; (i < mQryFb.Item.Length); i = (i + 1)) {
                            if (mQryFb.Item[i].Category == LS_QUERY_FEEDBACK_CATEGORY.ERROR_USER_NOT_LOGGED_ON || mQryFb.Item[i].Category == LS_QUERY_FEEDBACK_CATEGORY.IS_ERR_SYSTEM || mQryFb.Item[i].Category == LS_QUERY_FEEDBACK_CATEGORY.ERROR_CONNECTION_FAILED) {
                                this.mInternalConnection.State = ConnectionState.Broken;
                            }
                            error = error + mQryFb.Item[i].UserMessage + ":" + mQryFb.Item[i].DeveloperMessage + '\n';
                        }
                        throw new Exception(error);
                    }
                    else {
                        if (!(pageDone)) {
                            DateTime currLoop = System.DateTime.Now;
                            TimeSpan ts = currLoop.Subtract(startfetch);
                            // Elapsed time is measured from the first poll, so the limit covers
                            // the whole wait for this page rather than a single call.
                            if (ts.TotalSeconds >= TIMEOUT_IN_SECONDS) {
                                this.mInternalConnection.State = ConnectionState.Broken;
                                throw new Exception("Page timed out");
                            }
                            System.Threading.Thread.Sleep(5);
                        }
                    }
                }
                this.mInternalConnection.Log("Page " + Page.ToString() + " fetch took " + DateTime.Now.Subtract(startfetch).Milliseconds + " milliseconds. " +
                        "Iterations=" + iterations.ToString() + " (Handle=" + Handle + ")");

                // After the last page, the fetching flag is cleared and the handle closed, so the
                // handle cannot be used for further pages.
                if (recordset.Page.LastPage) {
                    this.mInternalConnection.Fetching = false;
                    CloseQueryHandle(Handle);
                }

                return recordset;
           }
            catch (Exception e) {
                // Any failure clears the fetching flag and tries to close the handle; errors from
                // that cleanup are swallowed so the original exception is rethrown.
                try {
                    this.mInternalConnection.Fetching = false;
                    CloseQueryHandle(Handle);
                }
                catch (Exception ex) { }
                throw e;
            }

        }

        /// <summary>
        /// Builds a table named "Data" whose columns come from the rows of a schema table such as
        /// the one PopulateSchemaFromAlchemy returns, then copies each record's values by position.
        /// </summary>
        internal System.Data.DataTable Copy2Table(DataTable schema, csDtoRecordSet rs){
            
            System.Data.DataRow dr = null;
            System.Data.DataColumn dc;


            
            System.Data.DataTable dt = new System.Data.DataTable("Data");

            foreach (System.Data.DataRow row in schema.Rows) {

                // Each schema row must have a ColumnName string and a DataType holding a Type.
                dc = new System.Data.DataColumn((String) row["ColumnName"], (Type) row["DataType"]);
                dt.Columns.Add(dc);
            }
            // Values are matched to columns by index, so each record's Value array must hold at
            // least as many entries as the schema has columns, in the same order.
            for (int i = 0; i < rs.Item.Length; i++) {
                dr = dt.NewRow();
                for (int j = 0; j < dt.Columns.Count; j++) {
                    // Only columns whose type name is "datetime" get special handling; all other
                    // values are assigned unchanged.
                    switch (dt.Columns[j].DataType.Name.ToLower()) {
                        case "datetime":
                            // Values that IsDate rejects become DBNull instead of being assigned
                            // to the DateTime column.
                            if (!LsAgDataReader20.IsDate(rs.Item[i].Value[j])) {
                                dr[j] = System.DBNull.Value;
                            }
                            else {
                                dr[j] = rs.Item[i].Value[j];

                            }
                            break;
                        default:
                            dr[j] = rs.Item[i].Value[j];
                            break;
                    }
                }
                dt.Rows.Add(dr);
            }
            return dt;

        }

        /// <summary>
        /// Asks the gateway for one field's details within a query and turns them into a DataColumn
        /// named by the field description, with its maximum length and mapped .NET type.
        /// </summary>
        public DataColumn QueryFieldDetailsGet(csDtoQueryItem Query, String CodePath) {

            Agora.Engine.csDtoQueryFeedBackList mQryFb = null;
            Agora.Engine.csDtoFieldItem DTO = null;            
            String error = "";

            try {
                if (this.mInternalConnection == null) {
                    throw new System.Exception("No datasource connection exists");
                }

                this.mInternalConnection.Log("LsAgConnection: Fetching field details");

                // Uses the same state pattern as QueryExecute: Fetching during the call, Open only
                // after feedback comes back empty.
                mInternalConnection.State = ConnectionState.Fetching;

                mQryFb = this.mAgora.Fenteno.Query.FieldDetailsGet(Query, CodePath, ref DTO);
                
                if (mQryFb.Item != null) {
                    for (int i = 0; (i < mQryFb.Item.Length); i = (i + 1))
                    {
                        // Session-level categories mark the connection Broken; every message is
                        // added to the exception text.
                        if (mQryFb.Item[i].Category == LS_QUERY_FEEDBACK_CATEGORY.ERROR_USER_NOT_LOGGED_ON || mQryFb.Item[i].Category == LS_QUERY_FEEDBACK_CATEGORY.IS_ERR_SYSTEM || mQryFb.Item[i].Category == LS_QUERY_FEEDBACK_CATEGORY.ERROR_CONNECTION_FAILED) {
                            mInternalConnection.State = ConnectionState.Broken;
                        }
                        error = error + mQryFb.Item[i].UserMessage + ":" + mQryFb.Item[i].DeveloperMessage + '\n';
                    }
                    throw new Exception(error);
                }

                mInternalConnection.State = System.Data.ConnectionState.Open;
                
                


                System.Data.DataColumn dc = new System.Data.DataColumn();

                dc.ColumnName = DTO.Description;
                dc.MaxLength = DTO.Attributes.MaxLength;
                // Uses the same type mapping as the schema table, so this column's type matches
                // the type PopulateSchemaFromAlchemy gives the same field.
                dc.DataType = ConvertAgoraTypeToSystemType(DTO.DataType);

                return dc;

            }
            catch (Exception ex) {
                // The error is logged and rethrown unchanged.
                this.mInternalConnection.Log("LsAgConnection: Field Details Exception: " + ex.Message);
                throw ex;
            }
            
        }

        /// <summary>
        /// Maps gateway field types to .NET types. Currency maps to Decimal; date, time and
        /// datetime map to DateTime; timestamp and int64 map to Int64. The literal 0.00 is a
        /// double, so single maps to Double. Integer maps to Int16, long to Int32 and percent to
        /// Single. String, large varchar and any other value map to String.
        /// </summary>
        private Type ConvertAgoraTypeToSystemType(csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE Type) {

            // The switch compares the enum's integer values.
            switch ((int)Type) {
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_CURRENCY:
                    return new decimal().GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE:
                    return new DateTime().GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME:
                    return new DateTime().GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_TIMESTAMP:
                    return new Int64().GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_SINGLE:
                    return 0.00.GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_INTEGER:
                    return new short().GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_LONG:
                    return new int().GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_PERCENT:
                    return new float().GetType();

                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME:
                    return new DateTime().GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_INT64:
                    return new Int64().GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LARGE_VARCHAR:
                    return (' ').ToString().GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_STRING:
                    return (' ').ToString().GetType();
                case (int)csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE:
                    return new double().GetType();
                default:
                    return (' ').ToString().GetType();

            }
        }
        /// <summary>
        /// Builds a table shaped like a data reader schema table, with one row per recordset column
        /// in recordset order. Copy2Table later reads its ColumnName and DataType to build the data
        /// table.
        /// </summary>
        internal object PopulateSchemaFromAlchemy(Agora.Engine.csDtoRecordSet rs) {

            DataColumn myDataColumn;
            Type t = Type.GetType("System.String");
            
            myDataColumn = new System.Data.DataColumn("ColumnName", t);
            System.Data.DataTable tb = new System.Data.DataTable("Schema");
            System.Data.DataRow r = null;
            Agora.Engine.csDtoRecordSetColumnItem c = null;

            tb.Columns.Add(myDataColumn);							//ColumnName
            tb.Columns.Add(new System.Data.DataColumn("ColumnOrdinal", Type.GetType("System.Int32")));		//ColumnOrdinal
            tb.Columns.Add(new System.Data.DataColumn("ColumnSize", Type.GetType("System.Int32")));			//	ColumnSize
            tb.Columns.Add(new System.Data.DataColumn("NumericPrecision", Type.GetType("System.Int32")));	//	NumericPrecision
            tb.Columns.Add(new System.Data.DataColumn("NumericScale", Type.GetType("System.Int32")));		//	NumericScale
            tb.Columns.Add(new System.Data.DataColumn("IsUnique", Type.GetType("System.Boolean")));			//	IsUnique
            tb.Columns.Add(new System.Data.DataColumn("IsKey", Type.GetType("System.Boolean")));			//	IsKey
            tb.Columns.Add(new System.Data.DataColumn("BaseServerName", Type.GetType("System.String")));	//	BaseServerName
            tb.Columns.Add(new System.Data.DataColumn("BaseCatalogName", Type.GetType("System.String")));	//	BaseCatalogName
            tb.Columns.Add(new System.Data.DataColumn("BaseColumnName", Type.GetType("System.String")));	//	BaseColumnName
            tb.Columns.Add(new System.Data.DataColumn("BaseSchemaName", Type.GetType("System.String")));	//	BaseSchemaName
            tb.Columns.Add(new System.Data.DataColumn("BaseTableName", Type.GetType("System.String")));		//	BaseTableName
            tb.Columns.Add(new System.Data.DataColumn("DataType", Type.GetType("System.Type")));			//	DataType
            tb.Columns.Add(new System.Data.DataColumn("AllowDBNull", Type.GetType("System.Boolean")));		//	AllowDBNull
            tb.Columns.Add(new System.Data.DataColumn("ProviderType", Type.GetType("System.String")));		//	ProviderType
            tb.Columns.Add(new System.Data.DataColumn("IsAliased", Type.GetType("System.Boolean")));		//	IsAliased
            tb.Columns.Add(new System.Data.DataColumn("IsExpression", Type.GetType("System.Boolean")));		//	IsExpression
            tb.Columns.Add(new System.Data.DataColumn("IsIdentity", Type.GetType("System.Boolean")));		//	IsIdentity
            tb.Columns.Add(new System.Data.DataColumn("IsAutoIncrement", Type.GetType("System.Boolean")));	//	IsAutoIncrement
            tb.Columns.Add(new System.Data.DataColumn("IsRowVersion", Type.GetType("System.Boolean")));		//	IsRowVersion
            tb.Columns.Add(new System.Data.DataColumn("IsHidden", Type.GetType("System.Boolean")));			//	IsHidden
            tb.Columns.Add(new System.Data.DataColumn("IsLong", Type.GetType("System.Boolean")));			//	IsLong
            tb.Columns.Add(new System.Data.DataColumn("IsReadOnly", Type.GetType("System.Boolean")));		//	IsReadOnly
            tb.Columns.Add(new System.Data.DataColumn("ProviderSpecifiedDataType", Type.GetType("System.Boolean")));    //	ProviderSpecifiedType
            tb.Columns.Add(new System.Data.DataColumn("DataTypeName", Type.GetType("System.Boolean")));		//	DataTypeName

            
            String s;
            List<string> colNames = new List<string>();
            // colNames collects every name given so far, so each later column is checked against
            // all earlier ones.
            for (int i = 0; i < rs.ColumnCount; i++) {
                c = rs.Columns.Item[i];

                // The column is named by its description with path, or by its code path when that
                // description is empty.
                if (c.DescriptionWithPath.Length == 0) {
                    s = c.CodePath;
                }
                else {
                    s = c.DescriptionWithPath;
                }

                // A repeated name first becomes description_codepath, then gets _1, _2 and so on.
                // Two columns named "Name" with paths "A/NAME" and "B/NAME" give "Name" and
                // "Name_B/NAME". After 256 failed suffixes the build throws.
                if (colNames.Contains(s)) {
                    s = c.DescriptionWithPath + "_" + c.CodePath;      

                    String startCol = s;

                    int tryMax = 256;
                    int counter=0;

                    while (colNames.Contains(s)) {
                        counter++;
                        if (counter > tryMax) {
                            throw new Exception("Unable to create unique column name");
                        }
                        s = startCol + "_" + counter.ToString();
                    }

                }

                colNames.Add(s);

                r = tb.NewRow();
                r["ColumnName"] = s;						//	ColumnName
                r["ColumnOrdinal"] =  i; 				//	ColumnOrdinal
                // String columns report one more than their length, so a 10-character string field
                // has a ColumnSize of 11; other types report their length unchanged.
                if (c.DataType == csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_STRING) {
                    r["ColumnSize"] = c.Length + 1; 
                }
                else {
                    r["ColumnSize"] = c.Length;	 			//	ColumnSize
                }
                r["NumericPrecision"] = 0;			//	NumericPrecision
                r["NumericScale"] = 0;				//	NumericScale
                r["DataType"] = this.ConvertAgoraTypeToSystemType(c.DataType);			//	DataType
                r["ProviderType"] = c.DataType.ToString();				//	ProviderType
                r["IsLong"] = false;				//	IsLong
                r["AllowDBNull"] = true;			//	AllowDBNull
                r["IsReadOnly"] = true;				//	IsReadOnly
                r["IsRowVersion"] = false;			//	IsRowVersion
                r["IsUnique"] = false;				//	IsUnique
                r["IsAliased"] = false;				//	IsAliased
                r["IsExpression"] = false;			//	IsExpression
                r["IsIdentity"] = false;			//	IsIdentity
                r["IsAutoIncrement"] = false;		//	IsAutoIncrement
                r["IsRowVersion"] = false;			//	IsRowVersion
                r["IsHidden"] = false;				//	IsHidden
                r["IsKey"] = false;					//	IsKey
                r["IsAutoIncrement"] = false;		//	IsAutoIncrement
                r["BaseSchemaName"] = "";			//	BaseSchemaName
                // The catalog is the recordset's product code for every column.
                r["BaseCatalogName"] = rs.ProductCode;	//	BaseCatalogName

                // The table name is the second segment of the code path: "A/TBL/FLD" gives "TBL"
                // and "/TBL" gives "TBL"; a path without "/" gives an empty name.
                if (c.CodePath.Contains("/")) {
                    r["BaseTableName"] = c.CodePath.Split('/')[1];
                }
                else {
                    r["BaseTableName"] = "";
                }
                r["BaseColumnName"] = c.CodePath;
                
                tb.Rows.Add(r);
            }
            {
                // Returned as object, so callers must cast it back to DataTable.
                return tb;
            }
        }
    }
}
