using System.Collections;
using System.Collections.Generic;
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Base of every object of the metadata tree: holds its parent and its bridge data, and reaches the bridge and
	/// the metadata service through the parent.
	/// </summary>
	internal abstract class ExportServiceObject<TRoot, TParent, TData> : IRootAccessor<TRoot>
		where TParent : class, IRootAccessor<TRoot>
		where TData : ESObjectData
	{
		protected ExportServiceObject(TParent _parent, TData _data)
		{
			parent = _parent;
			data = _data;
		}

		public string UniqueName { get { return data.uniqueName; } }

		public string DisplayName { get { return data.displayName; } }

		public string Description { get { return data.description; } }

		/// <summary>
		/// Bridge data of the object.
		/// </summary>
		public TData Data { get { return data; } }

		/// <summary>
		/// Parent object in the tree.
		/// </summary>
		public TParent ParentObject { get { return parent; } }

		public virtual IDataServiceBridge Bridge { get { return parent.Bridge; } }

		public virtual TRoot Root { get { return parent.Root; } }

		protected TParent parent;

		protected TData data;
	}

	/// <summary>
	/// Base of the collections of the metadata tree, keyed by unique name and filled on first access.
	/// </summary>
	internal abstract class ExportServiceObjects<TParent, TItem> : IEnumerable<TItem> where TItem : class
	{
		protected ExportServiceObjects(TParent _parent)
		{
			parent = _parent;
		}

		/// <summary>
		/// Fills objects; false when the bridge gave nothing, so the next access tries again.
		/// </summary>
		protected abstract bool FillCollection();

		protected void OnAccess()
		{
			if (filled)
			{
				return;
			}
			objects = new Dictionary<string, TItem>();
			filled = FillCollection();
		}

		public int Count
		{
			get
			{
				OnAccess();
				return objects.Count;
			}
		}

		public TItem this[string uniqueName]
		{
			get
			{
				if (uniqueName == null)
				{
					return null;
				}
				OnAccess();
				TItem item;
				objects.TryGetValue(uniqueName, out item);
				return item;
			}
		}

		public bool Contains(string uniqueName)
		{
			return this[uniqueName] != null;
		}

		public IEnumerator<TItem> GetEnumerator()
		{
			OnAccess();
			return objects.Values.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		protected TParent parent;

		protected Dictionary<string, TItem> objects;

		private bool filled;
	}
}
