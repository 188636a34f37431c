/*
 * Forward-only reader over a record set returned by the engine, using a separate schema table for
 * column names and types. Read advances a row index; when the record set is paged and the current
 * page is used up, it asks the owning command for the next page and swaps it in through the
 * Recordset setter, which resets the index and bumps the page counter. All typed getters pass
 * through Groom, which reads the current row and turns unparseable values in DateTime columns into
 * DBNull. NextResult reports no further result sets.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Collections.Generic;

namespace Agora.DataProvider.V20
{
    internal class LsAgSubSelectDataReader20 : DbDataReader 
    {
        /// <summary>
        /// Current page of rows; Close sets it to null, which is what IsClosed tests.
        /// </summary>
        private Agora.Engine.csDtoRecordSet mDataset;
        /// <summary>
        /// Index into the current page's rows; -1 before the first Read of each page.
        /// </summary>
        private long mCurrentRecord = 0;
        /// <summary>
        /// Row count of the current page only, not of the whole result.
        /// </summary>
        private long mMaxRecords = 0;
        /// <summary>
        /// Taken from the schema's row count, one schema row per column; FieldCount reports this,
        /// while GetValues uses the record set's own ColumnCount.
        /// </summary>
        private long mColumnCount = 0;
        private DataTable mDataTable;
        private DataTable mSchemaTable;

        #region Paging variables
        /// <summary>
        /// Paging state, filled only when the record set reports an active page; mCurrentPage
        /// starts at 0 and the first Recordset assignment makes it 1.
        /// </summary>
        LsAgCommand20 mCmd;
        bool mPaging;
        string mHandle;
        int mPageSize;
        int mCurrentPage;
        bool mLastPage;
        #endregion

        public LsAgSubSelectDataReader20(Agora.Engine.csDtoRecordSet rs, DataTable schema, LsAgCommand20 Cmd, List<string> columnList)
        {
            mDataset = rs;
            mCmd = Cmd;

            // Recordset is assigned before Schema; both must be in place before any value is read,
            // since Groom needs the schema to find each column's type.
            this.Recordset = rs;
            this.Schema = schema;
        }

        internal Agora.Engine.csDtoRecordSet Recordset
        {
            set
            {
                mDataset = value;
                if (value.Item != null) { mMaxRecords = value.Item.Length; }
                else { mMaxRecords = 0; }

                mPaging = mDataset.Page.Active;
                // -1 so that the increment at the start of Read lands on row 0.
                mCurrentRecord = -1;
                
                if (mPaging == true)
                {
                    mHandle = mDataset.Page.Handle;
                    mPageSize = mDataset.Page.RowsPerPage;
                    // Counts pages received, so after the first page it is 1 and GetNextPage asks
                    // for page 2.
                    mCurrentPage++;
                    // Once this page is flagged as the last, Read stops fetching and ends after
                    // its rows.
                    mLastPage = mDataset.Page.LastPage;
                }
            }
        }

        internal DataTable Schema
        {
            set
            {
                mSchemaTable = value;
                mColumnCount = mSchemaTable.Rows.Count;
            }
        }

        #region IDataReader Members

        public override void Close()
        {
            mDataset = null;
        }

        public override int Depth
        {
            get { return 0; }
        }

        public override int FieldCount
        {
            get
            {
                try { return (int)mColumnCount; }
                catch (Exception) { return 0; }
            }
        }

        public override bool GetBoolean(int ordinal)
        {
            return (Boolean)this.Groom(ordinal);
        }

        public override byte GetByte(int ordinal)
        {
            return (Byte)this.Groom(ordinal);
        }

        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
        {
            throw new NotImplementedException("Getbytes not supported by Vision");
        }

        public override char GetChar(int ordinal)
        {
            return (Char)this.Groom(ordinal);
        }

        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
        {
            throw new NotImplementedException("GetChars not supported by Vision");
        }

        public override string GetDataTypeName(int ordinal)
        {
            throw new NotImplementedException("GetDataTypeName not supported by Vision");
        }

        public override DateTime GetDateTime(int ordinal)
        {
            return (DateTime)this.Groom(ordinal);
        }

        public override decimal GetDecimal(int ordinal)
        {
            return (Decimal)this.Groom(ordinal);
        }

        public override double GetDouble(int ordinal)
        {
            return (double)this.Groom(ordinal);
        }

        public override System.Collections.IEnumerator GetEnumerator()
        {
            throw new Exception("GetEnumerator not supported by Vision");
        }

        public override Type GetFieldType(int ordinal)
        {
            // Reads the DataType cell of the schema row at ordinal; a bad ordinal or a missing
            // schema gives null rather than an exception.
            try { return (Type)mSchemaTable.Rows[ordinal]["DataType"]; }
            catch (Exception) { return null; }
        }

        public override float GetFloat(int ordinal)
        {
            return (float)this.Groom(ordinal);
        }

        public override Guid GetGuid(int ordinal)
        {
            return (Guid)this.Groom(ordinal);
        }

        public override Int16 GetInt16(int ordinal)
        {
            return (Int16)this.Groom(ordinal);
        }

        public override Int32 GetInt32(int ordinal)
        {
            return (Int32)this.Groom(ordinal); ;
        }

        public override Int64 GetInt64(int ordinal)
        {
            return (Int64)this.Groom(ordinal);
        }

        public override string GetName(int ordinal)
        {
            string o = "";
            try { o = (string)mSchemaTable.Rows[ordinal]["ColumnName"]; }
            catch (Exception) { o = ""; }
            return o;
        }

        public override int GetOrdinal(string name)
        {
            int i = 0;
            try
            {
                foreach (DataRow tableRow in mSchemaTable.Rows)
                {
                    // Case-insensitive match on ColumnName; the first match wins, and -1 comes
                    // back when none matches or the schema cannot be read.
                    if (name.ToLower() == ((string)tableRow["ColumnName"]).ToLower()) { return i; }
                    i++;
                }
                return -1;
            }
            catch (Exception) { return -1; }
        }

        public override DataTable GetSchemaTable()
        {
            return mSchemaTable;
        }

        public override String GetString(int ordinal)
        {
            return (String)this.Groom(ordinal);
        }

        public override object GetValue(int ordinal)
        {
            return this.Groom(ordinal);
        }

        public override int GetValues(object[] values)
        {
            // Fills values from position 0 for the record set's ColumnCount columns, so the array
            // must hold at least that many.
            for (int i = 0; i < mDataset.ColumnCount; i++)
            {
                values[i] = this.Groom(i);
            }
            return mDataset.ColumnCount;
        }

        public override bool HasRows
        {
            // True only if the current page has rows.
            get { return (mMaxRecords > 0); }
        }

        public override bool IsClosed
        {
            get { return mDataset == null; }
        }

        public override bool IsDBNull(int ordinal)
        {
            return (this.Groom(ordinal) == DBNull.Value);
        }

        public override bool Read()
        {
            mCurrentRecord++;
            // Fetch only when paging is on, the last page has not been reached and the index has
            // run past this page: with 50 rows per page, the 51st Read sees index 50, loads the
            // next page, and the setter's -1 plus the increment below gives row 0.
            if (mPaging && !mLastPage && mCurrentRecord >= mMaxRecords)
            {
                this.Recordset = this.GetNextPage();
                mCurrentRecord++;
            }
            // False when the index is past the end or the page, a freshly fetched one included, is
            // empty.
            return (mCurrentRecord < mMaxRecords) && (mMaxRecords != 0);
        }

        private Agora.Engine.csDtoRecordSet GetNextPage()
        {                       
            // Asks the command that created this reader for the page after the last one received,
            // identified by the handle from the record set.
            return mCmd.NextPage(mHandle, mCurrentPage + 1);
        }

        public override bool NextResult()
        {
            return false;
        }

        public override int RecordsAffected
        {
            // Reports the current page's row count, not a count of rows changed by a statement.
            get { return Convert.ToInt32(mMaxRecords); }
        }

        public override object this[string name]
        {
            get { return Groom(GetOrdinal(name)); }
        }

        public override object this[int ordinal]
        {
            get { return Groom(ordinal); }
        }

        private object Groom(int ordinal)
        {            
            object eObject = null;
            // Only valid between a Read that returned true and the next Read; the index must point
            // at an existing row of the current page.
            eObject = mDataset.Item[mCurrentRecord].Value[ordinal];

            string typeName = this.GetFieldType(ordinal).Name;
            switch (typeName)
            {
                case "DateTime":
                    // A DateTime column value that does not parse, DBNull or an empty value
                    // included, is returned as DBNull, so IsDBNull is true for it.
                    if (!LsAgSubSelectDataReader20.IsDate(eObject)) { eObject = DBNull.Value; }
                    break;
            }
            
            return eObject;
        }

        #endregion

        public static bool IsDate(object dt)
        {
            try
            {
                // Parses the value's text with the current culture; any failure, a null argument
                // included, counts as not a date.
                DateTime.Parse(dt.ToString());
                return true;
            }
            catch
            {
                return false;
            }
        }

        public System.Data.DataTable Reader2Table()
        {
            System.Data.DataTable retValue = new DataTable("Vision");
            DataColumn newColumn;
            // Columns come from the schema's ColumnName, DataType and Caption cells, so the schema
            // must carry all three.
            for (int nCol = 0; nCol < this.FieldCount; nCol++)
            {
                newColumn = new DataColumn((string)this.GetSchemaTable().Rows[nCol]["ColumnName"]);
                newColumn.DataType = (Type)this.GetSchemaTable().Rows[nCol]["DataType"];
                newColumn.Caption = (string)this.GetSchemaTable().Rows[nCol]["Caption"];
                retValue.Columns.Add(newColumn);
            }
            // Consumes the reader through Read, following paging, so only rows not yet read are
            // copied and the reader is at its end afterwards.
            while (this.Read())
            {
                DataRow newRow;
                newRow = retValue.NewRow();
                for (int nCol = 0; nCol < this.FieldCount; nCol++)
                {
                    newRow[nCol] = this.GetValue(nCol);
                }
                retValue.Rows.Add(newRow);
            }
            return retValue;
        }
    }
}
