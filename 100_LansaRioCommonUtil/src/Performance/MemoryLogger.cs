using System;
using LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util.Performance
{
	/// <summary>
	/// A simple class allowing memory consumption to be logged for each task.
	/// </summary>
	public class MemoryLogger
	{
		private static ISSLog log = new SSLog(typeof(MemoryLogger));

		private MemoryLogger() {}

		/// <summary>
		/// Log memory consumption at the current moment with no message.
		/// </summary>
		public static void logMemory() 
		{
			logMemory(null, log);
		}

		/// <summary>
		/// Log memory consumption with a specific log.
		/// </summary>
		public static void logMemory(ISSLog log) 
		{
			logMemory(null, log);
		}

		/// <summary>
		/// Log memory consumption with a message.
		/// </summary>
		public static void logMemory(string message) 
		{
			logMemory(message, log);
		}

		/// <summary>
		/// Log memory consumption with a message and specific log.
		/// </summary>
		public static void logMemory(string message, ISSLog log) 
		{
			if (log.IsDebugEnabled)
			{
				long consumption = GC.GetTotalMemory(false);
				log.Debug("-[ {0} ]- {1}", consumption, (message == null) ? "" : message);
			}
		}

		public static bool isEnabled(ISSLog otherLog)
		{
			return (otherLog == null) ? log.IsDebugEnabled : otherLog.IsDebugEnabled;
		}
	}
}
