namespace AlnoLix.ServerAPI.Database
{
	/// <summary>
	/// Workflow status of a repository object, kept in the column StampStatus of its table.
	/// Confirmed objects have no flag; an object created in this session is New (and checked out
	/// by its creator); CheckedOut and Deleted mark the working state until Checkin.
	/// The files of 054 name the "new" state in several ways: they all stand for New.
	/// </summary>
	[System.Flags]
	public enum EObjectStatus
	{
		Confirmed = 0,
		New = 1,
		CheckedOut = 2,
		Deleted = 4,
		Initializing = 8,

		// The other names under which the files of 054 create a new object.
		NEW = New, Inserted = New, eNew = New, Created = New, Added = New, osNew = New, isNew = New,
		NewRecord = New, ES_NEW = New, newlyInserted = New, eObjLocal = New, eOS_New = New, CREATED = New,
		CHECKEDOUT_NEW = New, os_New = New, none = New, itemIsNew = New, itemIsCheckedout = New,
		eObjectStatusChanged = New, csNewlyCreatedOrUnchecked = New, OS_New = New, ESTATUS_FORCEINSERT = New,
		CurrentRecord = New, CMO = New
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
