namespace Agora.Athena.Logging
{
    /// <summary>
    /// An Interface for Logging Entries.
    /// </summary>
    public interface AthenaLog
    {
        /// <summary>
        /// Should contain a summary of the error.
        /// </summary>
        string Description
        {
            get;
        }

        /// <summary>
        /// Should contain details of the Error that occured.
        /// </summary>
        string Message
        {
            get;
        }

        /// <summary>
        /// Should indicate the Cell\Module that the error occured in.
        /// </summary>
        string Location
        {
            get;
        }

        /// <summary>
        /// The Log Level should indicate the Severity of this log.
        /// </summary>
        LoggingLevels LogLevel
        {
            get;
        }


        /// <summary>
        /// When true, NavigateTo can move to the log's location. Callers should check this before
        /// calling it.
        /// </summary>
        bool IsNavigatable
        {
            get;
        }

        void NavigateTo();

    }
}
