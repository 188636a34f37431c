/*
 * Typed collection of ModelReplicationVariableSet members on top of DataCollectionBase, which
 * keeps the members in m_diction keyed by Guid. The Guid and name lookups and GetEnumerator run
 * CheckTimeStamp and OnAccess before reading members. When Root().IndexerThrowsException is set,
 * the Guid and name indexers throw for a missing member instead of returning null. CreateMember
 * turns a stored row into a member with its status, and Add makes a new member tied to the parent
 * model. RummageTrashcan gathers trashed members into a separate read-only collection.
 */
using System;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerLibrary;
using System.Data;
using System.Data.Sql;
using System.Data.SqlClient;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Security;
using AlnoLix.ServerConnect;

namespace AlnoLix.Tree
{
	public class ModelReplicationVariableSets : DataCollectionBase
	{
		protected internal ModelReplicationVariableSets(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		/// <summary>
		/// A missing key gives null, unless the root asks indexers to throw
		/// MemberDoesNotExistOrIsNotAccessibleException.
		/// </summary>
		public ModelReplicationVariableSet this[Guid key]
		{
			get
			{
				this.CheckTimeStamp();;
				this.OnAccess();

				object obj = m_diction[key];
				if (obj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				else
					return (ModelReplicationVariableSet) obj;
			}
		}
		/// <summary>
		/// Without an order list, the position is counted along the dictionary enumeration from -1.
		/// With one, positions map to Guids. When the index is past the list's end, members not yet
		/// listed are appended at the next free position: for example, a list of 2 with a third
		/// member present gives that member position 2. The Guid is then resolved through
		/// this[Guid]. An index still out of range returns null.
		/// </summary>
		public ModelReplicationVariableSet this[int Index]
		{
			get
			{
				int index = -1;
				ModelReplicationVariableSet obj = null;

				if (m_orderlist == null)
				{
					ModelReplicationVariableSetsEnumerator enums = GetEnumerator();
					while (enums.MoveNext())
					{
						index++;
						obj = enums.Current;
						if (index == Index) return obj;
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry de in m_diction)
						{
							DataObjectBase member = (DataObjectBase) de.Value;
							Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count, member.Identification());
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];
						return this[key];
					}
				}
				return null;
			}
		}
		
		new public ModelReplicationVariableSetsEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();;
			this.OnAccess();
			return new ModelReplicationVariableSetsEnumerator(base.GetEnumerator());
		}

		public class ModelReplicationVariableSetsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			public ModelReplicationVariableSetsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			
			public ModelReplicationVariableSet Current 
			{
				get 
				{
					object obj;
					obj = baseEnumerator.Current;
					return (ModelReplicationVariableSet) ((System.Collections.DictionaryEntry) obj).Value;
				}
			}
			
			public void Reset() 
			{ 
				baseEnumerator.Reset();
			}
		}
		
		/// <summary>
		/// Builds a read-only, parentless collection flagged as trash that shares this root and
		/// where clause, and fills it first from m_trashcan.
		/// </summary>
		public ModelReplicationVariableSets RummageTrashcan()
		{
			this.CheckTimeStamp();;
			this.OnAccess();
			ModelReplicationVariableSets newCollection = new ModelReplicationVariableSets(null, true);
			newCollection.m_isTrash = true;
			newCollection.Root(this.Root());
			newCollection.m_WhereClause = m_WhereClause;
			foreach (System.Collections.DictionaryEntry de in m_trashcan)
			{
				ModelReplicationVariableSet obj = (ModelReplicationVariableSet) de.Value;
				if (obj != null)
					newCollection.m_diction.Add(obj.Identification(), obj);
			}
			// When the trashcan held nothing, the trash collection reloads itself from the store,
			// and its members are copied into m_trashcan so the next call can reuse them. A
			// failure is logged and treated as no members.
			if (newCollection.Count == 0)
			{
				try
				{
					newCollection.Refresh(true);
					foreach (DataObjectBase member in newCollection)
						m_trashcan[member.Identification()] = member;
				}
				catch (Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}
			// An empty result is reported as null, not as an empty collection.
			if (newCollection.Count == 0)
				return null;
			return newCollection;
		}
		
		public ModelReplicationVariableSet this[string memberName]
		{
			get
			{
				this.CheckTimeStamp();;
				this.OnAccess();

				ModelReplicationVariableSet obj = Name(memberName);
				if (obj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				else
					return obj;
			}
		}

		new public bool ContainsName(string name)
		{
			return Name(name) != null;
		}
		
		/// <summary>
		/// Matches names case-insensitively by upper-casing both sides and returns the first hit in
		/// enumeration order. A null name never matches, and neither does a member without a name.
		/// </summary>
		new private ModelReplicationVariableSet Name(string membername)
		{
			if (membername == null)
				return null;

			ModelReplicationVariableSet obj = null;
			ModelReplicationVariableSetsEnumerator enums = GetEnumerator();
			while (enums.MoveNext())
			{
				obj = enums.Current;
				if (obj != null && obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper()))
					return obj;
			}
			return null;
		}  
		
		override public string ObjectType()	{ return "ModelReplicationVariableSet"; }
		override internal string IdentificationColumn() { return "ID"; }
		override internal bool IsSsoMember() { return false; }
		override internal bool MultipleParentType() { return true; }
		override internal bool CheckoutEnabled() {return true;}
		
		/// <summary>
		/// Casts the stored parent to Model, so a parent of another type throws
		/// InvalidCastException.
		/// </summary>
		new internal Model Parent
		{
			get
			{
				return (Model) m_Parent;
			}
		}
		
		/// <summary>
		/// Parses the row's ID column as a Guid and lets the factory supply the member. The member
		/// is refreshed from the row only when it is not yet valid and not checked out, so a loaded
		/// or checked-out member keeps its current values.
		/// </summary>
		override protected internal DataObjectBase CreateMember(DataRow dr)
		{
			Guid ID = new Guid(dr[IdentificationColumn()].ToString());
			ModelReplicationVariableSet obj = Root().Factory.CreateModelReplicationVariableSet(ID, this, IsReadOnly);
			if (obj != null && !obj.IsValid && !obj.IsCheckedout)
				obj.Refresh(dr);
			// Status comes from the StampStatus column. Any exception in this block, including one
			// from a missing column or a null member, is swallowed and the member is returned as
			// is.
			try
			{
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch (Exception)
			{
			}
			return obj;
		}
		
		new public ModelReplicationVariableSet Add()
		{
			return Add(Guid.NewGuid());
		}
		
		/// <summary>
		/// A read-only collection throws CollectionIsReadOnlyException. A created member is marked
		/// New before IDModel is set to the parent's id, then post-initialized and stored.
		/// </summary>
		public ModelReplicationVariableSet Add(Guid id)
		{
			this.OnAccess();
			ModelReplicationVariableSet newObj = null;
			if(!IsReadOnly)
			{
				newObj = Root().Factory.CreateModelReplicationVariableSet(id, this, IsReadOnly);
				if (newObj != null)
				{
					newObj.InitStatus(EObjectStatus.New, true);
					newObj.IDModel = m_Parent.Identification();
					newObj.PostInitialize();
					AddMemberToCollection(newObj);
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());
			
			return newObj;
		}
	}
}
