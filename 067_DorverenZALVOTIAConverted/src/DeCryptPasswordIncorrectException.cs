/*
 * Thrown by ValidatePassword when the supplied password differs from the one stored in the file.
 * It carries no message parameters and sets HResult to its ConvertedExceptionHResults value.
 */
using LansaRio.Common.Util.Error;

namespace Dorveren.ZALVOTIA.Converted
{
    public class DeCryptPasswordIncorrectException : FileDeCryptException
    {
        private const string EXCEPTION_ID = "2004-2";

        private static readonly string __SSRES__USER =
            "The decrypt password is incorrect.";
        private static readonly string __SSRES__DETAIL =
            "The decrypt password is incorrect.";

        public DeCryptPasswordIncorrectException() :
            base(null, null)
        {
            HResult = (int)ConvertedExceptionHResults.DeCryptPasswordIncorrectException;
        }
    }
}
