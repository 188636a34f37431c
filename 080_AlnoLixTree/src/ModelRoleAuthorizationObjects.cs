/*
 * Typed collection of ModelRoleAuthorizationObject links built on DataCollectionBase, which keeps
 * the members in m_diction keyed by Guid. Members are found by Guid or by position and enumerated
 * through a typed wrapper. CreateMember builds them from stored rows, and Add creates fresh ones,
 * linking a new member to the parent role when there is one. RummageTrashcan returns the trashed
 * members as a separate read-only collection, or null when there are none.
 */
using System;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerLibrary;
using System.Data;
using System.Data.Sql;
using System.Data.SqlClient;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Security;
using AlnoLix.ServerConnect;

namespace AlnoLix.Tree
{
	public class ModelRoleAuthorizationObjects : DataCollectionBase
	{
		protected internal ModelRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		/// <summary>
		/// Runs CheckTimeStamp and OnAccess before the lookup. A missing key throws only when the
		/// root's IndexerThrowsException is set; otherwise null is returned.
		/// </summary>
		public ModelRoleAuthorizationObject this[Guid key]
		{
			get
			{
				this.CheckTimeStamp();;
				this.OnAccess();

				object obj = m_diction[key];
				if (obj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				else
					return (ModelRoleAuthorizationObject) obj;
			}
		}
		/// <summary>
		/// With no order list, counts along the enumeration. Otherwise it extends the order list
		/// with unlisted members and resolves the Guid at that position. Out-of-range indexes give
		/// null.
		/// </summary>
		public ModelRoleAuthorizationObject this[int Index]
		{
			get
			{
				int index = -1;
				ModelRoleAuthorizationObject obj = null;

				if (m_orderlist == null)
				{
					ModelRoleAuthorizationObjectsEnumerator enums = GetEnumerator();
					while (enums.MoveNext())
					{
						index++;
						obj = enums.Current;
						if (index == Index) return obj;
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry de in m_diction)
						{
							DataObjectBase member = (DataObjectBase) de.Value;
							Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count, member.Identification());
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];
						return this[key];
					}
				}
				return null;
			}
		}
		
		new public ModelRoleAuthorizationObjectsEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();;
			this.OnAccess();
			return new ModelRoleAuthorizationObjectsEnumerator(base.GetEnumerator());
		}

		public class ModelRoleAuthorizationObjectsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			public ModelRoleAuthorizationObjectsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			
			public ModelRoleAuthorizationObject Current 
			{
				get 
				{
					object obj;
					obj = baseEnumerator.Current;
					// Casts each dictionary entry's Value to the link type.
					return (ModelRoleAuthorizationObject) ((System.Collections.DictionaryEntry) obj).Value;
				}
			}
			
			public void Reset() 
			{ 
				baseEnumerator.Reset();
			}
		}
		
		/// <summary>
		/// Copies trashed members into a read-only, parentless collection. If none are held, it
		/// reloads from the store and records the results in m_trashcan, logging any failure.
		/// Returns null when the collection is still empty.
		/// </summary>
		public ModelRoleAuthorizationObjects RummageTrashcan()
		{
			this.CheckTimeStamp();;
			this.OnAccess();
			ModelRoleAuthorizationObjects newCollection = new ModelRoleAuthorizationObjects(null, true);
			newCollection.m_isTrash = true;
			newCollection.Root(this.Root());
			newCollection.m_WhereClause = m_WhereClause;
			foreach (System.Collections.DictionaryEntry de in m_trashcan)
			{
				ModelRoleAuthorizationObject obj = (ModelRoleAuthorizationObject) de.Value;
				if (obj != null)
					newCollection.m_diction.Add(obj.Identification(), obj);
			}
			if (newCollection.Count == 0)
			{
				try
				{
					newCollection.Refresh(true);
					foreach (DataObjectBase member in newCollection)
						m_trashcan[member.Identification()] = member;
				}
				catch (Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}
			if (newCollection.Count == 0)
				return null;
			return newCollection;
		}
		
		override public string ObjectType()	{ return "ModelRoleAuthorizationObject"; }
		override internal string IdentificationColumn() { return "ID"; }
		override internal bool IsSsoMember() { return false; }
		override internal bool MultipleParentType() { return true; }
		override internal bool CheckoutEnabled() {return true;}
	
		/// <summary>
		/// Refreshes a factory-made member from the row only when it is neither valid nor checked
		/// out. Setting the StampStatus status and post-initializing ignore any exception.
		/// </summary>
		override protected internal DataObjectBase CreateMember(DataRow dr)
		{
			Guid ID = new Guid(dr[IdentificationColumn()].ToString());
			ModelRoleAuthorizationObject obj = Root().Factory.CreateModelRoleAuthorizationObject(ID, this, IsReadOnly);
			if (obj != null && !obj.IsValid && !obj.IsCheckedout)
				obj.Refresh(dr);
			try
			{
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch (Exception)
			{
			}
			return obj;
		}
		
		new public ModelRoleAuthorizationObject Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Throws CollectionIsReadOnlyException on a read-only collection. A new member is marked
		/// New before its role is assigned.
		/// </summary>
		public ModelRoleAuthorizationObject Add(Guid id)
		{
			this.OnAccess();
			ModelRoleAuthorizationObject newObj = null;
			if (!IsReadOnly)
			{
				newObj = Root().Factory.CreateModelRoleAuthorizationObject(id, this, IsReadOnly);
				if (newObj != null)
				{
					newObj.InitStatus(EObjectStatus.New, true);
					// The role is set through the ModelRole property, so its CanChange and root
					// checks apply and the member is marked changed. With any other parent type,
					// no role is set.
					if (m_Parent is ModelRole)
						newObj.ModelRole  = (ModelRole) m_Parent;
					newObj.PostInitialize();
					AddMemberToCollection(newObj);
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());
			
			return newObj;
		}
	}
}
