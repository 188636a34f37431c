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
	///   Collection class for the <see cref="ProjectCommand"/> class.
	/// </summary>
	/// <list type="table">
	///	  <listheader>
	///	     <term></term>
	/// 	  <description></description>
	///	  </listheader>
	///   <item>
	///     <term>File</term>
	/// 	<description>ProjectCommands.cs</description>
	///   </item>
	///   <item>
	///     <term>Classes</term>
	/// 	<description>ProjectCommands, ProjectCommands.ProjectCommandsEnumerator</description>
	///   </item>
	///   <item>
	///     <term>Base class</term>
	/// 	<description><see cref="DataCollectionBase"/></description>
	///   </item>
	/// </list>
	///*************************************************************************/
	public class ProjectCommands : DataCollectionBase
	{
		///*********************************************************************
		/// <summary>
		///   Constructor, for a new instance of the ProjectCommands class
		/// </summary>
		///*********************************************************************		
		protected internal ProjectCommands(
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
		public ProjectCommand this[Guid key]
		{
		  // The lookup only reads members already held in the dictionary; it never goes to the
		  // database. A missing key returns null unless the root is set so that indexers throw.
		  get
		  { 
		    // The timestamp check and access hook run before the dictionary is read, so the lookup
		    // sees the state they leave behind.
		    CheckTimeStamp ();
		    OnAccess ();
		    object item;
		    // The dictionary indexer yields null for an absent key rather than throwing, which is
		    // what lets the null test below decide between returning null and throwing.
		    item = m_diction [key];
		    if (item == null && this.Root ().IndexerThrowsException)
		    {
		      throw new MemberDoesNotExistOrIsNotAccessibleException (ObjectType (), key);
		    }
		    return (ProjectCommand) item;		      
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
		public ProjectCommand this[int Index]
		{
			// Position lookup. Without an order list, position means enumeration order over the
			// dictionary. With one, position maps to an id and then to a member.
			get
			{
				// The counter starts at -1 so that the first member visited is position 0.
				int count = -1;
				ProjectCommand item = null;

				// Without an order list, a negative or too-large index walks every member and ends
				// by returning null.
				if (m_orderlist == null)
				{
					ProjectCommandsEnumerator itr = GetEnumerator();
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
					// An index past the ordered ids first appends every dictionary member not yet
					// listed, so members added after the list was built get positions too.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase dobj = (DataObjectBase)entry.Value;
							Guid id = dobj.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								// Each new entry is keyed by the current count, so keys stay
								// 0..n-1 with no gaps. Example: with 3 listed ids, the next id
								// missing from the list gets key 3.
								m_orderlist.Add (m_orderlist.Count, dobj.Identification());
							}
						}
					}
					// The index is checked again because the catch-up above may still leave too
					// few entries.
					if (Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];					
						// This goes through the Guid indexer, so a position whose id has no member
						// still follows the root's throw-or-null rule.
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
		public new ProjectCommandsEnumerator GetEnumerator()
		{
		  // Every enumeration passes through the timestamp check and the access hook. Name lookups
		  // and position lookups without an order list pay this cost each time.
		  CheckTimeStamp ();
		  OnAccess ();
			// The base enumerator yields DictionaryEntry items. The wrapper unwraps each value to
			// a ProjectCommand.
			return new ProjectCommandsEnumerator(base.GetEnumerator());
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
		public ProjectCommands RummageTrashcan ()
		{
		  // Returns a read-only, detached collection of trashed members, or null when there are
		  // none.
		  CheckTimeStamp ();
		  OnAccess ();
		  // A null parent and the read-only flag keep the trash collection away from the live
		  // tree. The root and where clause are copied so that a refresh queries the same scope.
		  ProjectCommands col = new ProjectCommands (null, true);
		  col.m_isTrash = true;
		  col.Root (Root());
		  col.m_WhereClause = m_WhereClause;
			foreach (DictionaryEntry entry in m_trashcan)
			{
			  ProjectCommand obj = (ProjectCommand)entry.Value;
			  // Null trashcan entries are skipped so that they never reach the result.
			  if (obj != null)
			  {
		      col.m_diction.Add (obj.Identification(), obj);
			  }
			}
			// The database is asked only when the cached trashcan gave nothing. Once anything is
			// cached, no refresh happens.
			if (col.Count == 0)
			{
			  try
			  {
		      // Whatever the refresh loads is written back into this collection's trashcan, so the
		      // next call is served from memory.
		      col.Refresh (true);
		      foreach (DataObjectBase member in col)
		      {
		        m_trashcan [member.Identification()] = member;
		      }
			  }
			  catch (Exception ex)
			  {
		      // A failed refresh is logged and not rethrown. The caller then gets null, the same
		      // as for an empty trashcan.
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
		public ProjectCommand this[string memberName]
		{
		  // Name lookup is case-insensitive and scans members linearly. A miss follows the same
		  // throw-or-null rule as the id indexer.
		  get
		  { 
		    CheckTimeStamp ();
		    OnAccess ();
		    ProjectCommand item;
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
			// This goes through the private scan rather than the indexer, so a missing name
			// returns false and never throws.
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
		private ProjectCommand Name (string membername)
		{
			// A null name matches nothing, including members whose name is null.
			if (membername == null) 
			{
				return null;
			}
			ProjectCommand obj = null;
			ProjectCommandsEnumerator enu = GetEnumerator();
			while (enu.MoveNext())
			{
				obj = enu.Current;
				// Members with a null name are skipped, so they can never be found by name.
				if (obj != null && obj.Name != null)
				{
				  // Both sides are upper-cased with the current culture before comparing. The
				  // first match in enumeration order wins when names repeat.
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
		/// Get the object type for the object in the collection
		/// </summary>
		/// <returns>The object type string</returns>
		///*********************************************************************
		public override string ObjectType()
		{
		  return "ProjectCommand";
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
			// CreateMember parses this column of each row as a Guid.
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
		  // Reports true for this collection.
		  return true;
		}
		
		/// <summary>
		/// ProjectCommands take part in checkout, unlike PermissionTypes.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
		  return true;
		}
		
		internal new Project Parent
		{
		  get
		  {
		    // The cast throws if the parent is not a Project, such as the null-parent trash
		    // collection. A null parent simply yields null.
		    return (Project) m_Parent;
		  }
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
		  // The factory gets the id, this collection and the read-only flag. It may return null,
		  // which the next check allows for.
		  ProjectCommand child = Root().Factory.CreateProjectCommand (ID, this, IsReadOnly);
		  
		  // A member that is already valid or checked out keeps its in-memory state; only other
		  // members are reloaded from the row.
		  if (child != null && !child.IsValid && !child.IsCheckedout)
		  {
			  child.Refresh (dr);
		  }
			  
		  // Status setup is best-effort. Any exception is swallowed, including a missing or
		  // non-integer StampStatus column or a null child, and the child is still returned.
		  try 
		  {
			  // Set object status
			  EObjectStatus status =	(EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
			  // The status comes from the row's StampStatus integer. The false argument separates
			  // this load path from Add, which passes true.
			  child.InitStatus (status, false);
			  child.PostInitialize ();
		  }
		  catch {}

		  return child;
		}
				
		///*********************************************************************
		/// <summary>
		/// Add an instance of ProjectCommand to the collection. If the parent object of the
		/// collection is valid, the member will receive a search path and
		/// be added to the parents' id _dictionary.
		/// </summary>
		/// <returns>Return value...</returns>
		/// <remarks>The Add method lets you specify a uniqueidentifer. 
		/// In case it's not specified, this will make a new one (which 
		/// is the normal behaviour). Use this overloaded version in case
		/// you know what you are doing.</remarks>
		///*********************************************************************
		public ProjectCommand Add ()
		{
		  // Generates a fresh Guid for the new member.
		  return Add (Guid.NewGuid ());
		}
		
		///*********************************************************************
		/// <summary>
		/// Add an instance of ProjectCommand to the collection. If the parent object of the
		/// collection is valid, the member will receive a search path and
		/// be added to the parents' id _dictionary.
		/// </summary>
		/// <returns>Return value...</returns>
		/// <remarks>The Add method lets you specify a uniqueidentifer. 
		/// In case it's not specified, this will make a new one (which 
		/// is the normal behaviour). Use this overloaded version in case
		/// you know what you are doing.</remarks>
		///*********************************************************************
		public ProjectCommand Add (Guid id)
		{
		  // On a read-only collection this throws CollectionIsReadOnlyException before any member
		  // is created.
		  OnAccess ();
		  ProjectCommand retObj = null;
			if (!IsReadOnly)
			{
				ProjectCommand child = Root().Factory.CreateProjectCommand (id, this, IsReadOnly);
				if (child != null)
				{
					// The status must be set before PostInitialize, and IDProject before the
					// member enters the dictionaries.
					child.InitStatus (EObjectStatus.New, true);
					// The owning project's id comes from the collection's parent, so a parentless
					// collection fails here.
					child.IDProject = this.m_Parent.Identification();
				  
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
		/// <remarks>In the class: ProjectCommands&#46;ProjectCommandsEnumerator it's neccessary to filter
		/// the output of the base classes' enumerator since members of any type
		/// could be part of _dictionary. Never is the instance-member of the base class 
		/// created and clients have no knowloedge of this action.
		/// </remarks>
		public class ProjectCommandsEnumerator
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
			public ProjectCommandsEnumerator(IEnumerator baseEnum)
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
				// Every entry is passed through unfiltered; a non-ProjectCommand value fails the
				// cast in Current.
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
			public ProjectCommand Current
			{
				get
				{
					object current = baseEnumerator.Current;
					// Throws InvalidCastException if a dictionary value is not a ProjectCommand.
					return (ProjectCommand ) ((DictionaryEntry) current).Value;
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
		} //End internal class ProjectCommandsEnumerator 
	}
}
