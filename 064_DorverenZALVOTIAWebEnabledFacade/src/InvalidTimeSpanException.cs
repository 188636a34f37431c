/*
 * Signals a time-span setting that cannot be read as three colon-separated integers.
 */
using System;
using LansaRio.Common.Util.Error;

namespace Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile
{
    public class InvalidTimeSpanException : SSException
    {
        private const String EXCEPTION_ID = "2002-5";

        private static readonly String __SSRES__USER = "The time span value : \"{0}\" is invalid. It should be in accordance with the format \"Days:Hours;Minutes\". ";

        private static readonly String __SSRES__DETAIL = "The time span value : \"{0}\"is invalid. It should be in accordance with the format \"Days:Hours;Minutes\".";


        /// <summary>
        /// ReportFileCleaner passes a null inner exception when the part count is wrong and the
        /// parse exception otherwise, with the offending text as the message argument.
        /// </summary>
        public InvalidTimeSpanException(Exception inner, String value)
            : base(inner, value)
        {
        }
    }
}
