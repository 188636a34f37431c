using System;
using System.Diagnostics;

namespace Agora.ReportDesk.Common.Logging
{
	/// <summary>
	/// The Report Desk's log: each entry (where, what and, for errors, the details) goes to the
	/// trace listeners.
	/// </summary>
	public sealed class ReportDeskLogger
	{
		public void add(string title, string message)
		{
			add(LogType.Message, title, message, "");
		}

		public void add(string title, string message, string details)
		{
			add(LogType.Error, title, message, details);
		}

		private void add(LogType type, string title, string message, string details)
		{
			Trace.WriteLine(DateTime.Now.ToString("s") + " " + type + " " + title + ": " + message + (details == "" ? "" : Environment.NewLine + details), ReportDeskCommon.ReportDeskTitle);
		}
	}
}
