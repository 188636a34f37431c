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
	public class AuthorizationObjects : DataCollectionBase
	{
		/// <summary>
		/// Constructor for a new AuthorizationObjects element
		/// </summary>
		/// <param name="Parent">Reference to the parent AuthorizationObjects object</param>
		/// <param name="ReadOnly">Flag if the data for the AuthorizationObjects instance are readonly</param> 
		protected internal  AuthorizationObjects(DataObjectBase Parent,bool ReadOnly) : base (Parent,ReadOnly)
		{}
		/// <summary>
		/// Indexer for the <see cref="AuthorizationObject"/> class by providing the unique ID Guid.
		/// </summary>
		/// <remarks>
		/// For an example to access or modify a given <see cref="AuthorizationObject"/> object within the collection, call <<i>my AuthorizationObject object</i>>.AuthorizationObjects[<i>my Guid ID</i>].
		///</remarks>
		public AuthorizationObject this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object Obj = m_diction[key];
				// With IndexerThrowsException off, an unknown Guid gives null.
				if(Obj == null && this.Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				return(AuthorizationObject) Obj;

			}
		}
		/// <summary>
		/// Indexer for the <see cref="AuthorizationObject"/> class by providing the datasets array position in the set, independant from sort order.
		/// </summary>
		/// <remarks>
		/// <para><b>IMPORTANT:</b> Do only use this for iterating all members. If you want to access a single object by its index, please use the primary key (Guid) based get indexer instead.</para>
		/// For an example to access or modify a given <see cref="AuthorizationObject"/> object within the collection, call <<i>my AuthorizationObject object</i>>.AuthorizationObjects[<i>my integer Index</i>].
		///</remarks>
		public AuthorizationObject this[int Index]
		{
			get
			{
                int i = -1;
                AuthorizationObject obj = null;
                // Without an order list the position follows hash order and each call rescans.
                if (m_orderlist == null)
				{
                    foreach (AuthorizationObject item in this)
					{
						i++;
						obj = item;
						if(i == Index)
							return(obj);

					}
				}
				else
				{
					// Members not yet in the order list are appended before the range check.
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
					// Still out of range, including negative, gives null.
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
		/// AuthorizationObjects collection.</remarks>
		public AuthorizationObjectsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new AuthorizationObjectsEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Class to iterate over a collection in a foreach loop
		/// </summary>
		public class AuthorizationObjectsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			/// <summary>
			/// Constructor obtaining an IEnumerator type
			/// </summary>
			/// <param name="baseEnum">New object of type IEnumerator</param>
			public AuthorizationObjectsEnumerator(IEnumerator baseEnum)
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
			/// Return the current AuthorizationObject
			/// </summary>
			public AuthorizationObject Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return(AuthorizationObject) ((DictionaryEntry)obj).Value;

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
		public AuthorizationObjects RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			AuthorizationObjects obj = new AuthorizationObjects(null,true);
			obj.m_isTrash = true;
			obj.Root(this.Root());
			obj.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry entry in m_trashcan)
			{
				AuthorizationObject newob = (AuthorizationObject) entry.Value;
				if(newob!=null) obj.m_diction.Add(newob.Identification(),newob);
			}
			// The database is read only when the cached trash is empty; results refill the
			// trashcan, and a failure is logged and treated as empty.
			if(obj.Count == 0 ) {try {obj.Refresh(true);foreach(DataObjectBase data in obj) m_trashcan[data.Identification()] = data;}catch(Exception e){LOG.WriteError(e);}}	
			// An empty trash gives null.
			if(obj.Count == 0 ) return null;
			return  obj;
		}

		/// <summary>
		/// Indexer for the <see cref="AuthorizationObject"/> class by providing the name of an object.
		/// </summary>
		/// <remarks>
		/// If two objects with the same name exist in this collection, this indexer prefers an active one! The use of this indexer is 
		/// therefore discouraged. Please see <see cref="AuthorizationObjects.ContainsName"/> for a method to check if a collection contains 
		/// a given name.
		///</remarks>
		public AuthorizationObject this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				AuthorizationObject obj = Name(memberName);
				if(obj == null && this.Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName);
				return obj;
			}
		}

		/// <summary>
		/// Check if a collection contains a <see cref="AuthorizationObject"/> object with a specific name.
		/// </summary>
		public bool ContainsName(string name)
		{
			return(!(Name(name) == null));
		}

		private AuthorizationObject Name(string membername)
		{
			// A null name never matches.
			if (membername == null) return null;
			AuthorizationObject returnObj = null;
			AuthorizationObject obj = null;
			foreach(AuthorizationObject member in this)
			{
				obj= member;
				if(obj != null && obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper()))
				{
					// Among names that match case-insensitively, an active object replaces an
					// inactive one found earlier; the first match is kept only while no active one
					// appears.
					if(returnObj == null || obj.Active == true) returnObj = obj;
					// The scan stops at the first active match, so with several active duplicates
					// the first in hash order wins.
					if(returnObj.Active == true) break;
				}
			}
			return returnObj;
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.ObjectType">DataCollectionBase.ObjectType</see>)</i> Gets the object type name. 
		/// </summary>
		/// <returns>String value of Type</returns>
		public override string ObjectType()
		{
			// MetaInformation
			return "AuthorizationObject";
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
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.IsSsoMember">DataCollectionBase.IsSsoMember</see>)</i> Gets the sso flag of a AuthorizationObjects member.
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
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.CreateMember">DataCollectionBase.CreateMember()</see>)</i> Creates a new AuthorizationObject object
		/// </summary>
		/// <param name="dr">dataset with all informations for the new member</param>
		/// <remarks>Note: This creator method is only called when initation all members of collection!</remarks>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
		    AuthorizationObject authorizationObject = this.Root().Factory.CreateAuthorizationObject(id,this,this.IsReadOnly) ;
			if(authorizationObject != null && !authorizationObject.IsValid && !authorizationObject.IsCheckedout )
				authorizationObject.Refresh(dr);
			try
			{
				// A bad or missing StampStatus is swallowed silently.
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				authorizationObject.InitStatus(status,false);
				authorizationObject.PostInitialize();
			}
			catch(Exception )
			{}
			return authorizationObject;
		}
		/// <summary>
		/// Add a new AuthorizationObject tree object to the collection with a new ID.
		/// </summary>
		/// <remarks>
		///This Add() method creates a new object of type AuthorizationObject in your application and returns it. Do not use the new operator to obtain the object, 
		///because this allows not to initialize the needed DataSet structures and will result in NullReferenceExceptions. 
		///
		///This version of Add() creates the new object with a new identification ID. Use the Add(Guid id) overload to create an object with a
		///predefined ID
		/// <example>
		///<code> 
		///AuthorizationObject obj = this.AuthorizationObjects.Add();
		/////Access new object to modify members here
		///obj.Update();
		///</code>
		/// </example> 
		///
		/// You will have to call Update() to store a new object in the database and you can rely on UnitOfWork.Commit() to call all neccessary updates for you.
		///</remarks>
		public AuthorizationObject Add()
		{
			return Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// Add a new AuthorizationObject tree object to the collection (supports predefined IDs)
		/// </summary>
		/// <param name="id">Enforces a new object to be created with exactly the ID that is provided instead of creating a new ID</param>
		/// <remarks>
		///This Add() method creates a new object of type AuthorizationObject in your application and returns it. Do not use the new operator to obtain the object, 
		///because this allows not to initialize the needed DataSet structures and will result in NullReferenceExceptions. 
		///
		///This version of Add() creates the new object with a predefined ID as provided. Use the Add() overload to create an object with a
		///new ID
		/// <example>
		///<code> 
		///AuthorizationObject obj = this.AuthorizationObjects.Add(Guid.NewGuid);
		/////Access new object to modify members here
		///obj.Update();
		///</code>
		/// </example> 
		///
		/// You will have to call Update() to store a new object in the database and you can rely on UnitOfWork.Commit() to call all neccessary updates for you.
		///</remarks>
		public AuthorizationObject Add(System.Guid id)
		{
			OnAccess();
			AuthorizationObject newobj = null;
			if(!this.IsReadOnly)
			{
                AuthorizationObject authorizationObject = this.Root().Factory.CreateAuthorizationObject(id,this,this.IsReadOnly);
				if(authorizationObject != null)
				{
					// Unlike the other collections, no parent key is set here, so the parent link
					// is left to the caller.
					authorizationObject.InitStatus(EObjectStatus.New,true);
                    authorizationObject.PostInitialize();
					AddMemberToCollection(authorizationObject);
					newobj = authorizationObject;
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());
			return newobj;
		}
	} // end of AuthorizationObjects
}
