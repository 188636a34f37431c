namespace AlnoLix.Tools
{
	/// <summary>
	/// Error type a repository database procedure reports in its DBErr message (error number
	/// 2000 + type).
	/// </summary>
	public enum DWCoreDatabaseExceptionType
	{
		Unknown = 0,
		UniqueConstraintReplacementExisting = 1,
		ItemNotFound = 2,
		DateFormatNotSupported = 3,
		ExtendedPropertyHistoryNotFoundException = 4
	}
}
