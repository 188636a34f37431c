using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// Represents the exception about parse.
    /// </summary>
    public class ExcelParseException : SSException
    {
        #region Property


        /// <summary>
        /// exception information
        /// </summary>
        private const string EXCEPTION_ID = "2001-4";


        /// <summary>
        /// Gets the message that describes the current exception.
        /// This message is shown to user.
        /// </summary>
        private static readonly string __SSRES__USER = "The exception occured when parse the {0} file.";


        /// <summary>
        /// Gets the message that describes the current exception.
        /// This message is for system administrator to analyze.
        /// </summary>
        private static readonly string __SSRES__DETAIL = "The exception occured when parse the {0} file.";


        #endregion Property
        #region Constructor


        /// <summary>
        /// Initializes a new instance of the ExcelParseException class.
        /// </summary>
        /// <param name="fileName">File Name</param>
        /// <exception cref="LansaRio.Common.Util.Error.ArgumentNotNullOrEmptyException">
        /// Specified fileName parameter equals null or Length property equals 0.
        /// </exception>
        public ExcelParseException(string fileName)
            : this(fileName, null)
        {
        }


        /// <summary>
        /// Initializes a new instance of the ExcelParseException class.
        /// </summary>
        /// <param name="fileName">File Name</param>
        /// <param name="inner">Represents an error that occurs during application execution.</param>
        /// <exception cref="LansaRio.Common.Util.Error.ArgumentNotNullOrEmptyException">
        /// Specified fileName parameter equals null or Length property equals 0.
        /// </exception>
        public ExcelParseException(string fileName, System.Exception inner)
            : base(inner, fileName)
        {
            // C# calls base(inner, fileName) before this body runs, so the check comes after the
            // base has received the name. Null or empty fileName ends in
            // ArgumentNotNullOrEmptyException rather than this exception. Keep the argument order
            // for SSException, inner first and text second. The one-argument overload forwards a
            // null inner, so it is validated here as well.
            ArgumentHelper.CheckNotNullOrEmpty("fileName", fileName);
        }


        #endregion Constructor
    }
}
