/*
 * Thrown by ValidatePassword when the decoded password line has no tab after a non-empty prefix.
 * The file name is its one message parameter, and the argument check on it runs only after the
 * base constructor has received it.
 */
using LansaRio.Common.Util.Error;

namespace Dorveren.ZALVOTIA.Converted
{
    public class CorruptFileException : FileDeCryptException
    {
        private const string EXCEPTION_ID = "2004-3";

        private static readonly string __SSRES__USER =
            "The file is corrupt. Can't find \"tab\" from file \"{0}\".";
        private static readonly string __SSRES__DETAIL =
            "The file is corrupt. Can't find \"tab\" from file \"{0}\".";

        public CorruptFileException(string fileName) :
            base(null, new string[] { fileName })
        {
            ArgumentHelper.CheckNotNullOrEmpty("fileName", fileName);
        }
    }
}
