namespace AlnoLix.ServerAPI.Database
{
	/// <summary>
	/// Workflow status of a repository object, kept in the column StampStatus of its table.
	/// Confirmed objects have no flag; an object created in this session is New (and checked out
	/// by its creator); CheckedOut and Deleted mark the working state until Checkin.
	/// </summary>
	[System.Flags]
	public enum EObjectStatus
	{
		Confirmed = 0,
		New = 1,
		CheckedOut = 2,
		Deleted = 4,
		Initializing = 8,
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
