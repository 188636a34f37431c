using System;
using LansaRio.Common.Util.Error;

namespace Dorveren.ZALVOTIA.SharePoint.Publish
{
    /// <summary>
    /// This exception indicate exception occur when failed to create folder on SharePoint.
    /// </summary>
    public class CreateFolderException : SSException
    {
        /// <summary>
        /// The error code for this exception.
        /// </summary>
        private const string EXCEPTION_ID = "2003-4";

        /// <summary>
        /// Create an instance of CreateFolderException with specified inner exception.
        /// </summary>
        /// <param name="inner"></param>
        public CreateFolderException(Exception inner): base(inner) { }
        /// <summary>
        /// __SSRES__USER and __SSRES__DETAIL carry the same text. Unlike the other publish
        /// exceptions, this text has no {0} slot.
        /// </summary>
        private static readonly string __SSRES__USER = "Failed to create folder on the SharePoint.";
        private static readonly string __SSRES__DETAIL = "Failed to create folder on the SharePoint.";
    }
}
