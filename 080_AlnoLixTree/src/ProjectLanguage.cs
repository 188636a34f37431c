namespace AlnoLix.Tree
{

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Class <c>ProjectLanguage</c> represent a
/// ProjectLanguage.
/// <para>Inherited from <c>DataObjectBase</c>.</para>
/// </summary>

///////////////////////////////////////////////////////////////////////////////
public class ProjectLanguage : DataObjectBase
{
	////////////////////////////////////////////////////////////////////
	// private constant class..
	////////////////////////////////////////////////////////////////////
	internal const string CLASSNAME = "ProjectLanguage";
	/// <summary>
	/// OBJECT_TYPE is the type name this class reports; CLASSNAME feeds names built from the class.
	/// </summary>
	internal const string OBJECT_TYPE = "ProjectLanguage";
	internal const bool OBJECTGROUP_SSO = false;


	#region Mapping
	////////////////////////////////////////////////////////////////////
	// private constant class..
	////////////////////////////////////////////////////////////////////
	////////////////////////////////////////////////////////////////////
	// private constant class..
	////////////////////////////////////////////////////////////////////
	internal const string MEMBER_ID = "ID";
	/// <summary>
	/// IDProject is the foreign key used by the Project property.
	/// </summary>
	internal const string MEMBER_IDPROJECT = "IDProject";
	internal const string MEMBER_NAME = "Name";
	internal const string MEMBER_DESCRIPTION = "Description";
	internal const string MEMBER_CULTURE = "Culture";
	internal const string MEMBER_VALUE = "Value";
	#endregion

	////////////////////////////////////////////////////////////////////
	// private members...
	////////////////////////////////////////////////////////////////////
	private System.Guid m_ID;
	private System.Guid m_IDProject;
	private string m_Name = "";
	private string m_Description;
	private string m_Culture = "";
	private string m_Value;
	/// <summary>
	/// Caches only the result of GetProjectSharedStringValuesByListOfSharedStringIDs; the
	/// ProjectSharedStringValues property never uses it.
	/// </summary>
	private ProjectSharedStringValues m_ProjectSharedStringValues;

	#region Property string objects.
	////////////////////////////////////////////////////////////////////
	// Public Shared props...
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// This read-only static variable holds the column name
	/// for property ID.
	/// <param name="ID"></param>
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public static string Property_ID
	{
		get
		{
			return MEMBER_ID;
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// This read-only static variable holds the column name
	/// for property IDProject.
	/// <param name="IDProject"></param>
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public static string Property_IDProject
	{
		get
		{
			return MEMBER_IDPROJECT;
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// This read-only static variable holds the column name
	/// for property Name.
	/// <param name="Name"></param>
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public static string Property_Name
	{
		get
		{
			return MEMBER_NAME;
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// This read-only static variable holds the column name
	/// for property Description.
	/// <param name="Description"></param>
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public static string Property_Description
	{
		get
		{
			return MEMBER_DESCRIPTION;
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// This read-only static variable holds the column name
	/// for property Culture.
	/// <param name="Culture"></param>
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public static string Property_Culture
	{
		get
		{
			return MEMBER_CULTURE;
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// This read-only static variable holds the column name
	/// for property Value.
	/// <param name="Value"></param>
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public static string Property_Value
	{
		get
		{
			return MEMBER_VALUE;
		}
	}

	#endregion

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// This method returns every data column implemented by this class type
/// (equal to the database table columns).
/// </summary>
/// <returns>A stringcollection with every data column of this class type</returns>
///   <remarks>Every column in every table which holds class type data property
/// value must be returned. If the same column is added twice
/// the next time will overwrite the last!
/// Basically you should return every column which data value is required
/// from the database to fill this class type with valid data
/// (values greater than base table, discriminating filter columns).
/// </remarks>
///////////////////////////////////////////////////////////////////////////////
internal override System.Collections.Specialized.StringCollection DataMembers()
{
	// Every column read in RefreshMember and written in UpdateMember must be listed here, or it is
	// not fetched.
	return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECT, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_CULTURE, MEMBER_VALUE};
}

	////////////////////////////////////////////////////////////////////
	// protected constructors
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Constructor
	/// </summary>
	/// <param name="Parent">The DataCollectionBase this object is member of.</param>
	/// <param name="ReadOnly">Mark the class type as read-only for access
	/// as <c>DataCollectionBase</c> member id true/false.
	/// </param>
	/// <remarks>
	/// The object itself will be created in memory - not the row in the database table!
	/// The object row will be created after the objects Update methode is called
	/// If the class type has members of type string, this references should be initialized
	/// while constructing (this is the way .NETSTR do it - empty strings to avoid
	/// never ending checks for <c>null.</c></remarks>
	///////////////////////////////////////////////////////////////////////////////
	protected internal ProjectLanguage(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
	{}

	// N/A
	////////////////////////////////////////////////////////////////////
	// public  members
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Identification property of object (must be valid in the time of accessing).
	/// </summary>
	/// <returns>Object ID.</returns>
	///////////////////////////////////////////////////////////////////////////////
	public override System.Guid Identification()
	{
		return m_ID;
	}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Set the Identification.
/// </summary>
/// <param name="ID">Guid</param>
///////////////////////////////////////////////////////////////////////////////
internal override void Identification(System.Guid ID)
{
	m_ID = ID;
}

	/// <returns>The object identification.</returns>
	///////////////////////////////////////////////////////////////////////////////
	internal override string IdentificationColumn()
	{
		return ProjectLanguage.MEMBER_ID;
	}
	
	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Test whether the object belongs to the SSO class system.
/// </summary>
/// <returns>True or false.</returns>
///////////////////////////////////////////////////////////////////////////////
internal override bool IsSsoMember()
{
	return ProjectLanguage.OBJECTGROUP_SSO;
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
/// Retrieves the value of the objects member IDName (Name).
/// <remarks>
/// <para> This property is either a natural key or unique in the tree containing the
///    object</para>
/// <para> The client application should not assume that this property is a natural
///    key of any kind!</para>
/// </remarks>
/// </summary>
///<returns>The object identifier or natural key.</returns> 
///
///////////////////////////////////////////////////////////////////////////////
public override string IdentificationName()
{
	OnAccess();
	return m_Name;
}
	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Retrieves the value of the class type.
/// </summary>
/// <returns>The value of the class type.</returns>
///////////////////////////////////////////////////////////////////////////////
public override string ObjectType()
{
	return OBJECT_TYPE;
}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Retrieves the value of the <c>CLASSNAME</c> to be used for 
/// construction of collection names etc.
/// </summary>
/// <returns>The class name</returns>
///////////////////////////////////////////////////////////////////////////////
public static string ObjectName()
{
	return CLASSNAME;
}

	// N/A
	////////////////////////////////////////////////////////////////////
	// protected members
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Releases allocated resources
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	protected override void RefreshCollections()
	{
		// The branch is empty, so the cached shared-string collection stays as it is after a
		// refresh.
		if (ID != System.Guid.Empty)
		{
		}
	}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Tests whether the member Name has to be validated for uniqueness before
/// Update is called on the object.</summary>
/// <returns>True or false.</returns>
///////////////////////////////////////////////////////////////////////////////
protected override bool MakeNameUnique()
{
	// Names are not checked for uniqueness before Update.
	return false;
}
	// N/A
	////////////////////////////////////////////////////////////////////
	// internal members
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Reset internal members
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	protected internal override void Clear()
	{
		base.Clear();
		// The foreign key goes back to Guid.Empty, so Project returns null until it is set again.
		m_IDProject = System.Guid.Empty;
		m_Name = "";
		m_Description = null;
		m_Culture = "";
		m_Value = null;
	}


	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Tests whether the class supports lazy loading.
/// </summary>
/// <returns>True if the class supports lazy loading.</returns>
///////////////////////////////////////////////////////////////////////////////
internal override bool SupportLazyLoading()
{
	return false;
}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Initializes the internal members from the given <c>DataRow</c>.
/// </summary>
/// <param name="dr">
/// The datarow containing all necessary data to init the internal members
/// </param>
///////////////////////////////////////////////////////////////////////////////
internal override void RefreshMember(System.Data.DataRow dr)
{
	this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
	// IDProject is read like ID; a null column becomes whatever ToGuid returns for an empty
	// string.
	this.m_IDProject = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPROJECT].ToString());
	// Name and Culture are cast directly and must not be null in the row.
	this.m_Name = ((string)(dr[MEMBER_NAME]));
	if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
	{
		this.m_Description = ((string)(dr[MEMBER_DESCRIPTION]));
	}
	else
	{
		this.m_Description = null;
	}
	this.m_Culture = ((string)(dr[MEMBER_CULTURE]));
	// Value and Description are the nullable text columns; DBNull maps to null.
	if (!(dr[MEMBER_VALUE] is System.DBNull))
	{
		this.m_Value = ((string)(dr[MEMBER_VALUE]));
	}
	else
	{
		this.m_Value = null;
	}
}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Transfers internal members to the holding data array used for
/// row adaption to the database.
/// </summary>
/// <param name="dt">The existing <c>DataTable</c> schema for this class type</param>
/// <param name="arr">The holding data array</param>
///////////////////////////////////////////////////////////////////////////////
protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
{
	// Values are placed by column index, so the order of the table schema does not matter.
	arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
	arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = this.m_IDProject;
	arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
	arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
	arr[dt.Columns.IndexOf(MEMBER_CULTURE)] = this.m_Culture;
	arr[dt.Columns.IndexOf(MEMBER_VALUE)] = this.m_Value;
}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Provides an event that can be used when update of the object has been finished.
/// </summary>
///////////////////////////////////////////////////////////////////////////////
protected override void UpdateMemberFinished()
{}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Inits lazy loaded properties
/// </summary>
/// <param name="dr">The datarow to init the lazy properties from</param>
/// <param name="refresh">Myst the values be refreshed - overwritten</param>
///////////////////////////////////////////////////////////////////////////////
protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
{
	// The branch is empty, so no lazy properties are loaded.
	if (IsValid)
	{}
}


	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Releases lazy but not updated properties.
/// </summary>
/// <param name="recursive">Indicates that the release process will be child aggregating</param>
///////////////////////////////////////////////////////////////////////////////
protected override void FreeUnchangedLazyProperties(bool recursive)
{}

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Update the object. If the object class has child members (1:m relation),
/// they are updated too. 
/// </summary>
/// <param name="recursive">Ignored.</param>
/// <param name="throwException">Indicates if exceptions should be thrown by the
/// the update process</param>
/// <returns>Success or not</returns>
///////////////////////////////////////////////////////////////////////////////
internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
{
	// Only valid objects that are new or checked out are written; anything else reports success.
	if (IsValid)
	{
		if ((this.IsCheckedout || this.IsNew))
		{
			if (!(Update(throwException)))
			{
				return false;
			}
		}
	}
	return true;
}
	// N/A
	////////////////////////////////////////////////////////////////////
	// private members
	////////////////////////////////////////////////////////////////////
	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Member ID (PK)
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public System.Guid ID
	{
		get
		{
			return m_ID;
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Holds the parent object of type <c>ProjectLanguages</c>.
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectLanguages Parent
	{
		get
		{
			OnAccess();
			return (ProjectLanguages)(m_Parent);
		}
	}


	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Stores all changes to data to the history database
/// </summary
/// <remarks>When the root parameter UseHistory is true, then every new or modified
/// is stored in the history database. For every createion, modification or
/// deletion of an instance a complete set of datamembers are stored toitiation
/// further logging afterwards.
/// </remarks>
///////////////////////////////////////////////////////////////////////////////
public ProjectLanguageHistories History
{
	get
	{
		// A new history collection is built on every read; keep the result instead of reading the
		// property repeatedly.
		return this.Root().Factory.CreateProjectLanguageHistories(this.Root(), this);
	}
}

  	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// FK member IDProject 
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public System.Guid IDProject
	{
		get
		{
			OnAccess();
			return m_IDProject;
		}
		set
		{
			if (this.Root().AllowSetterToRefreshMember)
			{
				OnAccess();
			}
			if ((CanChange(true)))
			{
				this.m_IDProject = value;
				SetChanged();
			}
		}
	}
	
	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Gets the parent object of type <c><see cref="Project"/></c> which is
/// point to with foreign key <c>IDProject</c>.
/// </summary>
/// <returns>The <c>Project</c> or <c>null</c> if parent does not exist.
/// </returns>
///////////////////////////////////////////////////////////////////////////////
public Project Project {
get
{
	// An empty foreign key means no project, and no query is run.
	if (m_IDProject != System.Guid.Empty)
	{
		// The root cache is checked first, so a project already in memory costs no database round
		// trip.
		AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProject);
		if (ic is Project)
		{
			return (Project)ic;
		}
		// On a cache miss, a one-row collection is loaded by ID; the Guid is upper-cased to match
		// the form used in where clauses.
		Projects parent = this.Root().Factory.CreateProjects(null, this.IsReadOnly);
		parent.Init(WC_PREFIX + @"ID='" + m_IDProject.ToString().ToUpper() + @"'");
		// A project that does not exist gives null or an exception, depending on the root's
		// IndexerThrowsException.
		return parent[m_IDProject];
	}
	else
	{
		return null;
	}
}
}

	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Member Name
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public string Name
	{
		get
		{
			OnAccess();
			return m_Name;
		}
		set
		{
			if (this.Root().AllowSetterToRefreshMember)
			{
				OnAccess();
			}
			if ((CanChange(true)))
			{
				this.m_Name = value;
				SetChanged();
			}
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Member Description
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public string Description
	{
		get
		{
			OnAccess();
			return m_Description;
		}
		set
		{
			if (this.Root().AllowSetterToRefreshMember)
			{
				OnAccess();
			}
			if ((CanChange(true)))
			{
				this.m_Description = value;
				SetChanged();
			}
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Member Culture
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public string Culture
	{
		get
		{
			OnAccess();
			return m_Culture;
		}
		set
		{
			if (this.Root().AllowSetterToRefreshMember)
			{
				OnAccess();
			}
			if ((CanChange(true)))
			{
				this.m_Culture = value;
				SetChanged();
			}
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Member Value
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public string Value
	{
		get
		{
			OnAccess();
			return m_Value;
		}
		set
		{
			if (this.Root().AllowSetterToRefreshMember)
			{
				OnAccess();
			}
			if ((CanChange(true)))
			{
				this.m_Value = value;
				SetChanged();
			}
		}
	}

  	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Collection of parent (1:m) <c><see cref="ProjectSharedStringValues"/></c>.
/// </summary>>
/// <returns>An object of type <c>ProjectSharedStringValues</c>.</returns>
///////////////////////////////////////////////////////////////////////////////
public ProjectSharedStringValues ProjectSharedStringValues
{
	get
	{
		// The local is always null here, so every read builds and loads a new collection from the
		// database.
		ProjectSharedStringValues collection = null;
		// An object without an identification gets null instead of a collection.
		if ((collection == null && Identification() != System.Guid.Empty))
		{
			collection = this.Root().Factory.CreateProjectSharedStringValues(this, this.IsReadOnly);
			// Existing objects load from the database; a new object's collection starts without a
			// query, since no rows can point to it yet.
			collection.Init(WC_PREFIX + @"IDProjectLanguage='" + Identification().ToString().ToUpper() + @"'", (!(IsNew)), true);
		}
		return collection;
	}
}
    	///////////////////////////////////////////////////////////////////////////////
	/// <summary>
	/// Collection of parent (1:m) <c><see cref="ProjectSharedStringValues"/></c>.
	/// </summary>
	/// <param name="sListOfSharedStrings"></param>
	/// <returns>An object of type <c>ProjectSharedStringValues</c>.</returns>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectSharedStringValues GetProjectSharedStringValuesByListOfSharedStringIDs(string sListOfSharedStrings)
	{
		// Null is rejected, while an empty string yields an empty collection.
		if ((sListOfSharedStrings == null))
		{
			throw new AlnoLix.Tools.DWCoreEmptyArgumentException("sListOfSharedStrings");
		}
		// The collection is built only once; later calls return the first result whatever list
		// they pass.
		if ((m_ProjectSharedStringValues == null && Identification() != System.Guid.Empty))
		{
			m_ProjectSharedStringValues = this.Root().Factory.CreateProjectSharedStringValues(this, this.IsReadOnly);
			string whereclause = WC_PREFIX + @"IDProjectLanguage='" + Identification().ToString().ToUpper() + @"'";
			
			if ((sListOfSharedStrings.Length > 0))
			{
				FillProjectSharedStringValues(whereclause, sListOfSharedStrings);
			}
		}
		return m_ProjectSharedStringValues;
	}
	
	private void FillProjectSharedStringValues(string whereClause, string listOfSharedStrings)
	{
		// The shared IN clause is opened once here; each batch closes it with its own ids.
		whereClause += " and IDString in (";
		string [] collGuids = listOfSharedStrings.Split(new char[] {','});
		string guidsForSarchClause = string.Empty;
		// IDs are queried in batches of 53, so one long list never yields an oversized IN clause;
		// 120 ids run as 53, 53 and 14.
		int numberOfIDs = 53;
		
		for (int i = 0; i < collGuids.Length; i++)
		{
			// Spaces and single quotes around each entry are removed, so "'a', 'b'" and "a,b" give
			// the same ids.
			string item = collGuids[i].Trim().Trim('\'').Trim();
			if (item.Length > 0)
			{
				System.Guid sharedStringID;
				// Every entry must parse as a Guid; only parsed Guids go into the SQL, so raw list
				// text never reaches the query.
				if (!System.Guid.TryParse(item, out sharedStringID))
				{
					throw new System.ArgumentException("The list contains an entry that is not a valid identification.", "sListOfSharedStrings");
				}
				guidsForSarchClause += "'" + sharedStringID.ToString().ToUpper() + "',";
			}
			// A batch flushes on every 53rd entry and on the last one, even when empty entries
			// made it short.
			if (((i + 1) % numberOfIDs == 0 || (i == (collGuids.Length-1))))
			{
				// Batches with no valid ids skip the query inside FillTempSharedStringValues.
				FillTempSharedStringValues(guidsForSarchClause, whereClause);
				guidsForSarchClause = string.Empty;
			}
		}
	}

	private void FillTempSharedStringValues(string inClause, string whereClause)
	{
		if ((inClause != null && inClause.Length > 0))
		{
			// Each id is followed by a comma, so the trailing one is cut before closing the IN
			// list.
			inClause = inClause.Remove(inClause.Length - 1); //remove the last one - as this is not a "real" id
			whereClause += inClause.ToUpper() + ")";
			ProjectSharedStringValues tempProjectSharedStringValues =  this.Root().Factory.CreateProjectSharedStringValues(this, this.IsReadOnly);
			
			// Each batch loads its own collection and copies the members into the cached one.
			tempProjectSharedStringValues.Init(whereClause, (!(IsNew)), true);
			
			foreach (ProjectSharedStringValue projsharstring in tempProjectSharedStringValues)
			{
				// An id that shows up in two batches would be added twice to the cached
				// collection.
				m_ProjectSharedStringValues.AddMemberToCollection(projsharstring);
			}
		}
	}
}
} // namespace AlnoLix.Tree
