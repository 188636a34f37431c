/*
 * Configures and runs one export service: the caller chooses output columns and their sort order,
 * assigns parameter values, then executes. Results come back either through the paged
 * IResultReader or through a standard DbDataReader. Column and sorting calls accept either an
 * IOutputColumn or its unique name. Parameter setters come in single, range and list forms for
 * each supported value type.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service executor interface
	public interface IExportServiceExecutor
	{
		// retrieves exetuted export service
		IExportService ExportService { get; }
		// retrieves or sets page size used by query
		int PageSize { get; set; }
		// retrieves or sets output row limit
		int RowLimit { get; set; }

		// columns configurations
		void AddOutputColumn(IOutputColumn column);
		void AddOutputColumn(string uniqueName);
		void AddAllOutputColumns();
		void RemoveOutputColumn(IOutputColumn column);
		void RemoveOutputColumn(string uniqueName);
		void RemoveAllOutputColumns();
		void SetColumnSorting(IOutputColumn column, ColumnSortingOrder order);
		void SetColumnSorting(string uniqueName, ColumnSortingOrder order);
		void RemoveColumnSorting(IOutputColumn column);
		void RemoveColumnSorting(string uniqueName);
		void RemoveAllColumnSorting();

		// parameters configuration
		void SetParameterValue(string parameter, string value);
		/// <summary>
		/// The from/to overloads describe a range and the IEnumerable overloads a list, the two
		/// shapes IParameterValue reports through IsRange and IsList.
		/// </summary>
		void SetParameterValue(string parameter, string from, string to);
		void SetParameterValue(string parameter, IEnumerable<string> values);
		void SetParameterValue(string parameter, int value);
		void SetParameterValue(string parameter, int from, int to);
		void SetParameterValue(string parameter, IEnumerable<int> values);
		void SetParameterValue(string parameter, long value);
		void SetParameterValue(string parameter, long from, long to);
		void SetParameterValue(string parameter, IEnumerable<long> values);
		void SetParameterValue(string parameter, decimal value);
		void SetParameterValue(string parameter, decimal from, decimal to);
		void SetParameterValue(string parameter, IEnumerable<decimal> values);
		void SetParameterValue(string parameter, bool value);
		void SetParameterValue(string parameter, bool from, bool to);
		void SetParameterValue(string parameter, IEnumerable<bool> values);
		void SetParameterValue(string parameter, DateTime value);
		void SetParameterValue(string parameter, DateTime from, DateTime to);
		void SetParameterValue(string parameter, IEnumerable<DateTime> values);
		/// <summary>
		/// Lookup nodes can be passed here as IHierarchyNode objects or, through
		/// SetParameterLookupValue, by their unique names.
		/// </summary>
		void SetParameterValue(string parameter, IHierarchyNode value);
		void SetParameterValue(string parameter, IEnumerable<IHierarchyNode> values);
		void SetParameterLookupValue(string parameter, string nodeUniqueName);
		void SetParameterLookupValue(string parameter, IEnumerable<string> nodeUniqueNames);
		void SetParameterValueFromString(string parameter, string value);
		void SetParameterValueFromString(string parameter, string from, string to);
		void SetParameterValueFromString(string parameter, IEnumerable<string> values);

		// execution methods
		IResultReader ExecuteNative();
		/// <summary>
		/// Returns rows through the ADO.NET DbDataReader base class instead of the paged
		/// IResultReader that ExecuteNative gives.
		/// </summary>
		DbDataReader Execute();
	}
}
