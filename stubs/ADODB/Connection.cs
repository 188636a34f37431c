// Stand-in for the ADODB COM library's Connection: opens the connection string through
// System.Data.Odbc (e.g. the MariaDB ODBC driver), executes statements and keeps one
// transaction at a time, as the program's callers use it.
using System;
using System.Data;
using System.Data.Odbc;
using System.Runtime.InteropServices;

namespace ADODB
{
    [ComImport, Guid("00000550-0000-0010-8000-00AA006D2EA4"), CoClass(typeof(ConnectionClass))]
    public interface Connection
    {
        string ConnectionString { get; set; }
        int ConnectionTimeout { get; set; }
        int CommandTimeout { get; set; }
        int State { get; }
        void Open(string ConnectionString = "", string UserID = "", string Password = "", int Options = -1);
        void Close();
        Recordset Execute(string CommandText, object RecordsAffected = null, int Options = -1);
        int BeginTrans();
        void CommitTrans();
        void RollbackTrans();
    }

    public class ConnectionClass : Connection
    {
        private OdbcConnection _Connection;
        private OdbcTransaction _Transaction;
        private string _ConnectionString = "";

        public string ConnectionString
        {
            get { return _ConnectionString; }
            set { _ConnectionString = value ?? ""; }
        }

        public int ConnectionTimeout { get; set; } = 15;

        public int CommandTimeout { get; set; } = 30;

        public int State
        {
            get { return _Connection != null && _Connection.State == System.Data.ConnectionState.Open ? (int)ObjectStateEnum.adStateOpen : (int)ObjectStateEnum.adStateClosed; }
        }

        /// <summary>
        /// Keys that only an OLE DB provider reads (Provider, Application Name) are left out of the
        /// ODBC connection string; a user and password given here are added to it.
        /// </summary>
        public void Open(string ConnectionString = "", string UserID = "", string Password = "", int Options = -1)
        {
            if (!string.IsNullOrEmpty(ConnectionString)) _ConnectionString = ConnectionString;
            var Builder = new OdbcConnectionStringBuilder();
            foreach (string Part in _ConnectionString.Split(';'))
            {
                int At = Part.IndexOf('=');
                if (At <= 0) continue;
                string Key = Part.Substring(0, At).Trim();
                string Value = Part.Substring(At + 1).Trim();
                switch (Key.ToUpperInvariant())
                {
                    // Provider is dropped here and the ODBC driver named in the rest of the string
                    // is used. Real ADO uses Provider to choose the OLE DB provider.
                    case "PROVIDER":
                    case "APPLICATION NAME":
                        continue;
                    case "CONNECTION TIMEOUT":
                        int Seconds;
                        if (int.TryParse(Value, out Seconds)) ConnectionTimeout = Seconds;
                        continue;
                }
                Builder[Key] = Value;
            }
            if (!string.IsNullOrEmpty(UserID)) Builder["UID"] = UserID;
            if (!string.IsNullOrEmpty(Password)) Builder["PWD"] = Password;
            _Connection = new OdbcConnection(Builder.ConnectionString);
            _Connection.ConnectionTimeout = ConnectionTimeout;
            _Connection.Open();
        }

        public void Close()
        {
            if (_Transaction != null) { _Transaction.Dispose(); _Transaction = null; }
            if (_Connection != null) { _Connection.Close(); _Connection = null; }
        }

        /// <summary>
        /// A statement that returns rows gives an open Recordset; any other gives Nothing.
        /// </summary>
        public Recordset Execute(string CommandText, object RecordsAffected = null, int Options = -1)
        {
            // RecordsAffected is ignored and never filled here, unlike ADO, which returns the
            // affected count through it.
            if ((Options & (int)ExecuteOptionEnum.adExecuteNoRecords) != 0 && Options != -1)
            {
                using (var Command = CreateCommand(CommandText)) Command.ExecuteNonQuery();
                return null;
            }
            var Result = new RecordsetClass();
            Result.Open(CommandText, this);
            if (Result.HasColumns) return Result;
            // Real ADO returns a closed Recordset here unless adExecuteNoRecords was given; this
            // stub returns null.
            Result.Close();
            return null;
        }

        public int BeginTrans()
        {
            // Only one transaction is allowed, and the result is always 1. Real ADO returns the
            // nesting level, and whether nesting works depends on the provider.
            if (_Transaction != null) throw new InvalidOperationException("A transaction is already open on this connection.");
            _Transaction = OpenConnection().BeginTransaction();
            return 1;
        }

        public void CommitTrans()
        {
            if (_Transaction == null) throw new InvalidOperationException("No transaction is open on this connection.");
            _Transaction.Commit();
            _Transaction = null;
        }

        public void RollbackTrans()
        {
            if (_Transaction == null) throw new InvalidOperationException("No transaction is open on this connection.");
            _Transaction.Rollback();
            _Transaction = null;
        }

        internal OdbcConnection OpenConnection()
        {
            if (_Connection == null) throw new InvalidOperationException("The connection is not open.");
            return _Connection;
        }

        internal OdbcCommand CreateCommand(string CommandText)
        {
            var Command = OpenConnection().CreateCommand();
            Command.CommandText = CommandText;
            Command.CommandTimeout = CommandTimeout;
            Command.Transaction = _Transaction;
            return Command;
        }
    }
}
