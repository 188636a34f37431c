/*
 * Event data carrying a report collection to handlers; the reference given to the internal
 * constructor is kept as is, with no null check, and exposed through the read-only Reports
 * property.
 */
#region Using Directives

using System;

using Torvodex.Reporting.ObjectModel.Internal;

#endregion

namespace Torvodex.Reporting.ObjectModel.Events
{
    public sealed class ReportCollectionEventArgs : EventArgs
    {
        #region fields

        private IReportCollection _reports;

        #endregion

        #region constructors

        internal ReportCollectionEventArgs(IReportCollection reports)
        {
            _reports = reports;
		}

		#endregion

        #region properties

        public IReportCollection Reports
        {
            get { return _reports; }
        }
        #endregion
    }
}
