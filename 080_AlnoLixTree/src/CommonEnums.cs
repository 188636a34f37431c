using System;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Result types of a reporting schedule.
	/// </summary>
	[System.Flags]
	public enum EReportingScheduleResultType
	{
		Unknown = 0,

		ContentZip = 2,

		HTML = 4,

		Email = 8,

		Explorer = 16,

		External = 32,

		ServerFolder = 64,

		FTP = 128,

		/// <summary>
		/// Every bit except the sign bit is set, so All contains each flag above and any flag added
		/// later up to bit 30.
		/// </summary>
		All = 2147483647
	}

	/// <summary>
	/// Format types of a reporting schedule.
	/// </summary>
	[System.Flags]
	public enum EReportingScheduleFormatType
	{
		Unknown = 0,

		Text = 2,

		CSV = 4,

		HTML = 8,

		PDF = 16,

		WORD = 32,

		EXCEL = 64,

		RTF = 128,

		All = 2147483647
	}
}
