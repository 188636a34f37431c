using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Reflection;

using Agora.Engine;


namespace Agora.DataProvider.V20
{
    /// <summary>
    /// Text-only command for the query engine. Named parameters are substituted into the SQL text
    /// before it is sent, and schema-only runs are prefixed with a test-mode statement.
    /// </summary>
    public class LsAgCommand20 : DbCommand
    {

        public LsAgCommand20()
            : base()
        {


        }

        public LsAgCommand20(LsAgConnection20 pConnection)
        {
            mConnection = pConnection;
        }

        public LsAgCommand20(string pCommandText)
            : this()
        {
            mCommandText = pCommandText;
        }

        public LsAgCommand20(string pCommandText, LsAgConnection20 pConnection)
            : this()
        {
            mCommandText = pCommandText;
            mConnection = pConnection;
        }

        public LsAgCommand20(string pCommandText, LsAgConnection20 pConnection, LsAgTransaction20 pTransaction)
            : this()
        {
            mCommandText = pCommandText;
            mConnection = pConnection;
            mTransaction = pTransaction;
        }


        /// <summary>
        /// Connection object;
        /// </summary>
        internal LsAgConnection20 mConnection;

        private LsAgTransaction20 mTransaction;

        public override void Cancel()
        {
        }

        private string mCommandText = "";		//holds formatted SQL having @Parm and delimited by semi colon

        private LsAgParameterCollection20 mParameters = new LsAgParameterCollection20();

        public override string CommandText
        {
            get
            {
                return mCommandText;
            }
            set
            {
                _isAnalysisServices = false;
                // Only the simple name before the first comma of the calling assembly's full name
                // is compared. The analysis-tool rewrite applies only when the setter is called
                // from those assemblies. A caller name without a comma would make Substring throw.
                if (System.Reflection.Assembly.GetCallingAssembly().FullName.Substring(0, System.Reflection.Assembly.GetCallingAssembly().FullName.IndexOf(',')).StartsWith("Microsoft.DataWarehouse") ||
                    System.Reflection.Assembly.GetCallingAssembly().FullName.Substring(0, System.Reflection.Assembly.GetCallingAssembly().FullName.IndexOf(',')).StartsWith("Microsoft.AnalysisServices") ||
                    System.Reflection.Assembly.GetCallingAssembly().FullName.StartsWith("msmgdsrv"))
                {
                    // If parsing or conversion fails, the text is stored unchanged and the command
                    // stays marked as not an analysis query.
                    try
                    {
                        AlriVikqlSyntax fenteno = new AlriVikqlSyntax();
                        fenteno.sqlCmd = value;
                        fenteno.parseCommand();
                        fenteno.convertStatement(this);
                        // The rewritten sub-select replaces the caller's text, so CommandText
                        // returns different SQL from what was assigned.
                        value = fenteno.subSelectCmd;

                        // The parent column list is only kept when conversion succeeds. It is used
                        // later to decide whether a grand-total row is added.
                        selectParentColumns = fenteno.columnList;
                        _isAnalysisServices = true;
                    }
                    catch (Exception)
                    {
                    }
                }
                mCommandText = value;
            }
        }

        public override int CommandTimeout
        {
            get
            {
                return 0;
            }
            set
            {
            }
        }

        private CommandType mCommandType = CommandType.Text;

        public override System.Data.CommandType CommandType
        {
            get
            {
                return mCommandType;
            }
            set
            {
                // Calls from the diagnostics assembly may set any type except TableDirect. All
                // other callers may set only Text.
                if (System.Reflection.Assembly.GetCallingAssembly().FullName.Substring(0, System.Reflection.Assembly.GetCallingAssembly().FullName.IndexOf(',')) == "Microsoft.ReportingServices.Diagnostics")
                {
                    if (value == System.Data.CommandType.TableDirect)
                    {
                        throw new NotSupportedException("Only Text Command type is supported");
                    }
                    else
                    {
                        mCommandType = value;
                    }
                }
                else
                {
                    if (value != CommandType.Text)
                    {
                        throw new NotSupportedException("Only Text Command type is supported");
                    }
                    mCommandType = value;
                }
            }
        }

        protected override DbParameter CreateDbParameter()
        {
            return new LsAgParameter20();
        }

        protected override DbConnection DbConnection
        {
            get
            {
                return mConnection;
            }
            set
            {
                // Changing to a different connection clears the transaction, because a transaction
                // belongs to one connection. Setting the same connection again keeps it.
                if (mConnection != value)
                {
                    Transaction = null;
                }
                mConnection = (LsAgConnection20)value;
            }
        }

        protected override DbParameterCollection DbParameterCollection
        {
            get
            {
                return mParameters;
            }
        }

        protected override DbTransaction DbTransaction
        {
            get
            {
                return mTransaction;
            }
            set
            {
                mTransaction = (LsAgTransaction20)value;
            }
        }

        private bool designTimeVisible = true;		//Almost meaningless in web services environment

        public override bool DesignTimeVisible
        {
            get
            {
                return designTimeVisible;
            }
            set
            {
                designTimeVisible = value;
            }
        }

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior)
        {
            LsAgDataReader20 dr = null;
            csDtoRecordSet result = null;
            try
            {
                string query = mCommandText;

                // This control statement is matched case-insensitively but exactly, with no
                // surrounding whitespace. It empties the pool and returns a null reader, so
                // callers must allow for null.
                if (query.ToUpper().Equals("SET COMMAND CLEAR_CONNECTION_POOL"))
                {
                    mConnection.shutdownPool();
                    return null;
                }


                // Substitution runs on a copy. mCommandText keeps the @names, so the command can
                // be run again with new values.
                if (Parameters.Count > 0)
                {
                    query = SubstituteParms(query);
                }

                // Schema-only runs send the test-mode statement on its own line ahead of the query
                // and still go through the normal reader path.
                if ((behavior & CommandBehavior.SchemaOnly) == CommandBehavior.SchemaOnly)
                {
                    result = mConnection.QueryExecute("SET TESTMODE ON " + '\n' + query);
                }
                else
                {
                    result = mConnection.QueryExecute(query);
                }

                // Add in a dummy record at the end for possible ##GRANDTOTAL for Analysis Services
                //  A record of all nulls is a characteristic of SSAS grand total
                if (_isAnalysisServices && mCommandText.Contains("DISTINCT") && selectParentColumns != null && 
                    selectParentColumns.Count >= 1)
                {
                    bool hasBlankRow = false;
                    // An empty result never has a blank row, so it always gains the added row.
                    for (int i = 0; i < result.Item.Length; i++)
                    {
                        //Care about the first field only...
                        if (result.Item[i].Value[0] == null || 
                            result.Item[i].Value[0].ToString() == "")
                        {
                            hasBlankRow = true;
                            break;
                        }
                    }

                    if(!hasBlankRow)
                    {
                        csDtoRecordSetItem lastItem = result.Add();
                        lastItem.Category = csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_NORMAL;
                        // The row is sized to ColumnCount. Numeric and boolean columns get 0, text
                        // columns get "", and dates and the other listed types get null. Unlisted
                        // types also stay null, because a new object array starts with all nulls.
                        lastItem.Value = new Object[result.ColumnCount];
                        for (int j = 0; j < result.ColumnCount; j++)
                        {
                            switch (result.Columns.Item[j].DataType)
                            {
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER:
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_LONG:
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_DECIMAL:
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE:
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE:
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.Boolean:
                                    lastItem.Value[j] = 0;
                                    break;
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING:
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LARGE_VARCHAR:
                                    lastItem.Value[j] = "";
                                    break;
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE:
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME:
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_ALCHEMY_FIELD_VARTYPE_TIMESTAMP:
                                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LS_DATATYPE_INT64:
                                    lastItem.Value[j] = null;
                                    break;
                            }
                        }
                    }
                }

                dr = new LsAgDataReader20(result, (DataTable)mConnection.PopulateSchemaFromAlchemy(result), this);
                return dr;
            }
            catch (Exception ex)
            {
                // Rethrowing with "throw ex" resets the stack trace to this method.
                throw ex;
            }
        }

        public override int ExecuteNonQuery()
        {
            throw new NotImplementedException("ExecuteNonQuery not supported by Vision");
        }

        public override object ExecuteScalar()
        {
            // Moves to the first row before reading column 0.
            LsAgDataReader20 dr = (LsAgDataReader20)ExecuteDbDataReader(System.Data.CommandBehavior.Default);
            if (dr.HasRows)
            {
                dr.Read();
                return dr[0];
            }
            else
            {
                return null;
            }
        }

        public override void Prepare()
        {
            throw new NotSupportedException("Prepare not supported by Vision");
        }

        private UpdateRowSource mUpdatedRowSource;

        public override UpdateRowSource UpdatedRowSource
        {
            get
            {
                return mUpdatedRowSource;
            }
            set
            {
                mUpdatedRowSource = value;
            }
        }

        /// <summary>
        /// Fetches a further page of an earlier result by its handle, through the owning
        /// connection.
        /// </summary>
        internal csDtoRecordSet NextPage(string Handle, int Page)
        {
            return mConnection.FetchPage(Handle, Page);
        }

        /// <summary>
        /// Replace references to @Parameters in the CommandText with their value
        /// eg: "@Move" becomes "1", or "'Barney'"
        /// </summary>
        /// <param name="cmd">the command text</param>
        /// <returns></returns>
        private string SubstituteParms(string cmd)
        {
            string param = "@";
            LsAgParameter20[] parms;
            string ret = cmd;

            parms = BubbleSort();

            // One pass over the text, longest names first. For example, with @IdX and @Id, @IdX is
            // replaced whole before @Id can match its first three characters. A value whose
            // formatted text contains another @name is put in as it is.
            Dictionary<string, string> values = new Dictionary<string, string>();
            List<string> names = new List<string>();
            foreach (LsAgParameter20 p in parms)
            {
                if (values.ContainsKey(param + p.ParameterName)) continue;
                values[param + p.ParameterName] = p.FormattedValue();
                names.Add(System.Text.RegularExpressions.Regex.Escape(param + p.ParameterName));
            }
            if (names.Count > 0)
                ret = System.Text.RegularExpressions.Regex.Replace(ret, string.Join("|", names.ToArray()), m => values[m.Value]);

            return ret;
        }


        /// <summary>
        /// Sorts the Parameter Collection so that parameters with longer names appear
        /// before those with shorter names.  This avoids the possibility that shorter 
        /// parameters will be substituted first, corrupting longer names.  In the event
        /// of similar length parms, this sort is not deterministic.  If this sort is 
        /// changed it is important to leave it non-deterministic, to prevent the soution
        /// of a single parameter from creating a dependency on a particular order.
        /// </summary>
        /// <returns>Sorted array of Ag-Parameters</returns>
        private LsAgParameter20[] BubbleSort()
        {
            int i = 0;
            bool swap = false;

            LsAgParameter20[] parms = new LsAgParameter20[Parameters.Count];
            foreach (LsAgParameter20 p in Parameters)
            {
                parms[i++] = p;
            }

            // The swap flag means "sorted". It starts false so the loop runs once, and it is set
            // back to false whenever a pass moves an entry. Passes repeat until one pass makes no
            // swap. Equal lengths are never swapped. Zero or one parameter needs no pass.
            while (!swap)
            {
                swap = true;
                i = 0;
                while (i < parms.Length - 1)
                {
                    if (parms[i].ParameterName.Length < parms[i + 1].ParameterName.Length)
                    {	//swap entries
                        Swap(ref parms[i], ref parms[i + 1]);
                        swap = false;
                    }
                    i++;
                }
            }
            return parms;
        }

        /// <summary>
        /// Swaps two positions in the array
        /// </summary>
        /// <param name="a">LsAg_parameter</param>
        /// <param name="b">LsAg_Parameter</param>
        private void Swap(ref LsAgParameter20 a, ref LsAgParameter20 b)
        {
            LsAgParameter20 c = b;
            b = a;
            a = c;
        }

        private bool _isAnalysisServices;   //for all analysis services/ pivot grid formulated queries

        //Used to express columns like ##GRANDTOTAL in Analysis Services Pivot Tables...
        // If these columns are not populated then the Aggregate column alias will not show
        // if null exists in a select column in one of the selected rows Vision SSAS Driver will populate this column.
        private List<string> selectParentColumns;

        /// <summary>
        /// Search the sql query for referrences to parameter names and substitute the value if 
        /// it has been submitted.
        /// </summary>
        /// <param name="sql"></param>
        /// <returns></returns>
        private string resolveParameters(string sql)
        {
            string parmIndicator = "@";
            System.Text.RegularExpressions.Regex expr = new System.Text.RegularExpressions.Regex(parmIndicator + @"\w*");
            System.Text.RegularExpressions.Match m = expr.Match(sql);

            while (m.Success)
            {
                string parmName = m.Value.Substring(1);
                int index = m.Index;

                try
                {
                    if (Parameters[parmName] == null) throw new Exception(); //represents either not in collection or collection null
                    string replaceWith = ((LsAgParameter20)Parameters[parmName]).FormattedValue();

                    //replace parm with value
                    sql = sql.Substring(0, index) + replaceWith + sql.Substring(index + parmName.Length + 1);
                    m = expr.Match(sql);

                }
                catch (Exception)
                {
                    throw new Exception(mConnection.oCulture.TransMes("@PARAMETER_MISS", parmName)); //sql is missing parameter ( {0} )
                }
            }
            return sql;

        }
    }
}
