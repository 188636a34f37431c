using System;
using System.Collections.Generic;
using System.Data.Common;

using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Reader for result of executed Export Service.
	/// </summary>
	/// <remarks>This class cannot be created manually, but should be obtained using ExportService.Execute() function.</remarks>
	internal class DataResultReader : DbDataReader
	{
		/// <summary>
		/// Creates new instance of data reader with all parameters necessary for its operation.
		/// </summary>
		/// <param name="_bridge">Reference to bridge to access services.</param>
		/// <param name="_page">Page to return as some results.</param>
		/// <param name="_columns">Columns of the result.</param>
		/// <param name="_types">Actual .NET types of values in the columns.</param>
		/// <param name="_pageSize">Size of a page.</param>
		public DataResultReader(IDataServiceBridge _bridge, ESResultPage _page, List<string> _columns, List<Type> _types, int _pageSize)
		{
			bridge = _bridge;
			page = _page;
			colums = _columns;
			types = _types;
			pageSize = _pageSize;
			// Starts before the first row; Read must be called before any value is accessed.
			position = -1;
			pageIndex = 0;
		}
		
		/// <summary>
		/// Closes the reader.
		/// </summary>
		public override void Close()
		{
			// A handle of -1 means there is no server-side execution to release.
			if (page != null && page.executedServiceHandle != -1)
			{
				bridge.CloseExecutedES(page.executedServiceHandle);
			}
			bridge = null;
			// Clearing page is what marks the reader as closed for IsClosed and for the guards in
			// every accessor.
			page = null;
			colums = null;
		}
		
		/// <summary>
		/// Gets flag, which indicates whether the reader is closed.
		/// </summary>
		public override bool IsClosed
		{
			get
			{
				return page == null;
			}
		}
		
		/// <summary>
		/// Gets flag, which indicates whether the reader contains any rows.
		/// </summary>
		public override bool HasRows
		{
			get
			{
				if (page == null) throw new InvalidOperationException("Reader is already closed.");
				// A page that carries errors is reported as having no rows, and Read returns false
				// for it.
				return IsSuccessfull && page.rowCount > 0;
			}
		}

		/// <summary>
		/// Gets count of fields in the reader.
		/// </summary>
		public override int FieldCount
		{
			get
			{
				if (page == null) throw new InvalidOperationException("Reader is already closed.");
				return colums.Count;
			}
		}

		/// <summary>
		/// Gets count of visible fields in the reader.
		/// </summary>
		public override int VisibleFieldCount
		{
			// Unlike FieldCount, this has no closed check, so after Close it fails with a
			// NullReferenceException.
			get
			{
				return colums.Count;
			}
		}

		/// <summary>
		/// Gets count of returned rows and 0 if no result rows were returned.
		/// </summary>
		public override int RecordsAffected
		{
			get
			{
				if (page == null) throw new InvalidOperationException("Reader is already closed.");
				if (!IsSuccessfull)
				{
					return 0;
				}
				return (int)page.rowCount;
			}
		}

		/// <summary>
		/// Gets current depth of the reader. Not used.
		/// </summary>
		public override int Depth
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Gets actual value of a column of current row.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override object this[int ordinal]
		{
			get
			{
				return GetValue(ordinal);
			}
		}

		/// <summary>
		/// Gets actual value of a column of current row.
		/// </summary>
		/// <param name="name">Name of the column to get the value for.</param>
		/// <returns>Value of the column with specified name of current row.</returns>
		public override object this[string name]
		{
			get
			{
				// An unknown name gives -1, and GetValue then rejects it as an invalid column.
				return GetValue(colums.IndexOf(name));
			}
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as Boolean.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override bool GetBoolean(int ordinal)
		{
			return (bool)GetValue(ordinal);
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as byte.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override byte GetByte(int ordinal)
		{
			return (byte)GetValue(ordinal);
		}
		
		/// <summary>
		/// Not supported by the reader.
		/// </summary>
		public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
		{
			throw new NotImplementedException("This method is not supported by the reader.");
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as DateTime.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override DateTime GetDateTime(int ordinal)
		{
			return (DateTime)GetValue(ordinal);
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as decimal.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override decimal GetDecimal(int ordinal)
		{
			return (decimal)GetValue(ordinal);
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as double.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override double GetDouble(int ordinal)
		{
			// Only decimal values can be read this way; columns of other types fail on the
			// unboxing cast.
			return (double)(decimal)GetValue(ordinal);
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as float.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override float GetFloat(int ordinal)
		{
			return (float)(decimal)GetValue(ordinal);
		}
		
		/// <summary>
		/// Not supported by the reader.
		/// </summary>
		public override Guid GetGuid(int ordinal)
		{
			throw new InvalidOperationException("This type is not supported by the reader.");
		}
		
		/// <summary>
		/// Not supported by the reader.
		/// </summary>
		public override char GetChar(int ordinal)
		{
			throw new InvalidOperationException("This type is not supported by the reader.");
		}
		
		/// <summary>
		/// Not supported by the reader.
		/// </summary>
		public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
		{
			throw new InvalidOperationException("This type is not supported by the reader.");
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as short.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override short GetInt16(int ordinal)
		{
			return (short)GetValue(ordinal);
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as int.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override int GetInt32(int ordinal)
		{
			return (int)GetValue(ordinal);
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as long.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override long GetInt64(int ordinal)
		{
			return (long)GetValue(ordinal);
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as string.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override string GetString(int ordinal)
		{
			return (string)GetValue(ordinal);
		}
		
		/// <summary>
		/// Gets current value from specified column of current row as native type.
		/// </summary>
		/// <param name="ordinal">Index of the column to get the value for.</param>
		/// <returns>Value of the column with specified index of current row.</returns>
		public override object GetValue(int ordinal)
		{
			if (page == null) throw new InvalidOperationException("Reader is already closed.");
			if (position < 0) throw new InvalidOperationException("Reader: Invalid position.");
			if (ordinal < 0 || ordinal >= colums.Count) throw new InvalidOperationException("Reader: Invalid column.");
			// Values come back as the server returned them, and a null marks an empty cell instead
			// of DBNull.
			return page.data[position][ordinal];
		}

		/// <summary>
		/// Gets current value from all columns of current row as native types.
		/// </summary>
		/// <param name="values">Array of objects, which should be filled with native values.</param>
		/// <returns>Count of values written into "values" parameter.</returns>
		public override int GetValues(object[] values)
		{
			if (page == null) throw new InvalidOperationException("Reader is already closed.");
			if (position < 0) throw new InvalidOperationException("Reader: Invalid position.");
			if (values == null || values.Length < colums.Count) throw new ArgumentException("Values array is invalid.");
			for (int i = 0; i < colums.Count; ++i)
			{
				values[i] = page.data[position][i];
			}
			return colums.Count;
		}

		/// <summary>
		/// Gets flag, which indicates whether value in specific column of current row is null.
		/// </summary>
		/// <param name="ordinal">Index of the column to check for.</param>
		/// <returns>True is specified column of current row contains null.</returns>
		public override bool IsDBNull(int ordinal)
		{
			// Relies on null rather than DBNull.Value for empty cells.
			return (GetValue(ordinal) == null);
		}

		/// <summary>
		/// Gets type of a column by its index.
		/// </summary>
		/// <param name="ordinal">Index of the column to get type of.</param>
		/// <returns>.NET type of the specified column.</returns>
		public override Type GetFieldType(int ordinal)
		{
			if (ordinal < 0 || ordinal >= colums.Count) throw new InvalidOperationException("Reader: Invalid column.");
			// The types list holds one type per column, object for a column unknown to the service.
			return types[ordinal];
		}

		/// <summary>
		/// Gets data type name of a column by its index.
		/// </summary>
		/// <param name="ordinal">Index of the column to get data type name of.</param>
		/// <returns>.NET data type name of the specified column.</returns>
		public override string GetDataTypeName(int ordinal)
		{
			if (ordinal < 0 || ordinal >= colums.Count) throw new InvalidOperationException("Reader: Invalid column.");
			return GetFieldType(ordinal).ToString();
		}
		
		/// <summary>
		/// Gets name of a column by its index.
		/// </summary>
		/// <param name="ordinal">Index of the column to get name of.</param>
		/// <returns>Name of the specified column.</returns>
		public override string GetName(int ordinal)
		{
			if (ordinal < 0 || ordinal >= colums.Count) throw new InvalidOperationException("Reader: Invalid column.");
			return colums[ordinal];
		}
		
		/// <summary>
		/// Gets index of a column by its name.
		/// </summary>
		/// <param name="name">Name of the column to get index of.</param>
		/// <returns>Index of the specified column.</returns>
		public override int GetOrdinal(string name)
		{
			return colums.IndexOf(name);
		}
		
		/// <summary>
		/// Not supported by the reader.
		/// </summary>
		public override System.Data.DataTable GetSchemaTable()
		{
			throw new NotImplementedException("This method is not supported by the reader.");
		}
		
		/// <summary>
		/// Goes forward to next row of current page.
		/// </summary>
		/// <returns>True is there is a next row.</returns>
		public override bool Read()
		{
			if (page == null) throw new InvalidOperationException("Reader is already closed.");
			if (!IsSuccessfull)
			{
				return false;
			}
			position++;
			// rowCount applies to the current page only, so Read returns false at the end of each
			// page until NextResult loads the next.
			return position < page.rowCount;
		}

		/// <summary>
		/// Goes to next page of the result.
		/// </summary>
		/// <returns>True if there is a next page.</returns>
		public override bool NextResult()
		{
			if (page == null) throw new InvalidOperationException("Reader is already closed.");
			if (!IsSuccessfull)
			{
				return false;
			}
			pageIndex++;
			// page.count is the total number of pages. For example, with 3 pages, valid indexes
			// run from 0 to 2.
			if(pageIndex >= page.count)
			{
				// No more pages.
				return false;
			}
			// The handle is taken from the current page before that page is replaced.
			ESResultPage otherPage = bridge.GetExecutedESPage(page.executedServiceHandle, pageIndex);
			if(otherPage == null)
			{
				return false;
			}
			// The position is reset only after a successful load; on failure the reader stays on
			// the old page.
			position = -1;
			page = otherPage;
			return true;
		}
		
		/// <summary>
		/// Not supported by the reader.
		/// </summary>
		public override System.Collections.IEnumerator GetEnumerator()
		{
			throw new NotImplementedException("This method is not supported by the reader.");
		}
		
		/// <summary>
		/// Gets flag, which indicates whether last server call was successful and did not return errors.
		/// </summary>
		private bool IsSuccessfull
		{
			get
			{
				// A null list and an empty list both count as success.
				return page.errors == null || page.errors.Count == 0;
			}
		}
		
		/// <summary>
		/// Bridge to access services.
		/// </summary>
		private IDataServiceBridge bridge;

		/// <summary>
		/// Current page of result.
		/// </summary>
		private ESResultPage page;
		
		/// <summary>
		/// Column of results.
		/// </summary>
		private List<string> colums;

		/// <summary>
		/// Result's types.
		/// </summary>
		private List<Type> types;

		/// <summary>
		/// Size of page.
		/// </summary>
		private int pageSize;
		
		/// <summary>
		/// Position of current row in current page.
		/// </summary>
		private int position;

		/// <summary>
		/// Current page index for full execution.
		/// </summary>
		private int pageIndex;
	}
}
