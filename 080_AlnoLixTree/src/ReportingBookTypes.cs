using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class representing a collection of DataObjects.
	/// Inherits from DictionaryBase.
	/// </summary>
    public class ReportingBookTypes: DataCollectionBase
	{

        //Creates a collection instance and initializes the Root
        protected internal ReportingBookTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){}

		/// <summary>
        /// Indexer for Reporting Book Types.
		/// </summary>
		/// <value>ID can be tried before Name.</value>
		public ReportingBookType this[ Guid key ]
		{
			get
			{
				// Every indexer first checks the time stamp and then calls OnAccess before it
				// reads the dictionary.
				CheckTimeStamp();
				OnAccess();
				DataObjectBase tmp = (DataObjectBase)m_diction[key];
				
				// A missing key gives null unless Root is set to throw for indexers.
				if (tmp == null && Root().IndexerThrowsException)
					throw(new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key));
				return (ReportingBookType) tmp;
			}
		}

		/// <summary>
		/// the Item property is the default, public accessor for the collection
		/// thereby supporting the syntax: a = objectbase.Collection[index]
		/// Enumerates the collection and gets an object based on the Index
		/// </summary>

		public ReportingBookType this[ int Index ]
		{
			get
			{
               
				int i = -1;
				ReportingBookType tmp = null;
				
				// Without m_orderlist the position follows the dictionary's enumeration order.
				if (m_orderlist == null)
				{
					ReportingBookTypesEnumerator enu = GetEnumerator(); 
					while(enu.MoveNext())
					{
						i++;
						tmp = enu.Current;
						if (i == Index)
							return tmp;
					}
				}
				else
				{
					// Members not yet in m_orderlist are added at its end, in dictionary order,
					// before the lookup.
					if (Index >= m_orderlist.Count)
					{
						foreach(DictionaryEntry de in m_diction) 
						{
							DataObjectBase member = (DataObjectBase)de.Value;
							Guid id = member.Identification();
							if (!(m_orderlist.ContainsValue(id)))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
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
		
		/// <summary>
		/// Returns an Enumerator for class ReportingBookTypes based on BaseEnumerator.
		/// Consider using class ReportingBookTypesEnumerator if you will be doing a lot of enumeration!
		/// </summary>
		public ReportingBookTypesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingBookTypesEnumerator(base.GetEnumerator());
		}
        public ReportingBookTypes RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash view is read-only and shares the Root and the filter of this collection.
            ReportingBookTypes tmp = new ReportingBookTypes(null, true);
            tmp.m_isTrash = true;
            tmp.Root(Root());
            tmp.m_WhereClause = m_WhereClause;
            foreach(object o in m_trashcan)
			{
                ReportingBookType d = (ReportingBookType)((DictionaryEntry)o).Value;
                if (d != null)
                    tmp.m_diction.Add(d.Identification(), d);
            }
            // When the trash view is still empty it is loaded from the database, and the loaded
            // objects are put into m_trashcan.
            if (tmp.Count == 0)
            {
                try
                {
                    tmp.Refresh(true);
                    foreach(DataObjectBase obj in tmp) 
                    {
                       m_trashcan[obj.Identification()] = obj;
                    }
                }
                catch (Exception ex)
                {
                    // A load failure is only logged, so the caller receives null.
                    Log.LOG.WriteError(ex);
                }

            }
            // Returns null, never an empty collection.
            if (tmp.Count == 0)
                return null;
            return tmp;
        }
		/// <summary>
        /// Indexer for Reporting Book Types.
		/// </summary>
		/// <value>Name can be tried second.</value>
        public ReportingBookType this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// Names are compared without case by a linear scan; the first match wins.
				ReportingBookType tmp = Name(memberName);
				
				if (tmp == null && Root().IndexerThrowsException)
					throw(new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName));

				return tmp;
			}
		}



		/// <summary>
		/// Returns true if ReportingBookTypes contains a ReportingBookType with name
		/// </summary>
		/// <param name="name"></param>
		/// <returns></returns>
		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}
		private ReportingBookType Name(string membername)
		{
			if (membername == null)
				return null;

			ReportingBookType tmp = null;
			ReportingBookTypesEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				tmp = enu.Current;
				if ((tmp!= null) && (tmp.Name != null))
					if (tmp.Name.ToUpper().Equals(membername.ToUpper()))
						return tmp;
			}
			return null;
		}

        public ReportingBookType this[EReportingBookType enumKey]
        {
            get
            {
				// The enum value is turned into a fixed ID, so this lookup behaves like the Guid
				// indexer.
				Guid id = ReportingBookType.GetEnumID(enumKey);

                return this[id];
			}
		}

		/// <summary>
		/// Returns collection's object type - makeNameUnique() uses it for error message
		/// </summary>
		/// <returns></returns>
		public override string ObjectType() 
		{
			return "ReportingBookType";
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
			return false;
		}
		/// <summary>
		/// Create a member/child
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// Parsing the ID column throws if the value is not a valid GUID.
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());

			ReportingBookType member = this.Root().Factory.CreateReportingBookType(id, this, IsReadOnly);
			// An object that is already valid or checked out keeps its state instead of being
			// overwritten by the row.
			if ((member != null) && (!member.IsValid) && (!member.IsCheckedout))
				member.Refresh(dr);

			// initialize MemberStatus
			try 
			{
				// Errors during status setup are swallowed, and a null member from the factory
				// also ends up here.
				EObjectStatus status = EObjectStatus.New;
				member.InitStatus(status, false);
				member.PostInitialize();
			}
			catch ( Exception )
			{
			}
			
			return member;
		}

		/// <summary>
		/// Add a child of type ReportingBookType and automatically generate an ID
		/// </summary>
		public ReportingBookType Add()
		{
			return this.Add(Guid.NewGuid());
		}

		/// <summary>
		/// Add a child of type ReportingBookType with ID provided
		/// This is typically used when and ID Guid.Empty is about to be inserted or in a client/server solution, when a client wants to have a Hook ID that the later updates points to.
		/// </summary>
		public ReportingBookType Add(Guid id)
		{
			OnAccess();
			ReportingBookType obj = null;
			
			// Adding to a read-only collection throws; a null from the factory returns null
			// without adding anything.
			if (IsReadOnly == false)
			{
				// parent class creates and initializes the class
				obj = this.Root().Factory.CreateReportingBookType(id, this, IsReadOnly);

				if (obj != null)
				{
					// New members start as SelfNewDirty so that the next update inserts them.
					obj.InitStatus(EObjectStatus.New, true);
					obj.PostInitialize();
					AddMemberToCollection(obj);
				}
			}    
			else
			{
				throw(new CollectionIsReadOnlyException(ObjectType()));
			} 
			return obj;    
		}
		
		/// <summary>
		/// This class is used to iterate through the dictionary's contents.
		/// </summary>
		public class ReportingBookTypesEnumerator
		{
			IEnumerator baseEnumerator;

			/// <summary>
			/// Initialize the enumerator
			/// </summary>
			/// <param name="baseEnum"></param>
			public ReportingBookTypesEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}
			/// <summary>
			/// MoveNext() advances to the next element in the collection. Returns TRUE until
			/// at end of collection. When successful, use Current to get the item.
			/// </summary>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// Current returns the current item Value, cast as a ReportingBookType
			/// The baseEnumerator Current returns DictionaryEntry, so we get the Value
			/// field and cast it to the correct object type.
			/// </summary>
			public ReportingBookType Current 
			{
				get 
				{
					DictionaryEntry entry = (DictionaryEntry)baseEnumerator.Current;
					return (ReportingBookType)entry.Value;
				}
			}
			/// <summary>
			/// Reset() returns enumerator to initial position.
			/// </summary>
			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		} // BaseObjectEnumeratorType

	} // class
} // namespace
