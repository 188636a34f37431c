using System;
using System.Collections.Generic;
using Agora.Athena.Connections;
using Agora.Athena.Perf;

namespace Agora.Athena.Functions.SQS {
    /// <summary>
    /// Encapsulates the results from an SQLink query,
    /// Can be either a success or failure.
    /// </summary>
    public class AthenaFormulaSQSLinkQueryResult {

        /// <summary>
        /// A result is either a success with a value and type or a failure with a message; the
        /// constructor chosen decides which.
        /// </summary>
        private bool _wasSuccessful = false;
        private string _errorMessage;
        private object _value;
        private Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE _valueType;

        /// <summary>
        /// Initalizes a Failed Result
        /// </summary>
        /// <param name="ErrorMessage"></param>
        public AthenaFormulaSQSLinkQueryResult(string ErrorMessage) {
            // A failed result leaves the value null and the value type at its default.
            this._wasSuccessful = false;
            this._errorMessage = ErrorMessage;
        }

        /// <summary>
        /// Initalizes a Successful Result
        /// </summary>
        /// <param name="value">
        /// Value
        /// </param>
        /// <param name="valueType">
        /// Data Type
        /// </param>
        public AthenaFormulaSQSLinkQueryResult(object value, Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE valueType) {
            this._wasSuccessful = true;
            this._value = value;
            this._valueType = valueType;
        }

        /// <summary>
        /// Gets the datatype of this value
        /// </summary>
        public Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE ValueType {
            get { return _valueType; }            
        }

        /// <summary>
        /// Returns if the result was sucessful
        /// </summary>
        public bool WasSuccessful {
            get { return _wasSuccessful; }
        }

        /// <summary>
        /// Returns the result of this query
        /// </summary>
        public object Value {
            get { return _value;}
        }

        /// <summary>
        /// If the result isn't sucessful this gets the associated error message with the failure
        /// </summary>
        public String ErrorMessage {
            get { return _errorMessage; }
        }



    }

    /// <summary>
    /// Merges the queries added during one calculation into batched statements, runs them in one
    /// server call, and caches each result or error by key.
    /// </summary>
    public class AthenaFunctionSQSCache {

        private int UIDCounter = 0;
        private string _userName = "";
        private string _password = "";
        private Dictionary<string, string> _sqsQuerys = new Dictionary<string, string>();
        private Dictionary<string, AthenaFormulaSQSLinkQueryResult> _sqsResults = new Dictionary<string, AthenaFormulaSQSLinkQueryResult>();
        private Dictionary<string, int> _outputCounts = new Dictionary<string, int>();
        public AthenaFunctionSQSCache(string userName, string password) {
            this._password = password;
            this._userName = userName;            
        }

        // /////////////////////////////////////////////////////////////////////////////////
        public string AddQuery(String sqsQuery) {
            // Keys are K_1, K_2 and so on, unique within this cache instance.
            UIDCounter++;
            String key = "K_" + UIDCounter;

            String rawUDO = sqsQuery;
            // The query must contain "from" and "select", matched without regard to case;
            // otherwise IndexOf returns -1 and Substring or Remove throws.
            String from = rawUDO.Substring(rawUDO.ToLower().IndexOf("from")).Trim();
            rawUDO = rawUDO.Remove(rawUDO.ToLower().IndexOf("from"));
            // The 6 skips the length of "select", leaving the column list between select and from.
            String protoType = rawUDO.Substring(rawUDO.ToLower().IndexOf("select") + 6).Trim();
            rawUDO = rawUDO.Remove(rawUDO.ToLower().IndexOf("select"));
            String strOpb = "";
            // A column list starting with # takes the <UDO>...</UDO> block before select, which is
            // prepended when the query is merged.
            if (protoType.StartsWith("#")) {
                strOpb = rawUDO.Substring(rawUDO.IndexOf("<UDO>"), rawUDO.IndexOf("</UDO>") + 6 - rawUDO.IndexOf("<UDO>"));
            }
            foreach (KeyValuePair<string, string> en in _sqsQuerys) {
                // A pending query is matched when it ends with the same from clause, allowing one
                // extra trailing character.
                if (en.Value.IndexOf(from) + from.Length + 1 == en.Value.Length) {
                    // The new column is appended to the matched query's select list, so both share
                    // one statement.
                    string s = strOpb + en.Value.Substring(0, en.Value.ToLower().IndexOf("from")) + "," + protoType + " " + en.Value.Substring(en.Value.ToLower().IndexOf("from"));
                    _sqsQuerys[en.Key] = s;
                    _outputCounts[en.Key]++;
                    // A merged column gets the existing key plus its 1-based position; for
                    // example, a third column on K_1 returns K_1_3, matching the keys Execute
                    // stores for extra columns.
                    return en.Key + "_" + _outputCounts[en.Key];
                }
            }
            _sqsQuerys.Add(key, sqsQuery);
            _outputCounts.Add(key, 1);
            return key;
        }

        /// <summary>
        /// Gets the result for the specified query key
        /// </summary>
        /// <param name="key">
        /// The query key
        /// </param>
        /// <returns>
        /// The query result
        /// </returns>
        public AthenaFormulaSQSLinkQueryResult GetResult(string key) {
            // Asking for any result first runs every pending query, so a whole calculation's
            // queries go out in one batch.
            if (_sqsQuerys.Count > 0) {
                Execute();
            }
            try {
                // An unknown key becomes a failed result that carries the lookup error message
                // rather than an exception.
                return _sqsResults[key];
            } catch (Exception e) {
                return new AthenaFormulaSQSLinkQueryResult(e.Message);
            }
        }

        /// <summary>
        /// Pending queries and finished results both count, so a key stays known after Execute
        /// clears the pending queries.
        /// </summary>
        public bool HasQuery(string key) {
            if (_sqsQuerys.ContainsKey(key)) {
                return true;
            }
            if (_sqsResults.ContainsKey(key)) {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Makes the database calls for this cache and links the results to the cache-keys
        /// </summary>
        public void Execute() {

            // With nothing pending, Execute does not check out a connection from the manager.
            if (_sqsQuerys.Count == 0) {
                //No Results - so exit
                return;
            }
            Console.WriteLine("Executing " + _sqsQuerys.Count + " Querys");

            // get connection from cache
            AthenaAgoraEngineConnection SnapConn = AthenaConnectionManager.Instance.GetEngineConnection(_userName);                        

            // Start the internal execution to banish the 'from' clause to it's own scope
            InternalExecute(SnapConn, 0);

            // Releases the connection from cache
            AthenaConnectionManager.Instance.ReturnEngineConnection(SnapConn);            
        }

        /// <summary>
        /// since we need to check connections to re-connect and re-logon we must use an internal function to do the job
        /// </summary>
        /// <param name="SnapConn">
        /// AthenaAgoraEngineConnection
        /// </param>
        /// <param name="count">
        /// The Number of Times this project has been called, may not be called more then 1
        /// </param>
        private void InternalExecute(AthenaAgoraEngineConnection SnapConn, int count) {

            // Counted once per attempt, so a reconnect retry counts as a second request.
            AthenaPerformance.Increment(AthenaPerformance.PMonCategoryName, AthenaPerformance.PMonName_SQSRequest);

            try {
                if (!SnapConn.Connect()) {
                    string error = SnapConn.ConnectionError;
                    // The connection is given back before throwing, and Execute gives it back
                    // again after InternalExecute returns.
                    AthenaConnectionManager.Instance.ReturnEngineConnection(SnapConn);
                    throw new Exception(error);
                }
                if (!SnapConn.Logon(this._userName, this._password)) {
                    string error = SnapConn.LogonError + " - " + SnapConn.LogonDevError;
                    AthenaConnectionManager.Instance.ReturnEngineConnection(SnapConn);
                    throw new Exception(error);
                }

                Engine.csDtoQuerySqlList sqsList = new Engine.csDtoQuerySqlList();
                sqsList.AbortOnErrors = false;
                foreach (KeyValuePair<string, string> en in _sqsQuerys) {
                    // {Cm} in a stored query stands for a comma and is expanded only here, after
                    // the merge step has joined columns with real commas.
                    sqsList.Add(en.Value.Replace("{Cm}", ","));
                }
                Engine.csDtoRecordSetList recordSetList = SnapConn.Engine.Fenteno.Query.ExecuteSQLBatch(ref sqsList);

                // A null batch result is retried once, with the connected and logged-on state
                // reset so the retry reconnects; a second null is treated as an error.
                if (recordSetList == null) {
                    // This is the first time failing - attempt reconnect then continue
                    if (count >= 1) {
                        throw new Exception("Failed To Execute SQS Query - Please Check Server For Connectivity");
                    } else { // Reconnect recurse
                        SnapConn.Connected = false;
                        SnapConn.LoggedOnUser = "";
                        this.InternalExecute(SnapConn, count + 1);
                        return;
                    }
                }
                AthenaPerformance.Increment(AthenaPerformance.PMonCategoryName, AthenaPerformance.PMonName_SQSSuccessfulQueries);

                int i=0;

                // Go though SQS cache i.e the results, and insert the results in the serverside cache
                foreach (KeyValuePair<string, string> en in _sqsQuerys) {
                    // Record sets are matched to keys by position, which relies on the dictionary
                    // enumerating in the same order as when the batch was built.
                    if (recordSetList.Item[i] == null) {
                        _sqsResults.Add(en.Key, new AthenaFormulaSQSLinkQueryResult(recordSetList.Feedback[i].Item[0].UserMessage + " - " + recordSetList.Feedback[i].Item[0].DeveloperMessage));
                    } else {
                        for (int j = 0; j < recordSetList.Item[i].ColumnCount; j++) {
                            // Column 1 keeps the bare key and later columns get _2, _3 and so on;
                            // for example, three columns on K_1 give K_1, K_1_2 and K_1_3. Only
                            // the first row is read; a record set without rows gives null.
                            _sqsResults.Add(en.Key + ((recordSetList.Item[i].ColumnCount > 1 && j != 0) ? "_" + (j + 1) : ""), new AthenaFormulaSQSLinkQueryResult(recordSetList.Item[i].Item == null ? null : recordSetList.Item[i].Item[0].Value[j], recordSetList.Item[i].Columns.Item[j].DataType));
                        }
                    }
                    i++;
                }
            } catch (Exception e) {
                // On failure every pending key receives the same error, also a key that already
                // holds a result.
                foreach (KeyValuePair<string, string> en in _sqsQuerys) {
                    _sqsResults[en.Key] = new AthenaFormulaSQSLinkQueryResult(e.Message);
                }
                AthenaPerformance.Increment(AthenaPerformance.PMonCategoryName, AthenaPerformance.PMonName_SQSFailedQueries);
            } finally {
                Console.WriteLine("Done");
                // Pending queries are cleared on success and on failure, so the same batch is
                // never executed twice.
                _sqsQuerys.Clear();
            }
        }
    }
}
