#region Using directives

using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;

#endregion

namespace AlnoLix.Tree
{
	/// <summary>
	///	IMPORTANT!! 
	/// </summary>
	/// <remarks>
	///	DO NOT MODIFY THIS FILE - IT IS AUTO-GENERATED.<br></br>
	///	ALL MANUAL CHANGES WILL BE LOST!
	/// </remarks> 
	public class SettingAuthenticationLevels : DataCollectionBase
	{

		protected internal SettingAuthenticationLevels(DataObjectBase Parent, bool ReadOnly) : base( Parent, ReadOnly ){}


		public SettingAuthenticationLevel this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				
				object item = m_diction[key];
				if(item == null && Root().IndexerThrowsException)
				{	// Throw exception if requested member does not exist
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				else
					return (SettingAuthenticationLevel)item;
			}
		}
		
		public SettingAuthenticationLevel this[int Index]
		{
			get
			{	
				int i = -1;
				SettingAuthenticationLevel Obj = null;
				if (m_orderlist == null)
				{
					SettingAuthenticationLevelsEnumerator enu = GetEnumerator();
					while(enu.MoveNext())
					{
						i++;
						Obj = enu.Current;
						if (i == Index)
							return Obj;
					}
				}
				else
				{
					// When the order list is shorter than the index, members not yet listed are
					// appended with keys Count, Count+1 and so on, so positions stay contiguous
					// from zero.
					if (Index >= m_orderlist.Count)
					{
						foreach( DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)(entry.Value);
							Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count,member.Identification());//had problems with indexes not begining at 0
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

		public SettingAuthenticationLevelsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SettingAuthenticationLevelsEnumerator( base.GetEnumerator() );
		}

		/// <summary>
		///	Custom enumerator class for SettingAuthenticationLevels.
		/// </summary>
		public class SettingAuthenticationLevelsEnumerator
		{
			private IEnumerator baseEnumerator;
			public SettingAuthenticationLevelsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SettingAuthenticationLevel Current
			{
				get
				{
					object current = baseEnumerator.Current;
					
					DictionaryEntry entry = (DictionaryEntry)current;
					return (SettingAuthenticationLevel)entry.Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}

		}

		/// <summary>
		/// THIS Method retrieves the trashcan related to the corresponding collection<br></br>
		/// CAUTION: ! elements have to obtain a valid refresh in order to return their valid properties
		/// !
		///	m_trashcan is a collection of DataObjectBase based Types.
		/// </summary>
		/// <returns></returns>		
		public SettingAuthenticationLevels RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			// A read-only copy without parent flagged as trash; it takes over the where clause to
			// select deleted rows on refresh.
			SettingAuthenticationLevels col = new SettingAuthenticationLevels(null, true);
			col.m_isTrash = true;
			col.Root(Root());
			col.m_WhereClause = m_WhereClause;

			foreach( DictionaryEntry entry in m_trashcan )
			{
				SettingAuthenticationLevel Obj = (SettingAuthenticationLevel)(entry.Value); 
				if (Obj != null) 
					col.m_diction.Add(Obj.Identification(), Obj);		
			}
			// Only when the cached trashcan is empty is the database asked, and the loaded members
			// are cached back for later calls.
			if(col.Count == 0)
			{
				try
				{
					col.Refresh(true);
					foreach (DataObjectBase objRef in col)
					{
						m_trashcan[objRef.Identification()] = objRef;
					}
				}
				catch( Exception e)
				{
					LOG.WriteError(e);
				}
			}
			// An empty trashcan gives null, never an empty collection.
			if(col.Count == 0)
				return null;
			else
				return col;
		}

		/// <summary>
		/// Returns the member with the given name.
		/// </summary>
		/// <param name="memberName">The name.</param>
		/// <returns>Instance of the member with the given name.</returns>
		public SettingAuthenticationLevel this[ string memberName ]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();

				SettingAuthenticationLevel retMem = Name(memberName);

				if(retMem == null && Root().IndexerThrowsException)
				{	// Throw exception if requested member does not exist
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				}
				else return retMem;
			}
		}			
		
		/// <summary>
		/// Determines wether the collection contains the given name.
		/// </summary>
		/// <param name="name">Name of a member: Not case-sensitive!</param>
		/// <returns><i>True</i> if member exist otherwise <i>false</i>.</returns>
		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}

		private SettingAuthenticationLevel Name( string membername )
		{
			// A null name matches nothing instead of throwing.
			if(membername == null)
				return null;

			SettingAuthenticationLevel val = null;
			SettingAuthenticationLevelsEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				val = enu.Current;

				// Comparison is case-insensitive by upper-casing both sides; members with a null
				// name are passed over.
				if(val != null  &&  val.Name != null  &&  val.Name.ToUpper().Equals( membername.ToUpper() ) )
					return val;
			}
			return null;
		}

        /// <summary>
		/// Returns the member identified by the given enum value.
		/// </summary>
		/// <param name="enumKey">The enum value.</param>
		/// <returns></returns>		
		public SettingAuthenticationLevel this[ESettingAuthenticationLevel enumKey]
		{
			get
			{
				// An enum without identification attribute gives Guid.Empty, which then follows
				// the missing-key behaviour of the Guid indexer.
				Guid newGuid = SettingAuthenticationLevel.GetEnumID(enumKey);
				return this[newGuid];
			}
		}

		public override string ObjectType(){ return "SettingAuthenticationLevel"; }
		internal override string IdentificationColumn(){ return "ID"; }
		internal override bool IsSsoMember(){ return false; }
		internal override bool MultipleParentType(){ return true; }
		/// <summary>
		/// Checkout is off for this type, and members are always given status Ok rather than a
		/// status read from the row.
		/// </summary>
		internal override bool CheckoutEnabled(){ return false; }

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id;
			id = new Guid(dr[this.IdentificationColumn()].ToString());
			SettingAuthenticationLevel newMem = Root().Factory.CreateSettingAuthenticationLevel(id, this, IsReadOnly);
			if (newMem != null && !newMem.IsValid && !newMem.IsCheckedout)
			{				
				newMem.Refresh(dr);
			}
			try
			{
				EObjectStatus objStatus = EObjectStatus.New;
				newMem.InitStatus(objStatus,false);
				newMem.PostInitialize();
			}
			catch( Exception)
			{
			}			
			return newMem;
		}

		/// <summary>
		/// Create new object with a new Guid.
		/// </summary>
		/// <returns>The object</returns>
		public SettingAuthenticationLevel Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Create new object with the given Guid.
		/// </summary>
		/// <returns>The object</returns>
		/// <remarks>The object is this moment just in memory
		/// This is applicable only for decendents of DataCollectionBase</remarks> 
		public SettingAuthenticationLevel Add(Guid id)
		{
			OnAccess();
			SettingAuthenticationLevel value = null;
			if (!IsReadOnly)
			{
				SettingAuthenticationLevel newMem = Root().Factory.CreateSettingAuthenticationLevel(id, this, IsReadOnly);
				if (newMem != null)
				{
					// A new member starts checked out and unsaved; unlike the other collections no
					// parent id is set on it.
					newMem.InitStatus( EObjectStatus.New, true );
					newMem.PostInitialize();
					this.AddMemberToCollection(newMem);
					value = newMem;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return value;

		}
	}	//	End of class SettingAuthenticationLevels

}	//	End of namespace
