/*
 * Keeps SsoRolePermission objects that belong to one parent, either an SsoPermission or an
 * SsoRole, in a Guid-keyed dictionary inherited from DataCollectionBase, with an optional position
 * list for lookups by index. Database rows become members through CreateMember, which uses the
 * root factory. Add creates new members, links them to the parent and inserts them. Trashed
 * members are gathered into a separate read-only collection. Lookups and enumeration call
 * CheckTimeStamp and OnAccess first, so the base class can refresh the dictionary before it is
 * read.
 */
using System;
using System.Data;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.Tools.Database;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.SSOAuthentication;

using ServerLibrary = AlnoLix.ServerLibrary;
using System.Collections.Generic;

namespace AlnoLix.Tree
{
	/// <summary>Provides methods and properties for managing SsoRolePermissions.</summary>
	// This is the collection class
	public class SsoRolePermissions: DataCollectionBase
	{
		#region Constructors and Destructors
		/// <summary>Don't call this method directly, instead use treefactory methods</summary>
		internal protected SsoRolePermissions (DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#endregion
		#region Public Access Properties and Indexers
		/// <summary>Accesses a SsoRolePermission via the SsoRolePermissions collection</summary>
		public SsoRolePermission this[Guid key] {
			// A missing key yields null unless the root is set to throw, in which case
			// MemberDoesNotExistOrIsNotAccessibleException is raised instead.
			get {
				CheckTimeStamp();
				OnAccess();
				if (m_diction[key] == null)
					if(this.Root().IndexerThrowsException)
						throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return((SsoRolePermission)m_diction[key]);
			}
		}

		/// <summary>Accesses a SsoRolePermission via the SsoRolePermissions collection</summary>
		public SsoRolePermission this[int Index] {
			get {
				int i = -1;
				SsoRolePermission obj = null;
				// Without a position list, Index counts members in the dictionary's own
				// enumeration order, starting at 0; an Index that is never reached, including a
				// negative one, falls through to null.
				if (m_orderlist == null)
				{	
					SsoRolePermissionsEnumerator myEnum = GetEnumerator();
					while(myEnum.MoveNext())
					{
						i++;
						obj = myEnum.Current;
						if (i == Index)
							return obj;
					}
				}
				else
				{
					// Members in the dictionary that the position list does not hold yet are
					// appended under the next free position, so positions stay 0..Count-1. For
					// example, with 2 listed and 3 stored, Index 2 adds the third member at
					// position 2 and then finds it.
					if(Index >= m_orderlist.Count) {
						foreach(object key in m_diction)
						{
							SsoRolePermission member = (SsoRolePermission)((DictionaryEntry)key).Value;
							Guid guid = member.Identification();
							if(!m_orderlist.ContainsValue(guid))
								m_orderlist.Add(m_orderlist.Count, member.Identification());
						}
					}
					if(Index < m_orderlist.Count)
					{
						Guid ID = m_orderlist[Index];
						// Goes back through the Guid indexer, so the timestamp check and the
						// not-found rule apply here too.
						return this[ID];
					}
				}
				return null;
			}
		}	
		/// <summary>
		/// Exposes the pattern-based GetEnumerator, so foreach works over typed SsoRolePermission
		/// values; the timestamp check runs once, when enumeration starts.
		/// </summary>
		public SsoRolePermissionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoRolePermissionsEnumerator(m_diction.GetEnumerator());
		}
		public class SsoRolePermissionsEnumerator
		{
			private IEnumerator baseEnumerator;
			public SsoRolePermissionsEnumerator (IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			/// <summary><span class="XMLDocType">SsoRolePermission</span> 
			///<p>This property has the Current value and returns the current attribute value of the Current member.</p></summary>
			public SsoRolePermission Current
			{
				get {
					object current = baseEnumerator.Current;
					// The dictionary yields DictionaryEntry pairs; only the value is returned, and
					// the Guid key is dropped.
					return (SsoRolePermission)((DictionaryEntry)current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
		#region Public Methods
		/// <summary>Goes through the SsoRolePermissions collection trash can and returns all items that are trashed.</summary>
		public SsoRolePermissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash collection has no parent and is read-only; it shares this collection's
			// root and where clause so that a refresh selects the same scope.
			SsoRolePermissions trash = new SsoRolePermissions(null, true);
			trash.m_isTrash = true;
			trash.Root(Root());
			trash.m_WhereClause = m_WhereClause;
			foreach (DictionaryEntry entry in m_trashcan)
			{
				SsoRolePermission obj = (SsoRolePermission)entry.Value;
				// Null slots in the trash can are skipped rather than copied.
				if(obj != null)
				{
					trash.m_diction.Add(obj.Identification(), obj);
				}	
			}
			// When nothing is cached, the trash collection refreshes itself, and what it loads is
			// copied back into this collection's trash can for later calls.
			if(trash.Count == 0)
			{
				try {
					trash.Refresh(true);
					foreach (SsoRolePermission obj in trash)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}catch (Exception exc)
				{
					// A failed load is only logged; the caller then gets null, as if the trash
					// were empty.
					Log.LOG.WriteError(exc); 
				}
			}
			// Callers receive null rather than an empty collection.
			if (trash.Count == 0)
				return null;
			return trash;
		}
		#endregion
		#region Protected/Internal Methods
		public override string ObjectType()
		{
			return "SsoRolePermission";
		}
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		internal override bool IsSsoMember()
		{
			return true;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		internal override bool CheckoutEnabled() // If Checkout is enabled, this will return true.
		{
			return true;
		}
		/// <summary>Returns this collections parent.</summary>
		internal DataObjectBase Parent
		{
			get { return m_Parent; }
		}
        protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			//Here we look at the Database Returned values and create a new object
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			SsoRolePermission Obj = Root().Factory.CreateSsoRolePermission(id, this, IsReadOnly);
			// A member that is already valid or checked out is not refreshed from the row, so
			// edits held in memory are not overwritten by database values.
			if (Obj != null && !Obj.IsValid && !Obj.IsCheckedout)
				Obj.Refresh(dr);
			try {
				// Any exception in this status step is swallowed, so the object is still returned
				// even when StampStatus is missing or not numeric.
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				Obj.InitStatus(status, false);
				//Used to directly set certain object to valid in certain casses.
				Obj.PostInitialize();
			} catch(Exception){}
			return Obj;
		}
		#endregion
		#region Public Methods
		public SsoRolePermission Add()
		{
			return Add(Guid.NewGuid());
		}
		/// <summary>
		/// A read-only collection throws CollectionIsReadOnlyException; if the factory returns
		/// null, the method returns null and adds nothing.
		/// </summary>
		public SsoRolePermission Add(Guid id)
		{
			OnAccess();
			SsoRolePermission returnObj = null;
			if(!IsReadOnly)
			{
				SsoRolePermission obj = Root().Factory.CreateSsoRolePermission( id, this, IsReadOnly);
				if(obj != null) {
					obj.InitStatus(EObjectStatus.New, true);
					// The parent's type decides which reference the new member gets, so a member
					// added under a role points back to that role.
					if (m_Parent is SsoPermission)
						obj.SsoPermission = (SsoPermission)m_Parent;
					if (m_Parent is SsoRole)
						obj.SsoRole = (SsoRole)m_Parent;
					obj.PostInitialize();
					// Status, parent link and PostInitialize are all done before the member enters
					// the collection.
					AddMemberToCollection(obj);
					returnObj = obj;
				}
			}else
				throw new CollectionIsReadOnlyException(ObjectType());
			return returnObj;
		}
		#endregion
	}
}
