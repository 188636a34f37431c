/*
 * Provides a typed collection of ModelRole objects on top of DataCollectionBase, whose dictionary
 * keys members by Guid. Lookups by Guid, by position or by case-insensitive name each call
 * CheckTimeStamp and OnAccess first. CreateMember turns database rows into roles through the root
 * factory. Add creates new roles with status New, linking them to a parent Model when there is
 * one. RummageTrashcan returns a separate read-only collection of trashed roles, filled from the
 * cached trashcan or else from the server.
 */
using System.Data;
using System.Collections;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ModelRoles : DataCollectionBase
	{
		// *****************************************************************************
		// Collection members holding collection member rows
		// *****************************************************************************
		
		protected internal ModelRoles(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}
		
		// *****************************************************************************
		// Enumerator and extended properties to retrieve data
		// *****************************************************************************
		
		public ModelRole this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelRole member = (ModelRole)m_diction[key];
				// A missing key gives null, which becomes an exception only when the root's
				// IndexerThrowsException is set.
				if (member == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return member;
			}
		}
		
		public ModelRole this[int Index]
		{
			get
			{
				int i = -1;
				ModelRole tree = null;
				// Without an order list, the index counts members as the enumerator yields them;
				// an index past the end returns null.
				if (m_orderlist == null)
				{
					var enumer = GetEnumerator();
					while (enumer.MoveNext())
					{
						i = i + 1;
						tree = enumer.Current;
						if (i == Index)
						{
							return tree;
						}
					}
				}
				else
				{
					// For an index beyond the order list, members not yet listed are appended
					// under consecutive keys; for example, a list of 3 entries in a collection of
					// 5 members gains keys 3 and 4.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							if (!m_orderlist.ContainsValue(member.Identification()))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						// The stored identification is resolved through the key indexer, so
						// IndexerThrowsException applies here too.
						return this[m_orderlist[Index]];
					}
				}
				return null;
			}
		}
		
		public ModelRolesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelRolesEnumerator(base.GetEnumerator());
		}
		
		// *****************************************************************************
		// Trashcan rummage - brings a collection with trashed items from the trashcan
		// *****************************************************************************
		
		public ModelRoles RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash collection has no parent and is read-only, but it shares this collection's
			// root and where clause so that a refresh uses the same filter.
			ModelRoles trashed = new ModelRoles(null, true);
			trashed.m_isTrash = true;
			trashed.Root(Root());
			trashed.m_WhereClause = m_WhereClause;
			
			
			// insert already known trashed object into the new collection
			foreach (DictionaryEntry entry in m_trashcan)
			{
				ModelRole mdl = (ModelRole)entry.Value;
				if (mdl != null)
				{
					trashed.m_diction.Add(mdl.Identification(), mdl);
				}
			}
			
			// rummage new member from the server
			if (trashed.Count == 0)
			{
				try
				{
					trashed.Refresh(true);
					foreach (DataObjectBase member in trashed)
					{
						// Roles fetched from the server are remembered in m_trashcan for later
						// calls.
						m_trashcan[member.Identification()] = member;
					}
				}
				catch (System.Exception exc)
				{
					// Errors are logged and not rethrown; the caller then sees null if nothing was
					// found.
					Tools.Log.LOG.WriteError(exc);
				}
			}
			
			// An empty result is returned as null rather than as an empty collection.
			if (trashed.Count == 0)
			{
				return null;
			}
			return trashed;
		}
		
		// *****************************************************************************
		// Get item with name attribut
		// *****************************************************************************
		
		public ModelRole this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelRole tree = Name(memberName);
				if (tree == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return tree;
			}
		}
		
		public bool ContainsName(string name)
		{
			return !(Name(name) == null);
		}
		
		private ModelRole Name(string membername)
		{
			if (membername == null)
			{
				return null;
			}
			ModelRole tree = null;
			var enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				tree = enumer.Current;
				if (tree != null)
				{
					if (tree.Name != null)
					{
						// Both names are upper-cased, so "admin" matches "Admin"; the first match
						// in enumeration order wins.
						if (tree.Name.ToUpper().Equals(membername.ToUpper()))
						{
							return tree;
						}
					}
				}
			}
			return null;
		}
		// *****************************************************************************
		// Implementation of virtual methods to make use of this collection inside
		// the base class DataCollectionBase
		// *****************************************************************************
		
		public override string ObjectType()
		{
			return "ProjectOrModelRole";
		}
		
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		
		internal override bool IsSsoMember()
		{
			return false;
		}
		
		internal override bool MultipleParentType()
		{
			return true;
		}
		
		internal override bool CheckoutEnabled()
		{
			return true;
		}
		
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column's text is parsed into a Guid, so a value that is not Guid-formatted
			// throws here.
			System.Guid objID = new System.Guid(dr[IdentificationColumn()].ToString());
			ModelRole tree = this.Root().Factory.CreateModelRole(objID, this, IsReadOnly);
			if (tree != null)
			{
				// Row data is applied only to a role that is neither valid nor checked out, so
				// pending checked-out edits are not overwritten.
				if (!tree.IsValid && !tree.IsCheckedout)
				{
					tree.Refresh(dr);
				}
			}
			try
			{
				// The status comes from the StampStatus column; any exception from reading it or
				// from initialising the role is caught, and the role is returned as is.
				var status = (AlnoLix.ServerAPI.Database.EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
				tree.InitStatus(status, false);
				tree.PostInitialize();
			}
			catch (System.Exception)
			{
			}
			return tree;
		}
		
		// *****************************************************************************
		// Add - is used to add new members into collection
		// *****************************************************************************
		
		public ModelRole Add()
		{
			return Add(System.Guid.NewGuid());
		}
		
		public ModelRole Add(System.Guid id)
		{
			OnAccess();
			ModelRole tree = null;
			// A read-only collection throws CollectionIsReadOnlyException instead of adding.
			if (!IsReadOnly)
			{
				tree = this.Root().Factory.CreateModelRole(id, this, IsReadOnly);
				if (tree != null)
				{
					tree.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The role is linked to its Model before PostInitialize and before it enters
					// the collection.
					if (m_Parent is Model)
					{
						tree.Model = (Model)m_Parent;
					}
					tree.PostInitialize();
					this.AddMemberToCollection(tree);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			
			return tree;
		}
		
		/// <summary>
		/// Enhancement of System.Collections.IEnumerator for typed access
		/// on enumerating ModelRoles members
		/// </summary>
		public class ModelRolesEnumerator
		{
			private IEnumerator baseEnumerator;
			public ModelRolesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Typed access to current enumerated ModelRole object.
			/// </summary>
			public ModelRole Current
			{
				get
				{
					System.Collections.DictionaryEntry entry = (System.Collections.DictionaryEntry)this.baseEnumerator.Current;
					return (ModelRole)entry.Value;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
