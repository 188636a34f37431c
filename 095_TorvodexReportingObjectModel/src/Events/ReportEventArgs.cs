/*
 * Event data carrying a single report; the internal constructor keeps the reference as given,
 * unchecked for null, and the read-only Report property returns that same reference.
 */
#region Using Directives

using System;

using Torvodex.Reporting.ObjectModel.Internal;

#endregion

namespace Torvodex.Reporting.ObjectModel.Events
{
    public sealed class ReportEventArgs : EventArgs
    {
        #region fields

        private IReport _report;

        #endregion

        #region constructors

        internal ReportEventArgs(IReport report)
        {
            _report = report;
        }

        #endregion

        #region properties

        public IReport Report
        {
            get { return _report; }
        }
        #endregion
    }
}
