using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary.Tree;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	///	  Encapsulating collection class representing the ModelDimensionSteps object.<br />
	///	  Developed by TD_TOOLKIT_DOTNET
	/// </summary>
	public class ModelDimensionSteps :DataCollectionBase
	{
		#region Constructors
		/// <summary>
		///	  Constructor, scope is internal.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelDimensionSteps instance
		/// </returns>
		protected internal ModelDimensionSteps(DataObjectBase Parent, bool ReadOnly) 
			: base(Parent, ReadOnly)
		{
		}
		#endregion

		#region Public Properties
		/// <summary>
		///	  Accessor property to locate ModelDimensionStep objects by its IDValue.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		/// </summary>
		/// <returns>
		///  A ModelDimensionStep object
		/// </returns>
		public ModelDimensionStep this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// A missing key returns null unless the root is set to make indexers throw.
				object o = m_diction[key];
				if ((o == null) && (Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ModelDimensionStep)o;
			}
		}

		/// <summary>
		///	  Accessor property to locate ModelDimensionStep objects by its internal Index.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		/// </summary>
		/// <returns>
		///  A ModelDimensionStep object
		/// </returns>
		public ModelDimensionStep this[int Index]
		{
			get
			{
				// Without an order list, position follows enumeration order; an out-of-range index
				// returns null.
				int i = -1; //This variable helps navigate to the appropriate object
				ModelDimensionStep ro = null;
				//In this approach, we first iterate the dictionary to determine if the object identification is contained
				ModelDimensionSteps.ModelDimensionStepsEnumerator enm;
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
					// Unlisted steps are appended in enumeration order, starting at the current
					// Count.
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
		public ModelDimensionStepsEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelDimensionStepsEnumerator(base.GetEnumerator());
		}
		
		/// <summary>
		///	  Creates a collection containing all DataObjectBase business objects stored in this collection's trashcan.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		public ModelDimensionSteps RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// A read-only, parentless trash collection sharing this root and filter.
			ModelDimensionSteps result = new ModelDimensionSteps(null, true);
			result.m_isTrash = true;
			result.Root(this.Root());
			result.m_WhereClause = m_WhereClause;
			foreach(object o in m_trashcan)
			{
				ModelDimensionStep dob = (ModelDimensionStep)((DictionaryEntry)o).Value;
				if (dob != null)
				{
					result.m_diction.Add(dob.Identification(), dob);
				}
			}
			// With nothing in memory, deleted rows are loaded and recorded in the trashcan.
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
					// Returns null instead of an empty collection.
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
			return "ModelDimensionStep";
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
			// A null or malformed ID cell throws FormatException.
			Guid getID = new Guid(dr[IdentificationColumn()].ToString());
		
			ModelDimensionStep dob = this.Root().Factory.CreateModelDimensionStep(getID, this, this.IsReadOnly);
			// Objects already valid or checked out are not refreshed, so pending edits are kept.
			if (dob != null && dob.IsValid == false && dob.IsCheckedout == false)
			{
				dob.Refresh(dr);
			}
			//Initialize the business object's management object
			try
			{
				// Errors while setting status are swallowed; PostInitialize may be skipped.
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
		///	  Adds a new business ModelDimensionStep object to the collection and creates and returns that new instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelDimensionStep object
		/// </returns>
		public ModelDimensionStep Add ()
		{
			return Add(System.Guid.NewGuid());
		}
		
		/// <summary>
		///	  Adds a new business ModelDimensionStep object with identity guid to the collection and creates and returns that new instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelDimensionStep object
		/// </returns>
		public ModelDimensionStep Add (System.Guid id)
		{
			OnAccess();
			ModelDimensionStep dob = null;
			if (this.IsReadOnly == false)
			{
				dob = this.Root().Factory.CreateModelDimensionStep(id, this, this.IsReadOnly);
				if (dob != null)
				{
					//Initialize the business object's management object
					dob.InitStatus(EObjectStatus.New, true);
					// The new step takes the owning dimension's ID before PostInitialize and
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
		///  A ModelDimensionStepsEnumerator instance
		/// </returns>
		public class ModelDimensionStepsEnumerator
		{
      #region Private Fields
			private System.Collections.IEnumerator baseEnumerator;
      #endregion
			/// <summary>
			///	  Constructor<br />
			///	  Developed by TD_TOOLKIT_DOTNET
			/// </summary>
			public ModelDimensionStepsEnumerator(System.Collections.IEnumerator baseEnum)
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
			///	A ModelDimensionStep instance
			/// </returns>
			public ModelDimensionStep Current 
			{
				get 
				{
					object current = baseEnumerator.Current;
					// The DictionaryEntry value is cast to ModelDimensionStep.
					return (ModelDimensionStep)((DictionaryEntry)current).Value;					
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
