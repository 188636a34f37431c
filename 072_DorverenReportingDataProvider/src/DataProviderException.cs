/*
 * Exception subclass carrying a message and, optionally, the exception that caused it.
 */
namespace Dorveren.Reporting.DataProvider
{
    public class DataProviderException : System.Exception
    {

        public DataProviderException(string message) : base(message)
        {

        }

        /// <summary>
        /// Passes inner to the base, keeping the original cause and its stack trace.
        /// </summary>
        public DataProviderException(string message, System.Exception inner)
            : base(message, inner)
        {

        }
    }
}
