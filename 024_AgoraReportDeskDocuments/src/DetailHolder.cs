/*
 * Sink that document handlers clear and then fill with named details, given as text or integers.
 */
namespace Agora.ReportDesk.Documents
{
    public interface DetailHolder
    {
        void ClearDetails();
        void AddDetail(string property, string value);
        void AddDetail(string property, int value);
    }
}
