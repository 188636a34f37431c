using System;
using System.Diagnostics;
using Torvodex.Common.Controls;

namespace Torvodex.Reporting.Common
{
	/// <summary>The licence a user runs the client under.</summary>
	public enum LicenseMode
	{
		None,
		Viewer,
		Designer,
		WebDesigner
	}

	/// <summary>Topics of the application help that forms open.</summary>
	public enum HelpIDs
	{
		None,
		ObjectHistory,
		ProjectStringResourceTable,
		PageReportSelection,
		ReportWizardSelectTemplate,
		WCODMSWWdContentPackageRepositoryGraphics
	}

	/// <summary>The application help.</summary>
	public interface IApplicationHelp
	{
		void Open(HelpIDs topic);
	}

	/// <summary>The buttons a question box offers.</summary>
	public enum QuestionButtons
	{
		YesNo,
		YesNoCancel,
		OKCancel
	}

	/// <summary>
	/// The message boxes of the application, with the stack of exceptions shown behind a message.
	/// </summary>
	public interface IApplicationMessages : IMessages
	{
		/// <summary>Exceptions and texts collected for the next message.</summary>
		IMessageStack Stack { get; }

		/// <summary>Whether messages are shown to a user at all (false in unattended runs).</summary>
		bool ShowMessages { get; }

		/// <summary>Shows what the stack holds and empties it.</summary>
		void ShowStack();

		QuestionResult Question(QuestionButtons buttons, string format, params object[] args);
	}

	/// <summary>What the application log times.</summary>
	public enum TimeId
	{
		AliasesConnect,
		FrontEndSpreadsheetReportLoad
	}

	public static class ApplicationLogTiming
	{
		/// <summary>
		/// Times the work until the returned object is disposed and writes the elapsed time to the
		/// log as a debug entry.
		/// </summary>
		public static IDisposable Time(this ApplicationLog log, TimeId id, string text)
		{
			return new Timing(log, id, text);
		}

		public static IDisposable Time(this ApplicationLog log, TimeId id, string format, params object[] args)
		{
			return new Timing(log, id, string.Format(format, args));
		}

		private sealed class Timing : IDisposable
		{
			private readonly ApplicationLog log;
			private readonly TimeId id;
			private readonly string text;
			private readonly Stopwatch watch = Stopwatch.StartNew();

			public Timing(ApplicationLog log, TimeId id, string text)
			{
				this.log = log;
				this.id = id;
				this.text = text;
			}

			public void Dispose()
			{
				watch.Stop();
				log.Write(LogLevel.Debug, LogId.ApplicationMessage, string.Format("{0} {1}: {2} ms", id, text, watch.ElapsedMilliseconds));
			}
		}
	}
}
