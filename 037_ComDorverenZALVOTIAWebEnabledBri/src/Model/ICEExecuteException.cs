using System;
using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// The exception raised when an error occurred while executing a file.
    /// </summary>
    public class ICEExecuteException : SSException
    {
        private const string EXCEPTION_ID = "2001-5";

        /// <summary>
        /// The {0} placeholder lines up with fileName, the only element of the argument array
        /// passed to the base constructor.
        /// </summary>
        private static readonly string __SSRES__USER = "The exception occured when execute the {0} file.";

        private static readonly string __SSRES__DETAIL = "The exception occured when execute the {0} file.";

        /// <summary>
        /// Initializes a new instance of the ICEExecuteException class.
        /// </summary>
        /// <param name="fileName">The file name to be executed.</param>
        public ICEExecuteException(string fileName)
            : this(fileName, null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the ICEExecuteException class with the specified arguments.
        /// </summary>
        /// <param name="fileName">The file name to be executed.</param>
        /// <param name="inner">The inner exception that caused this exception.</param>
        public ICEExecuteException(string fileName, Exception inner) : base(inner, new object[] { fileName })
        {
            // This check runs only after the base constructor has already received fileName, so a
            // null or empty name reaches the base first.
            ArgumentHelper.CheckNotNullOrEmpty("fileName", fileName);
        }
    }
}
