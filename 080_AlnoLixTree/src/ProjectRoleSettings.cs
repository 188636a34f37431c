namespace AlnoLix.Tree
{

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Class <c>ProjectRoleSettings</c> represent a collection of 
/// <c>ProjectRoleSetting</c>.
/// </summary>
///////////////////////////////////////////////////////////////////////////////
public class ProjectRoleSettings : DataCollectionBase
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
	protected internal ProjectRoleSettings(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
	public ProjectRoleSetting this[System.Guid key]
	{
		get
		{
			// Reject a collection whose data is older than its stamp and let OnAccess load members
			// on demand before the dictionary is read.
			CheckTimeStamp();
			OnAccess();
			
			// The key is boxed so the lookup uses the stored object key; a missing key yields null
			// rather than an exception.
			System.Object tempkey = key;
			object o = this.m_diction[tempkey];

			// A missing member only throws when the root asks for it; otherwise the caller gets
			// null and must check for it.
			if (o == null && this.Root().IndexerThrowsException)
			{
				throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
			}
			else
			{
				return (ProjectRoleSetting)o;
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
	/// <returns>A ProjectRoleSetting or null</returns>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectRoleSetting this[int Index]
	{
		get
		{
			// Position starts at -1 so the first MoveNext brings it to 0, matching a zero-based
			// Index.
			int position = -1;
			ProjectRoleSetting obj = null;
			//Not loaded or loaded via GetMembers
			if (m_orderlist == null)
			{
				// Without an order list the position follows the dictionary's enumeration order,
				// which is not the storing order of the rows.
				ProjectRoleSettingsEnumerator enumerator = GetEnumerator();

				while (enumerator.MoveNext())
				{
					position += 1;
					obj = enumerator.Current;
					if (position == Index)
					{
						// Each call walks from the start, so reading every index in a loop costs a
						// full pass per index.
						return obj;
					}
				}
			}
			//Loaded via GetObjectByWhereClause
			else
			{
				// Members added after the where-clause load are missing from the order list; they
				// are appended at the end before giving up on the index.
				if (Index >= m_orderlist.Count)
				{
					System.Collections.IDictionaryEnumerator ienum = this.m_diction.GetEnumerator();
					DataObjectBase dataobject;
					System.Guid dbid;

					while (ienum.MoveNext())
					{
						dataobject = (DataObjectBase)ienum.Value;
						dbid = dataobject.Identification();
						// Only identifications not yet listed are appended, so a member never
						// takes two positions.
						if (!m_orderlist.ContainsValue(dbid))
						{
							// The next key is the current count, so positions stay contiguous from
							// 0; with 3 entries a new member gets position 3.
							m_orderlist.Add(m_orderlist.Count, dataobject.Identification());
						}
					}
				}
				// An Index still past the end, or a negative Index, falls through and returns
				// null.
				if (Index < m_orderlist.Count)
				{
					System.Guid id = m_orderlist[Index];
					// This goes through the Guid indexer, so a listed member that has since left
					// the dictionary may throw when the root is set to throw.
					return this[id];
				}
			}
			// Reached when the index is out of range or the enumeration ends before reaching it.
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
public ProjectRoleSettingsEnumerator GetEnumerator()
{
	// Each new cursor checks the stamp and loads members, so enumerating always sees loaded data.
	CheckTimeStamp();
	OnAccess();
	return new ProjectRoleSettingsEnumerator(base.GetEnumerator());
}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Retrieve the elements in the internal memory cache.
/// Only works if memory cache is activated.
/// </summary>
/// <returns>ProjectRoleSettings</returns>
///////////////////////////////////////////////////////////////////////////////
public ProjectRoleSettings RummageTrashcan()
{
	CheckTimeStamp();
	OnAccess();
	// The trash collection has no parent and is read-only, so Add on it throws
	// CollectionIsReadOnlyException.
	ProjectRoleSettings collection = new ProjectRoleSettings(null, true);
	collection.m_isTrash = true;
	// The root and where clause are copied so that the refresh below queries the same rows as this
	// collection.
	collection.Root(this.Root());
	collection.m_WhereClause = m_WhereClause;

	// Items already held in this collection's trash can are offered first; null entries are
	// skipped.
	foreach (System.Collections.DictionaryEntry de in m_trashcan)
	{
		ProjectRoleSetting obj = (ProjectRoleSetting)de.Value;
		if (obj != null)
		{
			collection.m_diction.Add(obj.Identification(), obj);
		}
	}

	// The database is queried only when the trash can held nothing.
	if (collection.Count == 0)
	{
		try
		{
			// Refreshed members are written back into the trash can, so the next call is served
			// from memory.
			collection.Refresh(true);

			foreach (DataObjectBase dataobject in collection)
			{
				m_trashcan[dataobject.Identification()] = dataobject;
			}
		}
		catch (System.Exception ex)
		{
			// A failed database read is logged and swallowed; the caller then sees null, the same
			// as an empty trash can.
			AlnoLix.Tools.Log.LOG.WriteError(ex);
		}
	}

	// An empty result is returned as null, never as an empty collection.
	if (collection.Count > 0)
	{
		return collection;
	}
	else
	{
		return null;
	}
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
		// This type name is what the exceptions thrown by the indexer and by Add report.
		return "ProjectOrModelRoleSetting";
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
	/// Gets the immediate owner of <c>ProjectRoleSettings</c> collection.
	/// </summary>
	/// <returns>
	/// A ProjectRole.
	/// </returns>
	///////////////////////////////////////////////////////////////////////////////
	internal ProjectRole Parent
	{
		get
		{
			return (ProjectRole)(m_Parent);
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

	// Members that are already valid or checked out keep their state, so loading a row never
	// overwrites pending local changes.
	ProjectRoleSetting obj = this.Root().Factory.CreateProjectRoleSetting(id, this, this.IsReadOnly);
	if (obj != null && !obj.IsValid && !obj.IsCheckedout)
	{
		obj.Refresh(dr);
	}

	// A row without a readable StampStatus column leaves the member without a status and without
	// PostInitialize; the error is ignored.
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
	/// Adds a member to the <c>ProjectRoleSettings</c> collection.
	/// </summary>
	/// <returns>
	/// A new ProjectRoleSetting
	/// </returns>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectRoleSetting Add()
	{
		// A fresh Guid is used, so repeated calls never collide on the key.
		return this.Add(System.Guid.NewGuid());
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Adds a member to the <c>ProjectRoleSettings</c> collection.
	/// </summary>
	/// <param name="id">
	/// The UNIQUE! identification of the new member.
	/// </param>
	/// <returns>
	/// A new ProjectRoleSetting
	/// </returns>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectRoleSetting Add(System.Guid id)
	{
		OnAccess();

		ProjectRoleSetting member = null;
		if (!this.IsReadOnly)
		{
			// The id must not already be in the collection, since the member is added under it.
			member = this.Root().Factory.CreateProjectRoleSetting(id, this, this.IsReadOnly);
			if (member != null)
			{
				// The member is marked Created so the next update inserts a row instead of
				// updating one.
				member.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);

				// Auto generated code - Reference to foreign key
				member.IDRole = m_Parent.Identification();

				member.PostInitialize();
				this.AddMemberToCollection(member);
			}
		}
		else
		{
			// Read-only collections refuse additions rather than returning null.
			throw new CollectionIsReadOnlyException(ObjectType());
		}
		return member;
	}
	#endregion
	////////////////////////////////////////////////////////////////////
	// enumarator
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Class <c>ProjectRoleSettingsEnumerator</c> used to
	/// traverse trough the members of the <c>ProjectRoleSettings</c>
	/// collection..
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public class ProjectRoleSettingsEnumerator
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
	public ProjectRoleSettingsEnumerator(System.Collections.IEnumerator baseEnum)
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
public ProjectRoleSetting Current
{
	get
	{
		object obj = baseEnumerator.Current;
		// Entries of the underlying dictionary are DictionaryEntry pairs; the value is the member.
		return (ProjectRoleSetting)((System.Collections.DictionaryEntry)obj).Value;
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
