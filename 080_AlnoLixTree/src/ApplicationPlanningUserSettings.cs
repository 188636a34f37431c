using System;
using System.Collections.Generic;
using System.Collections;

namespace AlnoLix.Tree
{
	#region ApplicationPlanningUserSettings

	/// <summary>
	/// contains the generic collection of children of type ApplicationPlanningUserSetting
	/// </summary>
	public class ApplicationPlanningUserSettings : DataCollectionBase
	{
		/// <summary>
		/// constructor
		/// </summary>
		/// <param name="Parent"></param>
		/// <param name="ReadOnly"></param>
		protected internal ApplicationPlanningUserSettings(DataObjectBase Parent, bool ReadOnly) : 
			base(Parent,ReadOnly)
		{
		}

		#region Indexer

		/// <summary>
		/// Indexer by id: collection[key]
		/// </summary>
		public new ApplicationPlanningUserSetting this[System.Guid key]
		{
			get
			{
				// Refreshes from the server and applies access rules before the lookup, so the
				// result reflects the current server state.
				CheckTimeStamp();
				OnAccess();
				object o = m_diction[key];
				// A missing id gives null unless the root is set to throw, so callers must handle
				// both outcomes.
				if(o == null && Root().IndexerThrowsException == true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ApplicationPlanningUserSetting)o;
			}
		}

		/// <summary>
		/// indexer by int: collection[int] - if sorted: returns Item with order = Index
		/// </summary>
		public new ApplicationPlanningUserSetting this[int Index]
		{
			get
			{
				// Starts at -1 so that the first member reached counts as position 0.
				int i = -1;
				ApplicationPlanningUserSetting obj = null;
				// With no order list, positions follow the dictionary's enumeration order, and an
				// index past the end returns null.
				if (m_orderlist == null)
				{
					ApplicationPlanningUserSettingsEnumerator enumerator = GetEnumerator();
					while (enumerator.MoveNext())
					{
						i++;
						obj = enumerator.Current;
						if (i == Index)
						{
						  return obj;
						}
					}
				}
				else
				{
					//es wurde im NormalFall noch nicht iteriert, da weniger Elemente in m_orderlist vorhanden als in m_diction
					if(Index >= m_orderlist.Count)
					{
						// Members missing from the order list are appended under keys that
						// continue from its current count. For example, 3 ordered ids and 5
						// members give the two extra ids keys 3 and 4.
						foreach(DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = ((DataObjectBase)de.Value);
							Guid gid = dob.Identification();
							if(!m_orderlist.ContainsValue(gid))
							{
								// The key equals the count before the add, so the keys stay
								// contiguous from 0 and m_orderlist[Index] can be read directly.
								m_orderlist.Add(m_orderlist.Count,dob.Identification());
							}
						}
					}
					 
					if(Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// Goes back through the id indexer, so the timestamp check, access check
						// and throw setting apply here too.
						return this[id];
					}
				}
				// Reached for negative indexes and for any index at or past the member count.
				return null;	
			}
		}
		#endregion

		/// <summary>
		/// returns the enumerator for the collection
		/// </summary>
		/// <returns></returns>
		public ApplicationPlanningUserSettingsEnumerator GetEnumerator() 
		{
			// Every enumeration first re-checks the timestamp and access, so a loop sees the
			// current state.
			CheckTimeStamp();
			OnAccess();
			return new ApplicationPlanningUserSettingsEnumerator( base.GetEnumerator());
		}

		/// <summary>
		/// looks into the reservoir for deleted but restorable ApplicationPlanningUserSetting objects and returns them in a new collection
		/// </summary>
		/// <returns>new collection of ApplicationPlanningUserSetting objects</returns>
		public ApplicationPlanningUserSettings RummageTrashcan() 
		{
			CheckTimeStamp();
			OnAccess();
			// The result is a detached, read-only collection with no parent. It gets this
			// collection's root and where clause so that a refresh queries the same scope.
			ApplicationPlanningUserSettings coll = new ApplicationPlanningUserSettings(null,true);
			// Set before the refresh so that the refresh reads deleted rows instead of live ones.
			coll.m_isTrash = true;
			coll.Root(Root());
			coll.m_WhereClause = m_WhereClause;
			ApplicationPlanningUserSetting obj;
			// Uses the cached trashcan first and only queries the server when the cache gives
			// nothing.
			foreach(DictionaryEntry de in m_trashcan)
			{
				obj = (ApplicationPlanningUserSetting)(de.Value);
				if(obj != null) 
				{
					coll.m_diction.Add(obj.Identification(), obj);
				}
			}
			if(coll.Count == 0) 
			{
				try 
				{
					coll.Refresh(true);
					foreach(DataObjectBase dob in coll) 
					{
						// Fills the cache so the next call can be answered without a server round
						// trip.
						m_trashcan[dob.Identification()] = dob;
					}
				}
				catch(Exception ex) 
				{
					// A failed server read is logged and treated as an empty trashcan rather than
					// passed on.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			if(coll.Count == 0) 
			{
				// Callers get null, never an empty collection, when nothing can be restored.
				return null;
			}
			return coll;
		}

		#region Object's functions

		public override string ObjectType()
		{
			// This string is the server-side type name, not the class name, and it is used in
			// exceptions and lookups.
			return "ProjectOrModelUserSetting";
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

		#endregion Object's functions

		#region parent object

		internal ApplicationPlanning Parent
		{
			get
			{
				return (ApplicationPlanning)m_Parent;
			}
		}


		#endregion parent object

		/// <summary>
		/// creates the right member for this collection
		/// </summary>
		/// <param name="dr">datarow</param>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr) 
		{
			// The id column is parsed through its string form, so a row whose id is not a valid
			// Guid text throws here.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ApplicationPlanningUserSetting member = Root().Factory.CreateApplicationPlanningUserSetting( id, this, m_isReadOnly);
			if (member != null)
			{
				// Existing valid or checked-out members keep their state, so only stale, unedited
				// members are overwritten from the row.
				if(member.IsValid == false && member.IsCheckedout == false) 
				{
					member.Refresh(dr);
				}
			}
			try
			{
				// The status is taken from the row's StampStatus column. A failure here is
				// swallowed and the member is returned without status initialization.
				ServerAPI.Database.EObjectStatus stampStatus = (ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(stampStatus,false);
				member.PostInitialize();
			}
			catch(Exception)
			{
				//Don't call Log or Warn here !!!!! (-> infinite loop)
			}
			return member;
		}

		#region Create

		/// <summary>
		/// adds an entry to the collection with a newly generated id
		/// </summary>
		/// <returns></returns>
		public ApplicationPlanningUserSetting Add() 
		{
			// Each call creates a new id, so repeated calls add distinct members.
			return Add(System.Guid.NewGuid());
		}


		/// <summary>
		/// adds an entry to the collection with the given id
		/// </summary>
		/// <returns></returns>
		public ApplicationPlanningUserSetting Add(System.Guid id) 
		{
            OnAccess();
			ApplicationPlanningUserSetting member = null;
			// Read-only collections reject the add with an exception instead of returning null.
			if(m_isReadOnly == false) 
			{
				member = Root().Factory.CreateApplicationPlanningUserSetting( id, this, m_isReadOnly);
				if(member != null)
				{
					// Status is set to New before the parent id and before PostInitialize, so both
					// see an unsaved object.
					member.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
					// Links the member to the owning planning object by id.
					member.IDProjectOrModel = m_Parent.Identification();
					member.PostInitialize();
					// A null from the factory skips the add, and the method then returns null.
					AddMemberToCollection(member);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return member;
		}

		#endregion Create

		#region Enumerator

		/// <summary>
		/// an ApplicationPlanningUserSetting enumerator
		/// </summary>
		public class ApplicationPlanningUserSettingsEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// constructor
			/// </summary>
			/// <param name="baseEnum">the base enumerator of the dictionary used by this collection</param>
			public ApplicationPlanningUserSettingsEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}
	
			/// <summary>
			/// determines if there is a next entry in the collection
			/// </summary>
			/// <returns>true if there is another entry, false otherwise</returns>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
	
			/// <summary>
			/// a property that allows to return the current ApplicationPlanningUserSetting
			/// </summary>
			public ApplicationPlanningUserSetting Current 
			{
				get
				{
					object current = baseEnumerator.Current;
					// Each base item is a dictionary entry, and only its value, the member, is
					// exposed.
					return (ApplicationPlanningUserSetting)(((DictionaryEntry) current).Value);
				}
			}
			
			/// <summary>
			/// resets the enumerator to the beginning of the collection
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		#endregion Enumerator
	}
	#endregion ApplicationPlanningUserSettings
}
