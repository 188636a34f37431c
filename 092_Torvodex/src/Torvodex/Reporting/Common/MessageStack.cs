/*
 * Message stack that also writes each added message to the application log while LogMessages is
 * true, which it is from construction. DWCoreException instances are kept on the stack but not
 * logged here. Message levels map to log levels, and any other level is logged as LogLevel.None.
 */
using System;
using Torvodex.Reporting.Common;
using AlnoLix.Tools;
using MessageLevel = Torvodex.Common.Tools.MessageLevel;

namespace Torvodex.Reporting.Common
{
	internal class MessageStack : Torvodex.Common.Tools.MessageStack, IMessageStack
	{
		private readonly ObjectModelRoot root;

		public MessageStack ( ObjectModelRoot _root )
		{
			root = _root;
			LogMessages = true;
		}

		public bool LogMessages { get; set; }

		public override void Add ( Exception e )
		{
			if ( LogMessages && !( e is DWCoreException ) ) {
				root.ApplicationLog.Write ( LogId.ApplicationMessage, e );
			}
			// The base stack receives the exception whether or not it was logged.
			base.Add ( e );
		}

		public void Flush ()
		{
			root.ApplicationLog.Flush ();
		}

		protected override void AddInternal ( Torvodex.Common.Tools.MessageStack.Message message )
		{
			if ( LogMessages ) {
				LogLevel level = LogLevel.None;
				switch ( message.Level ) {
					case MessageLevel.Error:
						level = LogLevel.Error;
						break;
					case MessageLevel.Warning:
						level = LogLevel.Warning;
						break;
					case MessageLevel.Information:
						level = LogLevel.Information;
						break;
				}
				root.ApplicationLog.Write ( level, LogId.ApplicationMessage, message.Text );
			}
			base.AddInternal ( message );
		}

	}
}
