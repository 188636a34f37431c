/*
 * Defines the SSException subtype that ExecuteConditionsBuilder throws when the selected drill
 * path index is negative or not below the number of drill paths. It takes no constructor
 * arguments.
 */
using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// Represents index-out-of-range error when retrieving utilized drill reference by index.
    /// </summary>
    public class DrillPathIndexOutOfRangeException : SSException
    {
        #region * Error Constants

        private const string EXCEPTION_ID = "2001-8";

        private static readonly string __SSRES__USER = "The index of chosen drill path is out of range.";
        private static readonly string __SSRES__DETAIL = "The index of chosen drill path is out of range.";
        
        #endregion

        #region * Constructors

        public DrillPathIndexOutOfRangeException()
        {
        }
        #endregion
    }
}
