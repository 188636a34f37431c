/*
 * Forward-only reader over a csDtoRecordSet, with column names and types taken from a schema
 * DataTable given at construction. mCurrentRecord is a cursor into the current page's Item array
 * and starts at -1. Read advances it and, for paged results, asks the owning command for the next
 * page when the current one runs out. Typed getters unbox the raw value and call Read themselves
 * if no row has been read yet. GetValue and the indexers pass through Groom, which turns
 * unparsable DateTime values into DBNull, and Reader2Table drains the remaining rows into a
 * DataTable.
 */
using System;
using System.Data;
using Agora.Engine;
using System.Collections;
using System.Data.Common;
using System.Collections.Generic;

namespace Agora.DataProvider.V20
{
    public class LsAgDataReader20 : DbDataReader
    {
        private csDtoRecordSet mDataset;
        private long mCurrentRecord = 0;
        /// <summary>
        /// Row count of the currently loaded page, not of the whole result; HasRows and
        /// RecordsAffected report this value.
        /// </summary>
        private long mMaxRecords = 0;
        private long mColumnCount = 0;
        private DataTable mSchemaTable;
        private LsAgCommand20 mCmd;
        private bool mPaging;
        private string mHandle;
        private int mPageSize;
        /// <summary>
        /// Counts the pages loaded so far: it starts at 0 and the Recordset setter adds one for
        /// each paged recordset, so it is 1 after the first page.
        /// </summary>
        private int mCurrentPage;
        private bool mLastPage;

        public LsAgDataReader20(csDtoRecordSet rs, DataTable schema, LsAgCommand20 Cmd)
        {
            mDataset = rs;
            mCmd = Cmd;
            Recordset = rs;
            Schema = schema;
        }

        /// <summary>
        /// Each assignment resets the cursor to -1 so the next Read lands on row 0, and a null Item
        /// array counts as zero rows. The paging details, including whether this is the last page,
        /// are refreshed from the new page.
        /// </summary>
        internal csDtoRecordSet Recordset
        {
            set
            {
                mDataset = value;
                if (value.Item != null)
                {
                    mMaxRecords = value.Item.Length;
                }
                else
                {
                    mMaxRecords = 0;
                }

                mPaging = mDataset.Page.Active;
                mCurrentRecord = -1;
                if (mPaging)
                {
                    mHandle = mDataset.Page.Handle;
                    mPageSize = mDataset.Page.RowsPerPage;
                    mCurrentPage++;
                    mLastPage = mDataset.Page.LastPage;
                }
            }
        }

        internal DataTable Schema
        {
            set
            {
                mSchemaTable = value;
                // The schema has one row per column, so its row count is the field count.
                mColumnCount = mSchemaTable.Rows.Count;
            }
        }

        /// <summary>
        /// Only drops the recordset; IsClosed then reports true and any further value access fails.
        /// </summary>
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
                try
                {
                    return (int)mColumnCount;
                }
                catch (Exception)
                {
                    return 0;
                }
            }
        }

        public override bool GetBoolean(int ordinal)
        {
            // Each typed getter unboxes with a direct cast, so the stored value must be exactly
            // that type; for example, an int read through GetInt64 throws InvalidCastException.
            // Calling a getter before Read moves to the first row.
            if (mCurrentRecord < 0) Read();
            return (bool)mDataset.Item[mCurrentRecord].Value[ordinal];
        }

        public override byte GetByte(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            return (Byte)mDataset.Item[mCurrentRecord].Value[ordinal];
        }

        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
        {
            throw (new NotImplementedException("Getbytes not supported by Vision"));
        }

        public override char GetChar(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            return (Char)mDataset.Item[mCurrentRecord].Value[ordinal];
        }

        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
        {
            throw (new NotImplementedException("GetChars not supported by Vision"));
        }

        public override string GetDataTypeName(int ordinal)
        {
            throw (new NotImplementedException("GetDataTypeName not supported by Vision"));
        }

        public override DateTime GetDateTime(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            // The value goes through Groom, so an unparsable date becomes DBNull and this cast
            // then throws InvalidCastException.
            return (DateTime)Groom(ordinal);
        }

        public override decimal GetDecimal(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            return (decimal)mDataset.Item[mCurrentRecord].Value[ordinal];
        }

        public override double GetDouble(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            return (double)mDataset.Item[mCurrentRecord].Value[ordinal];
        }

        public override IEnumerator GetEnumerator()
        {
            throw (new Exception("GetEnumerator not supported by Vision"));
        }

        public override Type GetFieldType(int ordinal)
        {
            try
            {
                return mSchemaTable.Rows[ordinal]["DataType"] as Type;
            }
            catch (Exception)
            {
                return null;
            }
        }

        public override float GetFloat(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            return (float)mDataset.Item[mCurrentRecord].Value[ordinal];
        }

        public override Guid GetGuid(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            return (Guid)mDataset.Item[mCurrentRecord].Value[ordinal];
        }

        public override short GetInt16(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            return (short)mDataset.Item[mCurrentRecord].Value[ordinal];
        }

        public override int GetInt32(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            return (int)mDataset.Item[mCurrentRecord].Value[ordinal];
        }

        public override long GetInt64(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            return (long)mDataset.Item[mCurrentRecord].Value[ordinal];
        }

        public override string GetName(int ordinal)
        {
            string returnVal = "";
            try
            {
                returnVal = mSchemaTable.Rows[ordinal]["ColumnName"] as string;
            }
            catch (Exception)
            {
                returnVal = "";
            }
            return returnVal;
        }

        /// <summary>
        /// Linear, case-insensitive search of the schema's column names. Returns -1 when the name
        /// is absent or when a schema row lacks a string ColumnName.
        /// </summary>
        public override int GetOrdinal(string name)
        {
            int index = 0;
            try
            {
                foreach (DataRow row in mSchemaTable.Rows)
                {
                    if (name.ToLower () == (row["ColumnName"] as string).ToLower())
                    {
                        return index;
                    }
                    index++;
                }
                return -1;
            }
            catch (Exception)
            {
                return -1;
            }
        }

        public override DataTable GetSchemaTable()
        {
            return mSchemaTable;
        }

        public override string GetString(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            // Uses as, so a non-string value yields null instead of throwing.
            return mDataset.Item[mCurrentRecord].Value[ordinal] as string;
        }

        public override object GetValue(int ordinal)
        {
            if (mCurrentRecord < 0) Read();
            return Groom(ordinal);
        }

        public override int GetValues(object[] values)
        {
            if (mCurrentRecord < 0) Read();
            // The loop length comes from the recordset's ColumnCount, not from the schema, so
            // values must hold at least that many slots.
            for (int i = 0; i < mDataset.ColumnCount; i++)
            {
                values[i] = Groom(i);
            }

            return mDataset.ColumnCount;

        }

        public override bool HasRows
        {
            // True when the current page has rows; it does not account for rows already read or
            // for later pages.
            get { return (mMaxRecords > 0); }
        }

        public override bool IsClosed
        {
            get { return (mDataset == null); }
        }

        public override bool IsDBNull(int ordinal)
        {
            // Unlike the getters, this does not call Read first, so Read must already have been
            // called.
            return (Groom(ordinal) == DBNull.Value);
        }

        // Note: this is also the way to advance to the FIRST record
        public override bool Read()
        {
            mCurrentRecord++;
            if (mPaging)
            {
                // Paging trace: with 50 rows per page, the 51st Read moves the cursor to 50, which
                // is past the page, so page mCurrentPage + 1 is fetched. The setter resets the
                // cursor to -1, and the increment that follows lands on row 0 of the new page. On
                // the last page no fetch happens and Read returns false.
                if (!mLastPage && mCurrentRecord >= mMaxRecords)
                {
                    Recordset = GetNextPage();
                    mCurrentRecord++;
                }
            }
            // An empty fetched page also makes this false, ending the read even if that page was
            // not flagged as last.
            return ((mCurrentRecord < mMaxRecords) && (mMaxRecords != 0));
        }

        private csDtoRecordSet GetNextPage()
        {
            // Asks the command for the page after those already loaded, using the handle from the
            // current recordset.
            return mCmd.NextPage(mHandle, mCurrentPage + 1);
        }

        // Only a single result set is returned.
        public override bool NextResult()
        {
            return false;
        }

        public override int RecordsAffected
        {
            // Reports the loaded page's row count rather than a count of changed rows.
            get { return Convert.ToInt32(mMaxRecords); }
        }

        public override object this[string name]
        {
            get
            {
                if (mCurrentRecord < 0) Read();
                return Groom(GetOrdinal(name));
            }
        }

        public override object this[int ordinal]
        {
            get
            {
                if (mCurrentRecord < 0) Read();    
                return Groom(ordinal);
            }
        }

        /// <summary>
        /// Reads the raw value at the cursor and checks the column's schema type. For a DateTime
        /// column, a value whose text DateTime.TryParse rejects becomes DBNull.Value; values of
        /// other types pass through unchanged.
        /// </summary>
        private object Groom(int ordinal)
        {
            object result = null;

            result = mDataset.Item[mCurrentRecord].Value[ordinal];
            string typestr = GetFieldType(ordinal).Name;
            switch (typestr)
            {
                case "DateTime":
                    if (!IsDate(result))
                    {
                        result = DBNull.Value;
                    }
                    break;
            }

            return result;
        }

        /// <summary>
        /// A value counts as a date when its ToString() text parses with DateTime.TryParse under
        /// the current culture.
        /// </summary>
        public static bool IsDate(object dt)
        {
            DateTime time = DateTime.Now;
            return DateTime.TryParse(dt.ToString(), out time);
        }

        /// <summary>
        /// Builds columns from the schema's names and types, then copies each remaining row through
        /// GetValue, so the DateTime handling applies and paged results are pulled in page by page.
        /// Rows already consumed by earlier Read calls are not included.
        /// </summary>
        public DataTable Reader2Table()
        {
            DataTable result = new DataTable("Vision");
            DataColumn col;
            DataRow row;

            for (int i = 0; i < this.FieldCount; i++)
            {
                col = new DataColumn(GetSchemaTable().Rows[i]["ColumnName"] as string);
                col.DataType = GetSchemaTable().Rows[i]["DataType"] as Type;
                result.Columns.Add(col);
            }

            while (Read())
            {
                row = result.NewRow();
                for (int i = 0; i < this.FieldCount; i++)
                {
                    row[i] = this.GetValue(i);              
                }
                result.Rows.Add(row);
            }

            return result; 
        }

    }
}
