/*
 * Signals a start-job hour that is not an integer or lies outside 0 to 23. ReportFileCleaner
 * throws it from its constructor, and only the parameterless constructor is available.
 */
using System;
using LansaRio.Common.Util.Error;

namespace Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile
{
    public class InvalidStartJobTimeException : SSException
    {
        private const String EXCEPTION_ID = "2002-4";

        private static readonly String __SSRES__USER = "The start job time is invalid. It should be between exclusive 0 and 24. Please modify the web.config file.";

        private static readonly String __SSRES__DETAIL = "The start job time is invalid. It should be between exclusive 0 and 24. Please modify the web.config file.";

    }
}
