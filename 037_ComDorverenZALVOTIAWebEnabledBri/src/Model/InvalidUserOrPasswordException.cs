using LansaRio.Common.Util.Error;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// Represents error when the user name or password is not correct.
    /// </summary>
    public class InvalidUserOrPasswordException : SSException
    {
        #region * Error Constants

        private const string EXCEPTION_ID = "2001-9";

        private static readonly string __SSRES__USER = "Please input correct username and password!";
        private static readonly string __SSRES__DETAIL = "Please input correct username and password!";

        #endregion

        #region * Constructors

        public InvalidUserOrPasswordException()
        {
        }
        #endregion
    }
}
