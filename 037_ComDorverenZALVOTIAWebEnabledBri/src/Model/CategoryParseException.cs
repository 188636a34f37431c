using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// It indicates Category parse exception.
    /// </summary>
    public class CategoryParseException : ICEParseException
    {
        #region Variable


        /// <summary>
        /// Exception information.
        /// </summary>
        private const string EXCEPTION_ID = "2001-2";


        /// <summary>
        /// Gets the message that describes the current exception.
        /// This message is shown to user.
        /// </summary>
        private static readonly string __SSRES__USER = "Can't parse the '{0}' to categorys.";


        /// <summary>
        /// Gets the message that describes the current exception.
        /// This message is for system administrator to analyze.
        /// </summary>
        private static readonly string __SSRES__DETAIL = "Can't parse the '{0}' to categorys.";


        #endregion Variable
        #region Constructor


        /// <summary>
        /// Initializes a new instance of the CategoryParseException class.
        /// </summary>
        /// <param name="inner">Represents an error that occurs during application execution.</param>
        /// <param name="value">parse text.</param>
        /// <exception cref="LansaRio.Common.Util.Error.ArgumentNotNullOrEmptyException">
        /// Specified value parameter equals null or Length property equals 0.
        /// </exception>
        public CategoryParseException(string value, System.Exception inner)
            : base(value, inner)
        {
            // C# runs the base constructor before this body, so the base has already received
            // value by the time null or empty text is rejected here. The caller then gets
            // ArgumentNotNullOrEmptyException instead of this exception. The one-argument overload
            // forwards with a null inner, so both constructors pass through this check. Value is
            // the only text handed on for the single {0} slot in the messages above.
            ArgumentHelper.CheckNotNullOrEmpty("value", value);
        }


        /// <summary>
        /// Initializes a new instance of the CategoryParseException class.
        /// </summary>
        /// <param name="value">parse text.</param>
        /// <exception cref="LansaRio.Common.Util.Error.ArgumentNotNullOrEmptyException">
        /// Specified value parameter equals null or Length property equals 0.
        /// </exception>
        public CategoryParseException(string value)
            : this(value, null)
        {
        }


        #endregion Constructor
    }
}
