namespace AlnoLix.Tree
{

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Class <c>ProjectCalculations</c> represent a collection of 
/// <c>ProjectCalculation</c>.
/// </summary>
///////////////////////////////////////////////////////////////////////////////
public class ProjectCalculations : DataCollectionBase
{
	////////////////////////////////////////////////////////////////////
	// private constructors
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Constructor
	/// </summary>
	/// <param name="Parent">
	/// The collections immediate owner
	/// </param>
	/// <param name="ReadOnly">
	/// Should the collection be treated as readonly or updatable
	/// <para>True: Readonly</para>
	/// <para>False: Updatable</para>
	/// </param>
	///////////////////////////////////////////////////////////////////////////////
	protected internal ProjectCalculations(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
	{
	}

	// N/A
	////////////////////////////////////////////////////////////////////
	// public  members
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Indexer to browse through the collection with the member ID as key
	/// </summary>
	/// <param name="key">The ID of the member to retrieve</param>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectCalculation this[System.Guid key]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			
			System.Object tempkey = key;
			// The key is boxed so the lookup uses the stored object key; a missing key yields null
			// rather than an exception.
			object o = this.m_diction[tempkey];

			// A missing member only throws when the root asks for it; otherwise the caller gets
			// null and must check for it.
			if (o == null && this.Root().IndexerThrowsException)
			{
				throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
			}
			else
			{
				return (ProjectCalculation)o;
			}
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Indexer to browse through the collection with the order of storing as
	/// key
	/// </summary>
	/// <param name="Index">
	/// The relative position of the member in the collection
	/// </param>
	/// <returns>A ProjectCalculation or null</returns>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectCalculation this[int Index]
	{
		get
		{
			// Position starts at -1 so the first MoveNext brings it to 0, matching a zero-based
			// Index.
			int position = -1;
			ProjectCalculation obj = null;
			//Not loaded or loaded via GetMembers
			if (m_orderlist == null)
			{
				// Without an order list the position follows the dictionary's enumeration order.
				ProjectCalculationsEnumerator enumerator = GetEnumerator();

				while (enumerator.MoveNext())
				{
					position += 1;
					obj = enumerator.Current;
					if (position == Index)
					{
						return obj;
					}
				}
			}
			//Loaded via GetObjectByWhereClause
			else
			{
				// Members added after the where-clause load are appended at the end of the order
				// list before giving up on the index.
				if (Index >= m_orderlist.Count)
				{
					System.Collections.IDictionaryEnumerator ienum = this.m_diction.GetEnumerator();
					DataObjectBase dataobject;
					System.Guid dbid;

					while (ienum.MoveNext())
					{
						dataobject = (DataObjectBase)ienum.Value;
						dbid = dataobject.Identification();
						if (!m_orderlist.ContainsValue(dbid))
						{
							// The next key is the current count, so positions stay contiguous from
							// 0.
							m_orderlist.Add(m_orderlist.Count, dataobject.Identification());
						}
					}
				}
				// An Index still past the end, or a negative one, falls through to null.
				if (Index < m_orderlist.Count)
				{
					System.Guid id = m_orderlist[Index];
					return this[id];
				}
			}
			return null;
		}
	}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Cursor to traverse through the collection
/// </summary>
/// <returns>A new cursor ready to traverse through
/// the collection</returns>
///////////////////////////////////////////////////////////////////////////////
public ProjectCalculationsEnumerator GetEnumerator()
{
	CheckTimeStamp();
	OnAccess();
	return new ProjectCalculationsEnumerator(base.GetEnumerator());
}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Retrieve the elements in the internal memory cache.
/// Only works if memory cache is activated.
/// </summary>
/// <returns>ProjectCalculations</returns>
///////////////////////////////////////////////////////////////////////////////
public ProjectCalculations RummageTrashcan()
{
	CheckTimeStamp();
	OnAccess();
	// The trash collection has no parent and is read-only, so adding to it throws.
	ProjectCalculations collection = new ProjectCalculations(null, true);
	collection.m_isTrash = true;
	collection.Root(this.Root());
	collection.m_WhereClause = m_WhereClause;

	foreach (System.Collections.DictionaryEntry de in m_trashcan)
	{
		ProjectCalculation obj = (ProjectCalculation)de.Value;
		if (obj != null)
		{
			collection.m_diction.Add(obj.Identification(), obj);
		}
	}

	// The database is queried only when the trash can held nothing; refreshed members are
	// remembered in it.
	if (collection.Count == 0)
	{
		try
		{
			collection.Refresh(true);

			foreach (DataObjectBase dataobject in collection)
			{
				m_trashcan[dataobject.Identification()] = dataobject;
			}
		}
		catch (System.Exception ex)
		{
			// Failures are logged and swallowed, and the caller gets null as for an empty trash
			// can.
			AlnoLix.Tools.Log.LOG.WriteError(ex);
		}
	}

	if (collection.Count > 0)
	{
		return collection;
	}
	else
	{
		return null;
	}
}


    ///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Sets or gets a ProjectCalculation identified by it's name
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectCalculation this[string memberName]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			
			// Lookup by name is linear and case-insensitive; with several matches the first in
			// hash order wins.
			ProjectCalculation dataObject = Name(memberName);

			if (dataObject == null)
			{
				if (this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				}
			}
			return dataObject;
		}
	}
	
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Returns a boolean indicating the datamember with specified name is unique 
	/// </summary>
	/// <param name="name">The name of the datamenber to check</param>
	/// <returns>True if datamember unique</returns>
	///////////////////////////////////////////////////////////////////////////////
	public bool ContainsName(string name)
	{
		// True means a member with this name already exists, not that the name is unique.
		return !(Name(name) == null);
	}
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Returns a ProjectCalculation or null if not fouind.
	/// </summary>
	/// <param name="membername">The name of the requested member</param>
	/// <returns>The member if found int the collection - else value null</returns>
	///////////////////////////////////////////////////////////////////////////////
	private ProjectCalculation Name(string membername)
	{
		// A null name never matches, and no enumeration is started.
		if ((membername == null))
		{
			return null;
		}
		
		ProjectCalculation dataObject = null;
		ProjectCalculationsEnumerator iterator = GetEnumerator();

		while ((iterator.MoveNext()))
		{
			dataObject = iterator.Current;
			
			// Determine the datamember name
			if ((   dataObject != null && 
					dataObject.Name != null && 
					dataObject.Name.ToUpper().Equals(membername.ToUpper())))
			{
				return dataObject;
			}
		}
		return null;
	}
	
	// N/A
	////////////////////////////////////////////////////////////////////
	// protected members
	////////////////////////////////////////////////////////////////////
	// N/A
	////////////////////////////////////////////////////////////////////
	// internal members
	////////////////////////////////////////////////////////////////////
	public override string ObjectType()
	{
		return "ProjectCalculation";
	}


	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// The name of the database column holding the identification of the object.
/// </summary>
/// <returns>The object identification. </returns>
///////////////////////////////////////////////////////////////////////////////
internal override string IdentificationColumn()
{
	return "ID";
}
	
	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Test whether the object belongs to the SSO class system.
/// </summary>
/// <returns>True or false.</returns>
///////////////////////////////////////////////////////////////////////////////
internal override bool IsSsoMember()
{
	return false;
}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Tests whether the class can exist in different locations (tables).
/// </summary>
/// <returns>True if the object can exist in different locations</returns>
///////////////////////////////////////////////////////////////////////////////
internal override bool MultipleParentType()
{
	return true;
}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Tests whether the class can implement check in/out functionality.
/// </summary>
/// <returns>True if the object can implement check in/out.</returns>
///////////////////////////////////////////////////////////////////////////////
internal override bool CheckoutEnabled()
{
	return true;
}
	// N/A
	////////////////////////////////////////////////////////////////////
	// private members
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Gets the immediate owner of <c>ProjectCalculations</c> collection.
	/// </summary>
	/// <returns>
	/// A ProjectAlias.
	/// </returns>
	///////////////////////////////////////////////////////////////////////////////
	internal ProjectAlias Parent
	{
		get
		{
			// The owner is expected to be a ProjectAlias; Add relies on the same cast.
			return (ProjectAlias)(m_Parent);
		}
	}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Creates a entity class object for the given DataRow.
/// </summary>
/// <param name="dr">The DataRow holding all private members of the entity
/// class object.
/// </param>
/// <returns>A object derived from DataObjectBase.</returns>
///////////////////////////////////////////////////////////////////////////////
protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
{
	// The identification column must hold a Guid string; any other value throws a FormatException
	// here.
	System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());

	ProjectCalculation obj = this.Root().Factory.CreateProjectCalculation(id, this, this.IsReadOnly);
	// Members that are already valid or checked out are not overwritten by the row.
	if (obj != null && !obj.IsValid && !obj.IsCheckedout)
	{
		obj.Refresh(dr);
	}

	// A missing or unreadable StampStatus skips status setup and PostInitialize without an error.
	try
	{
		AlnoLix.ServerAPI.Database.EObjectStatus stampstatus = ((AlnoLix.ServerAPI.Database.EObjectStatus)(System.Convert.ToInt32(dr["StampStatus"])));
		obj.InitStatus(stampstatus, false);
		obj.PostInitialize();
	}
	catch (System.Exception)
	{}

	return obj;
}

	#region Addition of objects
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Adds a member to the <c>ProjectCalculations</c> collection.
	/// </summary>
	/// <returns>
	/// A new ProjectCalculation
	/// </returns>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectCalculation Add()
	{
		return this.Add(System.Guid.NewGuid());
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Adds a member to the <c>ProjectCalculations</c> collection.
	/// </summary>
	/// <param name="id">
	/// The UNIQUE! identification of the new member.
	/// </param>
	/// <returns>
	/// A new ProjectCalculation
	/// </returns>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectCalculation Add(System.Guid id)
	{
		OnAccess();

		ProjectCalculation member = null;
		if (!this.IsReadOnly)
		{
			member = this.Root().Factory.CreateProjectCalculation(id, this, this.IsReadOnly);
			if (member != null)
			{
				// The member is marked Created so the next update inserts a row.
				member.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);

				// Auto generated code - Reference to foreign key
				member.IDProjectAlias = m_Parent.Identification();

				// Standard references
				member.Project = ((ProjectAlias)(m_Parent)).Project;

				member.PostInitialize();
				this.AddMemberToCollection(member);
			}
		}
		else
		{
			throw new CollectionIsReadOnlyException(ObjectType());
		}
		return member;
	}
	#endregion

	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Retrieves the members of this collection that belong to the given owner.
	/// </summary>
	/// <param name="OwnerID">The owner identification</param>
	/// <returns>A new ProjectCalculations collection</returns>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectCalculations GetObjectsWithOwnerID(string OwnerID)
	{
		// Single quotes are doubled so the owner text stays inside its SQL literal; a null owner
		// leaves the literal empty.
		string owner = (OwnerID == null) ? null : OwnerID.Replace("'", "''");
		ProjectCalculations collection = this.Root().Factory.CreateProjectCalculations(m_Parent, this.IsReadOnly);
		// The existing where clause is wrapped in parentheses, so its own "or" terms cannot bypass
		// the owner filter.
		collection.Init("(" + m_WhereClause + ") and (@@OwnerID='" + owner + "')");
		return collection;
	}

	////////////////////////////////////////////////////////////////////
	// enumarator
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Class <c>ProjectCalculationsEnumerator</c> used to
	/// traverse trough the members of the <c>ProjectCalculations</c>
	/// collection..
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public class ProjectCalculationsEnumerator
	{
		/// <summary>
		/// Wraps the dictionary enumerator, so items come back in hash order.
		/// </summary>
		private System.Collections.IEnumerator baseEnumerator;


		///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Constructor
	/// </summary>
	/// <param name="baseEnum">The enumerator of the collections hashtable</param>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectCalculationsEnumerator(System.Collections.IEnumerator baseEnum)
	{
		baseEnumerator = baseEnum;
	}

		///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Moves the cursör one position in the internal collection
/// </summary>
/// <returns>False, the last position is reached</returns>
///////////////////////////////////////////////////////////////////////////////
public bool MoveNext()
{
	return baseEnumerator.MoveNext();
}

		///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Returns the element currently cursör on
/// </summary>
/// <returns>The element currently cursör on </returns>
///////////////////////////////////////////////////////////////////////////////
public ProjectCalculation Current
{
	get
	{
		object obj = baseEnumerator.Current;
		// Entries of the underlying dictionary are DictionaryEntry pairs; the value is the member.
		return (ProjectCalculation)((System.Collections.DictionaryEntry)obj).Value;
	}
}


		///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Resets the cursör so it is ready to start all over again
/// </summary>
///////////////////////////////////////////////////////////////////////////////
public void Reset()
{
	baseEnumerator.Reset();
}
	}
}
} // namespace AlnoLix.Tree
