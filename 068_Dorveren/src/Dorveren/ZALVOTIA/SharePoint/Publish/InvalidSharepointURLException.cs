using LansaRio.Common.Util.Error;

namespace Dorveren.ZALVOTIA.SharePoint.Publish
{
    /// <summary>
    /// This exception indicate that the specified SharePoint URL is invalid.
    /// </summary>
    public class InvalidSharepointURLException : SSException
    {
        /// <summary>
        /// The error code for this exception
        /// </summary>
        private const string EXCEPTION_ID = "2003-1";
        /// <summary>
        /// Create an instance of InvalidSharepointURLException.
        /// </summary>
        public InvalidSharepointURLException()
        {
        }
        /// <summary>
        /// PublishHelper logs the offending URL before every throw of this exception, so the text
        /// itself carries no URL.
        /// </summary>
        private static readonly string __SSRES__USER = "The specified SharePoint URL is invalid.";
        private static readonly string __SSRES__DETAIL = "The specified SharePoint URL is invalid.";
    }
}
