/*
 * Defines the SSException subtype that ExecuteConditionsBuilder logs and throws when no profile is
 * both selected and enabled. It carries a fixed id and messages.
 */
using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// Represents error when no sheet is chosen for output.
    /// </summary>
    public class NoSheetChosenException : SSException
    {
        #region * Error Constants

        private const string EXCEPTION_ID = "2001-6";

        private static readonly string __SSRES__USER = "Must choose at least one sheet.";
        private static readonly string __SSRES__DETAIL = "Must choose at least one sheet.";

        #endregion

        #region * Constructors

        public NoSheetChosenException()
        {
        }
        #endregion
    }
}
