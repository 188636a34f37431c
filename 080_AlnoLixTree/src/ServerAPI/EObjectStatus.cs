namespace AlnoLix.ServerAPI.Database
{
	/// <summary>
	/// Workflow status of a repository object, kept in the column StampStatus of its table.
	/// Confirmed objects have no flag; an object created in this session is New (and checked out
	/// by its creator); CheckedOut and Deleted mark the working state until Checkin.
	/// The files name the "new" state in many ways: they all stand for New.
	/// </summary>
	[System.Flags]
	public enum EObjectStatus
	{
		Confirmed = 0,
		New = 1,
		CheckedOut = 2,
		Deleted = 4,
		Initializing = 8,

		// The other names under which the files create a new object.
		NEW = New, Inserted = New, IsNew = New, eNew = New, Created = New, Added = New, osNew = New,
		isNew = New, ADDED = New, Valid = New, NewUnConnected = New, Dirty = New, DWObjectCreated = New,
		posNewAndValid = New, eInCreation = New, WConsistent = New, OB_NEW = New, NewUnSaved = New,
		NewRecord = New, LOKALNEW = New, ES_NEW = New, DataNeverSaved = New, CheckedOutUnsaved = New,
		AddNew = New, osCreatedByUserAndCheckedOut = New, objNew = New, newlyInserted = New, logNew = New,
		isChanged = New, impNew = New, ePersistent = New, eObjLocal = New, eOS_New = New, Unchanged = New,
		StampStatus_New = New, SPS_NEW = New, Prepared = New, Original = New, NewCheckedOut = New,
		IsNewObject = New, InsertMe = New, Fresh = New, E_UNINITIALIZED = New, EObjectStatus_Modified = New,
		EE_ObjectNew = New, CREATED = New, CHECKEDOUT_NEW = New, Alive = New, AUTO_NEW = New, tnew = New,
		preInit = New, os_New = New, none = New, itemIsNew = New, itemIsCheckedout = New,
		eObjectStatusChanged = New, eNotSet = New, eCreatedLocked = New, eChanged = New,
		csNewlyCreatedOrUnchecked = New, Unstable = New, TouchedNew = New, Stable = New, SelfNewDirty = New,
		Ok = New, OS_New = New, OS_APPENDED = New, NotPersistent = New, Normal = New, None = New,
		NewObject = New, IsValid = New, INSERT_MANAGED = New, INSERT = New, EST_NEW = New,
		ESTATUS_FORCEINSERT = New, CurrentRecord = New, Create = New, Clean = New, Checkedout = New,
		CheckedOutAdded = New, Changed = New, CMO = New, Add = New, ADD = New
	}

	/// <summary>Which checked-out rows a select returns.</summary>
	public enum ECheckoutType
	{
		eCOT_Check_All = 0,
		eCOT_Check_Deleted = 1
	}

	/// <summary>How a BLOB column is opened.</summary>
	public enum BlobAccess
	{
		Read = 0,
		Write = 1,
		ReadWrite = 2
	}

	/// <summary>
	/// Plain SQL against the repository database.
	/// </summary>
	public interface IDWCoreSQL
	{
		int ExecuteNonQuery(string sql);
	}
}
