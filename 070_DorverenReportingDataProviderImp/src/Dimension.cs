/*
 * Wraps a lookup dimension's bridge data and reaches its hierarchies through the bridge. The
 * hierarchies are built lazily, keyed by unique name, and FindNode searches them in turn. Refresh
 * replaces the data through the bridge and drops the cached hierarchies, so the next access
 * fetches them again.
 */
using System;
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Lookup dimension of parameters, with its hierarchies.
	/// </summary>
	internal class Dimension : ExportServiceObject<MetadataService, MetadataService, ESObjectData>, IDimension
	{
		public Dimension(MetadataService _service, ESObjectData _data)
			: base(_service, _data)
		{
		}

		public bool IsFlatList
		{
			get
			{
				// The data is typed as the base ESObjectData; only an ESDimensionData carries the
				// flag, so any other data answers false.
				ESDimensionData dimension = data as ESDimensionData;
				return dimension != null && dimension.isFlatList;
			}
		}

		public IHierarchies Hierarchies
		{
			get
			{
				// Built on first access; Refresh resets it to null to force a new fetch.
				if (hierarchies == null)
				{
					hierarchies = new Hierarchies(this);
				}
				return hierarchies;
			}
		}

		/// <summary>
		/// The node of that unique name in the first hierarchy that holds it.
		/// </summary>
		public IHierarchyNode FindNode(string uniqueName)
		{
			// Enumerating fills the collection if needed; the first hierarchy that knows the name
			// wins, and null means none did.
			foreach (IHierarchy hierarchy in Hierarchies)
			{
				IHierarchyNode node = hierarchy.FindNode(uniqueName);
				if (node != null)
				{
					return node;
				}
			}
			return null;
		}

		public bool Refresh()
		{
			// The name is kept first because data is null when the refresh fails and the message
			// still needs it.
			string uniqueName = data.uniqueName;
			data = Bridge.RefreshESObject(data);
			if (data == null)
			{
				throw new ObjectDeletedException(String.Format("Dimension '{0}' was deleted or is not accessible.", uniqueName));
			}
			hierarchies = null;
			return true;
		}

		private Hierarchies hierarchies;
	}

	/// <summary>
	/// Hierarchies of a dimension.
	/// </summary>
	internal class Hierarchies : ExportServiceObjects<Dimension, IHierarchy>, IHierarchies
	{
		public Hierarchies(Dimension _parent) : base(_parent)
		{
		}

		protected override bool FillCollection()
		{
			// A null answer returns false, which leaves the collection unfilled so the next access
			// asks the bridge again.
			var items = parent.Bridge.GetESChildObjects(parent.Data, ESObjectData.Type.Hierarchy);
			if (items == null)
			{
				return false;
			}
			foreach (ESObjectData data in items)
			{
				// A repeated unique name keeps the first hierarchy and skips the rest.
				if (!objects.ContainsKey(data.uniqueName))
				{
					objects.Add(data.uniqueName, new Hierarchy(parent, data));
				}
			}
			return true;
		}
	}
}
