namespace Dorveren.Reporting.DataProvider.Bridge
{
    /// <summary>
    /// Receives the provider's messages (errors, warnings, information) from a bridge.
    /// </summary>
    public interface IMessageCallback
    {
        enum MessageLevel
        {
            Error,
            Warning,
            Information
        }

        void EmitMessage(MessageLevel level, string message);
    }
}
