/*
 * Streams one large binary column of a single SQL Server row in chunks, using TEXTPTR, READTEXT
 * and UPDATETEXT. A caller first gives a connection string or an open connection with
 * InitConnection, then calls InitRead or InitWrite with a table, a column and a WHERE condition.
 * Those methods build commands whose parameters are kept in fields, and ReadCunk or WriteChunk
 * then advance the shared m_Offset by one chunk per call. Close disposes the commands, clears the
 * connection string and resets the mode, and Dispose calls Close.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;

using AlnoLix.ServerAPI.Provider;

namespace AlnoLix.ServerLibrary
{
	class SqlServerLOB : IDatabaseLOB
	{
		//Chunk size in bytes
		private int m_MAX_CHUNK_SIZE = (84 * 1024);

		//Connection string
		private string m_ConnectionString = string.Empty;

		//used sql objects
		private SqlConnection m_Connection = null;

		private enum InitType
		{
			undefined = 0,
			read = 1,
			write = 2
		}

		private InitType m_InitType = InitType.undefined;

		private SqlCommand m_cmdPointer = null;
		private SqlParameter m_prmPointer = null;
		private SqlCommand m_cmdUpload = null;
		private SqlParameter m_prmUploadPointer = null;
		private SqlParameter m_prmUploadOffset = null;
		private SqlParameter m_prmUploadDelete = null;
		private SqlParameter m_prmUploadBytes = null;

		private SqlCommand m_cmdGetPointer = null;
		private SqlParameter m_prmGetPointer = null;
		private SqlParameter m_prmGetLength = null;

		private SqlCommand m_cmdReadBinary = null;
		private SqlParameter m_prmReadPointer = null;
		private SqlParameter m_prmReadOffset = null;
		private SqlParameter m_prmReadSize = null;

		/// <summary>
		/// Byte position in the column, shared by reading and writing; InitRead, InitWrite and
		/// Close reset it to 0.
		/// </summary>
		private int m_Offset = 0;
		private bool disposed = false;

		/*
		 * used internal functions
		 */ 
		internal SqlServerLOB()
		{
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		private void Dispose(bool disposing)
		{
			if (!this.disposed)
				if (disposing)
					Close();

			disposed = true;
		}

		public void InitConnection(string connectionstring)
		{
			// Close runs first because it sets m_ConnectionString to null; storing the string
			// afterwards keeps it for GetConnection.
			Close();
			m_ConnectionString = connectionstring;
		}

		public void InitConnection(IDbConnection connection)
		{
			// Close has just set m_ConnectionString to null, so a later Close leaves this
			// passed-in connection open.
			Close();
			m_Connection = (SqlConnection)connection;
		}

		public void SetMaxChunkSizeForRead(int size)
		{
			m_MAX_CHUNK_SIZE = size;
		}

		//
		// READ functions
		//
		public bool InitRead(string tablename, string lobfieldname, string primaryquery)
		{
			// Table, column and condition are pasted into the SQL text, and only the pointer and
			// the length come back as output parameters.
			string sql = string.Format("SELECT @Pointer=TEXTPTR({0}), @Length=DataLength({1}) FROM {2} WHERE {3}",
				lobfieldname, lobfieldname, tablename, primaryquery);

			m_cmdGetPointer = new SqlCommand(sql, GetConnection());
			m_prmGetPointer = m_cmdGetPointer.Parameters.Add("@Pointer", SqlDbType.VarBinary, 100);
			m_prmGetPointer.Direction = ParameterDirection.Output;
			m_prmGetLength = m_cmdGetPointer.Parameters.Add("@Length", SqlDbType.Int);
			m_prmGetLength.Direction = ParameterDirection.Output;

			//get the pointer and length
			m_cmdGetPointer.ExecuteNonQuery();

			// check if pointer available
			if (m_prmGetPointer.Value == null || m_prmGetPointer.Value is DBNull)
				return false;

			int length = Convert.ToInt32(m_prmGetLength.Value);

			//now we setup all for reading chunk by chunk
			sql = string.Format("READTEXT {0}.{1} @Pointer @Offset @Size HOLDLOCK", tablename, lobfieldname);
			m_cmdReadBinary = new SqlCommand(sql, GetConnection());
			// The pointer is sent back as 16 bytes of binary, copied in ReadCunk from the
			// VarBinary output of the pointer query.
			m_prmReadPointer = m_cmdReadBinary.Parameters.Add("@Pointer", SqlDbType.Binary, 16);
			m_prmReadOffset = m_cmdReadBinary.Parameters.Add("@Offset", SqlDbType.Int);
			m_Offset = 0;
			m_prmReadOffset.Value = m_Offset;
			m_prmReadSize = m_cmdReadBinary.Parameters.Add("@Size", SqlDbType.Int);
			m_InitType = InitType.read;

			return true;
		}

		/// <summary>
		/// returns the actualy length of the data - [-1 if initialization failed]
		/// </summary>
		/// <returns></returns>
		public Int64 GetReadLength()
		{
			if (m_InitType == InitType.read)
				return Convert.ToInt64(m_prmGetLength.Value);

			return -1;
		}

		/// <summary>
		/// read one chunk of data. you should check the size of the readed buffer.
		/// argument return size of 0 means end of read.
		/// </summary>
		/// <returns></returns>
		public byte[] ReadCunk()
		{
			if (m_InitType == InitType.read)
			{
				Int64 totallength = Convert.ToInt64(m_prmGetLength.Value);
				if (m_Offset < totallength)
				{
					byte[] data = new byte[m_MAX_CHUNK_SIZE];

					m_prmReadPointer.Value = m_prmGetPointer.Value;
					// Example with 200000 bytes and 86016-byte chunks: the calls read 86016,
					// 86016, then 200000 - 172032 = 27968 bytes, after which the offset equals the
					// total and an empty array is returned.
					if (m_Offset + m_MAX_CHUNK_SIZE >= totallength)
						m_prmReadSize.Value = totallength - m_Offset;
					else
						m_prmReadSize.Value = m_MAX_CHUNK_SIZE;

					int getreadbytes = 0;
					using (SqlDataReader reader = m_cmdReadBinary.ExecuteReader(CommandBehavior.SingleResult))
					{
						reader.Read();
						// The byte count comes from the size that was requested, not from what the
						// reader reports.
						getreadbytes = Convert.ToInt32(m_prmReadSize.Value);
						reader.GetBytes(0, 0, data, 0, getreadbytes);
						reader.Close();
					}

					m_Offset += getreadbytes;
					m_prmReadOffset.Value = m_Offset;

					// A full chunk returns the buffer itself, while a shorter last chunk is copied
					// into an array of exactly its length.
					if (getreadbytes == m_MAX_CHUNK_SIZE)
						return data;
					else
					{
						byte[] buff = new byte[getreadbytes];
						Array.Copy(data, buff, getreadbytes);
						return buff;
					}
				}
			}

			//end of read return an empty buffer
			return new byte[0];
		}

		//
		// WRITE functions
		//

		public bool InitWrite(string tablename, string lobfieldname, string primaryquery)
		{
			// Setting the column to one byte gives the row a value, so TEXTPTR in the following
			// SELECT yields a pointer; NOCOUNT suppresses the update's row-count message.
			string sql_setempty = string.Format("SET NOCOUNT ON; UPDATE {0} SET {1}=0x0 WHERE {2};",
				tablename, lobfieldname, primaryquery);

			string sql_getpointer = string.Format("SELECT @Pointer=TEXTPTR({0}) FROM {1} WHERE {2}",
				lobfieldname, tablename, primaryquery);

			//will initialize the blob as empty
			m_cmdPointer = new SqlCommand(sql_setempty + sql_getpointer, GetConnection());
			m_prmPointer = m_cmdPointer.Parameters.Add("@Pointer", SqlDbType.VarBinary, 100);
			m_prmPointer.Direction = ParameterDirection.Output;

			//create empty lob and get pointer on it
			m_cmdPointer.ExecuteNonQuery();

			//now we setup all for the upload chunkwise
			string sql_upload = string.Format("UPDATETEXT {0}.{1} @Pointer @Offset @Delete WITH LOG @Bytes",
				tablename, lobfieldname);

			m_cmdUpload = new SqlCommand(sql_upload, GetConnection());
			m_prmUploadPointer = m_cmdUpload.Parameters.Add("@Pointer", SqlDbType.Binary, 16);
			m_prmUploadOffset = m_cmdUpload.Parameters.Add("@Offset", SqlDbType.Int);
			m_Offset = 0;
			m_prmUploadOffset.Value = m_Offset;
			m_prmUploadDelete = m_cmdUpload.Parameters.Add("@Delete", SqlDbType.Int);
			// On the first UPDATETEXT, a delete length of 1 at offset 0 replaces the placeholder
			// byte with the first chunk.
			m_prmUploadDelete.Value = 1;
			m_prmUploadBytes = m_cmdUpload.Parameters.Add("@Bytes", SqlDbType.Binary, 100);
			m_InitType = InitType.write;

			return true;
		}

		public int WriteChunk(byte[] data)
		{
			// An empty array, or an object not set up for writing, returns 0 without touching the
			// database.
			if (data.Length > 0 && m_InitType == InitType.write)
			{
				m_prmUploadBytes.Size = data.Length;
				m_prmUploadPointer.Value = m_prmPointer.Value;

				m_prmUploadBytes.Size = data.Length;
				m_prmUploadBytes.Value = data;
				m_cmdUpload.ExecuteNonQuery();
				// After the first chunk nothing more is deleted, so each later chunk is inserted
				// at the running offset, which appends it.
				m_prmUploadDelete.Value = 0;
				m_Offset += data.Length;
				m_prmUploadOffset.Value = m_Offset;
				return data.Length;
			}
			return 0;
		}

		public void Close()
		{
			//write
			m_Offset = 0;
			m_prmPointer = null;
			if (m_cmdPointer != null)
			{
				m_cmdPointer.Dispose();
				m_cmdPointer = null;
			}
			m_prmUploadBytes = null;
			m_prmUploadDelete = null;
			m_prmUploadOffset = null;
			m_prmUploadPointer = null;
			if (m_cmdUpload != null)
			{
				m_cmdUpload.Dispose();
				m_cmdUpload = null;
			}

			//read
			m_prmGetLength = null;
			m_prmGetPointer = null;
			if (m_cmdGetPointer != null)
			{
				m_cmdGetPointer.Dispose();
				m_cmdGetPointer = null;
			}
			m_prmReadSize = null;
			m_prmReadOffset = null;
			m_prmReadPointer = null;
			if (m_cmdReadBinary != null)
			{
				m_cmdReadBinary.Dispose();
				m_cmdReadBinary = null;
			}
			// The connection is only closed when m_ConnectionString is not null, which holds when
			// it was opened from a string passed to InitConnection.
			if (m_Connection != null && m_ConnectionString != null)
			{
				m_Connection.Close();
				m_Connection.Dispose();
				m_Connection = null;
			}
			
			// Because the string is cleared here, InitConnection has to be called again before
			// another InitRead or InitWrite.
			m_ConnectionString = null;
			m_InitType = InitType.undefined;
		}

		private SqlConnection GetConnection()
		{
			// The connection is opened lazily on first use and then shared by every command built
			// afterwards.
			if (m_Connection == null)
			{
				m_Connection = new SqlConnection(m_ConnectionString);
				m_Connection.Open();
			}
			return m_Connection;
		}
	}
}
