/*
 * Typed collection of ModelCube objects, kept in DataCollectionBase's m_diction keyed by Guid. The
 * Guid, name and enumerator paths first call CheckTimeStamp and OnAccess. The position indexer
 * uses m_orderlist when it exists and otherwise counts through the enumerator. Add creates a cube
 * through the root factory, marks it New, stamps it with the parent model's ID and registers it,
 * while CreateMember builds cubes from loaded rows. RummageTrashcan collects deleted cubes into a
 * separate read-only trash collection.
 */
using System;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	public class ModelCubes:DataCollectionBase
	{
		#region Properties
		public ModelCube this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// A missing key gives null, unless the root's IndexerThrowsException is set, in
				// which case the lookup throws.
				object obj = m_diction[key];
				if (obj==null)
				{
					if (this.Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
					}
				} 
				return (ModelCube)obj;
			}
		}
		public ModelCube this[int Index]
		{
			get
			{
				int i=-1;
				ModelCube member = null;
				// Without an order list, position follows dictionary enumeration order, and an
				// index past the end returns null.
				if (m_orderlist == null)
				{
					ModelCubes.ModelCubesEnumerator e = GetEnumerator();
					while(e.MoveNext())
					{
						i++;
						member = e.Current;
						if (i==Index)
						{
							return member;
						}
					}
				} 
				else
				{ 
					// If the index is beyond the order list, dictionary members not yet in the
					// list are appended at the next positions. Example: a list of 3 and a
					// dictionary of 5, asked for index 4, gains keys 3 and 4 and then resolves key
					// 4 through the Guid indexer.
					if (Index>=m_orderlist.Count)
					{
						DataObjectBase dob;
						Guid guid;
						foreach (DictionaryEntry de in m_diction)
						{
							dob = (DataObjectBase)de.Value;
							guid = dob.Identification();
							if(m_orderlist.ContainsValue(guid) == false)
							{
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
							}
						}  
					}
					if (Index<m_orderlist.Count)
					{
						Guid indexguid = m_orderlist[Index];
						return this[indexguid];
					}
				}
				return null;
			}
		}
		#endregion
		#region construction/destruction
		protected internal ModelCubes(DataObjectBase Parent,
			bool ReadOnly):
			base(Parent, ReadOnly)
		{
			
		}
		#endregion
		#region Methods
		public ModelCubes.ModelCubesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelCubes.ModelCubesEnumerator(base.GetEnumerator());
		}
		public ModelCubes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash list has no parent, is read-only, and shares the root and where clause, so
			// Refresh(true) queries the same scope.
			ModelCubes list = new ModelCubes(null, true);
			list.m_isTrash = true;
			list.Root(this.Root());
			list.m_WhereClause = m_WhereClause;
			ModelCube obj;
			foreach (DictionaryEntry de in m_trashcan)
			{	
				obj = (ModelCube)de.Value;
				if (obj != null)
				{
					list.m_diction.Add(obj.Identification(),obj);
				}
			}
			// Only when no cached trash exists is it loaded from the store and cached back into
			// m_trashcan. Load errors are logged and not thrown, and an empty result returns null
			// rather than an empty list.
			if (list.Count == 0)
			{
				try
				{
					list.Refresh(true);
					foreach (DataObjectBase dob in list)
					{
						m_trashcan[dob.Identification()] = dob;
					}
				}
				catch(Exception ex)
				{
					LOG.WriteError(ex);
				}
			} 
			if (list.Count==0) 
			{
				return null;
			} 
			return list;
		}

		public ModelCube this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelCube member = Name(memberName);
				if (member==null)
				{
					if (this.Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName);
					}
				} 
				return member;
			}
		}
		public bool ContainsName(System.String name)
		{
			return !(Name(name)==null);
		}
		/// <summary>
		/// A linear, case-insensitive scan that compares upper-cased names and returns the first
		/// match. A null name returns null, and members without a name are skipped.
		/// </summary>
		private ModelCube Name(string membername)
		{
			if (membername == null)
			{
				return null;
			}
			ModelCube member = null; 
			ModelCubes.ModelCubesEnumerator e = GetEnumerator(); 
			while (e.MoveNext()) 
			{
				member = e.Current;
				if (member!=null && member.Name != null)
				{
					if (member.Name.ToUpper().Equals(membername.ToUpper()))
					{
						return member;
					}
				}
			} 
			return null;
		}
		public override string ObjectType()
		{return "ModelCube";}
		internal override string IdentificationColumn()
		{return "ID";}
		internal override bool IsSsoMember()
		{return false;}
		internal override bool MultipleParentType()
		{return true;}

        internal override bool CheckoutEnabled()
        { return true; }

       	internal Model Parent
		{
			get
			{
				return (Model)this.m_Parent;
			}
		}
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// The ID column is parsed through its string form, so a null or malformed value throws
			// here.
			System.Guid ID = new System.Guid(dr[this.IdentificationColumn()].ToString());
			ModelCube member = this.Root().Factory.CreateModelCube(ID, this,this.IsReadOnly);
			if (member != null)
			{
				// A member that is already valid or checked out keeps its current values; only
				// others are filled from the row.
				if (!member.IsValid && !member.IsCheckedout)
				{
					member.Refresh(dr);
				}
				try
				{
					// Any exception while reading StampStatus or initializing is swallowed, so the
					// member is still returned even if InitStatus or PostInitialize did not run.
					EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					member.InitStatus(status,false);
					member.PostInitialize();
				} 
				catch(Exception ex)
				{
					ex.GetType();
				}
			}
			return member;
		}
		public ModelCube Add()
		{
			return Add(System.Guid.NewGuid());
		}
		public ModelCube Add(Guid id)
		{
			OnAccess();
			ModelCube obj = null;
			// A read-only collection throws CollectionIsReadOnlyException. A new cube is marked
			// New before IDModel is taken from the parent, which therefore must be set.
			if (!this.IsReadOnly)
			{
				ModelCube member = this.Root().Factory.CreateModelCube(id, this, this.IsReadOnly);
				if (member != null)
				{
					member.InitStatus(EObjectStatus.New,true);
					member.IDModel = this.m_Parent.Identification();
					member.PostInitialize();
					AddMemberToCollection(member);
					obj = member;
				}
			} 
			else  
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return obj;
		}
		#endregion
		#region Enumerator
		/// <summary>
		/// Unwraps each DictionaryEntry value into a ModelCube, in the base dictionary's order.
		/// </summary>
		public class ModelCubesEnumerator
		{
			private IEnumerator baseEnumerator; 
			public ModelCubesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ModelCube Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ModelCube)((DictionaryEntry)obj).Value;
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
