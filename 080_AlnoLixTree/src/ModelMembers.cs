using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary.Tree;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	///	  Encapsulating collection class representing the ModelMembers object.<br />
	///	  Developed by TD_TOOLKIT_DOTNET
	/// </summary>
	public class ModelMembers :DataCollectionBase
	{
		#region Constructors
		/// <summary>
		///	  Constructor, scope is internal.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelMembers instance
		/// </returns>
		protected internal ModelMembers(DataObjectBase Parent, bool ReadOnly) 
			: base(Parent, ReadOnly)
		{
		}
		#endregion

		#region Public Properties
		/// <summary>
		///	  Accessor property to locate ModelMember objects by its IDValue.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		/// </summary>
		/// <returns>
		///  A ModelMember object
		/// </returns>
		public ModelMember this[Guid key]
		{
			get
			{
				// CheckTimeStamp and OnAccess run before the lookup so the dictionary is current.
				CheckTimeStamp();
				OnAccess();
				object o = m_diction[key];
				// A missing key returns null unless the root is set to throw, so callers must
				// handle both.
				if ((o == null) && (Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ModelMember)o;
			}
		}

		/// <summary>
		///	  Accessor property to locate ModelMember objects by its internal Index.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		/// </summary>
		/// <returns>
		///  A ModelMember object
		/// </returns>
		public ModelMember this[int Index]
		{
			get
			{
				// Without an order list, position follows dictionary enumeration order; an
				// out-of-range index returns null.
				int i = -1; //This variable helps navigate to the appropriate object
				ModelMember ro = null;
				//In this approach, we first iterate the dictionary to determine if the object identification is contained
				ModelMembers.ModelMembersEnumerator enm;
				if (m_orderlist == null)
				{
					enm = GetEnumerator();
					while(enm.MoveNext())
					{
						i++;
						ro = enm.Current;
						if (i == Index)
						{
							return ro;
						}
					}
				}
				else
				{	
					// An index beyond the order list first appends every object not yet listed,
					// numbering them from Count. For example with 3 listed and 2 unlisted, those
					// two get positions 3 and 4.
					if (Index >= m_orderlist.Count)
					{
						foreach(DictionaryEntry de in m_diction )
						{
							DataObjectBase member = (DataObjectBase)de.Value;
							Guid memberId = member.Identification();
							if (!m_orderlist.ContainsValue(memberId))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// Resolves through the GUID indexer, so a stale entry may return null or
						// throw.
						return this[id];
					}
				}
				return null;
			}
		}
		
		/// <summary>
		///	  Provides a synchronized instance of an enumerator to enumerate over this collection.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A BusinessObjectsEnumerator instance
		/// </returns>
		public ModelMembersEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelMembersEnumerator(base.GetEnumerator());
		}
		
		/// <summary>
		///	  Creates a collection containing all DataObjectBase business objects stored in this collection's trashcan.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		public ModelMembers RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// A read-only collection with no parent marked as trash that shares the root and
			// filter of this collection.
			ModelMembers result = new ModelMembers(null, true);
			result.m_isTrash = true;
			result.Root(this.Root());
			result.m_WhereClause = m_WhereClause;
			foreach(object o in m_trashcan)
			{
				ModelMember dob = (ModelMember)((DictionaryEntry)o).Value;
				if (dob != null)
				{
					result.m_diction.Add(dob.Identification(), dob);
				}
			}
			// If nothing is held in memory, deleted rows are read from the database and recorded
			// in this collection's trashcan.
			if (result.Count == 0)
			{
				try
				{
					result.Refresh(true);
					foreach(DataObjectBase member in result)
					{
						//set all objects as deleted
						m_trashcan[member.Identification()] = member;
					}
				}
				catch(Exception e)
				{
					// A failed read is only logged; the empty check below then returns null.
					LOG.WriteError(e);
				}
				// Returns null rather than an empty collection when there is nothing to recover.
				if (result.Count == 0)
				{
					return null;
				}
			}
			return result;
		}

		/// <summary>
		///	  Accessor property to locate ModelMember objects by its internal name.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		/// </summary>
		/// <returns>
		///  A ModelMember object
		/// </returns>
		public ModelMember this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelMember ro = Name(memberName);
				if ((ro == null) && (Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return ro;
			}
		}

		/// <summary>
		///	  Returns true if collection contains a ModelMember object by the supplied name.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// <param name="name">String representation of name enquired.</param>
		/// </summary>
		/// <returns>
		///  true if found, false if not found
		/// </returns>
		public bool ContainsName(string name)
		{
			// The name match is case-insensitive; see Name.
			return !(Name(name) == null);
		}

		/// <summary>
		///	  Access to the object using its name member.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		///	  For internal use.
		/// <param name="membername">The string object name.</param>
		/// </summary>
		private ModelMember Name(string membername)
		{
			// A null name never matches, and items whose Name is null are skipped.
			if (membername == null)
			{
				return null;
			}
			ModelMember member = null;
			ModelMembers.ModelMembersEnumerator enm = GetEnumerator();
			while(enm.MoveNext())
			{
				member = enm.Current;
				// Both sides are upper-cased with the current culture; the first match in
				// enumeration order wins when names repeat.
				if ((member != null) && (member.Name != null) && (member.Name.ToUpper().Equals(membername.ToUpper())))
				{
					return member;
				}
			}
			return null;
		}

		#endregion

		#region  Methods
		
		/// <summary>
		///	  An abstract method fo overriding.  Provides assignment of identification members.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A string containing the business object type
		/// </returns>
		public override string ObjectType()
		{
			return "ModelMember";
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

		/// <summary>
		///   Returns true since this object may be checked out.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	Generated public interface: ReadOnly
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return true;
		}

		/// <summary>
		///	  Property to access the Parent object for this collection.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		///	  This method is for internal use.<br />
		///	<font color='#8E3B7C'>Internal interface</font>
		/// </summary>
		/// <returns>
		///  A ModelDimension instance
		/// </returns>
		internal ModelDimension Parent
		{
			get
			{
				return (ModelDimension)m_Parent;
			}
		}

		/// <summary>
		///	  A virtual method overridden from the genome.  This method is not intended to be invoked.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A DataObjectBase instance
		/// </returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column is parsed as text; a null or malformed value throws FormatException
			// here.
			Guid getID = new Guid(dr[IdentificationColumn()].ToString());
		
			ModelMember dob = this.Root().Factory.CreateModelMember(getID, this, this.IsReadOnly);
			// Rows refresh only an object that is not yet valid and not checked out, so local
			// edits on a checked-out object survive reloading.
			if (dob != null && dob.IsValid == false && dob.IsCheckedout == false)
			{
				dob.Refresh(dr);
			}
			//Initialize the business object's management object
			try
			{
				// Failures while setting status, such as a missing StampStatus column, are
				// swallowed, and the object is returned without PostInitialize.
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				dob.InitStatus(status);
				dob.PostInitialize();
			}
			catch(Exception)
			{
			}
			return dob;	
		}
		
		/// <summary>
		///	  Adds a new business ModelMember object to the collection and creates and returns that new instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelMember object
		/// </returns>
		public ModelMember Add ()
		{
			// Each call creates a new random ID.
			return Add(System.Guid.NewGuid());
		}
		
		/// <summary>
		///	  Adds a new business ModelMember object with identity guid to the collection and creates and returns that new instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelMember object
		/// </returns>
		public ModelMember Add (System.Guid id)
		{
			OnAccess();
			ModelMember dob = null;
			if (this.IsReadOnly == false)
			{
				// The read-only check comes first, so nothing is created on a read-only
				// collection.
				dob = this.Root().Factory.CreateModelMember(id, this, this.IsReadOnly);
				if (dob != null)
				{
					//Initialize the business object's management object
					dob.InitStatus(EObjectStatus.New, true);
					// The new member is tied to the owning dimension before PostInitialize and
					// before joining the collection.
					dob.IDModelDimension = m_Parent.Identification();
					dob.PostInitialize();
					AddMemberToCollection(dob);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}	
			return dob;
		}	
		#endregion

		#region Encapsulating Enumerator object
		/// <summary>
		///	Public encapsulating enumerator class to help enumerate collection elements with strong typing.<br />
		///	Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelMembersEnumerator instance
		/// </returns>
		public class ModelMembersEnumerator
		{
      #region Private Fields
			private System.Collections.IEnumerator baseEnumerator;
      #endregion
			/// <summary>
			///	  Constructor<br />
			///	  Developed by TD_TOOLKIT_DOTNET
			/// </summary>
			public ModelMembersEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			/// <summary>
			///   Property to access the next element in the collection.<br />
			///	Developed by TD_TOOLKIT_DOTNET<br />
			///	Generated public interface: ReadOnly
			/// </summary>
			/// <returns>
			///	A boolean value
			/// </returns>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			/// <summary>
			///   Property to provide a strongly typed current element.<br />
			///	Developed by TD_TOOLKIT_DOTNET<br />
			///	Generated public interface: ReadOnly
			/// </summary>
			/// <returns>
			///	A ModelMember instance
			/// </returns>
			public ModelMember Current 
			{
				get 
				{
					object current = baseEnumerator.Current;
					// Base entries are DictionaryEntry pairs; the value is cast, so a foreign type
					// throws InvalidCastException.
					return (ModelMember)((DictionaryEntry)current).Value;					
				}
			}
			/// <summary>
			///   Property to reset the enumeration over the collection.<br />
			///	Developed by TD_TOOLKIT_DOTNET<br />
			///	Generated public interface: ReadOnly
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}
}
