using System;
using System.Collections;

using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary.Tree;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	///	  Encapsulating collection class representing the ModelMemberAttributeValues object.<br />
	///	  Developed by TD_TOOLKIT_DOTNET
	/// </summary>
	public class ModelMemberAttributeValues :DataCollectionBase
	{
		#region Constructors
		/// <summary>
		///	  Constructor, scope is internal.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelMemberAttributeValues instance
		/// </returns>
		protected internal ModelMemberAttributeValues(DataObjectBase Parent, bool ReadOnly) 
			: base(Parent, ReadOnly)
		{
		}
		#endregion

		#region Public Properties
		/// <summary>
		///	  Accessor property to locate ModelMemberAttributeValue objects by its IDValue.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		/// </summary>
		/// <returns>
		///  A ModelMemberAttributeValue object
		/// </returns>
		public ModelMemberAttributeValue this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// Lookup by GUID; a missing key returns null unless the root is set to make
				// indexers throw.
				object o = m_diction[key];
				if ((o == null) && (Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ModelMemberAttributeValue)o;
			}
		}

		/// <summary>
		///	  Accessor property to locate ModelMemberAttributeValue objects by its internal Index.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		/// </summary>
		/// <returns>
		///  A ModelMemberAttributeValue object
		/// </returns>
		public ModelMemberAttributeValue this[int Index]
		{
			get
			{
				// Without an order list, position follows the enumeration order; an index past the
				// end returns null.
				int i = -1; //This variable helps navigate to the appropriate object
				ModelMemberAttributeValue ro = null;
				//In this approach, we first iterate the dictionary to determine if the object identification is contained
				ModelMemberAttributeValues.ModelMemberAttributeValuesEnumerator enm;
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
					// Objects not yet in the order list are appended in enumeration order, taking
					// positions from Count upward.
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
		public ModelMemberAttributeValuesEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelMemberAttributeValuesEnumerator(base.GetEnumerator());
		}
		
		/// <summary>
		///	  Creates a collection containing all DataObjectBase business objects stored in this collection's trashcan.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		public ModelMemberAttributeValues RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// A read-only, parentless collection flagged as trash that reuses the root and filter
			// of this collection.
			ModelMemberAttributeValues result = new ModelMemberAttributeValues(null, true);
			result.m_isTrash = true;
			result.Root(this.Root());
			result.m_WhereClause = m_WhereClause;
			foreach(object o in m_trashcan)
			{
				ModelMemberAttributeValue dob = (ModelMemberAttributeValue)((DictionaryEntry)o).Value;
				if (dob != null)
				{
					result.m_diction.Add(dob.Identification(), dob);
				}
			}
			// With nothing in memory, deleted rows are read and cached in the trashcan for later
			// calls.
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
					LOG.WriteError(e);
				}
				if (result.Count == 0)
				{
					// An empty result gives null, not an empty collection.
					return null;
				}
			}
			return result;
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
			return "ModelMemberAttributeValue";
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
		///  A DataObjectBase instance
		/// </returns>
		internal DataObjectBase Parent
		{
			// Untyped because the owner may be a ModelMember or a ModelDimensionAttributeTable;
			// see Add.
			get
			{
				return this.m_Parent;
			}
		}

		/// <summary>
		///	  A virtual method overridden from the genome.  This method is not intended to be invoked.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A DataObjectBase instance
		/// </returns>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			Guid getID = new Guid(dr[IdentificationColumn()].ToString());
		
			ModelMemberAttributeValue dob = this.Root().Factory.CreateModelMemberAttributeValue(getID, this, this.IsReadOnly);
			// An object that is already valid or checked out is not overwritten by the row.
			if (dob != null && dob.IsValid == false && dob.IsCheckedout == false)
			{
				dob.Refresh(dr);
			}
			//Initialize the business object's management object
			try
			{
				// Status errors are swallowed; the object is still returned, possibly without
				// PostInitialize.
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
		///	  Adds a new business ModelMemberAttributeValue object to the collection and creates and returns that new instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelMemberAttributeValue object
		/// </returns>
		public ModelMemberAttributeValue Add ()
		{
			return Add(System.Guid.NewGuid());
		}
		
		/// <summary>
		///	  Adds a new business ModelMemberAttributeValue object with identity guid to the collection and creates and returns that new instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelMemberAttributeValue object
		/// </returns>
		public ModelMemberAttributeValue Add (System.Guid id)
		{
			OnAccess();
			ModelMemberAttributeValue dob = null;
			if (this.IsReadOnly == false)
			{
				dob = this.Root().Factory.CreateModelMemberAttributeValue(id, this, this.IsReadOnly);
				if (dob != null)
				{
					//Initialize the business object's management object
					dob.InitStatus(EObjectStatus.New, true);
					// The new value is linked to whichever of the two owner types holds this
					// collection; any other owner leaves both links unset.
					if(Parent is ModelMember)
					{
						dob.ModelMember = (ModelMember)Parent;
					}
					if(Parent is ModelDimensionAttributeTable)
					{
						dob.ModelDimensionAttributeTable = (ModelDimensionAttributeTable)Parent;
					}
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
		///  A ModelMemberAttributeValuesEnumerator instance
		/// </returns>
		public class ModelMemberAttributeValuesEnumerator
		{
      #region Private Fields
			private System.Collections.IEnumerator baseEnumerator;
      #endregion
			/// <summary>
			///	  Constructor<br />
			///	  Developed by TD_TOOLKIT_DOTNET
			/// </summary>
			public ModelMemberAttributeValuesEnumerator(System.Collections.IEnumerator baseEnum)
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
			///	A ModelMemberAttributeValue instance
			/// </returns>
			public ModelMemberAttributeValue Current 
			{
				get 
				{
					object current = baseEnumerator.Current;
					// Base entries are DictionaryEntry pairs; the value is cast to the element
					// type.
					return (ModelMemberAttributeValue)((DictionaryEntry)current).Value;					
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
