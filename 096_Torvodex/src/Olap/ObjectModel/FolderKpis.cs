/*
 * Holds the KPIs of a cube whose display folder equals one KPI folder, keyed by unique name
 * without regard to case. The constructor fills it. Refresh clears it, refills it from the
 * folder's cube, raises Refreshed and always returns true.
 */
using System;
using Torvodex.Reporting.Common;
using DatabaseOlapObjectModel = Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace Torvodex.Olap.ObjectModel
{
    internal sealed class FolderKpis :
        LinkedDictionary<string, IKpi>,
        IKpis
    {
        private KpiFolder folder;
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="_folder">The folder.</param>
        public FolderKpis(KpiFolder _folder)
            : base(StringComparer.InvariantCultureIgnoreCase)
        {
            folder = _folder;
            Fill();
        }

        #region Refresh
        private EventHandler<EventArgs> refreshed = null;
        public event EventHandler<EventArgs> Refreshed
        {
            add { refreshed += value; }
            remove { refreshed -= value; }
        }
        public bool Refresh()
        {
            Clear();
            Fill();
            if (refreshed != null)
                refreshed(this, EventArgs.Empty);
            return true;
        }
        #endregion

        #region Fill
        private void Fill()
        {
            // The cube is resolved through the folder chain up to the root folder. A KPI is
            // included only when its display folder name equals this folder's unique name,
            // ignoring case.
            foreach (Kpi kpi in folder.Cube.Kpis)
                if (string.Compare(folder.UniqueName, kpi.DisplayFolderName, true) == 0)
                    Put(kpi.UniqueName, kpi);
        }
        #endregion

        #region IOlapObjects<IKpi> Members
        int IOlapObjects<IKpi>.Count
        {
            get { return base.Count; }
        }
        #endregion
    }
}
