/*
 * Holds ModelImportExport objects in a dictionary keyed by GUID. It can look them up by key, by
 * position and by a name compared without regard to case. Members come either from data rows
 * through CreateMember or from Add, which gives a new member the status New and sets its table ID
 * to the parent's ID. RummageTrashcan builds a separate read-only collection from the trashed
 * members and keeps any reloaded ones in the trashcan. The public lookups call CheckTimeStamp and
 * OnAccess before they read the dictionary.
 */
using System;
using System.Collections;

namespace AlnoLix.Tree {
	public class ModelImportExports: DataCollectionBase
	{
		protected internal ModelImportExports(DataObjectBase Parent, Boolean ReadOnly):
			base(Parent, ReadOnly){}

		#region Collection Implementation
		public ModelImportExport this[ Guid key ]
		{
			get
			{
				CheckTimeStamp();

				OnAccess();

				Object o = m_diction[key];

				// A missing key gives null unless the root has IndexerThrowsException set. In that
				// case it throws.
				if (o == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

				return (ModelImportExport)o;
			}
		}
		/// <summary>
		/// Without an order list, this counts through the dictionary's enumeration and returns the
		/// entry at that position, or null when Index is out of range. With an order list, an index
		/// past its end first appends the IDs of dictionary members not yet listed. For example, an
		/// order list of 2 entries over 3 members gets the third ID at slot 2, and Index 2 then
		/// resolves through the GUID indexer.
		/// </summary>
		public ModelImportExport this[int Index]
		{
			get
			{
				Int32 i=-1;
				ModelImportExport member=null;
				if (m_orderlist==null)
				{
					ModelImportExportsEnumerator enu = GetEnumerator();
					while(enu.MoveNext())
					{
						i++;
						member = enu.Current;
						if (i==Index)
							return member;
					}
				}
				else
				{
					// Only an index past the current end of the order list makes it append missing
					// members. A smaller index reads the list as it stands.
					if(Index>=m_orderlist.Count)
					{
						DataObjectBase o;
						Guid key;
						foreach (DictionaryEntry entry in m_diction)
						{
							o = (DataObjectBase)entry.Value;
							key = o.Identification();
							if (!m_orderlist.ContainsValue(key))
								m_orderlist.Add(m_orderlist.Count,o.Identification());
						}
					}
					if(Index<m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];
						return this[key];
					}
				}
				return null;
			}
		}
		/// <summary>
		/// The wrapper casts every base item to a DictionaryEntry, so the base enumeration must
		/// yield dictionary entries.
		/// </summary>
		public ModelImportExportsEnumerator GetEnumerator()
		{
			CheckTimeStamp();

			OnAccess();

			return new ModelImportExportsEnumerator(base.GetEnumerator());
		}
     
		public ModelImportExports RummageTrashcan()
		{
			CheckTimeStamp();

			OnAccess();

			// The trash collection has no parent and is read-only. It shares this collection's
			// root and where clause, so Refresh(true) reads with the same filter.
			ModelImportExports m_Trashed_Members = new ModelImportExports(null,true);
			m_Trashed_Members.m_isTrash=true;
			m_Trashed_Members.Root(this.Root());
			m_Trashed_Members.m_WhereClause=this.m_WhereClause;

			foreach (System.Collections.DictionaryEntry entry in m_trashcan)
			{
				ModelImportExport m_Trashed_Member = (ModelImportExport) entry.Value;
				if (m_Trashed_Member!= null)
					m_Trashed_Members.m_diction.Add(m_Trashed_Member.Identification(), m_Trashed_Member);
			}

			// A reload happens only when the trashcan held nothing. Whatever it loads is stored
			// back in m_trashcan, so a later call can find it without reloading. Errors are logged
			// and then ignored.
			if (m_Trashed_Members.Count==0)
			{
				try
				{
					m_Trashed_Members.Refresh(true);
					foreach (DataObjectBase member in m_Trashed_Members)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch (Exception ex)
				{
					Tools.Log.LOG.WriteError(ex);	
				}
			}
			// An empty trash result is returned as null rather than as an empty collection.
			if (m_Trashed_Members.Count==0)
				return null;
		
			return m_Trashed_Members;
		}

		#endregion
		
		#region indexer by name

		public ModelImportExport this[string memberName]
		{
			get
			{
				CheckTimeStamp();

				OnAccess();

				ModelImportExport member = Name(memberName);

				if (member == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);

				return member;
			}
		}
		public Boolean ContainsName(string name)
		{
			return (Name(name)!= null);
		}
		/// <summary>
		/// A linear scan that upper-cases both sides, so "Export" matches "EXPORT". Members whose
		/// Name is null are skipped, the first match wins, and a null argument returns null.
		/// </summary>
		private  ModelImportExport Name(string membername)
		{
			if (membername == null)
				return null;
			ModelImportExport m = null;
			ModelImportExportsEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				m = enu.Current;
				if (m != null && m.Name != null && m.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return m;
				}
			}
			return null;
		}
		#endregion
		
		#region DataCollectionBase Members

		public override string ObjectType()
		{
			return "ModelImportExport";
		}
		internal override string IdentificationColumn()
		{
			return ModelImportExport.MEMBER_ID;
		}
		internal override Boolean IsSsoMember()
		{
			return false;
		}
		internal override Boolean MultipleParentType()
		{
			return true;
		}
		internal override Boolean CheckoutEnabled()
		{
			return true;
		}
		
		internal ModelTable Parent
		{
			get
			{
				return (ModelTable) m_Parent;
			}
		}
		#endregion

		#region IEnumerable Related Members

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// The ID column is parsed with new Guid(string), so it must hold a valid GUID string
			// or a FormatException is thrown.
			Guid newId = new Guid(dr[IdentificationColumn()].ToString());
			
			ModelImportExport newMember = this.Root().Factory.CreateModelImportExport(newId, this, this.IsReadOnly);
			// Only an object that is neither valid nor checked out is filled from the row, so a
			// checked-out object keeps its edits in memory.
			if (newMember != null && (!newMember.IsValid && !newMember.IsCheckedout))
			{
				newMember.Refresh(dr);
			}
			// Any exception while reading StampStatus or initializing is caught and ignored, and
			// the member is still returned.
			try
			{
				AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				newMember.InitStatus(status, false);
				newMember.PostInitialize();
			} 
			catch (Exception){}
			
			return newMember;
			
		}

		#endregion

		#region AddMember method

		public ModelImportExport Add()
		{
			return Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// Returns null if the factory returns null.
		/// </summary>
		public ModelImportExport Add(System.Guid id)
		{
			OnAccess();

			ModelImportExport member=null;

			// The read-only check comes first, so the parentless trash collection throws
			// CollectionIsReadOnlyException before m_Parent would be read.
			if (!IsReadOnly)
			{
				ModelImportExport newMember = this.Root().Factory.CreateModelImportExport(id, this, this.IsReadOnly);
				if (newMember != null)
				{
					// The status is set to New before IDModelTable is assigned, and that
					// assignment goes through the property setter and its CanChange check.
					newMember.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					newMember.IDModelTable = this.m_Parent.Identification();

					newMember.PostInitialize();

					AddMemberToCollection(newMember);
					member = newMember;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return member;
		}
		#endregion

		/// <summary>
		/// Wraps a dictionary enumerator so that Current yields the entry's value, typed as
		/// ModelImportExport.
		/// </summary>
		public class ModelImportExportsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator ; // reference to base enumerator
			public ModelImportExportsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
		
			public ModelImportExport Current
			{
				get
				{ 
					object entry = baseEnumerator.Current;
                    return (ModelImportExport)((System.Collections.DictionaryEntry)entry).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	  

	}
}
