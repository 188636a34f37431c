namespace Agora.Athena.Logging
{
    /// <summary>
    /// Enumeration of Log Levels.
    /// </summary>
    public enum LoggingLevels
    {
        /// <summary>
        /// Used to log Warnings. Significant, but not sever issues.
        /// </summary>
        Warning,

        /// <summary>
        /// Used to note information of significance in the logging Engine.
        /// </summary>
        Information,

        /// <summary>
        /// Used to log significant errors in the Calculation Logging Engine.
        /// </summary>
        Error

    }
}
