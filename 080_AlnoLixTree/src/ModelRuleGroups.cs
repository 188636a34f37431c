/*
 * Typed collection of ModelRuleGroup objects on top of DataCollectionBase, whose m_diction maps
 * each Guid to its member. Members can be looked up by Guid, by position or by case-insensitive
 * name, and most lookups first run CheckTimeStamp and OnAccess. Rows become members through
 * CreateMember. Add builds a new group through the root Factory and links it to the parent.
 * RummageTrashcan returns the deleted members as a separate read-only collection and caches them
 * in m_trashcan.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.LogAPI.Main;
using AlnoLix.LogAPI.Config;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	public class ModelRuleGroups : DataCollectionBase
	{
		protected internal ModelRuleGroups(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		
		/// <summary>
		/// Returns null for an unknown key, unless Root().IndexerThrowsException is set, in which
		/// case it throws.
		/// </summary>
		new public ModelRuleGroup this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				if(obj == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ModelRuleGroup)obj;
			}
		}
		
		/// <summary>
		/// Without m_orderlist, this returns the Index-th member in dictionary enumeration order.
		/// With m_orderlist, positions map to ids. A too-high Index first appends every unlisted
		/// dictionary member at the next free position. Example: the list has 2 entries and the
		/// dictionary has 3, so Index 2 appends the third id at position 2 and returns it through
		/// the Guid indexer. Negative or out-of-range positions give null.
		/// </summary>
		public ModelRuleGroup this[int Index]
		{
			get
			{
				int i = -1;
				ModelRuleGroup ret = null;
				if(m_orderlist == null)
				{
					ModelRuleGroupsEnumerator enumerator = GetEnumerator();
					while(enumerator.MoveNext())
					{
						i++;
						ret = enumerator.Current;
						if(i == Index)
						{
							return ret;
						}
					}
				}
				else
				{
					//update orderlist first
					if(Index >= m_orderlist.Count)
					{	DataObjectBase obj;
						Guid id;
						foreach(DictionaryEntry entry in m_diction)
						{
							obj = (DataObjectBase)entry.Value;
							id = obj.Identification();
							if(!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count,obj.Identification());
							}
						}
					}
					if(Index < m_orderlist.Count)
					{
						Guid Key = m_orderlist[Index];
						return this[Key];
					}
				}
				return null;
			}
		}
		public ModelRuleGroupsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelRuleGroupsEnumerator(base.GetEnumerator());
		}
		public class ModelRuleGroupsEnumerator
		{
			private IEnumerator baseEnumerator;
			
			public ModelRuleGroupsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}
			
			public ModelRuleGroup Current
			{
				get
				{
					object current = this.baseEnumerator.Current;
					object value = ((DictionaryEntry)current).Value;
					return (ModelRuleGroup)value;
				}
			}
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
		/// <summary>
		/// Copies the non-null m_trashcan entries into a new read-only collection marked as trash.
		/// If there are none, it refreshes that collection and stores the results back into
		/// m_trashcan, so later calls reuse them. Refresh errors are only logged. An empty result
		/// is returned as null, not as an empty collection.
		/// </summary>
		public ModelRuleGroups RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The copy is made without a parent, so its Root and where clause are set by hand on
			// the next lines.
			ModelRuleGroups ret = new ModelRuleGroups(null, true);
			ret.m_isTrash = true;
			ret.Root(this.Root());
			ret.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry entry in m_trashcan)
			{
				ModelRuleGroup obj = (ModelRuleGroup)entry.Value;
				if(obj != null)
				{
					ret.m_diction.Add(obj.Identification(), obj);
				}
			}
			if(ret.Count == 0)
			{
				try
				{
					ret.Refresh(true);
					//Add to m_trash
					foreach(ModelRuleGroup obj in ret)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch(Exception ex)
				{
					LOG.WriteError(ex);
				}
			}
			if(ret.Count == 0)
				return null;
			return ret;
		}
		
		
		
		public ModelRuleGroup this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelRuleGroup obj = Name(memberName);
				if(obj == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				return obj;
			}
		}
		
		
		/// <summary>
		/// Goes through Name, not the string indexer, so it returns false instead of throwing when
		/// IndexerThrowsException is set.
		/// </summary>
		public bool ContainsName(string name)
		{
			return Name(name) != null; 
		}
		
		/// <summary>
		/// Compares with both sides upper-cased, so "Sales" matches "SALES". It returns the first
		/// match in enumeration order; a null argument and members with a null Name never match.
		/// </summary>
		private ModelRuleGroup Name(string membername)
		{
			if(membername == null)
				return null;
			ModelRuleGroup member = null;
			ModelRuleGroupsEnumerator objenum = GetEnumerator();
			while(objenum.MoveNext())
			{
				member = objenum.Current;
				if(member != null && member.Name != null)
				{
					if(member.Name.ToUpper().Equals(membername.ToUpper()))
					{
						return member;

					}
				}
			}
			return null;
		}
		public override string ObjectType()
		{
			return "ModelRuleGroup";
		}
		/// <summary>
		/// Collection traits: ID is the key column, members are not SSO members, they can hang
		/// under more than one parent type, and checkout is enabled.
		/// </summary>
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
		
		internal DataObjectBase Parent
		{
			get
			{
				return m_Parent;
			}
		}
		/// <summary>
		/// The factory may hand back an existing instance, so the row is copied only into objects
		/// that are not yet valid and not checked out; this keeps local edits. Any exception while
		/// reading StampStatus or initializing is ignored, and the object is still returned.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid Id = new Guid(dr[IdentificationColumn()].ToString());
			ModelRuleGroup obj = this.Root().Factory.CreateModelRuleGroup(Id, this, IsReadOnly);
			if(obj != null && !obj.IsValid && !obj.IsCheckedout)
				obj.Refresh(dr);
			try
			{
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch(Exception)
			{
			}
			
			return obj;
		}
		new public ModelRuleGroup Add()
		{
			return Add(Guid.NewGuid());
		}
		
		/// <summary>
		/// Throws CollectionIsReadOnlyException on a read-only collection and returns null if the
		/// factory yields nothing.
		/// </summary>
		public ModelRuleGroup Add(Guid id)
		{
			OnAccess();
			ModelRuleGroup ret = null;
			if(!this.IsReadOnly)
			{
				ModelRuleGroup obj =  this.Root().Factory.CreateModelRuleGroup(id, this, this.IsReadOnly);
				// The status is set to New first. If the parent is itself a ModelRuleGroup, the
				// new group copies the parent's IDModel and records the parent as
				// IDParentRuleGroup; otherwise the parent's id becomes IDModel. Only after that
				// are PostInitialize and AddMemberToCollection called.
				if(obj != null)
				{
					// Set initial state
					obj.InitStatus(EObjectStatus.New, true);
					
					//always default with IDModel
					// it is only possible to create subsequent groups
					if(obj.GetType() == m_Parent.GetType())
						obj.IDModel = ((ModelRuleGroup)m_Parent).IDModel;
					else
						obj.IDModel = m_Parent.Identification();
					
					//check to see what the parent is
					//if "ModelRuleGroup", then set the IdRuleGroup property of "this" with the parent id
					if(obj.GetType() == m_Parent.GetType() )
						obj.IDParentRuleGroup = m_Parent.Identification();
					
					obj.PostInitialize();
					
					AddMemberToCollection(obj);
					
					ret = obj;
				}
			}
			else
			{
				throw(new CollectionIsReadOnlyException(ObjectType()));
			}
			return ret;
		}
	}
}
