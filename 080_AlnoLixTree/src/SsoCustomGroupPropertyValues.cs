/*
 * A typed collection of SsoCustomGroupPropertyValue objects owned by an SsoCustomGroup. Members
 * are reached by Guid key, by position or through a casting enumerator, are built from rows or
 * added new, and trashcan members are gathered into a separate read-only collection. Add links
 * each new value to the owning group through IDCombAuthObj. The collection reports the object type
 * "SsoPropertyValue" and counts as an SSO member.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Replication.MergeManager;

namespace AlnoLix.Tree
{
	public class SsoCustomGroupPropertyValues : DataCollectionBase
	{

		protected internal SsoCustomGroupPropertyValues(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		public SsoCustomGroupPropertyValue this[System.Guid key]
		{
			get {
				CheckTimeStamp();			
				OnAccess();
				object val = m_diction[key];
				// A missing key gives null, unless the root makes indexers throw.
				if (val == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (SsoCustomGroupPropertyValue) val;
			}
		}

		
		public SsoCustomGroupPropertyValue this[int Index]
			{
			get {
				// Counting from -1 makes Index 0 the first member. Without an order list, members
				// come in enumerator order. An Index past the end returns null.
				int i=-1;
				SsoCustomGroupPropertyValue o;
				if (m_orderlist == null)
				{
					SsoCustomGroupPropertyValuesEnumerator enu = GetEnumerator();
					while (enu.MoveNext())
					{
						i++;
						o=enu.Current;
						if (i==Index) return o;
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						// Dictionary members missing from the order list are appended at the next
						// positions. This happens only when the requested position lies beyond the
						// list.
						foreach (DictionaryEntry entry in m_diction) 
						{
							DataObjectBase dob = (DataObjectBase) entry.Value;
							System.Guid id = dob.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
							}
						}
					}

					if (Index<m_orderlist.Count) 
					{	
						System.Guid key=m_orderlist[Index];
						return this[key];
					}
				}
				return null;
			}
		}


		public SsoCustomGroupPropertyValuesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();	
			return new SsoCustomGroupPropertyValuesEnumerator(base.GetEnumerator());
		}

		//creates a dw collection of items in the trashcan
		public SsoCustomGroupPropertyValues RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash collection has no parent and is read-only. It shares the root and where
			// clause, so a refresh uses the same filter.
			SsoCustomGroupPropertyValues trash = new SsoCustomGroupPropertyValues(null, true);
			trash.m_isTrash = true;
			trash.Root(Root());
			trash.m_WhereClause = m_WhereClause;
			foreach (object objLoopVariable in m_trashcan) 
			{
				SsoCustomGroupPropertyValue member =  (SsoCustomGroupPropertyValue)((DictionaryEntry)objLoopVariable).Value;
				if (member != null)
				{
					trash.m_diction.Add(member.Identification(), member);
				}
			}
			//load member but apply local trashcan behavior...
			if (trash.Count == 0)
			{
				// The server is queried only when the in-memory trashcan was empty. Loaded members
				// are stored in m_trashcan for later calls. Errors are logged and end in a null
				// result.
				try
				{
					trash.Refresh(true);
					foreach (DataObjectBase dob in trash)
					{
						m_trashcan[dob.Identification()] = dob;
					}
				}
				catch (Exception ex){
          LOG.WriteError(ex);
          // ignore any error
				}
			}
			// A caller gets null rather than an empty collection.
			if (trash.Count == 0)
			{
				return null;
			}
			else
			{
				return trash;
			}
		}

		public override string ObjectType()
		{
			return "SsoPropertyValue";
		}

		internal override string  IdentificationColumn()
		{
			return SsoCustomGroupPropertyValue.MEMBER_ID;
		}

		internal override bool  IsSsoMember()
		{
			return (true);
		}

		internal override bool  MultipleParentType()
		{
			return (true);
		}

		internal override bool  CheckoutEnabled()
		{
			return true;
		}
		
		internal SsoCustomGroup  Parent
		{
			get {
				// The cast requires the parent to be an SsoCustomGroup. A trash collection has no
				// parent, so this returns null.
				return (SsoCustomGroup) m_Parent;
			}
		}
		
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
	 		// The Guid is parsed outside the try, so a malformed identification value makes this
	 		// method throw.
	 		System.Guid key=new System.Guid(dr[IdentificationColumn()].ToString());
			SsoCustomGroupPropertyValue dob = this.Root().Factory.CreateSsoCustomGroupPropertyValue(key, this, IsReadOnly);
			if (dob != null)
			{
				if (!dob.IsValid && !dob.IsCheckedout)
				{
					dob.Refresh(dr);
				}
				try
				{
					// StampStatus is read inside the swallowing try. A row without it still yields
					// the member, only without status and post-initialisation.
					EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					dob.InitStatus(status, false);
					dob.PostInitialize();
				}
				catch (Exception)
				{
				}
			}
			return dob;
		}

		public SsoCustomGroupPropertyValue Add()
		{
			System.Guid id=System.Guid.NewGuid();
			return Add(id);
		}

		public SsoCustomGroupPropertyValue Add(System.Guid id)
		{
			// A read-only collection throws, so trash collections never reach the parent lookup
			// below.
			OnAccess();
			SsoCustomGroupPropertyValue dob_Return = null;
			if (!IsReadOnly)
			{
				SsoCustomGroupPropertyValue dob =  this.Root().Factory.CreateSsoCustomGroupPropertyValue(id, this, IsReadOnly);
				if (dob != null)
				{
					dob.InitStatus(EObjectStatus.New, true);
					// The link goes through the public setter, so it is subject to CanChange. The
					// collection needs a parent here, and its identification becomes the group
					// link.
					dob.IDCombAuthObj = this.m_Parent.Identification();
					dob.PostInitialize();
					AddMemberToCollection(dob);
					dob_Return = dob;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}

			return dob_Return;

		}

		//custom enumerator class
		public class SsoCustomGroupPropertyValuesEnumerator
		{
			/// <summary>
			/// The dictionary's enumerator yields DictionaryEntry items, and Current returns only
			/// their value.
			/// </summary>
			private IEnumerator baseEnumerator;

			public SsoCustomGroupPropertyValuesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator=baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoCustomGroupPropertyValue Current
			{
				get{
					object current=baseEnumerator.Current;
					return (SsoCustomGroupPropertyValue)((DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}

		}


	}

} // namespace AlnoLix.Tree
