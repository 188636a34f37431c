using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// It indicates output content parse exception.
    /// </summary>
    public class OutputContentParseException : ICEParseException
    {
        #region Variable


        /// <summary>
        /// Exception information.
        /// </summary>
        private const string EXCEPTION_ID = "2001-7";


        /// <summary>
        /// Gets the message that describes the current exception.
        /// This message is shown to user.
        /// </summary>
        private static readonly string __SSRES__USER = "Can't parse the '{0}' to output content.";


        /// <summary>
        /// Gets the message that describes the current exception.
        /// This message is for system administrator to analyze.
        /// </summary>
        private static readonly string __SSRES__DETAIL = "Can't parse the '{0}' to output content.";


        #endregion Variable
        #region Constructor


        /// <summary>
        /// Initializes a new instance of the OutputContentParseException class.
        /// </summary>
        /// <param name="inner">Represents an error that occurs during application execution.</param>
        /// <param name="value">parse text.</param>
        /// <exception cref="LansaRio.Common.Util.Error.ArgumentNotNullOrEmptyException">
        /// Specified value parameter equals null or Length property equals 0.
        /// </exception>
        public OutputContentParseException(string value, System.Exception inner)
            : base(value, inner)
        {
            // This body runs only after base(value, inner), so the base already holds value when
            // null or empty text is rejected, and the caller gets ArgumentNotNullOrEmptyException
            // instead. ICEParseException takes the text first, unlike SSException. The
            // one-argument overload reaches this check with a null inner. Value is the only text
            // supplied for the {0} slot in both messages.
            ArgumentHelper.CheckNotNullOrEmpty("value", value);
        }


        /// <summary>
        /// Initializes a new instance of the OutputContentParseException class.
        /// </summary>
        /// <param name="value">parse text.</param>
        /// <exception cref="LansaRio.Common.Util.Error.ArgumentNotNullOrEmptyException">
        /// Specified value parameter equals null or Length property equals 0.
        /// </exception>
        public OutputContentParseException(string value)
            : this(value, null)
        {
        }


        #endregion Constructor
    }
}
