/*
 * Event data carrying a collection of report catalogs; ReportingsEx raises its Refreshed event
 * with this type and passes itself, so handlers receive the live, just-refreshed collection rather
 * than a separate object.
 */
#region Using Directives

using System;

using Torvodex.Reporting.ObjectModel.Internal;

#endregion

namespace Torvodex.Reporting.ObjectModel.Events
{
    public sealed class ReportCatalogCollectionEventArgs : EventArgs
    {
        #region fields

        private IReportCatalogCollection _reportCatalogs;

        #endregion

        #region constructors

        internal ReportCatalogCollectionEventArgs(IReportCatalogCollection reportCatalogs)
        {
            _reportCatalogs = reportCatalogs;
        }

        #endregion

        #region properties

        public IReportCatalogCollection ReportCatalogs
        {
            get { return _reportCatalogs; }
        }
        #endregion
    }
}
