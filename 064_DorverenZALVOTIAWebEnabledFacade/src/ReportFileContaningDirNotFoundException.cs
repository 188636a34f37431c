/*
 * Signals that a report folder does not exist, with the folder path as the message argument and no
 * inner exception.
 */
using System;

namespace Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile
{
    using LansaRio.Common.Util.Error;


    public class ReportFileContaningDirNotFoundException : SSException
    {
        private const String EXCEPTION_ID = "2002-1";

        private static readonly String __SSRES__USER = "Can not find Directory '{0}'.";

        private static readonly String __SSRES__DETAIL = "Can not find Directory '{0}'.";

        public ReportFileContaningDirNotFoundException(String directory)
            : base(null, directory)
        {
        }
    }
}
