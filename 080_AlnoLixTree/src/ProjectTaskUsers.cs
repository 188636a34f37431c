/*
 * Holds the users of a project task as a collection keyed by Guid, built on the shared
 * data-collection base. Each public read first runs CheckTimeStamp and OnAccess. Members come from
 * database rows through CreateMember, which obtains each object from the root's factory and sets
 * its status. Add creates a new member that is marked New and linked to the parent task.
 * RummageTrashcan gives back deleted members as a separate read-only collection.
 */
using System;
using System.Collections;
using System.Data;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This object represents a collection of ProjectTaskUser objects.
	/// </summary>
    public class ProjectTaskUsers : DataCollectionBase
		{
		protected internal ProjectTaskUsers(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		
		/// <summary>
		/// If the Guid is absent, this throws when the root's IndexerThrowsException is set and
		/// returns null otherwise.
		/// </summary>
		public ProjectTaskUser this[Guid key]
		{ 
		    get
		    {
		    	CheckTimeStamp();
		        OnAccess();

		        object item = m_diction[key];
				if (item == null)
				{
					if (this.Root().IndexerThrowsException) { throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key); }
				}
				return (ProjectTaskUser)item; 
		    }
	    }
		
		/// <summary>
		/// With no order map, the index counts along the enumeration. With a map, an index past its
		/// end first appends every stored member the map lacks, at the next positions. For example,
		/// a map of 3 entries over 4 members gives the missing member position 3, and index 3 then
		/// resolves through the Guid indexer.
		/// </summary>
		public ProjectTaskUser this[int Index]
		{ 
		    get
		    {
				int item_index = -1; ProjectTaskUser item = null;
				if (m_orderlist == null)
				{
					foreach(ProjectTaskUser item_foreach in this) { 
						item_index++;
						item = item_foreach;
						if (item_index == Index) return item; 
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						// check if map is in sync
						DataObjectBase obj; Guid id;
						foreach(DictionaryEntry entry in m_diction)
						{
							obj = (DataObjectBase)entry.Value;
							id = obj.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, obj.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}

		        return null;
		    }
	    }

		public ProjectTaskUsersEnumerator GetEnumerator()
        {
			CheckTimeStamp();
			OnAccess();
			
        	return new ProjectTaskUsersEnumerator(base.GetEnumerator());
        }
		/// <summary>
		/// Copies the cached trash members into a new read-only collection with no parent, using
		/// the same root and filter. When the cache is empty it refreshes that collection from the
		/// store and records each loaded item in m_trashcan, so later calls can use the cache. Load
		/// errors are only logged. The result is null when nothing is found, never an empty
		/// collection.
		/// </summary>
		public ProjectTaskUsers RummageTrashcan()
		{
		 	CheckTimeStamp();
		 	OnAccess();
		
		 	ProjectTaskUsers list = new ProjectTaskUsers(null, true);
		 	list.m_isTrash = true;
			list.Root(this.Root());
			list.m_WhereClause = m_WhereClause;
			
			foreach(object entry in m_trashcan)
			{
				ProjectTaskUser obj = (ProjectTaskUser)((System.Collections.DictionaryEntry)entry).Value;
				if (obj != null) 
				{ 
					list.m_diction.Add(obj.Identification(),obj);
				}
			}
			if (list.Count == 0) 
			{ 
				try
				{
					list.Refresh(true);
					foreach(DataObjectBase item in list)
					{
						m_trashcan[item.Identification()] = item;
					}
					
				}catch (Exception e) { AlnoLix.Tools.Log.LOG.WriteError(e); }			
			}

			if (list.Count == 0) 
				return null;
			
			return list; 
		}


	    
	    
		public override string ObjectType()
		{
			return "ProjectTaskUser";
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
		/// The row is applied only when the object is not yet valid and not checked out, so a
		/// checked-out object keeps its current values. If StampStatus is missing or not numeric,
		/// the exception is swallowed, leaving the status and PostInitialize undone.
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
        	Guid ID = new Guid(dr[IdentificationColumn()].ToString());
            ProjectTaskUser Obj = this.Root().Factory.CreateProjectTaskUser(ID, this, this.IsReadOnly);
			if(Obj != null)
            {
				if (!Obj.IsValid && !Obj.IsCheckedout) { Obj.Refresh(dr); }

				try
				{
					EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					Obj.InitStatus(status, false);
					Obj.PostInitialize();
			
				}catch (Exception){}
			}			
            return Obj;
        }

		public ProjectTaskUser Add()
		{
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// A read-only collection throws. A null from the factory makes this return null without
		/// adding anything. The task link is set only when the parent is a ProjectTask.
		/// </summary>
		public ProjectTaskUser Add(Guid id)
		{
			OnAccess();
			ProjectTaskUser member = null;

			if (!IsReadOnly)
			{
				ProjectTaskUser Obj = this.Root().Factory.CreateProjectTaskUser(id, this, this.IsReadOnly);
				if(Obj != null)
				{
					Obj.InitStatus(EObjectStatus.New, true);
					if (m_Parent is ProjectTask) { Obj.ProjectTask = (ProjectTask)m_Parent; }

					Obj.PostInitialize();
					this.AddMemberToCollection(Obj);
					member = Obj;
				}
			}
			else 
			{	throw new CollectionIsReadOnlyException(ObjectType()); }

			return member;
		}

		public class ProjectTaskUsersEnumerator
		{
			IEnumerator baseEnumerator;
			
			public ProjectTaskUsersEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
        		return baseEnumerator.MoveNext();
			}
			
			public ProjectTaskUser Current
			{ 
				get{ return ((ProjectTaskUser)(((DictionaryEntry)(baseEnumerator.Current)).Value)); }
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
        }
	}
}
