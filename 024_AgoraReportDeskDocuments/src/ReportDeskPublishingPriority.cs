/*
 * Three publishing priority levels, numbered from 0 for low through 2 for high.
 */
namespace Agora.ReportDesk.Documents
{
    public enum ReportDeskPublishingPriority : int 
    {
        Low=0,
        Middle=1,
        High=2
    };
}
