using System;
using System.Diagnostics;
using System.Globalization;
using System.Text;
using System.Xml.Serialization;

namespace AlnoLix.LogAPI
{
	/// <summary>
	/// Severity of a log entry, from the most to the least severe. The LogLevel* names are the
	/// same levels under the names the timing log uses.
	/// </summary>
	public enum LogLevelType
	{
		Critical = 0,
		Error = 1,
		Warning = 2,
		Info = 3,
		Debug = 4,
		LogLevelCritical = Critical,
		LogLevelError = Error,
		LogLevelWarning = Warning,
		LogLevelInfo = Info,
		LogLevelDebug = Debug
	}

	/// <summary>
	/// Kind of sink a filter sends entries to.
	/// </summary>
	public enum LogType
	{
		System,
		FileProtocol,
		Hosting
	}

	/// <summary>
	/// Log IDs of the core library.
	/// </summary>
	public enum LogDWCore
	{
		CriticalError = 1,
		Error = 2,
		Warning = 3,
		COMTREE = 4
	}

	public interface ILogObject
	{
		int ID { get; }
		LogLevelType LogLevelType { get; }
		string ToString();
	}

	public interface ILogSink
	{
		void Write(ILogObject logObject);
		void Write(ILogObject[] arrlogObject);
		void Write(byte[] arrlogObjectStream);
		LogType LogType { get; }
	}

	/// <summary>
	/// One log entry. It travels by value to the log service, singly (binary) or in batches (XML).
	/// </summary>
	[Serializable]
	public class LogObject : ILogObject
	{
		public LogObject()
		{
		}

		public LogObject(string machineName, string userName, int id, bool isException, LogLevelType logLevelType, string text)
		{
			Time = DateTime.Now;
			MachineName = machineName;
			UserName = userName;
			ID = id;
			IsException = isException;
			LogLevelType = logLevelType;
			Text = text;
			ProcessId = Process.GetCurrentProcess().Id;
		}

		public DateTime Time { get; set; }
		public string MachineName { get; set; }
		public string UserName { get; set; }
		public int ProcessId { get; set; }
		public int ID { get; set; }
		public bool IsException { get; set; }
		public LogLevelType LogLevelType { get; set; }
		public string Text { get; set; }

		/// <summary>
		/// One line of the text protocol, ended by a line break.
		/// </summary>
		public override string ToString()
		{
			return string.Format(CultureInfo.InvariantCulture, "{0:yyyy-MM-dd HH:mm:ss.fff}\t{1}\t{2}\t{3}\t{4}\t{5}\t{6}{7}",
				Time, LevelName(LogLevelType), ID, MachineName, UserName, ProcessId, Text, Environment.NewLine);
		}

		private static string LevelName(LogLevelType level)
		{
			switch (level)
			{
				case LogLevelType.Critical: return "Critical";
				case LogLevelType.Error: return "Error";
				case LogLevelType.Warning: return "Warning";
				case LogLevelType.Info: return "Info";
				default: return "Debug";
			}
		}
	}

	/// <summary>
	/// Writes entries to the system event log under the configured source.
	/// </summary>
	public class SystemLogSink : ILogSink
	{
		private readonly string _source;

		public SystemLogSink(string source)
		{
			_source = source;
		}

		public void Write(ILogObject logObject)
		{
			try
			{
				EventLogEntryType type = logObject.LogLevelType <= LogLevelType.Error ? EventLogEntryType.Error
					: logObject.LogLevelType == LogLevelType.Warning ? EventLogEntryType.Warning : EventLogEntryType.Information;
				EventLog.WriteEntry(_source, logObject.ToString(), type, logObject.ID & 0xFFFF);
			}
			catch (Exception)
			{
				// Logging never fails the caller.
			}
		}

		public void Write(ILogObject[] arrlogObject)
		{
			foreach (ILogObject logObject in arrlogObject)
				Write(logObject);
		}

		public void Write(byte[] arrlogObjectStream)
		{
		}

		public LogType LogType
		{
			get { return LogType.System; }
		}
	}
}

// Named by a using directive of EnterpriseConfiguration; nothing of it is used.
namespace AlnoLix.LogAPI.Core.LogClientServiceClient
{
}
