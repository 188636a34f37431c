using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// Represents the exception about execute excel.
    /// </summary>
    public class ExcelExecuteException : SSException
    {
        #region Property


        /// <summary>
        /// exception information
        /// </summary>
        private const string EXCEPTION_ID = "2001-3";


        /// <summary>
        /// Gets the message that describes the current exception.
        /// This message is shown to user.
        /// </summary>
        private static readonly string __SSRES__USER = "The exception occured when execute the {0} file.";


        /// <summary>
        /// Gets the message that describes the current exception.
        /// This message is for system administrator to analyze.
        /// </summary>
        private static readonly string __SSRES__DETAIL = "The exception occured when execute the {0} file.";


        #endregion Property
        #region Constructor


        /// <summary>
        /// Initializes a new instance of the ExcelExecuteException class.
        /// </summary>
        /// <param name="fileName">File Name</param>
        /// <exception cref="LansaRio.Common.Util.Error.ArgumentNotNullOrEmptyException">
        /// Specified fileName parameter equals null or Length property equals 0.
        /// </exception>
        public ExcelExecuteException(string fileName)
            : this(fileName, null)
        {
        }


        /// <summary>
        /// Initializes a new instance of the ExcelExecuteException class.
        /// </summary>
        /// <param name="fileName">File Name</param>
        /// <param name="inner">Represents an error that occurs during application execution.</param>
        /// <exception cref="LansaRio.Common.Util.Error.ArgumentNotNullOrEmptyException">
        /// Specified fileName parameter equals null or Length property equals 0.
        /// </exception>
        public ExcelExecuteException(string fileName, System.Exception inner)
            : base(inner, fileName)
        {
            // The base constructor has already run with fileName when this check rejects null or
            // empty text, and the caller then receives ArgumentNotNullOrEmptyException instead.
            // SSException takes the inner exception first and the text second, the reverse of the
            // ICEParseException subclasses, so swapping them here would not match. The
            // one-argument overload also passes through this check, with a null inner.
            ArgumentHelper.CheckNotNullOrEmpty("fileName", fileName);
        }


        #endregion Constructor
    }
}
