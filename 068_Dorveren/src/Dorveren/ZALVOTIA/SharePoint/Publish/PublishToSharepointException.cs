using System;
using LansaRio.Common.Util.Error;

namespace Dorveren.ZALVOTIA.SharePoint.Publish
{
    /// <summary>
    /// This exception indicate that some exception occur during publishing file to SharePoint.
    /// </summary>
    public class PublishToSharepointException : SSException
    {
        /// <summary>
        /// The error code for this exception
        /// </summary>
        private const string EXCEPTION_ID = "2003-2";

        /// <summary>
        /// Create an instance of PublishToSharepointException with specified inner exception.
        /// </summary>
        /// <param name="inner"></param>
        public PublishToSharepointException(Exception inner)
            : base(inner, "")
        {
            // The base call gets an empty description, so with this constructor the inner
            // exception is the only detail carried.
            ArgumentHelper.CheckNotNull("inner", inner);
        }

        /// <summary>
        /// Create an instance of PublishToSharepointException with specified error message.
        /// </summary>
        /// <param name="description">The error message of this exception.</param>
        public PublishToSharepointException(string description)
            : base(null, description)
        {
            // The base call gets null for the inner exception. The description is the only detail
            // carried.
            ArgumentHelper.CheckNotNull("description", description);
        }
        /// <summary>
        /// Both texts keep one {0} slot. PublishInMajorVersionToSharepointException keeps the same
        /// layout.
        /// </summary>
        private static readonly string __SSRES__USER = "Can not publish the given file to specified SharePoint URL. {0}";
        private static readonly string __SSRES__DETAIL = "Can not publish the given file to specified SharePoint URL. {0}";
    }
}
