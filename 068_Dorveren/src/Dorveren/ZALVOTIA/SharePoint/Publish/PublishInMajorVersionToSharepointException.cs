using System;
using LansaRio.Common.Util.Error;

namespace Dorveren.ZALVOTIA.SharePoint.Publish
{
    /// <summary>
    /// This exception indicate that fail to publish the file to specified SharePoint URL on major version.
    /// </summary>
    public class PublishInMajorVersionToSharepointException : PublishToSharepointException
    {
        /// <summary>
        /// The error code for this exception
        /// </summary>
        private const string EXCEPTION_ID = "2003-3";
        /// <summary>
        /// Create an instance of PublishInMajorVersionToSharepointException with specified inner exception.
        /// </summary>
        /// <param name="inner"></param>
        public PublishInMajorVersionToSharepointException(Exception inner)
            : base(inner)
        {
        }
        /// <summary>
        /// Create an instance of PublishInMajorVersionToSharepointException with an empty error message.
        /// </summary>
        public PublishInMajorVersionToSharepointException()
            : base("")
        {
        }
        /// <summary>
        /// The parameterless constructor passes "" rather than null because the base constructor
        /// checks the description with CheckNotNull. The text keeps the base class's single {0}
        /// slot.
        /// </summary>
        private static readonly string __SSRES__USER = "Can not publish the given file to specified SharePoint URL as major version. {0}";
        private static readonly string __SSRES__DETAIL = "Can not publish the given file to specified SharePoint URL as major version. {0}";
    }
}
