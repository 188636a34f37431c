using System; 
using System.Collections; 
using System.Data; 


using AlnoLix.Tools.String;
using AlnoLix.Tools.TimeZone;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of ProjectContentUpdate objects
	/// </summary>
	public class ProjectContentUpdates : DataCollectionBase
	{
		protected internal ProjectContentUpdates(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly) {}

        /// <summary>
        /// A missing key returns null unless the root is set to throw from indexers.
        /// </summary>
        public ProjectContentUpdate this[Guid key]
		{
			get
			{
                CheckTimeStamp();
				OnAccess();
				object member = m_diction[key];
				if(member==null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (ProjectContentUpdate)member;
			}
		}

        public ProjectContentUpdate this[Int32 Index]
		{
			get
			{
				int count = -1;
				ProjectContentUpdate member = null;

				// With no order list the position follows hashtable enumeration order, which is
				// not stable across loads.
				if (m_orderlist==null)
				{
                    ProjectContentUpdatesEnumerator Enumerator = GetEnumerator();
					while (Enumerator.MoveNext())
					{
						count++;
						member = Enumerator.Current;

						if (count == Index) return member;
					}
				}
				else
				{
					// Appends any dictionary member not yet in the order list, so an index past
					// the list end can still reach members added after it was built.
					if (Index >= m_orderlist.Count)
					{
						// m_orderlist is not working properly!!
						// rebuild probably needed
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase child = (DataObjectBase)entry.Value;
							Guid childId = child.Identification();
							if (!m_orderlist.ContainsValue(childId))
							{
								m_orderlist.Add(m_orderlist.Count, child.Identification());
							}
						}
					}

					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];

                        // m_diction.Contains(id) could be removed m_diction needs to be rebuild to reset the collection.
                        // Partial work is done by CheckTimestamp
                        // exception is done by member will be null
						
						return this[id];
					}
				}

				return null;
			}
		}

        public ProjectContentUpdates.ProjectContentUpdatesEnumerator GetEnumerator()
		{
            CheckTimeStamp();
			OnAccess();
            return new ProjectContentUpdates.ProjectContentUpdatesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Retrieve items from recycle bin
		/// </summary>
        public ProjectContentUpdates RummageTrashcan()
		{
            CheckTimeStamp();
			OnAccess();
			
            // The trash view is read-only and has no parent; it shares this collection's root and
            // where clause.
            ProjectContentUpdates coll = new ProjectContentUpdates(null, true);
            coll.m_isTrash = true;

			coll.Root(this.Root());
			coll.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry item in m_trashcan)
			{
				ProjectContentUpdate member = (ProjectContentUpdate)item.Value;
				if(member!=null)
					coll.m_diction.Add(member.Identification(),member);
			}

			// Only when nothing is cached does it query the database, then it keeps the results in
			// m_trashcan so the next call is served from memory.
			if(coll.Count == 0)
			{
				try
				{
					coll.Refresh(true);
					// now store these in the local trashcan for future iterations. Shared* are duplicated there, for now.
					// it would be better to use copy constructor to copy trashcanned members, rather than
					// each collection hosting a member 
					foreach(DataObjectBase trashMember in coll)
					{
						m_trashcan[trashMember.Identification()]=trashMember;
					}
				}
				catch(Exception ex)
				{
					// A failed trash refresh is only logged, so the caller sees null as if the bin
					// were empty.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}

			if (coll.Count == 0)
				return null;
			else 
				return coll;
		}

		public override string ObjectType()
		{
			return "ProjectContentUpdate";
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
        /// Throws InvalidCastException if the parent is not a ProjectContent, and is null for trash
        /// collections.
        /// </summary>
        internal ProjectContent Parent { get { return (ProjectContent)m_Parent; } }

		#region handling reorder

		/// <summary>
		/// creates new instances of ProjectContentUpdate for the collection
		/// </summary>
		/// <param name="dr">a datarow with valid data to fill the member with</param>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column must hold text that Guid can parse, or this throws before any member
			// is made.
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
            ProjectContentUpdate member = this.Root().Factory.CreateProjectContentUpdate(id, this, this.IsReadOnly); 

			// Members already loaded or checked out keep their in-memory state instead of being
			// overwritten by the row.
			if (null != member && !member.IsValid && !member.IsCheckedout)
			{
				member.Refresh(dr);
			}
			
			try
			{
				// A missing or non-numeric StampStatus is swallowed, leaving the member without
				// status init and PostInitialize.
				AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);

				member.PostInitialize();
			}
			catch(Exception)
			{
			}
			return member;
		}
		#endregion

        public ProjectContentUpdate Add()
		{
			return Add(System.Guid.NewGuid());
		}
	
		/// <summary>
		/// Adds a new object to the collection
		/// </summary>
        public ProjectContentUpdate Add(System.Guid id)
		{						
			OnAccess();

			ProjectContentUpdate obj=  null;

			if(!IsReadOnly)
			{
                ProjectContentUpdate projectcontentupdate = this.Root().Factory.CreateProjectContentUpdate(id, this, this.IsReadOnly); 

                if (null != projectcontentupdate)
				{
                    projectcontentupdate.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true); 
                    // Ties the new update to the parent content by id; a null parent would throw
                    // here.
                    projectcontentupdate.IDProjectContent = m_Parent.Identification();
                    projectcontentupdate.PostInitialize();
                    AddMemberToCollection(projectcontentupdate);
                    obj = projectcontentupdate;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return obj;
		}
		
		#region Define project content update Enumerator
		/// <summary>
		/// Define Enumerator 
		/// </summary>
        public class ProjectContentUpdatesEnumerator
		{
			IEnumerator baseEnumerator;
            public ProjectContentUpdatesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ProjectContentUpdate Current
			{
				get
				{
					object current =baseEnumerator.Current;
					return (ProjectContentUpdate)((DictionaryEntry)current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}
}
