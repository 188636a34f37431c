/*
 * Reports text that can't be decoded. FileDeCrypt throws it when a line's length isn't a multiple
 * of four, and GetCharactor throws it when a group isn't hex, which FileDeCrypt turns into "?".
 */
using LansaRio.Common.Util.Error;
using System;

namespace Dorveren.ZALVOTIA.Converted
{
    public class TextDeCryptException : FileDeCryptException
    {
        private const string EXCEPTION_ID = "2004-1";

        private static readonly string __SSRES__USER =
            "The format is incorrent, can't decrypt \"{0}\"";
        private static readonly string __SSRES__DETAIL =
            "The format is incorrent, can't decrypt \"{0}\"";

        public TextDeCryptException(Exception inner, string buffer) :
            base(inner, new string[] { buffer })
        {
            HResult = (int)ConvertedExceptionHResults.TextDeCryptException;
        }

        /// <summary>
        /// Chains to the main constructor, so HResult is set here as well.
        /// </summary>
        public TextDeCryptException(string buffer)
            : this(null, buffer)
        {
        }
    }
}
