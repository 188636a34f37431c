/*
 * Holds SsoGlobalPropertyValue objects keyed by Guid on top of DataCollectionBase, reading its
 * shared fields m_diction, m_orderlist, m_trashcan and m_WhereClause directly. Members come either
 * from data rows through CreateMember, which builds them with the root's factory and applies the
 * row's StampStatus, or from Add, which creates a new-status member in a writable collection.
 * Public reads run CheckTimeStamp and OnAccess before touching members. RummageTrashcan returns a
 * separate read-only view of deleted members, served from the cached trashcan or reloaded when
 * that cache is empty.
 */
using System;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is a collection for SsoGlobalPropertyValues.
	/// </summary>
	public class SsoGlobalPropertyValues : DataCollectionBase
	{
		protected internal SsoGlobalPropertyValues(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}


		public SsoGlobalPropertyValue this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				// A null lookup result only throws when the root's IndexerThrowsException is set;
				// otherwise callers get null for an unknown Guid.
				if (obj == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (SsoGlobalPropertyValue)obj;
			}
		}


		public SsoGlobalPropertyValue this[int Index]
		{
			get
			{
				int index = -1;
				SsoGlobalPropertyValue obj = null;
				// Without an order list, a position is simply the dictionary's enumeration order.
				if (m_orderlist == null)
				{
					SsoGlobalPropertyValuesEnumerator e = GetEnumerator();
					while(e.MoveNext())
					{
						index++;
						obj = e.Current;
						if (index == Index) return obj;
					}
				}
				else
				{
					// The order list maps positions to Guids. When Index is past its end, every
					// member not yet listed is appended at the next free position. For example,
					// with {0:A, 1:B} and members A, B, C, asking for 2 adds C as 2 and returns
					// this[C].
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase dob = (DataObjectBase)entry.Value;
							Guid id = dob.Identification();
							if ( !m_orderlist.ContainsValue(id) )
							{
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// Going through the Guid indexer applies the timestamp check, the access
						// hook and the IndexerThrowsException rule to the result.
						return this[id];
					}
				}
				return null;
			}
		}

		public SsoGlobalPropertyValuesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoGlobalPropertyValuesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Opens the temporary workspace for deleted SsoGlobalPropertyValues objects.
		/// </summary>
		public SsoGlobalPropertyValues RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view has no parent and is read-only, so Add on it throws. Its trash flag,
			// root and filter are set before any Refresh of it.
			SsoGlobalPropertyValues tmpList = new SsoGlobalPropertyValues(null, true);
			tmpList.m_isTrash = true;
			tmpList.Root(this.Root());
			tmpList.m_WhereClause = this.m_WhereClause;
			foreach(DictionaryEntry entry in m_trashcan)
			{
				SsoGlobalPropertyValue dob = (SsoGlobalPropertyValue)entry.Value ;
				if (dob != null)
				{
					tmpList.m_diction.Add(dob.Identification(), dob);
				}
			}

			// The trash is reloaded only when no cached deleted members exist. Loaded members are
			// stored in m_trashcan so the next call is served from the cache; a failing reload is
			// logged rather than thrown.
			if (tmpList.Count == 0)
			{
				try
				{
					tmpList.Refresh(true);
					foreach(DataObjectBase member in tmpList)
					{
						m_trashcan[member.Identification()] = member ;
					}
				}
				catch(Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}

			if (tmpList.Count == 0) return null;
			return tmpList;
		}
		public override string ObjectType()
		{
			return "SsoGlobalPropertyValue";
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
		internal override bool CheckoutEnabled()
		{
			return true;
		}
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The identification column's text is parsed as a Guid; a value that is not a Guid
			// throws FormatException here, outside the try block.
			Guid instanceId = new Guid(dr[IdentificationColumn()].ToString());
			SsoGlobalPropertyValue obj = this.Root().Factory.CreateSsoGlobalPropertyValue(instanceId, this, IsReadOnly);
			// Objects that are already valid or checked out keep their current state instead of
			// being overwritten from the row.
			if(obj != null && !obj.IsValid && !obj.IsCheckedout)
			{
				obj.Refresh(dr);
			}
			// Any exception from reading StampStatus or from status setup is swallowed, so the
			// object is still returned, possibly without PostInitialize having run.
			try
			{
				EObjectStatus stat = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(stat, false);
				obj.PostInitialize();
			}
			catch (Exception )
			{
			}
			return obj;
		}

		public SsoGlobalPropertyValue Add()
		{
			return Add(Guid.NewGuid()) ;
		}
		public SsoGlobalPropertyValue Add(Guid id)
		{
			OnAccess();
			SsoGlobalPropertyValue obj = null;
			if(!IsReadOnly)
			{
				SsoGlobalPropertyValue newRecord = this.Root().Factory.CreateSsoGlobalPropertyValue(id, this, IsReadOnly);
				if(newRecord != null)
				{
					// The new member gets status New and is post-initialized before it becomes
					// visible in the collection.
					newRecord.InitStatus(EObjectStatus.New, true);
					newRecord.PostInitialize();
					AddMemberToCollection(newRecord);
					obj = newRecord ;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return obj;
		}



		/// <summary>
		/// This class is a type-safe enumerator for the SsoGlobalPropertyValues collection.
		/// </summary>
		public class SsoGlobalPropertyValuesEnumerator
		{
			private IEnumerator baseEnumerator;

			public SsoGlobalPropertyValuesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoGlobalPropertyValue Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (SsoGlobalPropertyValue)(((DictionaryEntry)obj).Value);
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}


	}
}
