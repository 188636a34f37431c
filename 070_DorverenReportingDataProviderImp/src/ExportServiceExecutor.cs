using System;
using System.Collections.Generic;
using System.Data.Common;

using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Describes single execution of Export Service.
	/// </summary>
	/// <remarks>This class cannot be created directly, but must ne allocated by call to MetadataService::ExportService::CreateExecutor.</remarks>
	internal class ExportServiceExecutor : IExportServiceExecutor
	{
		/// <summary>
		/// Creates new instance of executor and initializes it with parent service.
		/// </summary>
		/// <param name="_service">Export service to execute.</param>
		public ExportServiceExecutor(ExportService _service)
		{
			// Holds the parent service; the bridge, data, parameters and columns used during
			// execution all come from it.
			service = _service;
			// Starts unset at -1 so that ExecuteInternal runs unpaged until PageSize is given a
			// value of at least 1.
			pageSize = -1;
			// Options collect output columns, sorting, parameter values and the row limit; its
			// lists stay null until the first write.
			options = new ESExecutionOption();
		}

		/// <summary>
		/// Return associated export service.
		/// </summary>
		public IExportService ExportService
		{
			get
			{
				return service;
			}
		}

		/// <summary>
		/// Gets/sets size of single page when executing with ReportProvider methods (ExecuteNative/Execute).
		/// </summary>
		public int PageSize
		{
			get
			{
				return pageSize;
			}
			set
			{
				// Once set, paging cannot be switched off again through this property, because
				// only the constructor sets the -1 value.
				if (value < 1)
				{
					throw new ArgumentOutOfRangeException("Page size cannot be less then 1.");
				}
				pageSize = value;
			}
		}

		/// <summary>
		/// Gets/sets limit of returned rows.
		/// </summary>
		public int RowLimit
		{
			get
			{
				return options.rowLimit;
			}
			set
			{
				if (value <= 0)
				{
					// Any value of zero or below is stored as -1 rather than rejected, so the
					// RowLimit getter returns -1 after setting 0.
					options.rowLimit = -1;
					return;
				}
				options.rowLimit = value;
			}
		}

		/// <summary>
		/// Adds export service's column to execution output.
		/// </summary>
		/// <param name="column">Column to add to the output.</param>
		public void AddOutputColumn(IOutputColumn column)
		{
			if (column == null)
			{
				return;
			}
			if (options.outputColumns == null)
			{
				options.outputColumns = new List<string>();
			}
			// Output columns are kept unique and in insertion order; that order becomes the
			// reader's column order.
			if (!options.outputColumns.Contains(column.UniqueName))
			{
				options.outputColumns.Add(column.UniqueName);
			}
		}

		/// <summary>
		/// Adds export service's column to execution output by column's name.
		/// </summary>
		/// <param name="uniqueName">Unique name of the output-column to add.</param>
		public void AddOutputColumn(string uniqueName)
		{
			if(string.IsNullOrEmpty(uniqueName))
			{
				return;
			}
			if (options.outputColumns == null)
			{
				options.outputColumns = new List<string>();
			}
			if (!options.outputColumns.Contains(uniqueName))
			{
				options.outputColumns.Add(uniqueName);
			}
		}

		/// <summary>
		/// Adds whole set of columns of the export service to the execution output.
		/// </summary>
		public void AddAllOutputColumns()
		{
			// Replaces any earlier selection, so columns added before this call are not kept
			// twice.
			if (options.outputColumns == null)
			{
				options.outputColumns = new List<string>();
			}
			else
			{
				options.outputColumns.Clear();
			}
			// Assumes Columns is an OutputColumns instance; any other implementation would make
			// the cast null and fail here.
			foreach (IOutputColumn column in (service.Columns as OutputColumns).Columns)
			{
				options.outputColumns.Add(column.UniqueName);
			}
		}

		/// <summary>
		/// Removes export service's column from execution output.
		/// </summary>
		/// <param name="column">Column to remove from the output.</param>
		public void RemoveOutputColumn(IOutputColumn column)
		{
			if (column == null)
			{
				return;
			}
			if (options.outputColumns == null)
			{
				return;
			}
			// Removal compares names by the list's default equality, which is case-sensitive,
			// unlike FindSortColumn.
			options.outputColumns.Remove(column.UniqueName);
		}

		/// <summary>
		/// Removes export service's column from execution output by column's name.
		/// </summary>
		/// <param name="uniqueName">Unique name of the output-column to remove.</param>
		public void RemoveOutputColumn(string uniqueName)
		{
			if (string.IsNullOrEmpty(uniqueName))
			{
				return;
			}
			if (options.outputColumns == null)
			{
				return;
			}
			options.outputColumns.Remove(uniqueName);
		}

		/// <summary>
		/// Removes all columns from execution output.
		/// </summary>
		public void RemoveAllOutputColumns()
		{
			if (options.outputColumns == null)
			{
				return;
			}
			options.outputColumns.Clear();
		}

		/// <summary>
		/// Sets sorting order for output-column.
		/// </summary>
		/// <param name="column">Column to update its sorting order.</param>
		/// <param name="order">New order value to set.</param>
		public void SetColumnSorting(IOutputColumn column, ColumnSortingOrder order)
		{
			if (column == null)
			{
				return;
			}
			SetColumnSorting(column.UniqueName, order);
		}

		/// <summary>
		/// Sets sorting order for output-column by column's name.
		/// </summary>
		/// <param name="uniqueName">Column to update its sorting order.</param>
		/// <param name="order">New order value to set.</param>
		public void SetColumnSorting(string uniqueName, ColumnSortingOrder order)
		{
			if (string.IsNullOrEmpty(uniqueName))
			{
				return;
			}
			if (options.sortingColumns == null)
			{
				options.sortingColumns = new List<SortColumn>();
			}
			// Sort entries are matched without regard to case, so "Name" and "NAME" update one
			// entry instead of adding a second.
			SortColumn column = FindSortColumn(uniqueName);
			if (column == null)
			{
				column = new SortColumn();
				column.Column = uniqueName;
				options.sortingColumns.Add(column);
			}
			// A repeated call only changes the order; the column keeps its original place in the
			// sorting sequence.
			column.Order = EnumConvertor.Convert(order);
		}

		/// <summary>
		/// Removes sorting from output-column.
		/// </summary>
		/// <param name="column">Column to remove from sorting.</param>
		public void RemoveColumnSorting(IOutputColumn column)
		{
			if (column == null)
			{
				return;
			}
			if (options.sortingColumns == null)
			{
				return;
			}
			SortColumn sortColumn = FindSortColumn(column.UniqueName);
			if (sortColumn != null)
			{
				options.sortingColumns.Remove(sortColumn);
			}
		}

		/// <summary>
		/// Removes sorting from output-column by column's name.
		/// </summary>
		/// <param name="uniqueName">Unique name of the column to remove from sorting.</param>
		public void RemoveColumnSorting(string uniqueName)
		{
			if (string.IsNullOrEmpty(uniqueName))
			{
				return;
			}
			if (options.sortingColumns == null)
			{
				return;
			}
			SortColumn sortColumn = FindSortColumn(uniqueName);
			if (sortColumn != null)
			{
				options.sortingColumns.Remove(sortColumn);
			}
		}

		/// <summary>
		/// Removes sorting from all output-columns.
		/// </summary>
		public void RemoveAllColumnSorting()
		{
			if (options.sortingColumns == null)
			{
				return;
			}
			options.sortingColumns.Clear();
		}

		/// <summary>
		/// Sets single string value for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="value">Value of the parameter.</param>
		public void SetParameterValue(string parameter, string value)
		{
			// Each typed overload fixes the DataType it sends; SetValueInternal rejects it if the
			// parameter does not accept that type.
			SetValueInternal(service.FindParameter(parameter), DataType.Text, value);
		}
		
		/// <summary>
		/// Sets range of string values for export-service range parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="from">Start value of the range.</param>
		/// <param name="to">End value of the range.</param>
		public void SetParameterValue(string parameter, string from, string to)
		{
			// ConvertArray returns null for a null bound, and SetValueInternal then throws
			// ArgumentNullException.
			SetValueInternal(service.FindParameter(parameter), DataType.Text, ConvertArray(from, to));
		}
		
		/// <summary>
		/// Sets array of string values for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="values">Array of string values to set.</param>
		public void SetParameterValue(string parameter, IEnumerable<string> values)
		{
			// Null items are dropped; an empty or all-null sequence becomes null and is rejected
			// as a null value.
			SetValueInternal(service.FindParameter(parameter), DataType.Text, ConvertArray(values));
		}
		
		/// <summary>
		/// Sets single integer value for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="value">Value of the parameter.</param>
		public void SetParameterValue(string parameter, int value)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Integer, value);
		}
		
		/// <summary>
		/// Sets range of integer values for export-service range parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="from">Start value of the range.</param>
		/// <param name="to">End value of the range.</param>
		public void SetParameterValue(string parameter, int from, int to)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Integer, ConvertArray(from, to));
		}
		
		/// <summary>
		/// Sets array of integer values for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="values">Array of integer values to set.</param>
		public void SetParameterValue(string parameter, IEnumerable<int> values)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Integer, ConvertArray(values));
		}
		
		/// <summary>
		/// Sets single long integer value for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="value">Value of the parameter.</param>
		public void SetParameterValue(string parameter, long value)
		{
			// Long values are sent as INTEGER, the same as int values.
			SetValueInternal(service.FindParameter(parameter), DataType.Integer, value);
		}
		
		/// <summary>
		/// Sets range of long integer values for export-service range parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="from">Start value of the range.</param>
		/// <param name="to">End value of the range.</param>
		public void SetParameterValue(string parameter, long from, long to)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Integer, ConvertArray(from, to));
		}
		
		/// <summary>
		/// Sets array of long integer values for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="values">Array of long integer values to set.</param>
		public void SetParameterValue(string parameter, IEnumerable<long> values)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Integer, ConvertArray(values));
		}
		
		/// <summary>
		/// Sets single decimal value for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="value">Value of the parameter.</param>
		public void SetParameterValue(string parameter, decimal value)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Decimal, value);
		}
		
		/// <summary>
		/// Sets range of decimal values for export-service range parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="from">Start value of the range.</param>
		/// <param name="to">End value of the range.</param>
		public void SetParameterValue(string parameter, decimal from, decimal to)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Decimal, ConvertArray(from, to));
		}
		
		/// <summary>
		/// Sets array of decimal values for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="values">Array of decimal values to set.</param>
		public void SetParameterValue(string parameter, IEnumerable<decimal> values)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Decimal, ConvertArray(values));
		}
		
		/// <summary>
		/// Sets single Boolean value for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="value">Value of the parameter.</param>
		public void SetParameterValue(string parameter, bool value)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Boolean, value);
		}
		
		/// <summary>
		/// Sets range of Boolean values for export-service range parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="from">Start value of the range.</param>
		/// <param name="to">End value of the range.</param>
		public void SetParameterValue(string parameter, bool from, bool to)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Boolean, ConvertArray(from, to));
		}
		
		/// <summary>
		/// Sets array of Boolean values for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="values">Array of boolean values to set.</param>
		public void SetParameterValue(string parameter, IEnumerable<bool> values)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Boolean, ConvertArray(values));
		}
		
		/// <summary>
		/// Sets single DATETIME value for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="value">Value of the parameter.</param>
		public void SetParameterValue(string parameter, DateTime value)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Datetime, value);
		}
		
		/// <summary>
		/// Sets range of DATETIME values for export-service range parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="from">Start value of the range.</param>
		/// <param name="to">End value of the range.</param>
		public void SetParameterValue(string parameter, DateTime from, DateTime to)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Datetime, ConvertArray(from, to));
		}
		
		/// <summary>
		/// Sets array of DATETIME values for export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="values">Array of DATETIME values to set.</param>
		public void SetParameterValue(string parameter, IEnumerable<DateTime> values)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.Datetime, ConvertArray(values));
		}
		
		/// <summary>
		/// Sets single hierarchical node to export-service parameter based on LOOKUP type.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="value">Hierarchical node to set.</param>
		public void SetParameterValue(string parameter, IHierarchyNode value)
		{
			// Sends the node's unique name rather than the node itself.
			SetValueInternal(service.FindParameter(parameter), DataType.List, new object[] { value.UniqueName });
		}

		/// <summary>
		/// Sets array of hierarchical nodes to export-service parameter based on LOOKUP type.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="values">Array of hierarchical nodes to set.</param>
		public void SetParameterValue(string parameter, IEnumerable<IHierarchyNode> values)
		{
			// Unique names are collected first so that the shared ConvertArray drops nulls and
			// rejects an empty set in one place.
			List<string> valuesInternal = new List<string>();
			foreach (IHierarchyNode node in values)
			{
				valuesInternal.Add(node.UniqueName);
			}
			SetValueInternal(service.FindParameter(parameter), DataType.List, ConvertArray(valuesInternal));
		}

		/// <summary>
		/// Sets single element from LOOKUP hierarchy to export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="elementUniqueName">Unique name of hierarchical element to set.</param>
		public void SetParameterLookupValue(string parameter, string elementUniqueName)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.List, new object[] { elementUniqueName });
		}

		/// <summary>
		/// Sets array of elements from LOOKUP hierarchy to export-service parameter.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="elementUniqueNames">Unique names of hierarchical elements to set.</param>
		public void SetParameterLookupValue(string parameter, IEnumerable<string> elementUniqueNames)
		{
			SetValueInternal(service.FindParameter(parameter), DataType.List, ConvertArray(elementUniqueNames));
		}

		/// <summary>
		/// Sets single parameter's value from string.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="value">Value of the parameter.</param>
		public void SetParameterValueFromString(string parameter, string value)
		{
			IExportServiceParameter parameterObject = service.FindParameter(parameter);
			// Unlike the typed setters, an unknown parameter name is ignored here instead of
			// raising InvalidOperationException.
			if (parameterObject == null)
			{
				return;
			}
			// The value is parsed against the parameter's own type, so the type check in
			// SetValueInternal always compares the parameter with itself.
			SetValueInternal(parameterObject, parameterObject.Type, ParseValue(parameterObject, value));
		}
		
		/// <summary>
		/// Sets range of parameter's value.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="from">From value of the range.</param>
		/// <param name="to">To value of the range.</param>
		public void SetParameterValueFromString(string parameter, string from, string to)
		{
			IExportServiceParameter parameterObject = service.FindParameter(parameter);
			if (parameterObject == null)
			{
				return;
			}
			// A null bound is passed on as a null element, because ConvertArray is not used on
			// this path.
			SetValueInternal(parameterObject, parameterObject.Type, new object[] { ParseValue(parameterObject, from), ParseValue(parameterObject, to) });
		}
		
		/// <summary>
		/// Sets array of parameter's values.
		/// </summary>
		/// <param name="parameter">Name of the parameter to set.</param>
		/// <param name="values">Values of the parameter.</param>
		public void SetParameterValueFromString(string parameter, IEnumerable<string> values)
		{
			IExportServiceParameter parameterObject = service.FindParameter(parameter);
			if (parameterObject == null)
			{
				return;
			}
			List<object> array = new List<object>();
			foreach (string stringValue in values)
			{
				// Null strings parse to null and stay in the array; a parse failure throws before
				// any value is stored.
				array.Add(ParseValue(parameterObject, stringValue));
			}
			object[] resultArray = new object[array.Count];
			array.CopyTo(resultArray);
			SetValueInternal(parameterObject, parameterObject.Type, resultArray);
		}
		
		/// <summary>
		/// Executes service and gets results as ResultReader.
		/// </summary>
		/// <returns>Result reader or null if no output-columns was specified.</returns>
		public IResultReader ExecuteNative()
		{
			// A null result means no output columns were chosen, and the method then returns null
			// instead of an empty reader.
			ESResultPage result = ExecuteInternal();
			if (result == null)
			{
				return null;
			}
			return new ResultReader(service.Bridge, result, options.outputColumns, pageSize);
		}

		/// <summary>
		/// Executes service and gets results as DbDataReader.
		/// </summary>
		/// <returns>Result reader or null if no output-columns was specified.</returns>
		public DbDataReader Execute()
		{
			ESResultPage result = ExecuteInternal();
			if (result == null)
			{
				return null;
			}
			// Column types are resolved at this point, so later changes to the executor do not
			// affect a reader that is already open.
			return new DataResultReader(service.Bridge, result, options.outputColumns, GetColumnTypes(), pageSize);
		}

		/// <summary>
		/// Finds sorting options by name of column.
		/// </summary>
		/// <param name="uniqueName">Unique name of column to find sorting options for.</param>
		/// <returns>Found sorting options or null if not found.</returns>
		private SortColumn FindSortColumn(string uniqueName)
		{
			if (options.sortingColumns == null)
			{
				return null;
			}
			foreach (SortColumn column in options.sortingColumns)
			{
				// The comparison is case-insensitive, and it throws if an entry's Column is null,
				// which the setters never store.
				if (column.Column.Equals(uniqueName, StringComparison.InvariantCultureIgnoreCase))
				{
					return column;
				}
			}
			return null;
		}
		
		/// <summary>
		/// Gets array of .NET base types for registered output-columns of the executor.
		/// </summary>
		/// <returns>List of base types.</returns>
		private List<Type> GetColumnTypes()
		{
			List<Type> types = new List<Type>();
			if (options.outputColumns == null)
			{
				return types;
			}
			IOutputColumn column;
			foreach (string columnName in options.outputColumns)
			{
				// A name that the service does not know is typed as object, so the list keeps one
				// type per output column.
				column = service.Columns[columnName];
				if (column == null)
				{
					types.Add(typeof(object));
					continue;
				}
				switch (column.Type)
				{
					case DataType.Boolean:
						{
							types.Add(typeof(bool));
						}
						break;
					case DataType.Datetime:
						{
							types.Add(typeof(DateTime));
						}
						break;
					case DataType.Decimal:
						{
							types.Add(typeof(decimal));
						}
						break;
					case DataType.Integer:
						{
							// INTEGER columns map to long, so reading them through GetInt32 fails
							// on the unboxing cast.
							types.Add(typeof(long));
						}
						break;
					case DataType.Text:
						{
							types.Add(typeof(string));
						}
						break;
					default:
						{
							types.Add(typeof(object));
						}
						break;
				}
			}
			return types;
		}

		/// <summary>
		/// Converts range of two values to array representation, which is common in Bridge.
		/// </summary>
		/// <param name="from">First value of the array.</param>
		/// <param name="to">Second value of the array.</param>
		/// <returns>Array representation of passed values or null if at least one of the values is null.</returns>
		private object[] ConvertArray(object from, object to)
		{
			// Both bounds are required; in effect, a half-open range is rejected as a null value.
			if (from == null || to == null)
			{
				return null;
			}
			return new object[2] { from, to };
		}

		/// <summary>
		/// Convers enumerable object to array representation, which is common in Bridge.
		/// </summary>
		/// <param name="values">Enumerable object to convert.</param>
		/// <returns>Array representation of passed object or null if no values was found.</returns>
		private object[] ConvertArray(System.Collections.IEnumerable values)
		{
			List<object> array = new List<object>();
			foreach (object value in values)
			{
				// Null entries are dropped silently. For example, {1, null, 3} becomes a
				// two-element array.
				if (value != null)
				{
					array.Add(value);
				}
			}
			if (array.Count == 0)
			{
				return null;
			}
			object[] resultArray = new object[array.Count];
			array.CopyTo(resultArray);
			return resultArray;
		}

		/// <summary>
		/// Converts string value to corresponding type instance.
		/// </summary>
		/// <param name="parameter">Parameter to get value for.</param>
		/// <param name="stringValue">String value of the parameter.</param>
		/// <returns>Actual value for the parameter which corresponds its type.</returns>
		private object ParseValue(IExportServiceParameter parameter, string stringValue)
		{
			if (stringValue == null)
			{
				return null;
			}
			switch (parameter.Type)
			{
				case DataType.Boolean:
					{
						bool value;
						if (!bool.TryParse(stringValue, out value))
						{
							throw new ArgumentException(string.Format("Parameter '{0}' must have Boolean value.", parameter.UniqueName));
						}
						return value;
					}
				case DataType.Datetime:
					{
						// Shortcut date parameters keep the raw text, matching the TEXT type that
						// SetValueInternal records for shortcuts.
						if (parameter.HasShortcutValue)
						{
							return stringValue;
						}
						DateTime value;
						// DateTime and decimal parsing use the current culture, so the same string
						// can be parsed differently on another machine.
						if (!DateTime.TryParse(stringValue, out value))
						{
							throw new ArgumentException(string.Format("Parameter '{0}' must have DateTime value.", parameter.UniqueName));
						}
						return value;
					}
				case DataType.Decimal:
					{
						decimal value;
						if (!decimal.TryParse(stringValue, out value))
						{
							throw new ArgumentException(string.Format("Parameter '{0}' must have Decimal value.", parameter.UniqueName));
						}
						return value;
					}
				case DataType.BigInteger:
					{
						long value;
						if (!long.TryParse(stringValue, out value))
						{
							throw new ArgumentException(string.Format("Parameter '{0}' must have Long value.", parameter.UniqueName));
						}
						return value;
					}
				case DataType.Integer:
					{
						int value;
						if (!int.TryParse(stringValue, out value))
						{
							throw new ArgumentException(string.Format("Parameter '{0}' must have Integer value.", parameter.UniqueName));
						}
						return value;
					}
				case DataType.Text:
				case DataType.List:
					{
						return stringValue;
					}
			}
			// Any other type yields null, which SetValueInternal then rejects for single values.
			return null;
		}

		/// <summary>
		/// Sets/updates actual value for parameter.
		/// </summary>
		/// <param name="parameter">Parameter to update its value.</param>
		/// <param name="type">Type of passed values.</param>
		/// <param name="value">Values to set.</param>
		private void SetValueInternal(IExportServiceParameter parameter, DataType type, object value)
		{
			if (parameter == null)
			{
				throw new InvalidOperationException("Trying to set value for not existing parameter.");
			}
			if(parameter.IsFixed)
			{
				throw new InvalidOperationException(string.Format("Cannot set value for fixed parameter '{0}'", parameter.UniqueName));
			}
			if (value == null)
			{
				throw new ArgumentNullException(string.Format("Parameter '{0}' cannot have 'null' value.", parameter.UniqueName));
			}
			// Assumes every parameter is an ExportServiceParameter; for any other implementation
			// the cast yields null and this line throws.
			if (!((parameter as ExportServiceParameter).AcceptsValue(type)))
			{
				throw new InvalidOperationException(string.Format("Parameter '{0}' is not of '{1}' type.", parameter.UniqueName, type));
			}
			// Both dictionaries are created together, so a parameter always has entries in both of
			// them.
			if (options.parameters == null)
			{
				options.parameters = new Dictionary<string, object>();
				options.parameterTypes = new Dictionary<string, ESObjectData.DataType>();
			}
			// On a repeat call only the value is replaced; the recorded type stays as it was
			// stored the first time.
			if (options.parameters.ContainsKey(parameter.UniqueName))
			{
				options.parameters[parameter.UniqueName] = value;
				return;
			}
			// The stored type is the parameter's declared type, not the overload's type.
			ESObjectData.DataType typeToSet = (parameter as ExportServiceParameter).Data.dataType;
			if (parameter.HasShortcutValue)
			{
				// All shortcut parameters are of type TEXT.
				typeToSet = ESObjectData.DataType.Text;
			}
			options.parameters.Add(parameter.UniqueName, value);
			options.parameterTypes.Add(parameter.UniqueName, typeToSet);
		}
		
		/// <summary>
		/// Executes export-service without any additional logic (cannot use page handle).
		/// </summary>
		/// <returns>Result of the execution or null if no output-columns was specified.</returns>
		private ESResultPage ExecuteInternal()
		{
			if (options.outputColumns == null || options.outputColumns.Count == 0)
			{
				return null;
			}
			ESResultPage result = null;
			// Paging is used only when PageSize has been set; otherwise the whole result is
			// requested in one call.
			if (pageSize < 1)
			{
				result = service.Bridge.ExecuteES(service.Data, options);
			}
			else
			{
				result = service.Bridge.ExecuteESPaged(service.Data, options, pageSize);
			}
			return result;
		}

		private ExportService service;
		
		private int pageSize;
		
		private ESExecutionOption options;
	}
}
