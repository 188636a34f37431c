using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary.Tree;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	///	  Encapsulating collection class representing the ModelFields object.<br />
	///	  Developed by TD_TOOLKIT_DOTNET
	/// </summary>
	public class ModelFields :DataCollectionBase
	{
		#region Constructors
		/// <summary>
		///	  Constructor, scope is internal.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelFields instance
		/// </returns>
		protected internal ModelFields(DataObjectBase Parent, bool ReadOnly) 
			: base(Parent, ReadOnly)
		{
		}
		#endregion

		#region Public Properties
		/// <summary>
		///	  Accessor property to locate ModelField objects by its IDValue.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		/// </summary>
		/// <returns>
		///  A ModelField object
		/// </returns>
		public ModelField this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// A missing key returns null unless the root makes indexers throw.
				object o = m_diction[key];
				if ((o == null) && (Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ModelField)o;
			}
		}

		/// <summary>
		///	  Accessor property to locate ModelField objects by its internal Index.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		/// </summary>
		/// <returns>
		///  A ModelField object
		/// </returns>
		public ModelField this[int Index]
		{
			get
			{
				// Without an order list, position follows enumeration order; out of range returns
				// null.
				int i = -1; //This variable helps navigate to the appropriate object
				ModelField ro = null;
				//In this approach, we first iterate the dictionary to determine if the object identification is contained
				ModelFields.ModelFieldsEnumerator enm;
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
					// Unlisted objects are appended before the index is checked again. For
					// example, 2 listed and 1 unlisted gives that one position 2.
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
		public ModelFieldsEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelFieldsEnumerator(base.GetEnumerator());
		}
		
		/// <summary>
		///	  Creates a collection containing all DataObjectBase business objects stored in this collection's trashcan.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		public ModelFields RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// A read-only, parentless trash collection sharing this root and where clause.
			ModelFields result = new ModelFields(null, true);
			result.m_isTrash = true;
			result.Root(this.Root());
			result.m_WhereClause = m_WhereClause;
			foreach(object o in m_trashcan)
			{
				ModelField dob = (ModelField)((DictionaryEntry)o).Value;
				if (dob != null)
				{
					result.m_diction.Add(dob.Identification(), dob);
				}
			}
			// With nothing in memory, deleted rows are read and recorded in this collection's
			// trashcan.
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
					// Returns null when nothing can be recovered.
					return null;
				}
			}
			return result;
		}

		/// <summary>
		///	  Accessor property to locate ModelField objects by its internal name.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		/// </summary>
		/// <returns>
		///  A ModelField object
		/// </returns>
		public ModelField this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelField ro = Name(memberName);
				if ((ro == null) && (Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return ro;
			}
		}

		/// <summary>
		///	  Returns true if collection contains a ModelField object by the supplied name.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// <param name="name">String representation of name enquired.</param>
		/// </summary>
		/// <returns>
		///  true if found, false if not found
		/// </returns>
		public bool ContainsName(string name)
		{
			return !(Name(name) == null);
		}

		/// <summary>
		///	  Access to the object using its name member.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		///	  For internal use.
		/// <param name="membername">The string object name.</param>
		/// </summary>
		private ModelField Name(string membername)
		{
			// Null names never match, and fields with a null Name are skipped.
			if (membername == null)
			{
				return null;
			}
			ModelField member = null;
			ModelFields.ModelFieldsEnumerator enm = GetEnumerator();
			while(enm.MoveNext())
			{
				member = enm.Current;
				// Case-insensitive through culture-sensitive ToUpper; the first match wins.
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
			return "ModelField";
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
		///  A ModelTable instance
		/// </returns>
		internal ModelTable Parent
		{
			get
			{
				return (ModelTable)m_Parent;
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
			// A null or malformed ID cell throws FormatException before any object is created.
			Guid getID = new Guid(dr[IdentificationColumn()].ToString());
		
			ModelField dob = this.Root().Factory.CreateModelField(getID, this, this.IsReadOnly);
			// Checked-out or already valid objects keep their state rather than being refreshed
			// from the row.
			if (dob != null && dob.IsValid == false && dob.IsCheckedout == false)
			{
				dob.Refresh(dr);
			}
			//Initialize the business object's management object
			try
			{
				// Status failures are swallowed and PostInitialize may not run.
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
		///	  Adds a new business ModelField object to the collection and creates and returns that new instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelField object
		/// </returns>
		public ModelField Add ()
		{
			return Add(System.Guid.NewGuid());
		}
		
		/// <summary>
		///	  Adds a new business ModelField object with identity guid to the collection and creates and returns that new instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelField object
		/// </returns>
		public ModelField Add (System.Guid id)
		{
			OnAccess();
			ModelField dob = null;
			if (this.IsReadOnly == false)
			{
				dob = this.Root().Factory.CreateModelField(id, this, this.IsReadOnly);
				if (dob != null)
				{
					//Initialize the business object's management object
					dob.InitStatus(EObjectStatus.New, true);
					// The new field is bound to the owning table's ID before PostInitialize.
					dob.IDTable = m_Parent.Identification();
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
		///  A ModelFieldsEnumerator instance
		/// </returns>
		public class ModelFieldsEnumerator
		{
      #region Private Fields
			private System.Collections.IEnumerator baseEnumerator;
      #endregion
			/// <summary>
			///	  Constructor<br />
			///	  Developed by TD_TOOLKIT_DOTNET
			/// </summary>
			public ModelFieldsEnumerator(System.Collections.IEnumerator baseEnum)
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
			///	A ModelField instance
			/// </returns>
			public ModelField Current 
			{
				get 
				{
					object current = baseEnumerator.Current;
					return (ModelField)((DictionaryEntry)current).Value;					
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
