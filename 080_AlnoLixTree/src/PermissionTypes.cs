using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;


namespace AlnoLix.Tree
{
	///**************************************************************************
	/// <summary>
	///   Collection class for the <see cref="PermissionType"/> class.
	/// </summary>
	/// <list type="table">
	///	  <listheader>
	///	     <term></term>
	/// 	  <description></description>
	///	  </listheader>
	///   <item>
	///     <term>File</term>
	/// 	<description>PermissionTypes.cs</description>
	///   </item>
	///   <item>
	///     <term>Classes</term>
	/// 	<description>PermissionTypes, PermissionTypes.PermissionTypesEnumerator</description>
	///   </item>
	///   <item>
	///     <term>Base class</term>
	/// 	<description><see cref="DataCollectionBase"/></description>
	///   </item>
	/// </list>
	///*************************************************************************/
	public class PermissionTypes : DataCollectionBase
	{
		///*********************************************************************
		/// <summary>
		///   Constructor, for a new instance of the PermissionTypes class
		/// </summary>
		///*********************************************************************		
		protected internal PermissionTypes(
			DataObjectBase Parent,
			bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}		
		
		///*********************************************************************
		/// <summary>
		///Look for the member among the already available ones.The list-base
		///will be searched unless found.
		/// </summary>
		/// <param name="key">This parameter ... (mandatory/optional)</param>
		/// <returns>Return value...</returns>
		/// <remarks>
		/// </remarks>
		///*********************************************************************
		public PermissionType this[Guid key]
		{
		  // The lookup only reads members already held; a missing key gives null unless the root
		  // makes indexers throw.
		  get
		  { 
		    CheckTimeStamp ();
		    OnAccess ();
		    object item;
		    item = m_diction [key];
		    if (item == null && this.Root ().IndexerThrowsException)
		    {
		      throw new MemberDoesNotExistOrIsNotAccessibleException (ObjectType (), key);
		    }
		    return (PermissionType) item;		      
		  }
		}
		
		///*********************************************************************
		/// <summary>
		/// Indexer-method the collection.
		/// </summary>
		/// <param name="index">This parameter ... (mandatory/optional)</param>
		/// <returns>Return value...</returns>
		/// <remarks>
		/// </remarks>
		///*********************************************************************
		public PermissionType this[int Index]
		{
			get
			{
				// Starts at -1 so the first member visited is position 0.
				int count = -1;
				PermissionType item = null;

				// Without an order list, position is enumeration order; an out-of-range index ends
				// with null.
				if (m_orderlist == null)
				{
					PermissionTypesEnumerator itr = GetEnumerator();
					while(itr.MoveNext())
					{
						count++;
						item = itr.Current;
						if (count == Index)
						{
							return item;
						}
					}
				}
				else
				{
					// Members not yet in the order list are appended so that positions cover them.
					// Example: with 2 listed ids, the next missing id gets key 2.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase dobj = (DataObjectBase)entry.Value;
							Guid id = dobj.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add (m_orderlist.Count, dobj.Identification());
							}
						}
					}
					// Checked again because the catch-up may still leave too few entries.
					if (Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];					
						// The Guid indexer applies the same throw-or-null rule.
						return this[key];
					}
				}
				return null;
			}
		}
		
		///*********************************************************************
		/// <summary>
		/// Provide enumeration support for the collection, overiding the base
		/// class by returning a scftype filtered enumerator.
		/// </summary>
		/// <returns>An Server Enumerator</returns>
		///*********************************************************************
		public new PermissionTypesEnumerator GetEnumerator()
		{
		  // Every enumeration runs the timestamp check and access hook, so linear scans pay this
		  // each time.
		  CheckTimeStamp ();
		  OnAccess ();
			return new PermissionTypesEnumerator(base.GetEnumerator());
		}
		
		///*********************************************************************
		/// <summary>
		/// Return a collection of Server-objects from the trashcan. Refresh 
		/// the trashcan if necessary
		/// </summary>
		/// <returns>Return value...</returns>
		/// <remarks>
		/// </remarks>
		///*********************************************************************
		public PermissionTypes RummageTrashcan ()
		{
		  // Returns a detached, read-only collection of trashed members, or null when none exist.
		  CheckTimeStamp ();
		  OnAccess ();
		  // A null parent and the read-only flag keep this collection out of the live tree. The
		  // root and where clause are copied so a refresh uses the same scope.
		  PermissionTypes col = new PermissionTypes (null, true);
		  col.m_isTrash = true;
		  col.Root (Root());
		  col.m_WhereClause = m_WhereClause;
			foreach (DictionaryEntry entry in m_trashcan)
			{
			  PermissionType obj = (PermissionType)entry.Value;
			  if (obj != null)
			  {
		      col.m_diction.Add (obj.Identification(), obj);
			  }
			}
			// Only an empty cached trashcan triggers a database refresh.
			if (col.Count == 0)
			{
			  try
			  {
		      col.Refresh (true);
		      foreach (DataObjectBase member in col)
		      {
		        // Loaded trash is cached in this collection's trashcan for later calls.
		        m_trashcan [member.Identification()] = member;
		      }
			  }
			  catch (Exception ex)
			  {
		      // Refresh errors are logged and swallowed; the caller sees null.
		      AlnoLix.Tools.Log.LOG.WriteError (ex);
			  }
			}
			if (col.Count == 0)
			{
			  return null;
			}
			return col;
		}
		
		///*********************************************************************
		/// <summary>
		/// Look for the member among the already available ones.The list-base
		/// will be searched unless found.
		/// </summary>
		/// <param name="key">This parameter ... (mandatory/optional)</param>
		/// <returns>Return value...</returns>
		/// <remarks>
		/// </remarks>
		///*********************************************************************
		public PermissionType this[string memberName]
		{
		  get
		  { 
		    CheckTimeStamp ();
		    OnAccess ();
		    PermissionType item;
		    // Case-insensitive linear scan by name.
		    item = Name (memberName);
		    if (item == null && this.Root ().IndexerThrowsException)
		    {
		      throw new MemberDoesNotExistOrIsNotAccessibleException (ObjectType (), memberName);
		    }
		    return item;
		  }
		}
		
		///*********************************************************************
		/// <summary>
		/// Check if the member is in the collection
		/// </summary>
		/// <param name="key">(in) Return  name</param>
		/// <returns>Flag if name is in the collection</returns>
		///*********************************************************************		
		public bool ContainsName (string name)
		{
			// Goes through the private scan, so a miss gives false and never throws.
			return (Name (name) != null);
		}

		///*********************************************************************
		/// <summary>
		/// Look for the member among the already available ones.The list-base
		/// will be searched unless found.
		/// </summary>
		/// <param name="key">This parameter ... (mandatory/optional)</param>
		/// <returns>Return value...</returns>
		/// <remarks>
		/// </remarks>
		///*********************************************************************
		private PermissionType Name (string membername)
		{
			// A null name matches nothing.
			if (membername == null) 
			{
				return null;
			}
			PermissionType obj = null;
			PermissionTypesEnumerator enu = GetEnumerator();
			while (enu.MoveNext())
			{
				obj = enu.Current;
				if (obj != null && obj.Name != null)
				{
				  // Culture-sensitive upper-casing on both sides; the first match wins among
				  // duplicate names.
				  if (obj.Name.ToUpper().Equals(membername.ToUpper()))
				  {
					  return obj;
				  }				  
				}
			}
			return null;
		}
    
		///*********************************************************************
		/// <summary>
		/// Just a syntactic recall for the enumerator indexer property
		/// </summary>
		/// <param name = "key">The key value of the member who is the key 
		/// value to the internal _dictionary</param>
		/// <returns>
		/// Indexer-property (read only)
		/// </returns>
		///*********************************************************************
		public PermissionType this[EPermissionType enumKey]
		{
			get
			{
        // The enum value is mapped to its fixed Guid, then resolved through the id indexer with
        // its throw-or-null rule.
        Guid key = PermissionType.GetEnumID (enumKey);
        return this[key];
			}
		}
		
		///*********************************************************************
		/// <summary>
		/// Get the object type for the object in the collection
		/// </summary>
		/// <returns>The object type string</returns>
		///*********************************************************************
		public override string ObjectType()
		{
		  return "PermissionType";
		}
		///*********************************************************************
		/// <summary>
		/// Get the identification column for objects in the collection. It must
		/// be a globally unique identifier.
		/// </summary>
		/// <returns>The Identification</returns>
		///*********************************************************************
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		///*********************************************************************
		/// <summary>
		/// For internal use by ObjectMaker, the dynamic instansiation of 
		/// Collections and Objects. Since all Objects currently are in private
		/// assemblies, we must do a treadmill to override the base class 
		/// definition.
		/// </summary>
		///*********************************************************************
		internal override bool IsSsoMember()
		{
			return false;
		}

		///*********************************************************************
		/// <summary>
		/// For internal use - see <see cref="IsSSOMember"/>
		/// </summary>
		///*********************************************************************
		internal override bool MultipleParentType()
		{
		  return true;
		}

		/// <summary>
		/// PermissionTypes are not part of checkout.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
		  return false;
		}
		
		///*********************************************************************
		/// <summary>
		/// Factory-method for the base class.
		/// </summary>
		///*********************************************************************
		protected internal override DataObjectBase CreateMember (
		  DataRow dr)
		{
		  //Create the object and set the {some key member} in it. If the object is 
		  //App.Current or has been Checkout by the current login. It will
		  //be ready refreshed with the posted datarow We are done.
			
		  Guid ID = new Guid (dr[IdentificationColumn ()].ToString ());
		  PermissionType child = Root().Factory.CreatePermissionType (ID, this, IsReadOnly);
		  
		  // Already valid or checked-out members are left unchanged; others reload from the row.
		  if (child != null && !child.IsValid && !child.IsCheckedout)
		  {
			  child.Refresh (dr);
		  }
			  
		  // Status setup is best-effort and every exception is swallowed. Unlike ProjectCommands,
		  // no StampStatus column is read; the enum's default value is used.
		  try 
		  {
			  // Set object status
			  EObjectStatus status =	default(EObjectStatus);
			  child.InitStatus (status, false);
			  child.PostInitialize ();
		  }
		  catch {}

		  return child;
		}
				
		///*********************************************************************
		/// <summary>
		/// Add an instance of PermissionType to the collection. If the parent object of the
		/// collection is valid, the member will receive a search path and
		/// be added to the parents' id _dictionary.
		/// </summary>
		/// <returns>Return value...</returns>
		/// <remarks>The Add method lets you specify a uniqueidentifer. 
		/// In case it's not specified, this will make a new one (which 
		/// is the normal behaviour). Use this overloaded version in case
		/// you know what you are doing.</remarks>
		///*********************************************************************
		public PermissionType Add ()
		{
		  return Add (Guid.NewGuid ());
		}
		
		///*********************************************************************
		/// <summary>
		/// Add an instance of PermissionType to the collection. If the parent object of the
		/// collection is valid, the member will receive a search path and
		/// be added to the parents' id _dictionary.
		/// </summary>
		/// <returns>Return value...</returns>
		/// <remarks>The Add method lets you specify a uniqueidentifer. 
		/// In case it's not specified, this will make a new one (which 
		/// is the normal behaviour). Use this overloaded version in case
		/// you know what you are doing.</remarks>
		///*********************************************************************
		public PermissionType Add (Guid id)
		{
		  OnAccess ();
		  PermissionType retObj = null;
			// A read-only collection throws before any member is created.
			if (!IsReadOnly)
			{
				PermissionType child = Root().Factory.CreatePermissionType (id, this, IsReadOnly);
				if (child != null)
				{
					// The status is set before PostInitialize and before the member enters the
					// dictionaries.
					child.InitStatus (EObjectStatus.New, true);
				  
					child.PostInitialize ();

					// Add object to collection-dictionaries
					AddMemberToCollection (child);
          retObj = child;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException (ObjectType ());
			}
      
      // Null only when the factory returned no object.
      return retObj;
		}
		/// <summary>
		/// Internal class for enumeration support. Creates a custert-typed member.
		/// </summary>
		/// <remarks>In the class: PermissionTypes&#46;PermissionTypesEnumerator it's neccessary to filter
		/// the output of the base classes' enumerator since members of any type
		/// could be part of _dictionary. Never is the instance-member of the base class 
		/// created and clients have no knowloedge of this action.
		/// </remarks>
		public class PermissionTypesEnumerator
		{
			///*********************************************************************
			/// <summary>
			/// Private member for the base enumerator
			/// </summary>
			///*********************************************************************
			private IEnumerator baseEnumerator;
			
			///*********************************************************************
			/// <summary>
			/// Constructor, an instance of the calling class is needed to set the 
			/// object as 'enumerated by'.
			/// </summary>
			///*********************************************************************
			public PermissionTypesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
		  
			///*********************************************************************
			/// <summary>
			/// Provides the native enumerator method by encaposulation of the 
			/// base MoveNext()
			/// </summary>
			/// <returns>Return value...</returns>
			/// <remarks>
			/// </remarks>
			///*********************************************************************
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			///*********************************************************************
			/// <summary>
			/// Implements a type safe Current. 
			/// </summary>
			/// <returns>Return value...</returns>
			/// <remarks>
			/// </remarks>
			///*********************************************************************
			public PermissionType Current
			{
				get
				{
					object current = baseEnumerator.Current;
					// Throws if a dictionary value is not a PermissionType.
					return (PermissionType ) ((DictionaryEntry) current).Value;
				}
			}
		  
			///*********************************************************************
			/// <summary>
			/// Provides the native enumerator method by encaposulation of the 
			/// base Reset()
			/// </summary>
			/// <returns>Return value...</returns>
			/// <remarks>
			/// </remarks>
			///*********************************************************************
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		} //End internal class PermissionTypesEnumerator 
	}
}
