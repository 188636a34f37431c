using System;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using System.Data;
using AlnoLix.ServerConnect;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Search;
using System.Collections;


namespace AlnoLix.Tree
{
	/// <summary>
	/// <b>Collection class for <see cref="ReportingType"/> objects.</b><br/>
	/// Contains and manages a collection of <see cref="ReportingType"/> objects.
	/// The core structure node object saves the master collection in a private variable and provides acces by property.<br/>&nbsp;
	/// </summary>
	public class ReportingTypes : DataCollectionBase
	{
		#region Construction

		#region Construction *internal*
		/// <summary>
		/// Pass a null Parent for standalone query collections, as the single-row lookups in
		/// related classes do.
		/// </summary>
		protected internal ReportingTypes(DataObjectBase Parent,bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#endregion //Construction *internal*

		#endregion //Construction

		#region Load
	
		#endregion //Load

		#region Indexer
		/// <summary>
		/// <b>Direct Object access via GUID.</b><br/>
		/// Object access with guid object key.<br/>&nbsp;
		/// </summary>
		/// <remarks>guid: The object's GUID</remarks>
		/// <param name="key"></param>
		/// <returns>the specified object by GUID</returns>
		public AlnoLix.Tree.ReportingType this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// A missing key gives null unless the root's IndexerThrowsException is set, in
				// which case it throws.
				object ret = m_diction[key];
				if (ret == null
				    && Root().IndexerThrowsException )
					throw new MemberDoesNotExistOrIsNotAccessibleException(
					    ObjectType(), key);
				
				return (ReportingType) ret;
			}
		}
		/// <summary>
		/// <b>Direct Object access via INDEX.</b><br/>
		/// Object access with index key.<br/>&nbsp;
		/// </summary>
		/// <remarks>integer: The object's INDEX</remarks>
		/// <param name="Index"></param>
		/// <returns>the specified object by INDEX</returns>
		public AlnoLix.Tree.ReportingType this[int Index]
		{
			// Index order comes from m_orderlist when there is one, otherwise from dictionary
			// enumeration order, which is not guaranteed stable.
			get
			{
				int i = -1;
				ReportingType obj = null;

				if (m_orderlist == null)
				{
					ReportingTypes.ReportingTypesEnumerator enu = this.GetEnumerator();
					while (enu.MoveNext())
					{
						i++;
						obj = enu.Current;
						if (i == Index)
							return obj;
					}
				}
				else
				{
					// Members in m_diction but not yet in m_orderlist are appended at the end, so
					// an index past the known list can still reach them.
					if (Index >= m_orderlist.Count)
					{
						DataObjectBase o;
						Guid tempguid;
						foreach (System.Collections.DictionaryEntry entry in m_diction)
						{
							o = (DataObjectBase) entry.Value;
							tempguid = o.Identification();
							if (!m_orderlist.ContainsValue(tempguid))
							{
								m_orderlist.Add(m_orderlist.Count, o.Identification());
							}
						}
					}
					Guid key;
					if (Index < m_orderlist.Count)
					{
						key = m_orderlist[Index];
						return this[key];
					}
				}
				// An out-of-range index gives null and never throws, unlike the GUID indexer.
				return null;
			}
		}
		#endregion //Indexer

		#region Collection Methods

		/// <summary>
		/// <b>Returns an enumerator over the collection's members.</b><br/>&nbsp;
		/// </summary>
		/// <remarks>"Path: Root()"
		/// "Path: ==>Parent"
		/// 
		/// "Documentation of: ReportingTypesEnumerator MoveNext"
		/// "Documentation of: ReportingTypesEnumerator Current"</remarks>
		/// <returns></returns>
		public AlnoLix.Tree.ReportingTypes.ReportingTypesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new AlnoLix.Tree.ReportingTypes.ReportingTypesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// <b>Searches the trash.</b><br/>
		/// <para>Returns matching objects within the current collection
		/// by using the current filter on the elements of the trashcan.
		/// As the filter already might be applied to the members of the
		/// current collection and therefore it might not make sense to
		/// search the trash itself, this method implements a search within
		/// the trashcan only (= not eliminating members from the trashcan). 
		/// </para>
		/// </summary>
		/// <remarks>"Path: Root()"
		/// "Documentation of: RummageTrashcan"</remarks>
		public AlnoLix.Tree.ReportingTypes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// A detached read-only collection marked as trash; it gets this collection's filter,
			// so its Refresh searches the trash with the same where clause.
			ReportingTypes privateCollection = new ReportingTypes(null, true);
			privateCollection.m_isTrash = true;
			privateCollection.Root(this.Root());
			privateCollection.m_WhereClause = this.m_WhereClause;
			ReportingType obj;
			foreach (System.Collections.DictionaryEntry entry in m_trashcan)
			{
				obj = (ReportingType) entry.Value;
				if (obj != null)
				{
					privateCollection.m_diction.Add(obj.Identification(), obj);
				}
			}
			// When the cached trash is empty, the trash is re-read from the database and the cache
			// filled; a failure is only logged.
			if (privateCollection.Count == 0)
			{
				try
				{
					privateCollection.Refresh(true);
					foreach (DataObjectBase member in privateCollection)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch (System.Exception e)
				{
					Tools.Log.LOG.WriteError(e);
				}
			}
			// No trash matches gives null, not an empty collection.
			if (privateCollection.Count == 0)
			{
				return null;
			}
			return privateCollection;
		} 

		#endregion //Collection Methods

		#region Named methods

		/// <summary>
		/// <b>Direct Object access via NAME.</b><br/>
		/// Object access with name key.<br/>&nbsp;
		/// </summary>
		/// <remarks>string: The object's NAME</remarks>
		/// <param name="memberName"></param>
		/// <returns>the specified object by NAME</returns>
		public AlnoLix.Tree.ReportingType this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ReportingType obj = Name(memberName);
				if (obj == null
				    && this.Root().IndexerThrowsException)
				    throw new MemberDoesNotExistOrIsNotAccessibleException(
				        ObjectType(), memberName);

				return obj;
			}
		}
		/// <summary>
		/// <b>Returns if a member with the given name exists.</b><br/>
		/// <para>The method name() checks if an element exists in a
		/// collection. The indexer collection[string] returns null, if
		/// not found, which might lead to an exception, if the indexer's
		/// attribute IndexerThrowsException is set to 'true' for that
		/// tree. The IndexerThrowsException exists for all DataCollectionBases
		/// and returns, if the value is set in the indexer (collection[string]).
		/// If IndexerThrowsException is set to 'false', the indexers won't raise an
		/// exception. 
		/// </para>
		/// <para>Name can be used as "are you sure the indexer
		/// is not going to raise an exception?" or as model for "an empty indexer
		/// shall raise"e.g. "if (!name()) {throw new ..}".
		/// </para>
		/// </summary>
		/// <remarks>"Path: Root()"</remarks>
		/// <param name="name"></param>
		/// <returns></returns>
		public bool ContainsName(string name)
		{
			return (this.Name(name) != null);
		}
		private AlnoLix.Tree.ReportingType Name(string membername)
		{
			if (membername == null)
			{
				return null;
			}
			ReportingType obj = null;
			ReportingTypes.ReportingTypesEnumerator enu = this.GetEnumerator();
			while (enu.MoveNext())
			{
				obj = enu.Current;
				// Names compare without regard to case through ToUpper; with duplicate names, the
				// first one in enumeration order wins.
				if ((obj != null) && (obj.Name != null) && obj.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return obj;
				}
			}
			return null;
		} 

		/// <summary>
		/// <b>Direct Object access via GUID enumeration keys.</b><br/>
		/// Object access with guid enumeration object key.<br/>&nbsp;
		/// </summary>
		/// <remarks>Enumerable Type 'EReportingType' defined in Records 'EEnumReportingType'</remarks>
		/// <param name="enumKey"></param>
		/// <returns>the specified object.</returns>
		public AlnoLix.Tree.ReportingType this[AlnoLix.Tree.EReportingType enumKey]
		{
			get
			{
				// An enum value without the ID attribute maps to Guid.Empty, so the GUID indexer
				// then returns null or throws.
				System.Guid guidEnumkey = AlnoLix.Tree.ReportingType.GetEnumID(enumKey);
				return this[guidEnumkey];
			}
		}
        #endregion //Named methods

        #region Internal

		/// <summary>
		/// <b>*INTERNAL method do not use
		/// </b>
		/// </summary>
		/// <remarks>"Path: Root()"</remarks>
		/// <returns></returns>
		public override string ObjectType() 
		{
			return "ReportingType";
		}
		/// <summary>
		/// <b>*INTERNAL method do not use
		/// </b>
		/// </summary>
		/// <remarks>"Path: Root()"</remarks>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		/// <summary>
		/// <b>*INTERNAL method do not use
		/// </b>
		/// </summary>
		/// <remarks>"Path: Root()"</remarks>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			return false;
		}
		/// <summary>
		/// <b>*INTERNAL method do not use
		/// </b>
		/// </summary>
		/// <remarks>"Path: Root()"</remarks>
		/// <returns></returns>
		internal override bool MultipleParentType () 
		{
			return true;
		}
		internal override bool CheckoutEnabled()
		{
			return false;
		}
		/// <summary>
		/// <b>*INTERNAL method do not use
		/// </b>
		/// </summary>
		/// <remarks>"Path: Root()"</remarks>
		/// <param name="dr"></param>
		/// <returns></returns>
		protected internal override AlnoLix.Tree.DataObjectBase CreateMember(DataRow dr)
		{
			// Throws if the ID column is null or not a GUID.
			System.Guid key = new System.Guid(dr[this.IdentificationColumn()].ToString());
			ReportingType m = Root().Factory.CreateReportingType( key,this,this.IsReadOnly);
			if (m != null)
			{
				// A checked-out member is not overwritten from the row, so local edits are kept.
				if ((m.IsValid == false) && (m.IsCheckedout == false))
				{
						m.Refresh(dr);
				}
			}
			// A failure while setting status is ignored, and the member is returned anyway.
			try 
			{
            	EObjectStatus status = new EObjectStatus();
            	m.InitStatus(status, false);
            	m.PostInitialize();
			}
		  	catch(System.Exception)
		  	{
		  	}
			return m;
		}



        #endregion //Internal

		#region Add and Remove

		/// <summary>
		/// <b>Adds a new object to the project database and to the cache.</b><br/>
		/// Adds a new <see cref="ReportingType"/> object with a new GUID.<br/>&nbsp;
		/// </summary>
		/// <remarks>"Path: Root()"
		/// "Documentation of: Add"</remarks>
		/// <returns></returns>
		public AlnoLix.Tree.ReportingType Add()
		{
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// <b>Adds a new object to the project database and to the cache.</b><br/>
		/// Adds a new <see cref="ReportingType"/> object with the specified GUID.<br/>&nbsp;
		/// </summary>
		/// <remarks>"Path: Root()"
		/// "Documentation of: Add"</remarks>
		/// <param name="id"></param>
		/// <returns></returns>
		public AlnoLix.Tree.ReportingType Add(System.Guid id)
		{
			// Throws on a read-only collection instead of returning null.
			OnAccess();;
			ReportingType retObject = null;
			if (!this.IsReadOnly)
			{
				ReportingType o = Root().Factory.CreateReportingType(id, this, IsReadOnly);
				if (o != null)
				{
               		EObjectStatus status = EObjectStatus.New;
                	// The new object is marked Added, so the next update inserts it.
                	o.InitStatus(status, true);
                	o.PostInitialize();
                	this.AddMemberToCollection(o);
                	retObject = o;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return retObject;
		}


		#endregion Addremove

		#region Enumerator

		/// <summary>
		/// Unwraps DictionaryEntry values so callers get ReportingType objects directly.
		/// </summary>
		public class ReportingTypesEnumerator 
		{
		
			private System.Collections.IEnumerator baseEnumerator;
			
			public ReportingTypesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public AlnoLix.Tree.ReportingType Current
			{
				get
				{
					object current = baseEnumerator.Current;
					return (AlnoLix.Tree.ReportingType) ((System.Collections.DictionaryEntry) current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion Enumerator
	}
}
