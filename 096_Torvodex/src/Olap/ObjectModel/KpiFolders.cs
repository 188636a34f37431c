/*
 * Holds a project's KPI folders as a linked dictionary keyed by string and lets listeners hook a
 * refresh notification. Refresh only raises Refreshed and does not reload or change the stored
 * folders.
 */
using System;
using Dorveren.Reporting.DataProvider;
using AlnoLix.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Olap.ObjectModel;

namespace Torvodex.Olap.ObjectModel
{
    internal sealed class KpiFolders : LinkedDictionary<string, IKpiFolder>, IKpiFolders, IRefreshable
    {
        private EventHandler<EventArgs> OnRefreshed;

        public KpiFolders()
        {
        }

        /// <summary>
        /// Explicit interface member, so callers holding IOlapObjects&lt;IKpiFolder&gt; get the
        /// dictionary's entry count.
        /// </summary>
        int IOlapObjects<IKpiFolder>.Count
        {
            get { return base.Count; }
        }

        /// <summary>
        /// Calls the subscribers synchronously when any are attached and returns true whether or
        /// not anyone was notified.
        /// </summary>
        public bool Refresh()
        {
            if (null != OnRefreshed)
            {
                OnRefreshed(this, EventArgs.Empty);
            }
            return true;
        }

        public event EventHandler<EventArgs> Refreshed
        {
            add
            {
                OnRefreshed += value;
            }
            remove
            {
                OnRefreshed -= value;
            }
        }
    }
}
