using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Container collection class for exactly the same tree element leaf class
	/// </summary>
	public class ModelAttributes : DataCollectionBase
	{
		/// <summary>
		/// Constructor for a new ModelAttributes element
		/// </summary>
		/// <param name="Parent">Reference to the parent ModelAttributes object</param>
		/// <param name="ReadOnly">Flag if the data for the ModelAttributes instance are readonly</param> 
		protected internal  ModelAttributes(DataObjectBase Parent,bool ReadOnly) : base (Parent,ReadOnly)
		{}
		/// <summary>
		/// Indexer for the <see cref="ModelAttribute"/> class by providing the unique ID Guid.
		/// </summary>
		/// <remarks>
		/// For an example to access or modify a given <see cref="ModelAttribute"/> object within the collection, call <<i>my ModelAttribute object</i>>.ModelAttributes[<i>my Guid ID</i>].
		///</remarks>
		public ModelAttribute this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object Obj = m_diction[key];
				// With IndexerThrowsException off on the root, an unknown Guid gives null.
				if(Obj == null && this.Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				return(ModelAttribute) Obj;

			}
		}
		/// <summary>
		/// Indexer for the <see cref="ModelAttribute"/> class by providing the datasets array position in the set, independant from sort order.
		/// </summary>
		/// <remarks>
		/// <para><b>IMPORTANT:</b> Do only use this for iterating all members. If you want to access a single object by its index, please use the primary key (Guid) based get indexer instead.</para>
		/// For an example to access or modify a given <see cref="ModelAttribute"/> object within the collection, call <<i>my ModelAttribute object</i>>.ModelAttributes[<i>my integer Index</i>].
		///</remarks>
		public ModelAttribute this[int Index]
		{
			get
			{
                int i = -1;
                ModelAttribute obj = null;
                // Without an order list the position follows hash order and each call rescans, so
                // looping over all indexes costs quadratic time.
                if (m_orderlist == null)
				{
                    foreach (ModelAttribute item in this)
					{
						i++;
						obj = item;
						if(i == Index)
							return(obj);

					}
				}
				else
				{
					// Asking past the end of the order list appends cached members not yet listed,
					// keyed by the running count.
					if(Index >= m_orderlist.Count)
					{
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase) entry.Value;
							System.Guid ID = member.Identification();
							if(!m_orderlist.ContainsValue(ID))
								m_orderlist.Add(m_orderlist.Count,member.Identification());
						}
					}
					// An index still out of range, including a negative one, gives null.
					if(Index < m_orderlist.Count)
						return(this[m_orderlist[Index]]);
				}
				return null;
			}
		}

		/// <returns>
		/// GetEnumeratorsynamic Enumerator type
		/// </returns>
		/// <remarks>This GetEnumeratoris used to execute a foreach
		/// ModelAttributes collection.</remarks>
		public ModelAttributesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelAttributesEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Class to iterate over a collection in a foreach loop
		/// </summary>
		public class ModelAttributesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			/// <summary>
			/// Constructor obtaining an IEnumerator type
			/// </summary>
			/// <param name="baseEnum">New object of type IEnumerator</param>
			public ModelAttributesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			/// <summary>
			/// Move to the next element in the collection
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// Return the current ModelAttribute
			/// </summary>
			public ModelAttribute Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					// Values must be ModelAttribute instances or this cast throws.
					return(ModelAttribute) ((DictionaryEntry)obj).Value;

				}
			}
			/// <summary>
			/// Reset to the start of the collection
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		/// <summary>
		/// Returns the trashcan container of a collection (internal Cache cleanup method)
		/// </summary>
		/// <returns>Collection derived from trashcan</returns>
		/// <remarks>Only metadata functionality to cleanup the internal cache
		/// from deleted objects containing a Version for checkoutenabled objects</remarks>
		public ModelAttributes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is read only and has no parent, so Add on it always throws.
			ModelAttributes obj = new ModelAttributes(null,true);
			obj.m_isTrash = true;
			obj.Root(this.Root());
			obj.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry entry in m_trashcan)
			{
				ModelAttribute newob = (ModelAttribute) entry.Value;
				if(newob!=null) obj.m_diction.Add(newob.Identification(),newob);
			}
			// The database is read only when the cached trashcan is empty; rows found are stored
			// back into the trashcan, and a failure is logged and treated as empty.
			if(obj.Count == 0 ) {try {obj.Refresh(true);foreach(DataObjectBase data in obj) m_trashcan[data.Identification()] = data;}catch(Exception e){LOG.WriteError(e);}}	
			// An empty trash gives null.
			if(obj.Count == 0 ) return null;
			return  obj;
		}

		/// <summary>
		/// Indexer for the <see cref="ModelAttribute"/> class by providing the name of an object.
		/// </summary>
		/// <remarks>
		/// If two objects with the same name exist in this collection, this indexer will always return the first! The use of this indexer is 
		/// therefore discouraged. Please see <see cref="ModelAttributes.ContainsName"/> for a method to check if a collection contains 
		/// a given name.
		///</remarks>
		public ModelAttribute this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelAttribute obj = Name(memberName);
				if(obj == null && this.Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName);
				return obj;
			}
		}

		/// <summary>
		/// Check if a collection contains a <see cref="ModelAttribute"/> object with a specific name.
		/// </summary>
		public bool ContainsName(string name)
		{
			// A null name always counts as not contained.
			return(!(Name(name) == null));
		}

		private ModelAttribute Name(string membername)
		{
			if (membername == null) return null;
			ModelAttribute obj = null;
			foreach(ModelAttribute member in this)
			{
				obj= member;
				// Names compare case-insensitively through ToUpper on both sides, using the
				// current culture; the first match in hash order wins.
				if(obj != null && obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper()))
					return(obj);
			}
			return null;
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.ObjectType">DataCollectionBase.ObjectType</see>)</i> Gets the object type name. 
		/// </summary>
		/// <returns>String value of Type</returns>
		public override string ObjectType()
		{
			// MetaInformation
			return "ModelAttribute";
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.IdentificationColumn">DataCollectionBase.IdentificationColumn</see>)</i> Gets the name of the database column for member IDs.
		/// </summary>
		/// <returns>String value of Type</returns>
		internal override string IdentificationColumn()
		{
			// MetaInformation
			return  "ID";
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.IsSsoMember">DataCollectionBase.IsSsoMember</see>)</i> Gets the sso flag of a ModelAttributes member.
		/// </summary>
		/// <returns>Info of sso flag. By default is true the sso flag.</returns>
		internal override bool IsSsoMember()
		{
			// MetaInformation
			return false;
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.MultipleParentType">DataCollectionBase.MultipleParentType</see>)</i> Has the collection a multiple parent type
		/// </summary>
		internal override bool MultipleParentType()
		{
			// MetaInformation
			return true;  
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.CheckoutEnabled">DataCollectionBase.CheckoutEnabled</see>)</i> Is the flag for checkout available or not
		/// </summary>
		internal override bool CheckoutEnabled() 
		{
			// MetaInformation
			return true;  
		}
		/// <summary>
		/// Navigational property that gets the parent container
		/// </summary>
		internal Model Parent 
		{
			// The cast throws if the collection hangs under a parent that is not a Model.
			get{ return (Model) m_Parent;}
		} 
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.CreateMember">DataCollectionBase.CreateMember()</see>)</i> Creates a new ModelAttribute object
		/// </summary>
		/// <param name="dr">dataset with all informations for the new member</param>
		/// <remarks>Note: This creator method is only called when initation all members of collection!</remarks>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
		    ModelAttribute modelAttribute = this.Root().Factory.CreateModelAttribute(id,this,this.IsReadOnly) ;
			// Members already valid or checked out keep their in-memory state.
			if(modelAttribute != null && !modelAttribute.IsValid && !modelAttribute.IsCheckedout )
				modelAttribute.Refresh(dr);
			// A bad or missing StampStatus is swallowed and the member is returned without status
			// or PostInitialize.
			try
			{
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				modelAttribute.InitStatus(status,false);
				modelAttribute.PostInitialize();
			}
			catch(Exception )
			{}
			return modelAttribute;
		}
		/// <summary>
		/// Add a new ModelAttribute tree object to the collection with a new ID.
		/// </summary>
		/// <remarks>
		///This Add() method creates a new object of type ModelAttribute in your application and returns it. Do not use the new operator to obtain the object, 
		///because this allows not to initialize the needed DataSet structures and will result in NullReferenceExceptions. 
		///
		///This version of Add() creates the new object with a new identification ID. Use the Add(Guid id) overload to create an object with a
		///predefined ID
		/// <example>
		///<code> 
		///ModelAttribute obj = model.ModelAttributes.Add();
		/////Access new object to modify members here
		///obj.Update();
		///</code>
		/// </example> 
		///
		/// You will have to call Update() to store a new object in the database and you can rely on UnitOfWork.Commit() to call all neccessary updates for you.
		///</remarks>
		public ModelAttribute Add()
		{
			return Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// Add a new ModelAttribute tree object to the collection (supports predefined IDs)
		/// </summary>
		/// <param name="id">Enforces a new object to be created with exactly the ID that is provided instead of creating a new ID</param>
		/// <remarks>
		///This Add() method creates a new object of type ModelAttribute in your application and returns it. Do not use the new operator to obtain the object, 
		///because this allows not to initialize the needed DataSet structures and will result in NullReferenceExceptions. 
		///
		///This version of Add() creates the new object with a predefined ID as provided. Use the Add() overload to create an object with a
		///new ID
		/// <example>
		///<code> 
		///ModelAttribute obj = model.ModelAttributes.Add(Guid.NewGuid);
		/////Access new object to modify members here
		///obj.Update();
		///</code>
		/// </example> 
		///
		/// You will have to call Update() to store a new object in the database and you can rely on UnitOfWork.Commit() to call all neccessary updates for you.
		///</remarks>
		public ModelAttribute Add(System.Guid id)
		{
			OnAccess();
			ModelAttribute newobj = null;
			if(!this.IsReadOnly)
			{
                ModelAttribute modelAttribute = this.Root().Factory.CreateModelAttribute(id,this,this.IsReadOnly);
				if(modelAttribute != null)
				{
					modelAttribute.InitStatus(EObjectStatus.New,true);
					// IDModel is set from the parent before PostInitialize, so the foreign key is
					// in place when initialization runs.
					modelAttribute.IDModel = m_Parent.Identification();
                    modelAttribute.PostInitialize();
					// Not stored until Update or UnitOfWork.Commit.
					AddMemberToCollection(modelAttribute);
					newobj = modelAttribute;
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());
			return newobj;
		}
	} // end of ModelAttributes
}
