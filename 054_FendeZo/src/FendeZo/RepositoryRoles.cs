/*
 * Typed collection of RepositoryRole objects built on DataCollectionBase, whose m_Collection is
 * keyed by each member's Guid. Lookups by Guid, position and name run CheckTimeStamp and OnAccess
 * before reading. Searches by position and name walk the members through the typed
 * RepositoryRolesEnumerator. Members come either from database rows through CreateMember or as new
 * objects through Add, and in both cases the Root's factory builds them. Trashcan returns a
 * separate read-only collection of deleted members.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;

using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace FendeZo
{
	[ComVisible(true),
		ClassInterface(ClassInterfaceType.AutoDual),
		Guid("b1deee94-9201-4496-ae55-76202936071e"), 
        Description("The collection object for data type RepositoryRole")]
	public class RepositoryRoles : DataCollectionBase
	{
		// Ctor
        protected internal RepositoryRoles(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		
		/// <summary>
		/// CheckTimeStamp and OnAccess run before each walk; the enumerator goes over
		/// m_Collection.Values, so it yields members and never keys.
		/// </summary>
		internal RepositoryRoles.RepositoryRolesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new RepositoryRoles.RepositoryRolesEnumerator( m_Collection.Values.GetEnumerator() );
		}

		[ComVisibleAttribute(true)]
		[DispId(50000)]
		[DescriptionAttribute("Returns a RepositoryRole object by key. the function returns an exception if the key does not exist.")]
		/// <summary>
		/// Find a Item by Key
		/// </summary>
			public RepositoryRole ItemByGuid(String key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

  				// new Guid(key) throws FormatException when the string is not a Guid. A null
  				// lookup result becomes MemberDoesNotExistOrIsNotAccessibleException, and both
  				// errors surface as COMTreeException.
  				Object Obj = m_Collection[new Guid(key)];
  				if (Obj == null)
  				{
				  throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
  				}
  				return (RepositoryRole)Obj;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Guid overload used by the reference getters of mapping objects; it skips string parsing
		/// but keeps the same checks and wrapping.
		/// </summary>
		internal RepositoryRole ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

  				Object Obj = m_Collection[key];
  				if (Obj == null)
  				{
				  throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
  				}
  				return (RepositoryRole)Obj;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		[ComVisibleAttribute(true)]
		[DispId(50001)]
		[DescriptionAttribute("Returns a RepositoryRole object by numeric index. The function returns null if no RepositoryRole object with the given index was found.")]
		/// <summary>
		/// Find a Item by Index
		/// </summary>
	         public RepositoryRole Item(int Index)
		{
			try
			{
  				Int32 Count = -1;
  				RepositoryRole Result = null;
				RepositoryRoles.RepositoryRolesEnumerator Enumerator = this.GetStrongEnumerator();
  				while (Enumerator.MoveNext())
  				{
					Count++;
					Result = Enumerator.Current;
					if (Count == Index)
					{
						return Result;
					}
  				}
  				return null;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		[ComVisibleAttribute(true)]
		[DispId(50002)]
		[DescriptionAttribute("Returns a RepositoryRole by name. Returns an exception if no RepositoryRole object with name memberName was found.")]
		/// <summary>
		/// Find a Item by Name
		/// </summary>
		///<param name = "memberName">The name to test.</param>
		///<returns>An object.</returns>
		public RepositoryRole ItemByName(String memberName)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				RepositoryRole Obj = this.Name(memberName);
				if (Obj == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return Obj;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

  		[DispId(50003)]
  		[Description("Tests if the member with the name is contained in this collection.")]
		public bool ContainsName(String name)
		{
   			// A null name gives false, because Name returns null for it before any walk.
   			if (this.Name(name) == null)
			{
				return false;
			}
			else
			{
				return true;
			}
		}

  		/// <summary>
  		/// Linear search that compares ToUpper of both names, so "Admin" matches "ADMIN" under the
  		/// current culture. Members whose Name is null are skipped, and the first match wins.
  		/// </summary>
  		private RepositoryRole Name(string membername)
  		{
  			if (membername == null)
  			{
  				return null;
  			}
  			RepositoryRole Result = null;
  			// Iterate through
			RepositoryRoles.RepositoryRolesEnumerator Enumerator = this.GetStrongEnumerator();

			while (Enumerator.MoveNext())
  			{
				Result = Enumerator.Current;
				if (Result != null && Result.Name != null && Result.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return Result;
				}
  			}
  			return null;
  		}

		[ComVisibleAttribute(true)]
		[DispId(50005)]
		[DescriptionAttribute("Returns the deleted RepositoryRoles which were moved to the trashcan. A checkin empties the trashcan.")]
		public RepositoryRoles Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// The result has no parent, is read-only and is marked as trash. It gets this
				// collection's Root so that its refresh and factory calls use the same Root.
				RepositoryRoles Result = new RepositoryRoles(null, true);
			
				Result.m_isTrash = true;
				Result.SetRoot(this.Root);

				// m_trashcan is enumerated as DictionaryEntry pairs, each value a deleted
				// RepositoryRole; null values are skipped.
				foreach(object objItem in m_trashcan)
				{
					RepositoryRole Item = (RepositoryRole)((DictionaryEntry)objItem).Value;
					if (Item != null)
						Result.m_Collection.Add(Item.Identification(), Item);
				}

				// if trashcan is empty, refresh it from the database
				if (Result.Count == 0)
				{
					try
					{
						// Refresh(true) on the trash collection loads deleted members from the
						// database. Each one is copied back into m_trashcan, so the next call is
						// served from memory.
						Result.Refresh(true);
						foreach(DataObjectBase Obj in Result)
						{
							m_trashcan[Obj.Identification()] = Obj;
						}
					}
					catch (Exception ex)
					{
						// A failed database refresh is only logged, and the method then behaves as
						// if the trashcan were empty.
						LOG.WriteError(ex);
					}
				}
				// Callers get null rather than an empty collection when there is nothing deleted.
				return Result.Count > 0 ? Result : null;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
		
		[ComVisibleAttribute(false)]
		public override String ObjectType()
		{
			// The collection reports its member type name, which also appears in the not-found
			// exceptions above.
			return "RepositoryRole";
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
          return true;
        }
        
        // Creates a new object in the collection based on the parameter (DataRow)
        //
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
          // The ID column must hold a Guid string; otherwise new Guid throws FormatException
          // before any object is created.
          Guid objectId = new Guid ( dr[ IdentificationColumn() ].ToString() );
          
          RepositoryRole newOne = this.Root.Factory.CreateRepositoryRole(objectId, this, this.IsReadOnly); 

          if (newOne != null)
          {
            // refresh income members only when the object is not checked out!
            // otherwise the payload would contain nonupdated references, which causes an error during CHECKIN

            if (!newOne.IsValid || !newOne.IsCheckedout)
              newOne.Refresh(dr);
          }


          // assign the extended status to the object
          // used internally to differentiate if a valid sso informations should be saved
          try
          {
              // StampStatus is cast from its integer value to EObjectStatus. If the column is
              // missing or not convertible, the empty catch leaves the status unassigned and skips
              // PostInitialize, and the object is still returned.
              EObjectStatus stampStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
              newOne.InitStatus(stampStatus, false);
              newOne.PostInitialize();
          }
          catch (Exception)
          { }

          return newOne;
        }


		[ComVisibleAttribute(true)]
		[DispId(50010)]
		[DescriptionAttribute("Create a new RepositoryRole object and add it to the collection")]
		//
		// Creates a new member of the actual collection
		// For a typed collection it returns the new object directly
		public RepositoryRole Add()
		{
			try
			{
				OnAccess();
				RepositoryRole Result = null;
				if(!this.IsReadOnly)
  				{			      
			      // A fresh Guid identifies the new member. It is marked New and post-initialised
			      // before it is added, so the collection only ever holds an initialised object;
			      // if the factory returns null, Add returns null.
			      Guid objectId = Guid.NewGuid();
                  RepositoryRole newOne = this.Root.Factory.CreateRepositoryRole(objectId, this, this.IsReadOnly);				      
				      
			      if (newOne != null)
			      {
			      	// paramter new = true
                  	newOne.InitStatus(EObjectStatus.New, true);
                  	// Do the Post-Initialize
                  	newOne.PostInitialize();
			      	// add the new object to the collection
		          	this.AddMemberToCollection(newOne);
                  	Result = newOne;
			      }
  				}
				else
			 	{
				    // A read-only collection refuses Add with CollectionIsReadOnlyException,
				    // wrapped in COMTreeException.
				    throw new CollectionIsReadOnlyException(ObjectType());
				}
				return Result;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

        /// <summary>
        /// Thin typed wrapper over a values enumerator; Current casts each item to RepositoryRole
        /// and throws InvalidCastException for anything else.
        /// </summary>
        internal class RepositoryRolesEnumerator
        {
            private IEnumerator baseEnumerator;

            public RepositoryRolesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext() {  return this.baseEnumerator.MoveNext(); }

            public RepositoryRole Current 
            {
                get 
                { 
                    object item;
                    item = this.baseEnumerator.Current;
                    return (RepositoryRole)item;
                }
            }
            public void Reset() { this.baseEnumerator.Reset(); }
        }    
	}	
}
