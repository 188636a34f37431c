/*
 * Models an export service in the metadata tree: its output columns and its parameters are fetched
 * lazily from the bridge and cached, and GetExecutor hands out executors to run it. Parameters
 * come in two forms. One is a collection of top-level parameter objects; the other is a flat list
 * of every parameter's bridge data, sub parameters included. Refresh re-reads the service's data
 * and clears all three caches. OutputColumns keeps the columns both keyed by unique name and in
 * the service's order.
 */
using System;
using System.Collections.Generic;
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Export service: its output columns and parameters, and executors to run it.
	/// </summary>
	internal class ExportService : ExportServiceObject<MetadataService, ExportServiceGroup, ESObjectData>, IExportService
	{
		public ExportService(ExportServiceGroup _parent, ESObjectData _data)
			: base(_parent, _data)
		{
		}

		public IExportServiceGroup Parent
		{
			get { return parent; }
		}

		public IOutputColumns Columns
		{
			get
			{
				// Lazy; Refresh sets this back to null.
				if (columns == null)
				{
					columns = new OutputColumns(this);
				}
				return columns;
			}
		}

		public IExportServiceParameters Parameters
		{
			// Top-level parameters only; sub parameters hang below their parent parameter.
			get { return ParameterCollection; }
		}

		public IExportServiceParameter FindParameter(string uniqueName)
		{
			return ParameterCollection.FindParameter(uniqueName);
		}

		public IExportServiceExecutor GetExecutor()
		{
			// A new executor on each call, so executors share no run state.
			return new ExportServiceExecutor(this);
		}

		public bool Refresh()
		{
			// Kept before the refresh because data is null when it fails.
			string uniqueName = data.uniqueName;
			data = Bridge.RefreshESObject(data);
			if (data == null)
			{
				throw new ObjectDeletedException(String.Format("Export service '{0}' was deleted or is not accessible.", uniqueName));
			}
			// All three caches are cleared so nothing built from the old data survives the
			// refresh.
			columns = null;
			parameters = null;
			parametersData = null;
			return true;
		}

		/// <summary>
		/// Bridge data of all parameters of the service, sub parameters included.
		/// </summary>
		public List<ESParameterData> ParametersData
		{
			get
			{
				if (parametersData == null)
				{
					// The list is created before the bridge call, so a null answer caches an empty
					// list and is not asked again until Refresh. This differs from the
					// collections, which retry.
					parametersData = new List<ESParameterData>();
					ESObjectDataCollection items = Bridge.GetESChildObjects(data, ESObjectData.Type.Parameter);
					if (items != null)
					{
						foreach (ESObjectData item in items)
						{
							// Each parameter child must be an ESParameterData, or the cast throws
							// InvalidCastException.
							parametersData.Add((ESParameterData)item);
						}
					}
				}
				return parametersData;
			}
		}

		private ExportServiceParameters ParameterCollection
		{
			get
			{
				if (parameters == null)
				{
					// A null parent parameter marks the service's top-level parameters.
					parameters = new ExportServiceParameters(this, null);
				}
				return parameters;
			}
		}

		private OutputColumns columns;

		private ExportServiceParameters parameters;

		private List<ESParameterData> parametersData;
	}

	/// <summary>
	/// Output column of an export service.
	/// </summary>
	internal class OutputColumn : ExportServiceObject<MetadataService, ExportService, ESColumnData>, IOutputColumn
	{
		public OutputColumn(ExportService _parent, ESColumnData _data)
			: base(_parent, _data)
		{
		}

		public DataType Type
		{
			get { return EnumConvertor.Convert(data.dataType); }
		}

		public ColumnSortingOrder SortingOrder
		{
			get { return EnumConvertor.Convert(data.sorting); }
		}
	}

	/// <summary>
	/// Output columns of an export service, in the service's order.
	/// </summary>
	internal class OutputColumns : ExportServiceObjects<ExportService, IOutputColumn>, IOutputColumns
	{
		public OutputColumns(ExportService _parent) : base(_parent)
		{
		}

		protected override bool FillCollection()
		{
			// Reset on each fill, as OnAccess resets the dictionary, so a retry after a null
			// answer starts from empty lists.
			columns = new List<IOutputColumn>();
			var items = parent.Bridge.GetESChildObjects(parent.Data, ESObjectData.Type.Column);
			if (items == null)
			{
				return false;
			}
			foreach (ESObjectData data in items)
			{
				// Built before the duplicate check; for a repeated unique name it is dropped, and
				// the first column is kept in both the dictionary and the ordered list.
				OutputColumn column = new OutputColumn(parent, (ESColumnData)data);
				if (!objects.ContainsKey(data.uniqueName))
				{
					objects.Add(data.uniqueName, column);
					columns.Add(column);
				}
			}
			return true;
		}

		/// <summary>
		/// All columns in the service's order.
		/// </summary>
		public List<IOutputColumn> Columns
		{
			get
			{
				OnAccess();
				return columns;
			}
		}

		/// <summary>
		/// Indexes the ordered list, not the dictionary; an index outside 0 to Count-1 throws
		/// ArgumentOutOfRangeException.
		/// </summary>
		public IOutputColumn this[int index]
		{
			get
			{
				OnAccess();
				return columns[index];
			}
		}

		private List<IOutputColumn> columns;
	}
}
