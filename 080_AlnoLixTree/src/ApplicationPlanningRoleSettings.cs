using System;
using System.Collections.Generic;
using System.Collections;

namespace AlnoLix.Tree
{
	#region ApplicationPlanningRoleSettings

	/// <summary>
	/// contains the generic collection of children of type ApplicationPlanningRoleSetting
	/// </summary>
	public class ApplicationPlanningRoleSettings : DataCollectionBase
	{
		/// <summary>
		/// constructor
		/// </summary>
		/// <param name="Parent"></param>
		/// <param name="ReadOnly"></param>
		protected internal ApplicationPlanningRoleSettings(DataObjectBase Parent, bool ReadOnly) : 
			base(Parent,ReadOnly)
		{
		}

		#region Indexer

		/// <summary>
		/// Indexer by id: collection[key]
		/// </summary>
		public new ApplicationPlanningRoleSetting this[System.Guid key]
		{
			get
			{
				// Refreshes and checks access before the id lookup.
				CheckTimeStamp();
				OnAccess();
				object o = m_diction[key];
				// A missing id returns null unless the root throws.
				if(o == null && Root().IndexerThrowsException == true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ApplicationPlanningRoleSetting)o;
			}
		}

		/// <summary>
		/// indexer by int: collection[int] - if sorted: returns Item with order = Index
		/// </summary>
		public new ApplicationPlanningRoleSetting this[int Index]
		{
			get
			{
				// Positions count from 0.
				int i = -1;
				ApplicationPlanningRoleSetting obj = null;
				// Without an order list, position means dictionary enumeration order.
				if (m_orderlist == null)
				{
					ApplicationPlanningRoleSettingsEnumerator enumerator = GetEnumerator();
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
						// Missing ids are appended with keys equal to the current count, which
						// keeps the keys contiguous. For example, 1 ordered and 3 members give new
						// keys 1 and 2.
						foreach(DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = ((DataObjectBase)de.Value);
							Guid gid = dob.Identification();
							if(!m_orderlist.ContainsValue(gid))
							{
								m_orderlist.Add(m_orderlist.Count,dob.Identification());
							}
						}
					}
					 
					if(Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// Uses the id indexer so the same checks apply.
						return this[id];
					}
				}
				// Out-of-range indexes give null.
				return null;	
			}
		}
		#endregion

		/// <summary>
		/// returns the enumerator for the collection
		/// </summary>
		/// <returns></returns>
		public ApplicationPlanningRoleSettingsEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ApplicationPlanningRoleSettingsEnumerator( base.GetEnumerator());
		}

		/// <summary>
		/// looks into the reservoir for deleted but restorable ApplicationPlanningRoleSetting objects and returns them in a new collection
		/// </summary>
		/// <returns>new collection of ApplicationPlanningRoleSetting objects</returns>
		public ApplicationPlanningRoleSettings RummageTrashcan() 
		{
			CheckTimeStamp();
			OnAccess();
			// Detached read-only result that shares the root and where clause for the same query
			// scope.
			ApplicationPlanningRoleSettings coll = new ApplicationPlanningRoleSettings(null,true);
			// Set before the refresh so deleted rows are read.
			coll.m_isTrash = true;
			coll.Root(Root());
			coll.m_WhereClause = m_WhereClause;
			ApplicationPlanningRoleSetting obj;
			// Uses the cached trashcan before asking the server.
			foreach(DictionaryEntry de in m_trashcan)
			{
				obj = (ApplicationPlanningRoleSetting)(de.Value);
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
						// Stores the results for later calls.
						m_trashcan[dob.Identification()] = dob;
					}
				}
				catch(Exception ex) 
				{
					// Errors are logged, and the call then returns null.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			if(coll.Count == 0) 
			{
				return null;
			}
			return coll;
		}

		#region Object's functions

		public override string ObjectType()
		{
			// The server-side type name, not the class name.
			return "ProjectOrModelRoleSetting";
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

		internal ApplicationPlanningRole Parent
		{
			get
			{
				return (ApplicationPlanningRole)m_Parent;
			}
		}


		#endregion parent object

		/// <summary>
		/// creates the right member for this collection
		/// </summary>
		/// <param name="dr">datarow</param>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr) 
		{
			// A malformed Guid text in the id column throws.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ApplicationPlanningRoleSetting member = Root().Factory.CreateApplicationPlanningRoleSetting( id, this, m_isReadOnly);
			if (member != null)
			{
				// Valid or checked-out members keep their state.
				if(member.IsValid == false && member.IsCheckedout == false) 
				{
					member.Refresh(dr);
				}
			}
			try
			{
				// Status comes from StampStatus, and failures here are swallowed.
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
		public ApplicationPlanningRoleSetting Add() 
		{
			return Add(System.Guid.NewGuid());
		}


		/// <summary>
		/// adds an entry to the collection with the given id
		/// </summary>
		/// <returns></returns>
		public ApplicationPlanningRoleSetting Add(System.Guid id) 
		{
            OnAccess();
			ApplicationPlanningRoleSetting member = null;
			// A read-only collection throws on add.
			if(m_isReadOnly == false) 
			{
				member = Root().Factory.CreateApplicationPlanningRoleSetting( id, this, m_isReadOnly);
				if(member != null)
				{
					// Marked New before linking and PostInitialize.
					member.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
					// The setting is tied to the owning role by its id.
					member.IDRole = m_Parent.Identification();
					member.PostInitialize();
					// Registration is skipped when the factory returns null.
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
		/// an ApplicationPlanningRoleSetting enumerator
		/// </summary>
		public class ApplicationPlanningRoleSettingsEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// constructor
			/// </summary>
			/// <param name="baseEnum">the base enumerator of the dictionary used by this collection</param>
			public ApplicationPlanningRoleSettingsEnumerator(IEnumerator baseEnum) 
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
			/// a property that allows to return the current ApplicationPlanningRoleSetting
			/// </summary>
			public ApplicationPlanningRoleSetting Current 
			{
				get
				{
					object current = baseEnumerator.Current;
					return (ApplicationPlanningRoleSetting)(((DictionaryEntry) current).Value);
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
	#endregion ApplicationPlanningRoleSettings
}
