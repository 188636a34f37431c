/*
 * Status codes for an alert event, from pending through success, failure and timeout.
 */
namespace Agora.ReportDesk.Documents.Alert
{
    public enum EventStatus: int
    {
        Pending=0,
        OK=1,
        Waiting=2,
        Executing=3,
        Failed=4,
        DependencyFailed=5,
        TimedOut=6    };
}
