using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Torvodex.Reporting.Common
{
	/// <summary>What an application hands its panes and forms: its info, messages, window and session events.</summary>
	public interface IApplicationContext
	{
		IApplicationInfo ApplicationInfo { get; }
		IApplicationMessages Messages { get; }
		IWin32Window MainWindow { get; }
		/// <summary>The licence the user runs the application under (viewer or designer).</summary>
		LicenseMode License { get; }
		IApplicationHelp ApplicationHelp { get; }
		ApplicationLog ApplicationLog { get; }
		IFormulaParser FormulaParser { get; }
		event EventHandler<LoggedInOutEventArgs> LoggedIn;
		event EventHandler<LoggingInOutEventArgs> LoggingOut;
	}

	/// <summary>Turns formulas into the captions the user reads.</summary>
	public interface IFormulaParser
	{
		string ToCaption(string formula, IContextObject context);
	}

	/// <summary>A connection that has logged in or out.</summary>
	public class LoggedInOutEventArgs : EventArgs
	{
		public LoggedInOutEventArgs(IApplicationConnection connection)
		{
			Connection = connection;
		}

		public IApplicationConnection Connection { get; private set; }
	}

	/// <summary>A connection about to log in or out; a handler may cancel.</summary>
	public class LoggingInOutEventArgs : CancelEventArgs
	{
		public LoggingInOutEventArgs(IApplicationConnection connection)
		{
			Connection = connection;
		}

		public IApplicationConnection Connection { get; private set; }
	}
}

namespace Torvodex.Reporting.Common.Constants
{
	/// <summary>Clipboard and drag-and-drop formats of the reporting panes.</summary>
	public static class CustomDataFormats
	{
		public const string PaneDaDDataFormat = "Torvodex.Reporting.PaneDaD";
		public const string ReportObject = "Torvodex.Reporting.ReportObject";
		public const string ReportObjectMember = "Torvodex.Reporting.ReportObjectMember";

		/// <summary>The values as one drop text: each escaped, joined by ';'.</summary>
		public static string Encode(params string[] values)
		{
			return string.Join(";", Array.ConvertAll(values, v => Uri.EscapeDataString(v ?? string.Empty)));
		}
	}
}
