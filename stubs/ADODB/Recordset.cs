// Stand-in for the ADODB COM library's Recordset: a client-side cursor over the rows that a
// statement returns through System.Data.Odbc, with changed values written back by Update.
using System;
using System.Collections;
using System.Data;
using System.Data.Odbc;
using System.Runtime.InteropServices;

namespace ADODB
{
    [ComImport, Guid("00000535-0000-0010-8000-00AA006D2EA4"), CoClass(typeof(RecordsetClass))]
    public interface Recordset
    {
        CursorLocationEnum CursorLocation { get; set; }
        int MaxRecords { get; set; }
        object ActiveConnection { get; set; }
        int State { get; }
        bool EOF { get; }
        bool BOF { get; }
        int RecordCount { get; }
        Fields Fields { get; }
        /// <summary>A field of the current row by name or position (the recordset's default member).</summary>
        Field this[object Index] { get; }
        void Open(object Source = null, object ActiveConnection = null, CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified, LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, int Options = -1);
        void MoveFirst();
        void MoveNext();
        void Update();
        void Close();
    }

    public class RecordsetClass : Recordset
    {
        private DataTable _Table;
        private OdbcDataAdapter _Adapter;
        private ConnectionClass _Connection;
        private int _Position;
        private object _ActiveConnection;

        /// <summary>
        /// Ignored in this stub, which always reads every row into memory when opened; in ADO,
        /// adUseServer keeps a server-side cursor.
        /// </summary>
        public CursorLocationEnum CursorLocation { get; set; } = CursorLocationEnum.adUseServer;

        public int MaxRecords { get; set; }

        public object ActiveConnection
        {
            get { return _ActiveConnection; }
            set { _ActiveConnection = value; }
        }

        public int State { get { return _Table == null ? (int)ObjectStateEnum.adStateClosed : (int)ObjectStateEnum.adStateOpen; } }

        internal bool HasColumns { get { return _Table != null && _Table.Columns.Count > 0; } }

        public bool EOF { get { return OpenTable().Rows.Count == 0 || _Position >= _Table.Rows.Count; } }

        public bool BOF { get { return OpenTable().Rows.Count == 0 || _Position < 0; } }

        /// <summary>
        /// Always the number of rows read in this stub; ADO gives -1 here for a forward-only
        /// cursor.
        /// </summary>
        public int RecordCount { get { return OpenTable().Rows.Count; } }

        public Fields Fields { get { return new Fields(this, OpenTable()); } }

        public Field this[object Index] { get { return Fields[Index]; } }

        internal DataRow CurrentRow
        {
            get
            {
                if (EOF || BOF) throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.");
                return _Table.Rows[_Position];
            }
        }

        /// <summary>
        /// Source is the statement; ActiveConnection an open Connection (or, failing that, the one
        /// set before) or a connection string. All rows, up to MaxRecords when set, are read at once.
        /// </summary>
        public void Open(object Source = null, object ActiveConnection = null, CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified, LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, int Options = -1)
        {
            // CursorType, LockType and Options are ignored in this stub, so a recordset opened
            // with adLockReadOnly still writes its changes on Update, where ADO raises an error.
            object Target = ActiveConnection ?? _ActiveConnection;
            if (Target is string)
            {
                var Opened = new ConnectionClass();
                Opened.Open((string)Target);
                Target = Opened;
            }
            _Connection = Target as ConnectionClass;
            if (_Connection == null) throw new ArgumentException("The recordset needs an open connection.");
            if (Source == null) throw new ArgumentException("The recordset needs a statement.");
            Fill(_Connection.CreateCommand(Source.ToString()));
        }

        /// <summary>Reads the rows of a prepared statement (a Command's, with its parameters).</summary>
        internal void Fill(OdbcCommand Command)
        {
            var Table = new DataTable();
            // The statement that read the rows is freed at once; one left to the finalizer is freed on
            // its thread and can stall the driver while the connection is in use. Update gets a copy.
            using (var Reading = new OdbcDataAdapter(Command))
            {
                if (MaxRecords > 0)
                    Reading.Fill(0, MaxRecords, Table);
                else
                    Reading.Fill(Table);
            }
            _Adapter = new OdbcDataAdapter((OdbcCommand)((ICloneable)Command).Clone());
            Command.Dispose();
            _Table = Table;
            _Position = 0;
        }

        public void MoveFirst() { OpenTable(); _Position = 0; }

        public void MoveNext()
        {
            if (EOF) throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.");
            _Position++;
        }

        /// <summary>
        /// Writes the changed rows back to their table through statements built from the query's
        /// key columns.
        /// </summary>
        public void Update()
        {
            // Writes every changed row of the table, and only when called; ADO's Update saves just
            // the current record, and moving off an edited record saves it without a call.
            var Table = OpenTable();
            if (Table.GetChanges() == null) return;
            using (var Builder = new OdbcCommandBuilder(_Adapter))
            {
                var Command = Builder.GetUpdateCommand();
                Command.Transaction = _Adapter.SelectCommand.Transaction;
                _Adapter.UpdateCommand = Command;
                _Adapter.Update(Table);
            }
        }

        public void Close()
        {
            OpenTable();
            _Table = null;
            if (_Adapter != null) { _Adapter.SelectCommand.Dispose(); _Adapter.Dispose(); _Adapter = null; }
        }

        private DataTable OpenTable()
        {
            if (_Table == null) throw new InvalidOperationException("Operation is not allowed when the object is closed.");
            return _Table;
        }
    }

    public class Fields : IEnumerable
    {
        private readonly RecordsetClass _Recordset;
        private readonly DataTable _Table;

        internal Fields(RecordsetClass Recordset, DataTable Table)
        {
            _Recordset = Recordset;
            _Table = Table;
        }

        public int Count { get { return _Table.Columns.Count; } }

        /// <summary>By position (from 0) or by name.</summary>
        public Field this[object Index]
        {
            get
            {
                DataColumn Column;
                if (Index is string)
                    Column = _Table.Columns[(string)Index];
                else
                {
                    int Position = Convert.ToInt32(Index);
                    Column = Position >= 0 && Position < _Table.Columns.Count ? _Table.Columns[Position] : null;
                }
                if (Column == null) throw new IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.");
                return new Field(_Recordset, Column);
            }
        }

        public IEnumerator GetEnumerator()
        {
            foreach (DataColumn Column in _Table.Columns) yield return new Field(_Recordset, Column);
        }
    }

    public class Field
    {
        private readonly RecordsetClass _Recordset;
        private readonly DataColumn _Column;

        internal Field(RecordsetClass Recordset, DataColumn Column)
        {
            _Recordset = Recordset;
            _Column = Column;
        }

        public string Name { get { return _Column.ColumnName; } }

        public object Value
        {
            get { return _Recordset.CurrentRow[_Column]; }
            set { _Recordset.CurrentRow[_Column] = value ?? DBNull.Value; }
        }

        public DataTypeEnum Type
        {
            get
            {
                switch (System.Type.GetTypeCode(_Column.DataType))
                {
                    case TypeCode.Int16: return DataTypeEnum.adSmallInt;
                    case TypeCode.Int32: return DataTypeEnum.adInteger;
                    case TypeCode.Int64: return DataTypeEnum.adBigInt;
                    case TypeCode.Decimal: return DataTypeEnum.adNumeric;
                    case TypeCode.Double:
                    // Single columns report adDouble in this stub, where ADO reports adSingle;
                    // types not listed, other than byte[], give adEmpty.
                    case TypeCode.Single: return DataTypeEnum.adDouble;
                    case TypeCode.Boolean: return DataTypeEnum.adBoolean;
                    case TypeCode.DateTime: return DataTypeEnum.adDBTimeStamp;
                    case TypeCode.String: return DataTypeEnum.adVarChar;
                }
                return _Column.DataType == typeof(byte[]) ? DataTypeEnum.adBinary : DataTypeEnum.adEmpty;
            }
        }
    }
}
