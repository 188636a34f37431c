using System;
using System.Collections.Generic;

using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Represents service to work with metadata of Export Services - 
	/// helps locate and work with services and groups, retrieve information about parameters and columns.
	/// </summary>
	internal class MetadataService : IMetadataService, IRootAccessor<MetadataService>
	{
		/// <summary>
		/// Creates new instance of a service.
		/// </summary>
		/// <param name="_bridge">Reference to a bridge object to access the server.</param>
		public MetadataService(IDataServiceBridge _bridge)
		{
			if (_bridge == null) throw new ArgumentNullException("ExportServicesService: Bridge cannot be null.");
			bridge = _bridge;
			groups = new Dictionary<string, ExportServiceGroup>();
			services = new Dictionary<string, ExportService>();
			dimensions = new Dictionary<string, Dimension>();
		}

		/// <summary>
		/// Gets root group of folder tree.
		/// </summary>
		/// <returns>Root group of folder tree. It contains other folders and services as its children.</returns>
		public IExportServiceGroup RootGroup
		{
			get
			{
				if (bridge == null) throw new InvalidOperationException("ExportServicesService was already closed.");
				if (root == null)
				{
					// With a null path, the first item is taken as the root; if the bridge returns
					// nothing, root stays null and a null is returned.
					ESObjectDataCollection temp = bridge.GetESObject(null, -1, ESObjectData.Type.Group);
					if (temp != null)
					{
						root = new ExportServiceRootGroup(this, temp.GetItem(0));
					}
				}
				return root;
			}
		}

		/// <summary>
		/// Finds an export service group by its path. Path in bridge's ESObjectData has format:
		/// Group/Subgroup/Last subgroup
		/// </summary>
		/// <param name="path">Path to the group.</param>
		/// <returns>Found group or null.</returns>
		public IExportServiceGroup FindGroup(string path)
		{
			if (bridge == null) throw new InvalidOperationException("ExportServicesService was already closed.");
			ExportServiceGroup result;
			// Paths are cached under the last group's unique name, so this hit works only when the
			// path matches that key.
			if (groups.TryGetValue(path, out result))
			{
				return result;
			}
			ESObjectDataCollection groupCollection = bridge.GetESObject(path, -1, ESObjectData.Type.Group);
			if (groupCollection == null)
			{
				return null;
			}
			ExportServiceGroup lastParent = RootGroup as ExportServiceGroup;
			// Each group in the returned chain becomes the parent of the next, which builds the
			// tree from the root downward.
			foreach (ESObjectData group in groupCollection)
			{
				if (group.type == ESObjectData.Type.Group)
				{
					if (!groups.TryGetValue(group.uniqueName, out result))
					{
						result = CreateOrGetGroup(lastParent, group);
						lastParent = result;
					}
					else
					{
						lastParent = result;
					}
				}
			}
			// Returns the last group in the chain; with no groups in it, result is left null from
			// the failed lookup.
			return result;
		}

		/// <summary>
		/// Finds an export service by its unique name. Service path has the following format:
		/// Group/Subgroup/Last subgroup/Service.
		/// </summary>
		/// <param name="name">Unique name to the service.</param>
		/// <returns>Found service or null.</returns>
		public IExportService FindService(string name)
		{
			if (bridge == null) throw new InvalidOperationException("ExportServicesService was already closed.");
			ExportService result = null;
			if (services.TryGetValue(name, out result))
			{
				return result;
			}
			ESObjectDataCollection groupCollection = bridge.GetESObject(name, -1, ESObjectData.Type.Service);
			if (groupCollection == null)
			{
				return null;
			}
			ExportServiceGroup temp;
			ExportServiceGroup lastParent = RootGroup as ExportServiceGroup;
			// The collection lists the groups on the path and then the service; the service is
			// attached to the group processed last.
			foreach (ESObjectData group in groupCollection)
			{
				if (group.type == ESObjectData.Type.Group)
				{
					if (!groups.TryGetValue(group.uniqueName, out temp))
					{
						lastParent = CreateOrGetGroup(lastParent, group);
					}
					else
					{
						lastParent = temp;
					}
				}
				else
				{
					result = CreateOrGetService(lastParent, group);
				}
			}
			return result;
		}

		/// <summary>
		/// Closes the existing connection and frees up all memory allocation used for this and other object associated with the connection.
		/// </summary>
		/// <remarks>After connection being closed this object and all its friends become invalid.</remarks>
		public void Close()
		{
			// Calling Close twice throws, because bridge is null after the first call; the cached
			// groups and services are kept.
			bridge.Close();
			bridge = null;
			root = null;
		}

		/// <summary>
		/// Gets root of the service.
		/// </summary>
		public MetadataService Root
		{
			get
			{
				return this;
			}
		}

		/// <summary>
		/// Gets bridge object to access the server.
		/// </summary>
		public IDataServiceBridge Bridge
		{
			get
			{
				return bridge;
			}
		}

		/// <summary>
		/// Gets or creates new group object based on provided parent and data.
		/// </summary>
		/// <param name="parent">Parent of the group.</param>
		/// <param name="groupData">Actual group's data.</param>
		public ExportServiceGroup CreateOrGetGroup(ExportServiceGroup parent, ESObjectData groupData)
		{
			ExportServiceGroup result;
			// Caching means each unique name maps to exactly one object, so a parent passed in
			// later is ignored for a name already known.
			if(groups.TryGetValue(groupData.uniqueName, out result))
			{
				return result;
			}
			result = new ExportServiceGroup(parent, groupData);
			groups.Add(result.UniqueName, result);
			return result;
		}
		
		/// <summary>
		/// Gets or creates new export service object based on provided parent and data.
		/// </summary>
		/// <param name="parent">Parent of the service.</param>
		/// <param name="serviceData">Actual service's data.</param>
		/// <returns>Instance of service.</returns>
		public ExportService CreateOrGetService(ExportServiceGroup parent, ESObjectData serviceData)
		{
			ExportService result;
			if(services.TryGetValue(serviceData.uniqueName, out result))
			{
				return result;
			}
			result = new ExportService(parent, serviceData);
			services.Add(result.UniqueName, result);
			return result;
		}
		
		/// <summary>
		/// Gets or creates instance of hierarchy.
		/// </summary>
		/// <param name="dimensionData">Data of the hierarchy to work with.</param>
		public Dimension CreateOrGetDimension(ESObjectData dimensionData)
		{
			Dimension result;
			if(dimensions.TryGetValue(dimensionData.uniqueName, out result))
			{
				return result;
			}
			result = new Dimension(this, dimensionData);
			dimensions.Add(result.UniqueName, result);
			return result;
		}
		
		/// <summary>
		/// Bridge to access server's functions.
		/// </summary>
		private IDataServiceBridge bridge;

		/// <summary>
		/// Stores a single instance of root group.
		/// </summary>
		private ExportServiceRootGroup root;

		/// <summary>
		/// Map of created groups by theirs unique names.
		/// </summary>
		private Dictionary<string, ExportServiceGroup> groups;

		/// <summary>
		/// Map of created services by theirs unique names.
		/// </summary>
		private Dictionary<string, ExportService> services;

		/// <summary>
		/// Map of created hierarchies (dimensions).
		/// </summary>
		private Dictionary<string, Dimension> dimensions;
	}
}
