namespace AlnoLix.Tree
{

	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Class <c>ProjectListType</c> represent a
/// ProjectListType.
/// <para>Inherited from <c>DataObjectBase</c>.</para>
/// </summary>

///////////////////////////////////////////////////////////////////////////////
public class ProjectListType : DataObjectBase
{
	////////////////////////////////////////////////////////////////////
	// private constant class..
	////////////////////////////////////////////////////////////////////
	internal const string CLASSNAME = "ProjectListType";
	/// <summary>
	/// OBJECT_TYPE is the type name this class reports; CLASSNAME feeds names built from the class.
	/// </summary>
	internal const string OBJECT_TYPE = "ProjectListType";
	/// <summary>
	/// Drives IsSsoMember, so this type is never part of the SSO class system.
	/// </summary>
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
	/// Each MEMBER constant is a database column name; renaming one must match the table.
	/// </summary>
	internal const string MEMBER_NAME = "Name";
	internal const string MEMBER_DESCRIPTION = "Description";
	internal const string MEMBER_ENUM = "Enum";
	#endregion

	////////////////////////////////////////////////////////////////////
	// private members...
	////////////////////////////////////////////////////////////////////
	private System.Guid m_ID;
	/// <summary>
	/// Name starts as an empty string, while Description stays null until a row or a setter gives
	/// it a value.
	/// </summary>
	private string m_Name = "";
	private string m_Description;
	private int m_Enum;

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
	/// for property Enum.
	/// <param name="Enum"></param>
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public static string Property_Enum
	{
		get
		{
			return MEMBER_ENUM;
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
	return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ENUM};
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
	protected internal ProjectListType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		// Guid.Empty until a row is loaded or the id is set.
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
		// Uses the same ID column that RefreshMember and UpdateMember read and write.
		return ProjectListType.MEMBER_ID;
	}
	
	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Test whether the object belongs to the SSO class system.
/// </summary>
/// <returns>True or false.</returns>
///////////////////////////////////////////////////////////////////////////////
internal override bool IsSsoMember()
{
	return ProjectListType.OBJECTGROUP_SSO;
}


	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Tests whether the class can exist in different locations (tables).
/// </summary>
/// <returns>True if the object can exist in different locations</returns>
///////////////////////////////////////////////////////////////////////////////
internal override bool MultipleParentType()
{
	// True means the type can exist in more than one table.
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
	// The display name is read through OnAccess, so it is loaded before it is returned.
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
		// The branch is empty, so refreshing leaves this type's state as it was; it has no child
		// collections.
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
	// Names are not checked for uniqueness before Update, so duplicate names are allowed.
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
		// The base state is reset first, then each member goes back to the value it had at
		// construction.
		base.Clear();
		m_Name = "";
		m_Description = null;
		m_Enum = default(int);
	}


	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Tests whether the class supports lazy loading.
/// </summary>
/// <returns>True if the class supports lazy loading.</returns>
///////////////////////////////////////////////////////////////////////////////
internal override bool SupportLazyLoading()
{
	// Every column is loaded with the row, so LoadLazy and FreeUnchangedLazyProperties have
	// nothing to do.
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
	// A null ID column becomes whatever ToGuid returns, because ToString of DBNull is an empty
	// string.
	this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
	// A direct cast, so a null Name column throws InvalidCastException; Name is treated as
	// required.
	this.m_Name = ((string)(dr[MEMBER_NAME]));
	// Description is the only nullable text column and maps DBNull to null.
	if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
	{
		this.m_Description = ((string)(dr[MEMBER_DESCRIPTION]));
	}
	else
	{
		this.m_Description = null;
	}
	// Convert.ToInt32 throws on DBNull, so Enum must be filled in every row.
	this.m_Enum = System.Convert.ToInt32(dr[MEMBER_ENUM]);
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
	// Values are placed by column index, so their order in the table schema does not matter.
	arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
	arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
	// A null Description is written as null in the array.
	arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
	arr[dt.Columns.IndexOf(MEMBER_ENUM)] = this.m_Enum;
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
	// Invalid objects count as success without touching the database.
	if (IsValid)
	{
		// Only new or checked-out objects are written; anything else is left alone and reports
		// success.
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
	/// Holds the parent object of type <c>ProjectListTypes</c>.
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public ProjectListTypes Parent
	{
		get
		{
			OnAccess();
			return (ProjectListTypes)(m_Parent);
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
			// The setter loads the member first only when the root allows it, so unloaded fields
			// are not later overwritten by a refresh.
			if (this.Root().AllowSetterToRefreshMember)
			{
				OnAccess();
			}
			// A value is only stored and marked changed when CanChange allows it; otherwise the
			// assignment is silently dropped.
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
	/// Member Enum
	/// </summary>
	///////////////////////////////////////////////////////////////////////////////
	public int Enum
	{
		get
		{
			OnAccess();
			return m_Enum;
		}
		set
		{
			if (this.Root().AllowSetterToRefreshMember)
			{
				OnAccess();
			}
			if ((CanChange(true)))
			{
				this.m_Enum = value;
				SetChanged();
			}
		}
	}


	///////////////////////////////////////////////////////////////////////////////
/// <summary>
/// Handle metadata (enums) for the type
/// </summary>
/// <param name="enumKey">The enum</param>
/// <returns>The metaid of the enum</returns>
///////////////////////////////////////////////////////////////////////////////
public static System.Guid GetEnumID(AlnoLix.Tree.EProjectListType enumKey)
{
	// Guid.Empty comes back when the enum member has no EnumMetaIdentificationAttribute.
	System.Guid key = System.Guid.Empty;
	System.Type t = enumKey.GetType();
	// The field is looked up by name, so a value that is not a named member of the enum, such as a
	// combined or cast number, finds no field.
	System.Reflection.FieldInfo fi = t.GetField(enumKey.ToString(), System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
	if (fi != null)
	{
		object[] atts = fi.GetCustomAttributes(false);
		for (int i = 0; i <= atts.Length - 1; i++)
		{
			// Only the exact attribute type matches; subclasses of it are not recognised.
			if (atts[i].GetType() == typeof(AlnoLix.Tree.EnumMetaIdentificationAttribute))
			{
				// The attribute's ID must be a Guid string, or the constructor throws
				// FormatException.
				key = new System.Guid(((AlnoLix.Tree.EnumMetaIdentificationAttribute)(atts[i])).ID);
				break;
			}
		}
	}
	return key;
}
    }
} // namespace AlnoLix.Tree
