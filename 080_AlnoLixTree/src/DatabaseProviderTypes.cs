using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Data.SqlTypes;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Represents a lightweight refdata solution used by other objects.
	/// </summary>
	public class DatabaseProviderTypes : DataCollectionBase
	{
		/// <summary>
		/// ReadOnly makes Add throw; the trash view is built read-only.
		/// </summary>
		protected internal DatabaseProviderTypes(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{
		}
#region public methods and properties

		#region Indexer Members = Index / Find?

		public DatabaseProviderType this[Guid key]
		{
			get	
			{	
				this.CheckTimeStamp();
				this.OnAccess();

				object obj = m_diction[key];
				// A missing key returns null unless the root is set to make indexers throw.
				if (obj == null && this.Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				return (DatabaseProviderType)obj;
			}
		}

		/// <summary>
		/// An easy way to access a GU object in the collection using consecutive indexes - in not ordered manner
		/// </summary>
		public DatabaseProviderType this[int Index]
		{
			get	
			{
				// If possible avoid refreshing whole collection to much!
				int position = -1;

				DatabaseProviderType DatabaseProviderType = null;
				// no object order view is used, so refresh collection to solve Index, move up to the index position
				if( m_orderlist == null ) 
				{	
					DatabaseProviderTypesEnumerator enumObj = this.GetEnumerator();
					while (enumObj.MoveNext())
					{
						position++;
						DatabaseProviderType = enumObj.Current;

						if (position == Index) 
						{
							return DatabaseProviderType;
						}
					}
				}
				else
				{
					// refresh objects internal order
					if( Index >= m_orderlist.Count )
					{	
						DataObjectBase obj;
						Guid key;

						foreach(DictionaryEntry de in m_diction)
						{	
							obj = (DataObjectBase)de.Value;
							key = obj.Identification();

							// update order
							if( !m_orderlist.ContainsValue(key) )
								m_orderlist.Add(m_orderlist.Count, obj.Identification());
						}
					}

					// return object at position Index
					if( Index < m_orderlist.Count )
					{
						Guid key = m_orderlist[Index];
						return this[key];
					}
				}

				return null;	// index was out of range.
			}
		}

		public DatabaseProviderTypesEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			return new DatabaseProviderTypesEnumerator(base.GetEnumerator());
		}
		
		public DatabaseProviderTypes RummageTrashcan()
		{
			this.CheckTimeStamp();
			this.OnAccess();

			// A detached, read-only copy sharing this root and filter, so trash members never mix
			// into the live dictionary.
			DatabaseProviderTypes temp = new DatabaseProviderTypes(null, true);
			temp.m_isTrash = true;
			temp.Root(this.Root());
			temp.m_WhereClause = this.m_WhereClause;

			foreach(DictionaryEntry entry in this.m_trashcan)
			{
				DatabaseProviderType obj = (DatabaseProviderType)entry.Value;
				if (obj != null)
					temp.m_diction.Add(obj.Identification(), obj);
			}

			// if trashcan was empty, try to refresh
			if( temp.Count == 0)
			{	
				try
				{
					temp.Refresh(true);
					foreach( DataObjectBase member in temp )
						m_trashcan[member.Identification()] = member;
				}
				catch(Exception err)
				{
					// A failed refresh is logged and the method falls through to return null, the
					// same as an empty trash.
					LOG.WriteError(err);
				}
			}

			// Callers get null, never an empty collection, when nothing is in the trash.
			if(temp.Count == 0)
				return null;
			else
				return temp;
		}

		/// <summary>
		/// An easy way to access a member in the collection using Name as the value
		/// </summary>
		/// <param name="memberName"></param>
		/// <returns></returns>
		public DatabaseProviderType this[string memberName]
		{
			get	
			{	
				this.CheckTimeStamp();
				this.OnAccess();

				DatabaseProviderType obj = this.Name(memberName); 
			
				// Did not get an result we want
				if (obj == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
			
				return obj;
			}
		}

		public bool ContainsName (string name)
		{
			return (this.Name(name) != null);
		}

		/// <summary>
		/// Finds a member by name, ignoring case
		/// </summary>
		private DatabaseProviderType Name(string membername)
		{
			if (membername == null)
				return null;

			DatabaseProviderType obj = null;
			DatabaseProviderTypesEnumerator enumObj = this.GetEnumerator();
			while (enumObj.MoveNext())
			{
				obj = enumObj.Current;
				// Comparison upper-cases both sides, so names differing only in case match, and
				// the first one in enumeration order wins.
				if (obj != null && obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper()))
					return obj;
			}
			return null;
		}

		#endregion

		#endregion

		#region public property overrides (for DataObjectBase)

		public override string ObjectType()
		{
			return "DatabaseProviderType";
		}

		#endregion

		#region abstract method and property overrides (for DataCollectionBase)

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

		#endregion

		#region public new methods and properties

		/// <summary>
		/// Easy access to retrieve our strongly type parent independently of abstract base class type.
		/// </summary>
		internal Project Parent
		{
			get
			{
				return (Project) m_Parent;
			}
		}

		#endregion

		#region abstract method headers (for DataCollectionBase)

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{		
			// The id column must hold Guid text; a null or malformed value throws here, before the
			// factory is called.
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
			DatabaseProviderType member = this.Root().Factory.CreateDatabaseProviderType(id, this, this.IsReadOnly);
								
			// cache will be updated / addded the 'correct' version number
			if (member != null && !member.IsValid && !member.IsCheckedout)
			{
				member.Refresh(dr);
			}

			// A missing or non-numeric StampStatus is swallowed, leaving the member without status
			// or PostInitialize; a null member also lands here and is returned as null.
			try 
			{
				AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);

				member.PostInitialize();
			}
			catch (Exception )
			{
			}

			return member;
		}
		
		/// <summary>
		/// Add a not-earlier existing DatabaseProviderType Object. 
		/// </summary>
		public DatabaseProviderType Add()
		{
			return this.Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// Add a new DatabaseProviderType object to the collection
		/// </summary>
		public DatabaseProviderType Add(Guid id)
		{
			this.OnAccess();
			DatabaseProviderType newObj = null;
			
			// No Adding if ReadOnly at all 
			if (!this.IsReadOnly)
			{
				newObj = this.Root().Factory.CreateDatabaseProviderType(id, this, this.IsReadOnly);
				
				if (newObj != null)
				{
					// New members start as created and locked before the project id is set and
					// PostInitialize runs, so they enter the collection already marked as new.
					newObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// m_Parent must be set; a parentless collection fails here with a
					// NullReferenceException.
					newObj.IDProject = m_Parent.Identification();
	
					newObj.PostInitialize();

					this.AddMemberToCollection(newObj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException (this.ObjectType());
			}
			return newObj;
		}
		#endregion

		#region DatabaseProviderTypesEnumerator class (internal)
		
		/// <summary>
		/// The enumerator is a thin wrapper around the enumerator exposed from
		/// the collection (DictionaryBase) class.
		/// Behind the scenes the enumeration is a private .NET class instance designed specifically for that
		/// purpose.
		/// The 'GetEnumerator' method of the CollectionBase class is the
		/// link between the collection and enumeration classes. 
		/// </summary>
		public class DatabaseProviderTypesEnumerator
		{
			private IEnumerator baseEnumerator;
			
			public DatabaseProviderTypesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
  
			/// <summary>
			/// Increments the position of the enumerator
			/// </summary>
			/// <returns></returns>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Gets the value of the current object in the enumerator.
			/// Not to be confused with Current method of the Either version of the enumerator 
			/// </summary>
			public DatabaseProviderType Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (DatabaseProviderType)((DictionaryEntry)obj).Value ;
				}
			} 
      
			/// <summary>
			/// returns the enumerator to its starting position, before the first entry. 
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		#endregion
	}
}
