/*
 * Models a folder in the export-service tree: its child groups and its services are collections
 * built lazily through the bridge. Refresh re-reads the data and drops both. Child groups are
 * obtained from the metadata service's CreateOrGetGroup instead of being constructed here. The
 * root group has no parent, so it overrides Bridge and Root to answer from the metadata service it
 * was given.
 */
using System;
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Folder of export services and other groups.
	/// </summary>
	internal class ExportServiceGroup : ExportServiceObject<MetadataService, ExportServiceGroup, ESObjectData>, IExportServiceGroup
	{
		public ExportServiceGroup(ExportServiceGroup _parent, ESObjectData _data)
			: base(_parent, _data)
		{
		}

		public IExportServiceGroup Parent
		{
			get { return parent; }
		}

		public IExportServiceGroups Groups
		{
			get
			{
				// Lazy; Refresh resets it.
				if (groups == null)
				{
					groups = new ExportServiceGroups(this);
				}
				return groups;
			}
		}

		public IExportServices Services
		{
			get
			{
				if (services == null)
				{
					services = new ExportServices(this);
				}
				return services;
			}
		}

		public bool Refresh()
		{
			string uniqueName = data.uniqueName;
			// The name is kept before the refresh because data is null when the refresh fails.
			data = Bridge.RefreshESObject(data);
			if (data == null)
			{
				throw new ObjectDeletedException(String.Format("Group '{0}' was deleted or is not accessible.", uniqueName));
			}
			groups = null;
			services = null;
			return true;
		}

		private ExportServiceGroups groups;

		private ExportServices services;
	}

	/// <summary>
	/// Top group of the tree; it has no parent and reaches the bridge through the metadata service.
	/// </summary>
	internal class ExportServiceRootGroup : ExportServiceGroup
	{
		/// <summary>
		/// The parent is null, so the base Bridge and Root, which go through the parent, would
		/// throw; both are overridden below.
		/// </summary>
		public ExportServiceRootGroup(MetadataService _service, ESObjectData _data)
			: base(null, _data)
		{
			service = _service;
		}

		public override IDataServiceBridge Bridge
		{
			get { return service.Bridge; }
		}

		public override MetadataService Root
		{
			get { return service; }
		}

		private MetadataService service;
	}

	/// <summary>
	/// Child groups of a group.
	/// </summary>
	internal class ExportServiceGroups : ExportServiceObjects<ExportServiceGroup, IExportServiceGroup>, IExportServiceGroups
	{
		public ExportServiceGroups(ExportServiceGroup _parent) : base(_parent)
		{
		}

		protected override bool FillCollection()
		{
			// A null answer returns false, so the group list is fetched again on the next access.
			var items = parent.Bridge.GetESChildObjects(parent.Data, ESObjectData.Type.Group);
			if (items == null)
			{
				return false;
			}
			foreach (ESObjectData data in items)
			{
				if (!objects.ContainsKey(data.uniqueName))
				{
					// A repeated unique name keeps the first group.
					objects.Add(data.uniqueName, parent.Root.CreateOrGetGroup(parent, data));
				}
			}
			return true;
		}
	}
}
