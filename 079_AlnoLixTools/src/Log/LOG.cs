/*
 * Static logging facade over LogRouter.Singleton. Every public write reduces to one of three
 * private Write methods, which do nothing unless a router exists and has a filter defined, so
 * calls made before that are dropped. Critical, Error and Warning writes use fixed LogDWCore IDs,
 * while Info and Debug take the caller's ID. Message parts are combined by CreateText. The Timed
 * methods only build a LogTiming object and write nothing here.
 */
using System;
using System.Linq;
using System.Text;

using AlnoLix.LogAPI;

namespace AlnoLix.Tools.Log
{
	/// <summary>
	/// log class for simple logging functionality
	/// </summary>
	public class LOG
	{
		private LOG() {}

		/// <summary>
		/// Flushes the pending log entries
		/// </summary>
		public static void Flush()
		{
			LogRouter LogRouter = LogRouter.Singleton;
			// Flushing is skipped when no router is available.
			if( LogRouter != null )
				LogRouter.Flush();
		}

		#region Write Operation for Critical

		/// <summary>
		/// Writes the Critical log information
		/// </summary>
		/// <param name="Text"></param>
		public static void WriteCriticalError(params string[] Text)
		{
			Write( null, LogDWCore.CriticalError, LogLevelType.Critical, Text );
		}
		/// <summary>
		/// The Username overloads take a plain array, not params. A call made only of strings, such
		/// as ("user","text"), therefore binds to the params overload above, and "user" becomes
		/// message text.
		/// </summary>
		public static void WriteCriticalError(string Username, string[] Text)
		{
			Write( Username, LogDWCore.CriticalError, LogLevelType.Critical, Text );
		}
		public static void WriteCriticalError( Exception exception, params string[] Text)
		{
			// Passes the exception to the Write overload that logs the text first and then the
			// exception itself.
			Write( null, LogDWCore.CriticalError, LogLevelType.Critical, exception, Text );
		}
		public static void WriteCriticalError( string Username, Exception exception, params string[] Text)
		{
			Write( Username, LogDWCore.CriticalError, LogLevelType.Critical, exception, Text );
		}
		#endregion

		#region Write Operation for Error
		public static void WriteError(params string[] Text)
		{
			Write( null, LogDWCore.Error, LogLevelType.Error, Text );
		}
		public static void WriteError(string Username, string[] Text)
		{
			Write( Username, LogDWCore.Error, LogLevelType.Error, Text );
		}
		public static void WriteError(Exception exception, params string[] Text)
		{
			Write( null, LogDWCore.Error, LogLevelType.Error, exception, Text );
		}
		public static void WriteError(string Username, Exception exception, params string[] Text)
		{
			Write( Username, LogDWCore.Error, LogLevelType.Error, exception, Text );
		}
		#endregion

		#region Write Operation for Warning
		public static void WriteWarning(params string[] Text)
		{
			Write( null, LogDWCore.Warning, LogLevelType.Warning, Text );
		}
		public static void WriteWarning(string Username, string[] Text)
		{
			Write( Username, LogDWCore.Warning, LogLevelType.Warning, Text );
		}
		public static LogTiming WriteWarningTimed(params string[] Text)
		{
			// Returns a LogTiming that carries only the text and the level; no ID is set and this
			// method writes nothing.
			LogTiming LogTiming = new LogTiming();
			LogTiming.Text = Text;
			LogTiming.LogLevelType = LogLevelType.Warning;

			return LogTiming;
		}
		#endregion

		#region Write Operation for Info (LogID)
		public static void WriteInfo(LogDWCore eLogID, params string[] Text)
		{
			Write( null, eLogID, LogLevelType.Info, Text );
		}
		public static void WriteInfo(string Username, LogDWCore eLogID, params string[] Text)
		{
			Write( Username, eLogID, LogLevelType.Info, Text );
		}
		/// <summary>
		/// Info and Debug accept either a LogDWCore value or a raw int ID, and both reach the
		/// router as an int.
		/// </summary>
		public static void WriteInfo(int ID, params string[] Text)
		{
			Write( null, ID, LogLevelType.Info, Text );
		}
		public static void WriteInfo(string Username, int ID, params string[] Text)
		{
			Write( Username, ID, LogLevelType.Info, Text );
		}
		public static LogTiming WriteInfoTimed(int ID, params string[] Text)
		{
			LogTiming LogTiming = new LogTiming();
			LogTiming.ID = ID;
			LogTiming.Text = Text;
			LogTiming.LogLevelType = LogLevelType.Info;

			return LogTiming;
		}
	
		#endregion

		#region Write Operation for Debug (LogID)

		public static void WriteDebug(LogDWCore eLogID, params string[] Text)
		{
			Write( null, eLogID, LogLevelType.Debug, Text );
		}
		public static void WriteDebug(string Username, LogDWCore eLogID, params string[] Text)
		{
			Write( Username, eLogID, LogLevelType.Debug, Text );
		}
		public static void WriteDebug(int ID, params string[] Text)
		{
			Write( null, ID, LogLevelType.Debug, Text );
		}
		public static void WriteDebug(string Username, int ID, params string[] Text)
		{
			Write( Username, ID, LogLevelType.Debug, Text );
		}
		public static LogTiming WriteDebugTimed(int ID, params string[] Text)
		{
			LogTiming LogTiming = new LogTiming();
			LogTiming.ID = ID;
			LogTiming.Text = Text;
			LogTiming.LogLevelType = LogLevelType.Debug;

			return LogTiming;
		}
		#endregion

		/// <summary>
		/// Indicates whether a log router with a defined filter is available
		/// </summary>
		public static bool FilterDefined
		{
			get 
			{
				LogRouter LogRouter = LogRouter.Singleton;
				// This is the same test that gates every write below.
				if ( LogRouter != null && LogRouter.FilterDefined )
					return true;
				return false;
			}
		}

		/// <summary>
		/// Core write operation. for write additional information in message
		/// </summary>
		/// <param name="Username">Username</param>
		/// <param name="ID">LogID</param>
		/// <param name="LevelType">Loglevel</param>
		/// <param name="Text">Message</param>
		private static void Write( string Username, int ID, LogLevelType LevelType, params string[] Text )
		{
			LogRouter LogRouter = LogRouter.Singleton;
			// Unlike the LogDWCore overload, this one has no fallback around CreateText and relies
			// on CreateText's own catch.
			if ( LogRouter != null && LogRouter.FilterDefined )
			{
				LogRouter.Write( Username, ID, LevelType, CreateText( Text ) );
			}
		}

        private static void Write(string Username, LogDWCore eLogID, LogLevelType LevelType, Exception exception, params string[] Text)
        {
            LogRouter LogRouter = LogRouter.Singleton;
            if (LogRouter != null && LogRouter.FilterDefined)
            {

                // The text is logged at the same level before the exception, but only when there
                // is at least one part.
                if (Text.Length > 0)
                {
                    Write(Username, eLogID, LevelType, Text);
                }

                // Only Critical and Error send the exception to the router; any other level logs
                // just the text.
                switch (LevelType)
                {
                    case LogLevelType.Critical:
                        LogRouter.WriteCritical(Username, (int)eLogID, exception);
                        break;
                    case LogLevelType.Error:
                        LogRouter.Write(Username, (int)eLogID, exception);
                        break;
                }
            }
        }
        /// <summary>
		/// Core write operation. for writing on base the enum LogDWCore
		/// </summary>
		/// <param name="Username">Username</param>
		/// <param name="eLogID">Log ID</param>
		/// <param name="LevelType">Loglevel</param>
		/// <param name="Text">Message</param>
		private static void Write( string Username, LogDWCore eLogID, LogLevelType LevelType, params string[] Text )
		{
			LogRouter LogRouter = LogRouter.Singleton;
			if ( LogRouter != null && LogRouter.FilterDefined )
			{
				string Message = string.Empty;
				try
				{
					Message = CreateText( Text );
				}
				catch( Exception )
				{
					// Fallback that joins the parts with ';' if CreateText throws.
					System.Text.StringBuilder sb = new System.Text.StringBuilder();
					for( int I = 0; I < Text.Length; I++ )
					{
						if ( sb.Length > 0 )
							sb.Append( ";" );

						sb.Append( Text[I] );
					}
					Message = sb.ToString();
				}

				// The enum reaches the router as its int value.
				LogRouter.Write( Username, ((int)eLogID), LevelType, Message );
			}
		}

		private static string CreateText( params string[] Text )
		{
			string Message = string.Empty;
			try
			{
				// An empty array yields an empty message.
				if (Text.Length > 0)
				{
					// A first part containing "{0}" is used as a format string with the remaining
					// parts as arguments, e.g. ("Loading {0} failed", "x") gives "Loading x
					// failed". Otherwise the parts are joined with ';', e.g. ("a","b") gives
					// "a;b".
					if (Text[0].IndexOf("{0}") >= 0)
					{
						string[] Args = new string[Text.Length - 1];

						for (int I = 1; I < Text.Length; I++)
						{
							Args[I - 1] = Text[I];
						}

						Message = string.Format(Text[0], Args);
					}
					else
					{
						System.Text.StringBuilder sb = new System.Text.StringBuilder();
						for (int I = 0; I < Text.Length; I++)
						{
							if (sb.Length > 0)
								sb.Append(";");

							sb.Append(Text[I]);
						}
						Message = sb.ToString();
					}
				}
			}
			catch (Exception)
			{
				// Any exception falls back to joining the parts. Examples are a FormatException
				// from ("{0} of {1}", "a"), which gives "{0} of {1};a", or a null first part; null
				// parts add nothing.
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				for (int I = 0; I < Text.Length; I++)
				{
					if (sb.Length > 0)
						sb.Append(";");

					sb.Append(Text[I]);
				}
				Message = sb.ToString();
			}

			return Message;
		}
	}
}
