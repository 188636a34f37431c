/*
 * Signals that a report folder holds no file with the requested extension; neither an inner
 * exception nor a message argument is passed.
 */
using System;
using LansaRio.Common.Util.Error;

namespace Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile
{
    public class ReportFileNotFoundException : SSException
    {
        private const String EXCEPTION_ID = "2002-2";

        private static readonly String __SSRES__USER = "No report file is found.";

        private static readonly String __SSRES__DETAIL = "No report file is found.";

        public ReportFileNotFoundException()
            : base(null, null)
        {
        }
    }
}
