/*
 * Common base of the decryption errors. Its constructor is protected, so it is only created
 * through subclasses, which hand an inner exception and message parameters to SSException.
 */
using LansaRio.Common.Util.Error;
using System;

namespace Dorveren.ZALVOTIA.Converted
{
    public class FileDeCryptException : SSException
    {
        private const string EXCEPTION_ID = "2004-4";

        private static readonly string __SSRES__USER =
            "Can't decrypt the file.";
        private static readonly string __SSRES__DETAIL =
            "Can't decrypt the file.";
        protected FileDeCryptException(Exception inner, string[] param)
            : base(inner, param)
        {
        }
    }
}
