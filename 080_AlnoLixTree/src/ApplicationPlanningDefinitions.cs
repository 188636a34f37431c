/*
 * Keeps ApplicationPlanningDefinition members of one ApplicationPlanning in the Guid-keyed
 * m_diction inherited from DataCollectionBase. Every lookup by key, position or name, and every
 * enumeration, starts with CheckTimeStamp and OnAccess. Rows become members through CreateMember
 * and the root factory. Add creates new members with status New and stamps the parent's ID into
 * IDApplicationPlanning. RummageTrashcan returns a read-only, trash-flagged collection of deleted
 * members and fills the trashcan cache from data when it is empty.
 */
namespace AlnoLix.Tree
{
	using System;
	using AlnoLix.ServerAPI;

	public class ApplicationPlanningDefinitions : DataCollectionBase
	{
		protected internal ApplicationPlanningDefinitions(DataObjectBase Parent, bool ReadOnly):base(Parent, ReadOnly){}


		/// <summary>
		/// Returns null for an unknown key unless the root's IndexerThrowsException is set, which
		/// turns that into an exception.
		/// </summary>
		public ApplicationPlanningDefinition this[System.Guid key]
		{
			get
			{
				this.CheckTimeStamp();
				this.OnAccess();
				object o = m_diction[key];
				if (o==null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				return (ApplicationPlanningDefinition)o;
			}
		} 
	
		/// <summary>
		/// With no m_orderlist the position counts along the enumerator. With one, an index at or
		/// past its count first appends the IDs of members not yet listed, numbered from the
		/// current count; for example, three listed IDs and four members, index 3 adds the fourth
		/// ID as entry 3, then resolves it through the Guid indexer. Out of range gives null.
		/// </summary>
		public ApplicationPlanningDefinition this[int Index]
		{
			get
			{
				int i = -1;
				ApplicationPlanningDefinition Obj;
				if (m_orderlist == null)
				{
					ApplicationPlanningDefinitionsEnumerator en = this.GetEnumerator();
					while (en.MoveNext())
					{
						i++;
						Obj = en.Current;
						if (i == Index)
							return Obj;
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
						foreach (System.Collections.DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = (DataObjectBase)de.Value;
							System.Guid id = dob.Identification();
							if (!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
						}
					if (Index < m_orderlist.Count)
					{
						System.Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
			
		}


		public ApplicationPlanningDefinitionsEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			return new ApplicationPlanningDefinitionsEnumerator(base.GetEnumerator());
		}


		/// <summary>
		/// The result has no parent and is read-only, but it shares this root and where clause;
		/// non-null cached trash entries are copied in first.
		/// </summary>
		public ApplicationPlanningDefinitions RummageTrashcan()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			ApplicationPlanningDefinitions ret = new ApplicationPlanningDefinitions(null, true);
			ret.m_isTrash = true;
			ret.Root(this.Root());
			ret.m_WhereClause = this.m_WhereClause;
			ApplicationPlanningDefinition objtmp;
			foreach (System.Collections.DictionaryEntry pair in m_trashcan)
			{
				objtmp = (ApplicationPlanningDefinition)pair.Value;
				if (objtmp != null)
					ret.m_diction.Add(objtmp.Identification(), objtmp);
			}
			// Only when the cache yields nothing does Refresh(true) query the trash, and each
			// loaded item is written back into m_trashcan; a load failure is logged and not
			// rethrown.
			if (ret.Count == 0)
			{
				try
				{
					ret.Refresh(true);
					foreach (DataObjectBase item in ret)
						m_trashcan[item.Identification()] = item;
				}
				catch (System.Exception dwcex)
				{
					AlnoLix.Tools.Log.LOG.WriteError(dwcex);
				}
			}
			// Callers get null, not an empty collection, when there is no trash.
			if (ret.Count == 0)
				return null;
			
			return ret;
		
		}

		/// <summary>
		/// Comparison is case-insensitive through ToUpper on both names; a miss gives null or, with
		/// IndexerThrowsException, an exception.
		/// </summary>
		public ApplicationPlanningDefinition this[string memberName]
		{
			get
			{
				this.CheckTimeStamp();
				this.OnAccess();
				ApplicationPlanningDefinition Obj = this.Name(memberName);
				if (Obj == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				return Obj;
			}
			
		}
	
		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}
	
		/// <summary>
		/// First member in enumeration order whose non-null Name matches; a null argument returns
		/// null at once.
		/// </summary>
		private ApplicationPlanningDefinition Name(string membername)
		{
			if (membername == null)
				return null;
			ApplicationPlanningDefinition Obj = null;
			ApplicationPlanningDefinitionsEnumerator en = this.GetEnumerator();
			while (en.MoveNext())
			{
				Obj = en.Current;
				if (Obj != null)
					if (Obj.Name != null)
						if (Obj.Name.ToUpper().Equals(membername.ToUpper()))
							return Obj;
			}
			return null;
		}

		public override string ObjectType()
		{
			return "ApplicationPlanningDefinition";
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


		
		/// <summary>
		/// Casts m_Parent, so it is valid only when the collection was created under an
		/// ApplicationPlanning.
		/// </summary>
		internal ApplicationPlanning Parent
		{
			get
			{
				return (ApplicationPlanning)m_Parent;
			}
		}
		
		/// <summary>
		/// The member from the factory is refreshed from the row only when it is not yet valid and
		/// not checked out, so existing or edited data is not overwritten.
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			System.Guid ID = new System.Guid(dr[IdentificationColumn()].ToString());
			ApplicationPlanningDefinition Member = this.Root().Factory.CreateApplicationPlanningDefinition(ID, this, this.IsReadOnly);
			if (Member != null)
				if (!Member.IsValid)
					if (!Member.IsCheckedout)
						Member.Refresh(dr);
			// Reading StampStatus can fail; the exception is swallowed, and InitStatus or
			// PostInitialize may then not run.
			try
			{
				AlnoLix.ServerAPI.Database.EObjectStatus stampstatus = (AlnoLix.ServerAPI.Database.EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
				Member.InitStatus(stampstatus, false);
				Member.PostInitialize();
			}
			catch (System.Exception)
			{}
			return Member;
		}


		public ApplicationPlanningDefinition Add()
		{
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// Throws CollectionIsReadOnlyException on a read-only collection; a null from the factory
		/// returns null and adds nothing.
		/// </summary>
		public ApplicationPlanningDefinition Add(System.Guid id)
		{
			this.OnAccess();
			ApplicationPlanningDefinition ret = null;
			if(!this.IsReadOnly)
			{
				ApplicationPlanningDefinition treeobj = this.Root().Factory.CreateApplicationPlanningDefinition(id, this, this.IsReadOnly);
				if (treeobj != null)
				{
					treeobj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The foreign key is copied straight from m_Parent, so a parent must be
					// present here.
					treeobj.IDApplicationPlanning = this.m_Parent.Identification();
					treeobj.PostInitialize();
					AddMemberToCollection(treeobj);
					ret = treeobj;
				}
			}
			else
				throw new CollectionIsReadOnlyException(this.ObjectType());
			return ret;
		}


		/// <summary>
		/// Unwraps each DictionaryEntry value as an ApplicationPlanningDefinition.
		/// </summary>
		public class ApplicationPlanningDefinitionsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public ApplicationPlanningDefinitionsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ApplicationPlanningDefinition Current
			{
				get
				{
					object current = baseEnumerator.Current;
					return (ApplicationPlanningDefinition)((System.Collections.DictionaryEntry)current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
