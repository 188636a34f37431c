/*
 * Categories a log entry can carry: message, error, security or programming.
 */
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Common.Logging
{
	public enum LogType{Message,Error,Security,Programming}

}
