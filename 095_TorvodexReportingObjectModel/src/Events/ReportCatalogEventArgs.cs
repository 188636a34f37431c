/*
 * Event data carrying one report catalog; ReportingsEx passes the newly created catalog in its
 * Added event, after its name and description have been set and Update has been called.
 */
#region Using Directives

using System;

using Torvodex.Reporting.ObjectModel.Internal;

#endregion

namespace Torvodex.Reporting.ObjectModel.Events
{
    public sealed class ReportCatalogEventArgs : EventArgs
    {
        #region fields

        private IReportCatalog _reportCatalog;

        #endregion

        #region constructors

        internal ReportCatalogEventArgs(IReportCatalog reportCatalog)
        {
            _reportCatalog = reportCatalog;
        }

        #endregion

        #region properties

        public IReportCatalog ReportCatalog
        {
            get { return _reportCatalog; }
        }
        #endregion
    }
}
