/*
 * Three outcomes a SQL debugger step can report: accept, ignore or abort.
 */
namespace Agora.ReportDesk.Common.Debugging
{
	internal enum ReportDeskSQLDebuggerReturnStates {Accept, Ignore, Abort}
}
