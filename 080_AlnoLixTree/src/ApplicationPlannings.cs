using System;
using System.Collections.Generic;
using System.Collections;

namespace AlnoLix.Tree
{
	#region ApplicationPlannings

	/// <summary>
	/// contains the generic collection of children of type ApplicationPlanning
	/// </summary>
	public class ApplicationPlannings : DataCollectionBase
	{
		/// <summary>
		/// constructor
		/// </summary>
		/// <param name="Parent"></param>
		/// <param name="ReadOnly"></param>
		protected internal ApplicationPlannings(DataObjectBase Parent, bool ReadOnly) : 
			base(Parent,ReadOnly)
		{
		}

		#region Indexer

		/// <summary>
		/// Indexer by id: collection[key]
		/// </summary>
		public new ApplicationPlanning this[System.Guid key]
		{
			get
			{
				// The timestamp and access checks run before the lookup, so the lookup uses
				// current data.
				CheckTimeStamp();
				OnAccess();
				object o = m_diction[key];
				// A missing id returns null unless the root is configured to throw.
				if(o == null && Root().IndexerThrowsException == true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ApplicationPlanning)o;
			}
		}

		/// <summary>
		/// indexer by int: collection[int] - if sorted: returns Item with order = Index
		/// </summary>
		public new ApplicationPlanning this[int Index]
		{
			get
			{
				// The counter starts at -1 so the first member is position 0.
				int i = -1;
				ApplicationPlanning obj = null;
				// Without an order list, positions follow dictionary enumeration order.
				if (m_orderlist == null)
				{
					ApplicationPlanningsEnumerator enumerator = GetEnumerator();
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
						// Ids not yet in the order list are appended with keys equal to the
						// running count. For example, 2 ordered and 4 members give new keys 2 and
						// 3.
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
						// Resolves through the id indexer so the same checks and throw setting
						// apply.
						return this[id];
					}
				}
				// Returned for negative or out-of-range indexes.
				return null;	
			}
		}
		#endregion

		/// <summary>
		/// returns the enumerator for the collection
		/// </summary>
		/// <returns></returns>
		public ApplicationPlanningsEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ApplicationPlanningsEnumerator( base.GetEnumerator());
		}

		/// <summary>
		/// looks into the reservoir for deleted but restorable ApplicationPlanning objects and returns them in a new collection
		/// </summary>
		/// <returns>new collection of ApplicationPlanning objects</returns>
		public ApplicationPlannings RummageTrashcan() 
		{
			CheckTimeStamp();
			OnAccess();
			// The trash collection is detached and read-only, and it shares the root and where
			// clause so its refresh covers the same scope.
			ApplicationPlannings coll = new ApplicationPlannings(null,true);
			// Must be set before the refresh so deleted rows are loaded.
			coll.m_isTrash = true;
			coll.Root(Root());
			coll.m_WhereClause = m_WhereClause;
			ApplicationPlanning obj;
			// The cached trashcan is tried first, and the server is queried only if it is empty.
			foreach(DictionaryEntry de in m_trashcan)
			{
				obj = (ApplicationPlanning)(de.Value);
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
						// Caches the loaded deleted objects for later calls.
						m_trashcan[dob.Identification()] = dob;
					}
				}
				catch(Exception ex) 
				{
					// Server errors are logged and produce a null result, not an exception.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			if(coll.Count == 0) 
			{
				// An empty result is reported as null.
				return null;
			}
			return coll;
		}

		#region function name for collection object

		#region index by name
		/// <summary>
		/// indexer by string: returns member object by th name
		/// </summary>
		public ApplicationPlanning this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ApplicationPlanning o = Name(memberName);
				// A name not found gives null unless the root throws on missing members.
				if(o == null && Root().IndexerThrowsException == true) 
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				}
				return o;
			}
		}

		/// <summary>
		/// returns true if the given name is a member of the collection
		/// </summary>
		/// <param name="name">the name of the member in question</param>
		/// <returns></returns>
		public bool ContainsName(string name) 
		{
			if(Name(name) == null) 
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// looks for member with this name and returns it if found, null otherwise
		/// </summary>
		/// <param name="membername">name of member to look for</param>
		/// <returns>a member object if found, null otherwise</returns>
		private ApplicationPlanning Name(string membername) 
		{
			// A null name never matches and is not an error.
			if(membername == null) 
			{
				return null;
			}
			ApplicationPlanning el = null;
			ApplicationPlanningsEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				el = enumerator.Current;
				// Matching ignores case through ToUpper, so "Plan" and "PLAN" find the same
				// member. Members without a name are skipped, and the first match in enumeration
				// order wins.
				if(el != null && el.Name != null &&  el.Name.ToUpper().Equals(membername.ToUpper()) == true)
				{
					return el;
				}
			}
			return null;
		}
		#endregion 
		#endregion function name for collection object
		#region Object's functions

		public override string ObjectType()
		{
			// The server-side type name, used in exceptions and by the base class.
			return "ApplicationPlanning";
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

		internal Project Parent
		{
			get
			{
				return (Project)m_Parent;
			}
		}


		#endregion parent object

		/// <summary>
		/// creates the right member for this collection
		/// </summary>
		/// <param name="dr">datarow</param>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr) 
		{
			// Parsing the id column as text throws for a malformed Guid.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ApplicationPlanning member = Root().Factory.CreateApplicationPlanning( id, this, m_isReadOnly);
			if (member != null)
			{
				// Checked-out or still-valid members are not overwritten by the row.
				if(member.IsValid == false && member.IsCheckedout == false) 
				{
					member.Refresh(dr);
				}
			}
			try
			{
				// Status comes from StampStatus. Failures are swallowed, so a member can be
				// returned without status initialization.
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
		public ApplicationPlanning Add() 
		{
			return Add(System.Guid.NewGuid());
		}


		/// <summary>
		/// adds an entry to the collection with the given id
		/// </summary>
		/// <returns></returns>
		public ApplicationPlanning Add(System.Guid id) 
		{
            OnAccess();
			ApplicationPlanning member = null;
			// Adding to a read-only collection throws instead of returning null.
			if(m_isReadOnly == false) 
			{
				member = Root().Factory.CreateApplicationPlanning( id, this, m_isReadOnly);
				if(member != null)
				{
					// New status is set first so that the parent link and PostInitialize apply to
					// an unsaved object.
					member.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
					// The new planning object is linked to the owning project by id.
					member.IDProject = m_Parent.Identification();
					member.PostInitialize();
					// A null factory result skips registration and returns null.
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
		/// an ApplicationPlanning enumerator
		/// </summary>
		public class ApplicationPlanningsEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// constructor
			/// </summary>
			/// <param name="baseEnum">the base enumerator of the dictionary used by this collection</param>
			public ApplicationPlanningsEnumerator(IEnumerator baseEnum) 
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
			/// a property that allows to return the current ApplicationPlanning
			/// </summary>
			public ApplicationPlanning Current 
			{
				get
				{
					object current = baseEnumerator.Current;
					// Unwraps the dictionary entry to its value.
					return (ApplicationPlanning)(((DictionaryEntry) current).Value);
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
	#endregion ApplicationPlannings
}
