/*
 * Wraps stored records of three kinds (status bar item actions, role permissions and menu item
 * actions) in typed collections built on DataCollectionBase, plus two DictionaryBase collections
 * that hold the saved versions of status bar item actions and role permissions. Each typed
 * collection reads members from the base-class dictionary, checks the timestamp and calls OnAccess
 * before reading, and builds members from DataRows through the root's Factory. Each can also
 * return a read-only view of its trashcan and create new members with a fresh status. The history
 * collections load their entries once from SelectHistoryIDs, keyed by StampVersion, and look them
 * up by position, timestamp or version.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;
 
namespace AlnoLix.Tree
{
	/// <summary>
	/// Typed view over DataCollectionBase for status bar item actions; members live in the
	/// inherited m_diction keyed by Guid, with optional positional order in m_orderlist.
	/// </summary>
	public class VisualFrameworkStatusBarItemActions : DataCollectionBase
	{
		protected internal VisualFrameworkStatusBarItemActions(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{ }

		/// <summary>
		/// Hides the base Guid indexer so callers get the typed member; the cast is the only
		/// change, and a missing key yields null unless the root asks for an exception.
		/// </summary>
		public new VisualFrameworkStatusBarItemAction this[Guid key]
		{ 
			get
			{
				CheckTimeStamp();
				OnAccess();

				Object obj = m_diction[key];

				// The exception depends on a root-wide switch, so the same missing key returns
				// null under one root and throws under another.
				if ((obj == null) && ((this.Root()).IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (VisualFrameworkStatusBarItemAction)obj;
			}
		}


		/// <summary>
		/// Positional lookup. Without m_orderlist it counts through the enumerator, so a negative
		/// Index or one past the end returns null after a full scan.
		/// </summary>
		public new VisualFrameworkStatusBarItemAction this[int Index]
		{ 
			get
			{
				int count = -1;
				VisualFrameworkStatusBarItemAction obj = null;

				if (m_orderlist == null)
				{
					// count is faster in this case. Setting order is rare.
					VisualFrameworkStatusBarItemActionsEnumerator it = this.GetEnumerator();
					while (it.MoveNext())
					{
						count += 1;
						obj = it.Current;
						if(count == Index)
						{
							return obj;
						}
					}
				}
				else
				{
					// Members added after the order list was built have no position yet. When
					// Index reaches past the list, each unlisted member is appended under the next
					// free position. Example: the list holds {0:A, 1:B} and the dictionary holds
					// A, B and C, so asking for index 2 appends C at 2 and returns it.
					if(Index >= m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry de in m_diction)
						{
							DataObjectBase member = (DataObjectBase)de.Value;
							Guid identity = member.Identification();
							if (!(m_orderlist.ContainsValue(identity)))
							{
								m_orderlist.Add((m_orderlist.Count), member.Identification());
							}
						}
					}
					// Still out of range after the catch-up means there are fewer members than
					// Index, so control falls through to return null.
					if (Index < m_orderlist.Count)
					{
						Guid identity = m_orderlist[Index];
						// Goes back through the Guid indexer, so the timestamp check, OnAccess and
						// the missing-key rule apply to positional reads too.
						return this[identity];
					}
				}
				return null;
			}
		}

		/// <summary>
		/// Each enumeration first runs CheckTimeStamp and OnAccess, then wraps the base enumerator
		/// so items come out typed instead of as DictionaryEntry.
		/// </summary>
		public new VisualFrameworkStatusBarItemActionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new VisualFrameworkStatusBarItemActionsEnumerator(base.GetEnumerator());
		}
		
		// This method returns Trashcan
		public VisualFrameworkStatusBarItemActions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view has no parent and is read-only, so Add on it throws. It shares this
			// root and where clause so that a Refresh loads the same scope.
			VisualFrameworkStatusBarItemActions result = new VisualFrameworkStatusBarItemActions(null, true);
			result.m_isTrash = true;
			result.Root(this.Root());
			result.m_WhereClause = this.m_WhereClause;
			
			// Entries already held in m_trashcan are copied by identification; null values are
			// skipped.
			foreach ( Object item in m_trashcan)
			{
				VisualFrameworkStatusBarItemAction obj;
				obj = (VisualFrameworkStatusBarItemAction)((System.Collections.DictionaryEntry)item).Value;
				if (obj != null)
				{
					result.m_diction.Add(obj.Identification(), obj);
				}
			}
			// When nothing is cached, the trash view loads from the data source and each loaded
			// member is written back to m_trashcan, so the next call is served from the cache.
			if (result.Count == 0)
			{
				try
				{
					result.Refresh(true);
					foreach (DataObjectBase obj in result)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch (Exception ex)
				{
					LOG.WriteError(ex);
				}
			}

			// An empty trashcan gives null, not an empty collection, so callers must check for
			// null.
			if (result.Count == 0)
			{
				return null;
			}
			return result;
		}

		//Implementations of DataCollectionBase 
		public override string ObjectType()
		{
			return "VisualFrameworkStatusBarItemAction";
		}

		// Return the Column which is primary Key
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		// MET Non-SSO S->C
		internal override bool IsSsoMember()
		{
			return false;
		} 
		
		//MET Multiple Parents S->C		
		internal override bool MultipleParentType()
		{
			return true;
		} 

		//MET Checkout Support S->C		
		internal override bool CheckoutEnabled()
		{
			return true;
		} 

		/// <summary>
		/// Builds a member from a row. The ID column must hold text that the Guid constructor
		/// accepts, or a FormatException escapes here.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid itemId = new Guid(dr[this.IdentificationColumn()].ToString());
			
			VisualFrameworkStatusBarItemAction newObj = this.Root().Factory.CreateVisualFrameworkStatusBarItemAction(itemId, this, IsReadOnly);
			if (newObj != null)
			{
				// The row data is copied in only when the object is not already valid and not
				// checked out, so a checked-out object is never overwritten from the row.
				if (!newObj.IsValid)
				{
					if (!(newObj.IsCheckedout))
					{
						newObj.Refresh(dr);
					}
				}

				// Now set it's status as Valid to timestamp latest=DB timestamp.
				try
				{
					// If StampStatus is missing or not numeric, the exception is swallowed and
					// InitStatus and PostInitialize are skipped, yet the object is still returned.
					EObjectStatus status = (EObjectStatus)(System.Convert.ToInt32(dr["StampStatus"]));
					newObj.InitStatus(status, false);
					newObj.PostInitialize();
				}
				catch (Exception)
				{
				}
			}
			return newObj;
		}
		
		/// <summary>
		/// Add with a newly generated Guid, under the same read-only rule as Add(Guid).
		/// </summary>
		public VisualFrameworkStatusBarItemAction Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Creates a member with status New and puts it in this collection. A read-only collection
		/// throws before anything is created, and a null from the factory returns null without
		/// adding anything.
		/// </summary>
		public VisualFrameworkStatusBarItemAction Add(Guid id)
		{
			OnAccess();
			VisualFrameworkStatusBarItemAction newObj = null;
			if(!(IsReadOnly))
			{
				newObj = this.Root().Factory.CreateVisualFrameworkStatusBarItemAction(id, this, IsReadOnly);
				if (newObj !=null) 
				{
					newObj.InitStatus(EObjectStatus.New, true);
					// The collection allows several parent types, so the back-link is set only
					// when the parent really is a status bar item; under any other parent it stays
					// unset.
					if (this.m_Parent is VisualFrameworkStatusBarItem)
					{
						newObj.VisualFrameworkStatusBarItem = (VisualFrameworkStatusBarItem)m_Parent;
					}
					// PostInitialize runs after the status and parent are set and before the
					// object joins the collection, so it sees a fully set-up member.
					newObj.PostInitialize();
					AddMemberToCollection(newObj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return newObj;
		}

		// -----------------------------------
		// Enumerator class 
		// -----------------------------------
		public class VisualFrameworkStatusBarItemActionsEnumerator
		{
			private IEnumerator baseEnumerator;

			public VisualFrameworkStatusBarItemActionsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return (this.baseEnumerator.MoveNext());
			}

			public VisualFrameworkStatusBarItemAction Current
			{
				get
				{
					// The base enumerator yields DictionaryEntry pairs; only the value is cast and
					// returned. Reading Current before MoveNext follows the base enumerator's
					// rules.
					Object current = this.baseEnumerator.Current; 
					return (VisualFrameworkStatusBarItemAction)(((System.Collections.DictionaryEntry)current).Value);
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}

	/// <summary>
	/// Holds the saved versions of one parent object, keyed by StampVersion in the DictionaryBase
	/// storage; the parent and root are set by Init.
	/// </summary>
	public class VisualFrameworkStatusBarItemActionHistories : DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal VisualFrameworkStatusBarItemActionHistories()
		{
			// m_diction points at this instance, so adds made through it go through the
			// DictionaryBase IDictionary implementation into its inner hashtable.
			this.m_diction = this;
		}

		public bool Contains(Int64 key)
		{
			// A key outside the int range returns false before the cast, so a large Int64 cannot
			// wrap onto a different int key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// Hides the base Clear, so calls made through this type leave all versions in place; a
		/// call through a DictionaryBase or IDictionary reference still reaches the base.
		/// </summary>
		public new void Clear()
		{ 
			// not supported
		}
		
		/// <summary>
		/// A null Parent keeps the earlier parent. GetMembers reads m_Parent, so the first Init
		/// needs a non-null parent or it fails with a NullReferenceException.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			this.m_Root = root;
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		
		protected virtual bool InitializeCollection()
		{
			// Loads only while empty, so repeated Init calls do not add the same versions twice;
			// it returns whether a load ran.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		private void GetMembers()
		{
			try
			{
				// Queries the history rows by the parent's type name and its Guid as upper-case
				// text, then builds one history object per row, skipping nulls from the factory.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				VisualFrameworkStatusBarItemActionHistory newObj;
				foreach (DataRow dr in dt.Rows)
				{
					newObj = CreateMember(dr);
					if (newObj != null)
					{
						AddMemberToCollection(newObj);
					}
				}
			} 
			catch (Exception e)
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(VisualFrameworkStatusBarItemActionHistory Obj)
		{
			// StampVersion is the key, so two rows with the same version make Add throw an
			// ArgumentException, which GetMembers rethrows.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// The position follows the order of the hashtable enumeration, not version order, so use
		/// GetHistoryByVersion to get a specific version. Out-of-range or negative indexes return
		/// null.
		/// </summary>
		public VisualFrameworkStatusBarItemActionHistory this[int index]
		{
			get 
			{
				int i = -1;
				VisualFrameworkStatusBarItemActionHistory returnVal = null;
				VisualFrameworkStatusBarItemActionHistoriesEnumerator it = this.GetEnumerator();
				while(it.MoveNext()) 
				{
					i += 1;
					returnVal = it.Current;
					if (i == index)
					{
						return returnVal;
					}
				}
				return null;
			}
		}

		private VisualFrameworkStatusBarItemActionHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkStatusBarItemActionHistoriesEnumerator(base.GetEnumerator());
		}

		public VisualFrameworkStatusBarItemActionHistory this[DateTime Index]
		{
			// Delegates to the private timestamp search below.
			get { return TimeStamp(Index); }
		}

		// This method returns a particular timestamped version of the item.
		private VisualFrameworkStatusBarItemActionHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkStatusBarItemActionHistory returnVal = null;
			// here we need to return item with right timestamp.
			VisualFrameworkStatusBarItemActionHistoriesEnumerator it = this.GetEnumerator();
			while(it.MoveNext()) 
			{
				returnVal = it.Current;		
				if (returnVal != null)
				{
					// DateTime.Equals compares ticks only, so the match must be exact to the tick,
					// and the first matching entry is returned.
					if (returnVal.StampTime.Equals(TimeStamp))
					{
						return returnVal;
					}
				}
			}
			return null;
		}
		
		// This method returns a particular version of the item.
		public VisualFrameworkStatusBarItemActionHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkStatusBarItemActionHistory returnVal = null;
			VisualFrameworkStatusBarItemActionHistoriesEnumerator it = this.GetEnumerator();
			// Linear scan that compares each entry's StampVersion; returns null when no entry has
			// that version.
			while(it.MoveNext()) 
			{
				returnVal = it.Current;		
				if (returnVal.StampVersion == Version)
				{
					return returnVal;
				}
			}
			return null;				//Default
		}
		
		protected internal VisualFrameworkStatusBarItemActionHistory CreateMember(DataRow dr)
		{
			// The factory gets the root and parent, and RefreshStamp fills the version and time
			// from the row, which AddMemberToCollection then uses as the key.
			VisualFrameworkStatusBarItemActionHistory newObj = m_Root.Factory.CreateVisualFrameworkStatusBarItemActionHistory(m_Root, m_Parent);
			if (newObj != null)
			{
				newObj.RefreshStamp(dr);
			}
			return newObj;
		}

		public class VisualFrameworkStatusBarItemActionHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public VisualFrameworkStatusBarItemActionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return (this.baseEnumerator.MoveNext());
			}

			public VisualFrameworkStatusBarItemActionHistory Current
			{
				get
				{
					// Same unwrapping as the collection enumerators: the DictionaryEntry value is
					// cast to the history type.
					Object current = baseEnumerator.Current; 
					return (VisualFrameworkStatusBarItemActionHistory)(((System.Collections.DictionaryEntry)current).Value);
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
	
	/// <summary>
	/// Typed collection for role permissions. Lookup, ordering, trashcan, row loading and Add all
	/// work the same way as in the status bar item action collection.
	/// </summary>
	public class VisualFrameworkRolePermissions : DataCollectionBase
	{
		protected internal VisualFrameworkRolePermissions(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{ }

		public new VisualFrameworkRolePermission this[Guid key]
		{ 
			get
			{
				CheckTimeStamp();
				OnAccess();

				Object obj = m_diction[key];

				if ((obj == null) && ((this.Root()).IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (VisualFrameworkRolePermission)obj;
			}
		}


		/// <summary>
		/// Same positional rules: a counted scan without m_orderlist, or else catch-up appending of
		/// unlisted members before the lookup.
		/// </summary>
		public new VisualFrameworkRolePermission this[int Index]
		{ 
			get
			{
				int count = -1;
				VisualFrameworkRolePermission obj = null;

				if (m_orderlist == null)
				{
					// count is faster in this case. Setting order is rare.
					VisualFrameworkRolePermissionsEnumerator it = this.GetEnumerator();
					while (it.MoveNext())
					{
						count += 1;
						obj = it.Current;
						if(count == Index)
						{
							return obj;
						}
					}
				}
				else
				{
					if(Index >= m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry de in m_diction)
						{
							DataObjectBase member = (DataObjectBase)de.Value;
							Guid identity = member.Identification();
							if (!(m_orderlist.ContainsValue(identity)))
							{
								m_orderlist.Add((m_orderlist.Count), member.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid identity = m_orderlist[Index];
						return this[identity];
					}
				}
				return null;
			}
		}

		public new VisualFrameworkRolePermissionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new VisualFrameworkRolePermissionsEnumerator(base.GetEnumerator());
		}
		
		// This method returns Trashcan
		public VisualFrameworkRolePermissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is read-only and has no parent, and it shares the root and where
			// clause used when it refreshes from the data source.
			VisualFrameworkRolePermissions result = new VisualFrameworkRolePermissions(null, true);
			result.m_isTrash = true;
			result.Root(this.Root());
			result.m_WhereClause = this.m_WhereClause;
			
			foreach ( Object item in m_trashcan)
			{
				VisualFrameworkRolePermission obj;
				obj = (VisualFrameworkRolePermission)((System.Collections.DictionaryEntry)item).Value;
				if (obj != null)
				{
					result.m_diction.Add(obj.Identification(), obj);
				}
			}
			if (result.Count == 0)
			{
				try
				{
					result.Refresh(true);
					foreach (DataObjectBase obj in result)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch (Exception ex)
				{
					LOG.WriteError(ex);
				}
			}

			if (result.Count == 0)
			{
				return null;
			}
			return result;
		}

		//Implementations of DataCollectionBase 
		public override string ObjectType()
		{
			// This type name is what the not-found and read-only exceptions from this collection
			// report; it differs from the class name.
			return "ProjectOrModelRolePermission";
		}

		// Return the Column which is primary Key
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		// MET Non-SSO S->C
		internal override bool IsSsoMember()
		{
			return false;
		} 
		
		//MET Multiple Parents S->C		
		internal override bool MultipleParentType()
		{
			return true;
		} 

		//MET Checkout Support S->C		
		internal override bool CheckoutEnabled()
		{
			return true;
		} 

		/// <summary>
		/// The ID column must parse as a Guid. A missing or non-numeric StampStatus skips
		/// InitStatus and PostInitialize without an error.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid itemId = new Guid(dr[this.IdentificationColumn()].ToString());
			
			VisualFrameworkRolePermission newObj = this.Root().Factory.CreateVisualFrameworkRolePermission(itemId, this, IsReadOnly);
			if (newObj != null)
			{
				if (!newObj.IsValid)
				{
					if (!(newObj.IsCheckedout))
					{
						newObj.Refresh(dr);
					}
				}

				// Now set it's status as Valid to timestamp latest=DB timestamp.
				try
				{
					EObjectStatus status = (EObjectStatus)(System.Convert.ToInt32(dr["StampStatus"]));
					newObj.InitStatus(status, false);
					newObj.PostInitialize();
				}
				catch (Exception)
				{
				}
			}
			return newObj;
		}
		
		public VisualFrameworkRolePermission Add()
		{
			return Add(Guid.NewGuid());
		}

		public VisualFrameworkRolePermission Add(Guid id)
		{
			OnAccess();
			VisualFrameworkRolePermission newObj = null;
			if(!(IsReadOnly))
			{
				newObj = this.Root().Factory.CreateVisualFrameworkRolePermission(id, this, IsReadOnly);
				if (newObj !=null) 
				{
					newObj.InitStatus(EObjectStatus.New, true);
					// The back-link is set only when the parent is a VisualFrameworkRole; other
					// parent types leave it unset.
					if (this.m_Parent is VisualFrameworkRole)
					{
						newObj.VisualFrameworkRole = (VisualFrameworkRole)m_Parent;
					}
					newObj.PostInitialize();
					// The member joins the collection only after InitStatus(New) and
					// PostInitialize have run.
					AddMemberToCollection(newObj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return newObj;
		}

		// -----------------------------------
		// Enumerator class 
		// -----------------------------------
		public class VisualFrameworkRolePermissionsEnumerator
		{
			private IEnumerator baseEnumerator;

			public VisualFrameworkRolePermissionsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return (this.baseEnumerator.MoveNext());
			}

			public VisualFrameworkRolePermission Current
			{
				get
				{
					Object current = this.baseEnumerator.Current; 
					// Casts the DictionaryEntry value to the role permission type.
					return (VisualFrameworkRolePermission)(((System.Collections.DictionaryEntry)current).Value);
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}

	/// <summary>
	/// Version history for one role permission parent, with the same loading and lookup rules as
	/// the status bar item action histories.
	/// </summary>
	public class VisualFrameworkRolePermissionHistories : DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal VisualFrameworkRolePermissionHistories()
		{
			this.m_diction = this;
		}

		public bool Contains(Int64 key)
		{
			// The range check comes before the cast, so out-of-range Int64 keys are never found.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public new void Clear()
		{ 
			// not supported
		}
		
		public void Init(Root root, DataObjectBase Parent)
		{
			this.m_Root = root;
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			// Loads from the data source only while empty; the parent must be set by this or an
			// earlier Init.
			InitializeCollection();
		}
		
		protected virtual bool InitializeCollection()
		{
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		private void GetMembers()
		{
			try
			{
				// The parent's Guid goes in as upper-case text together with its type name.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				VisualFrameworkRolePermissionHistory newObj;
				foreach (DataRow dr in dt.Rows)
				{
					newObj = CreateMember(dr);
					if (newObj != null)
					{
						AddMemberToCollection(newObj);
					}
				}
			} 
			catch (Exception e)
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(VisualFrameworkRolePermissionHistory Obj)
		{
			// Keyed by StampVersion, so duplicate versions make Add throw, and GetMembers rethrows
			// that.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		public VisualFrameworkRolePermissionHistory this[int index]
		{
			get 
			{
				int i = -1;
				VisualFrameworkRolePermissionHistory returnVal = null;
				// The position is in hashtable order, not version order.
				VisualFrameworkRolePermissionHistoriesEnumerator it = this.GetEnumerator();
				while(it.MoveNext()) 
				{
					i += 1;
					returnVal = it.Current;
					if (i == index)
					{
						return returnVal;
					}
				}
				return null;
			}
		}

		private VisualFrameworkRolePermissionHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkRolePermissionHistoriesEnumerator(base.GetEnumerator());
		}

		public VisualFrameworkRolePermissionHistory this[DateTime Index]
		{
			get { return TimeStamp(Index); }
		}

		// This method returns a particular timestamped version of the item.
		private VisualFrameworkRolePermissionHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkRolePermissionHistory returnVal = null;
			// here we need to return item with right timestamp.
			VisualFrameworkRolePermissionHistoriesEnumerator it = this.GetEnumerator();
			while(it.MoveNext()) 
			{
				returnVal = it.Current;		
				if (returnVal != null)
				{
					// Exact tick equality; the first matching entry wins.
					if (returnVal.StampTime.Equals(TimeStamp))
					{
						return returnVal;
					}
				}
			}
			return null;
		}
		
		// This method returns a particular version of the item.
		public VisualFrameworkRolePermissionHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkRolePermissionHistory returnVal = null;
			VisualFrameworkRolePermissionHistoriesEnumerator it = this.GetEnumerator();
			while(it.MoveNext()) 
			{
				returnVal = it.Current;		
				if (returnVal.StampVersion == Version)
				{
					return returnVal;
				}
			}
			return null;				//Default
		}
		
		protected internal VisualFrameworkRolePermissionHistory CreateMember(DataRow dr)
		{
			// RefreshStamp sets the StampVersion that becomes the dictionary key.
			VisualFrameworkRolePermissionHistory newObj = m_Root.Factory.CreateVisualFrameworkRolePermissionHistory(m_Root, m_Parent);
			if (newObj != null)
			{
				newObj.RefreshStamp(dr);
			}
			return newObj;
		}

		public class VisualFrameworkRolePermissionHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public VisualFrameworkRolePermissionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return (this.baseEnumerator.MoveNext());
			}

			public VisualFrameworkRolePermissionHistory Current
			{
				get
				{
					Object current = baseEnumerator.Current; 
					return (VisualFrameworkRolePermissionHistory)(((System.Collections.DictionaryEntry)current).Value);
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
	
	/// <summary>
	/// Typed collection for menu item actions, built the same way as the other two
	/// DataCollectionBase collections in this file.
	/// </summary>
	public class VisualFrameworkMenuItemActions : DataCollectionBase
	{
		protected internal VisualFrameworkMenuItemActions(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{ }

		public new VisualFrameworkMenuItemAction this[Guid key]
		{ 
			get
			{
				CheckTimeStamp();
				OnAccess();

				Object obj = m_diction[key];

				if ((obj == null) && ((this.Root()).IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (VisualFrameworkMenuItemAction)obj;
			}
		}


		public new VisualFrameworkMenuItemAction this[int Index]
		{ 
			get
			{
				int count = -1;
				VisualFrameworkMenuItemAction obj = null;

				if (m_orderlist == null)
				{
					// count is faster in this case. Setting order is rare.
					VisualFrameworkMenuItemActionsEnumerator it = this.GetEnumerator();
					while (it.MoveNext())
					{
						count += 1;
						obj = it.Current;
						if(count == Index)
						{
							return obj;
						}
					}
				}
				else
				{
					// Catch-up step: members missing from m_orderlist are appended under the next
					// positions before the lookup.
					if(Index >= m_orderlist.Count)
					{
						foreach (System.Collections.DictionaryEntry de in m_diction)
						{
							DataObjectBase member = (DataObjectBase)de.Value;
							Guid identity = member.Identification();
							if (!(m_orderlist.ContainsValue(identity)))
							{
								m_orderlist.Add((m_orderlist.Count), member.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid identity = m_orderlist[Index];
						return this[identity];
					}
				}
				return null;
			}
		}

		public new VisualFrameworkMenuItemActionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new VisualFrameworkMenuItemActionsEnumerator(base.GetEnumerator());
		}
		
		// This method returns Trashcan
		public VisualFrameworkMenuItemActions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			VisualFrameworkMenuItemActions result = new VisualFrameworkMenuItemActions(null, true);
			result.m_isTrash = true;
			result.Root(this.Root());
			result.m_WhereClause = this.m_WhereClause;
			
			foreach ( Object item in m_trashcan)
			{
				VisualFrameworkMenuItemAction obj;
				obj = (VisualFrameworkMenuItemAction)((System.Collections.DictionaryEntry)item).Value;
				if (obj != null)
				{
					result.m_diction.Add(obj.Identification(), obj);
				}
			}
			// An empty trashcan triggers a load from the data source, and the results are cached
			// back into m_trashcan; errors are only logged.
			if (result.Count == 0)
			{
				try
				{
					result.Refresh(true);
					foreach (DataObjectBase obj in result)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch (Exception ex)
				{
					LOG.WriteError(ex);
				}
			}

			// Null, not an empty view, when there is still nothing in the trash.
			if (result.Count == 0)
			{
				return null;
			}
			return result;
		}

		//Implementations of DataCollectionBase 
		public override string ObjectType()
		{
			return "VisualFrameworkMenuItemAction";
		}

		// Return the Column which is primary Key
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		// MET Non-SSO S->C
		internal override bool IsSsoMember()
		{
			return false;
		} 
		
		//MET Multiple Parents S->C		
		internal override bool MultipleParentType()
		{
			return true;
		} 

		//MET Checkout Support S->C		
		internal override bool CheckoutEnabled()
		{
			return true;
		} 

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// A non-Guid ID value throws here, before the factory is called.
			Guid itemId = new Guid(dr[this.IdentificationColumn()].ToString());
			
			VisualFrameworkMenuItemAction newObj = this.Root().Factory.CreateVisualFrameworkMenuItemAction(itemId, this, IsReadOnly);
			if (newObj != null)
			{
				if (!newObj.IsValid)
				{
					if (!(newObj.IsCheckedout))
					{
						newObj.Refresh(dr);
					}
				}

				// Now set it's status as Valid to timestamp latest=DB timestamp.
				try
				{
					EObjectStatus status = (EObjectStatus)(System.Convert.ToInt32(dr["StampStatus"]));
					newObj.InitStatus(status, false);
					newObj.PostInitialize();
				}
				catch (Exception)
				{
				}
			}
			return newObj;
		}
		
		public VisualFrameworkMenuItemAction Add()
		{
			return Add(Guid.NewGuid());
		}

		public VisualFrameworkMenuItemAction Add(Guid id)
		{
			OnAccess();
			VisualFrameworkMenuItemAction newObj = null;
			if(!(IsReadOnly))
			{
				newObj = this.Root().Factory.CreateVisualFrameworkMenuItemAction(id, this, IsReadOnly);
				if (newObj !=null) 
				{
					newObj.InitStatus(EObjectStatus.New, true);
					// The back-link is set only under a VisualFrameworkMenuItem parent.
					if (this.m_Parent is VisualFrameworkMenuItem)
					{
						newObj.VisualFrameworkMenuItem = (VisualFrameworkMenuItem)m_Parent;
					}
					newObj.PostInitialize();
					AddMemberToCollection(newObj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return newObj;
		}

		// -----------------------------------
		// Enumerator class 
		// -----------------------------------
		public class VisualFrameworkMenuItemActionsEnumerator
		{
			private IEnumerator baseEnumerator;

			public VisualFrameworkMenuItemActionsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return (this.baseEnumerator.MoveNext());
			}

			public VisualFrameworkMenuItemAction Current
			{
				get
				{
					// The DictionaryEntry value is cast to the menu item action type.
					Object current = this.baseEnumerator.Current; 
					return (VisualFrameworkMenuItemAction)(((System.Collections.DictionaryEntry)current).Value);
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
