/*
 * Adapts the Reportings base collection to the IReportCatalogCollection interface for the project
 * that owns it. Typed indexers cast the base lookups by position, Guid and name to IReportCatalog,
 * and the constructor requires the parent to be a Project, which later supplies the edit
 * permission. Refresh and Add delegate to the base class first and only then raise Refreshed or
 * Added, so handlers see the collection or catalog in its updated state. Enumeration and
 * SortedByName both work over the values of the base Dictionary.
 */
#region using directives

using System;
using System.Collections;
using System.Collections.Generic;

using Torvodex.Reporting.ObjectModel.Internal;
using Torvodex.Reporting.ObjectModel.Events;
using AlnoLix.ServerAPI;
using AlnoLix.Tree;
using AlnoLix.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.List.Executor;
using Torvodex.Common.ObjectModel;

#endregion

namespace Torvodex.Reporting.ObjectModel.Internal
{
    internal sealed class ReportingsEx : Reportings, IReportCatalogCollection, IEnumerable
    {
        #region members

        public Project parentProject;

        public event EventHandler<ReportCatalogEventArgs> Added;
        public event EventHandler<ReportCatalogCollectionEventArgs> Refreshed;

        #endregion

        #region properties

        public new IReportCatalog this[int index]
        {
            get
            {
                return (IReportCatalog)base[index];
            }
        }

        public new IReportCatalog this[Guid guid]
        {
            get
            {
                return (IReportCatalog)base[guid];
            }
        }

        public new IReportCatalog this[string name]
        {
            get
            {
                return (IReportCatalog)base[name];
            }
        }

        /// <summary>
        /// Collection Permission
        /// </summary>
        public CollectionPermissionAccess Permission
        {
            get
            {
                // Starts with no rights; Add is the only flag ever granted, and only when the
                // project's inherited Edit permission holds.
                CollectionPermissionAccess access = 0;

                if(parentProject.GetInheritedPermission(PermissionID.ObjectPermission.Edit))
                    access |= CollectionPermissionAccess.Add;

                return access;
            }
        }

        /// <summary>
        /// Gets the sorted by name.
        /// </summary>
        public System.Collections.ICollection SortedByName
        {
            get
            {
                // The values are copied into a new list before sorting, so the sort never reorders
                // the underlying dictionary; each call builds a fresh list.
                ArrayList list = new ArrayList(this.Dictionary.Values);
                list.Sort(new ReportCatalogNameComparer());
                return list;
            }
        }

        int IReportCatalogCollection.Count
        {
            get { return base.Count; }
        }

        #endregion

        #region Constructor

        public ReportingsEx(DataObjectBase Parent) : base(Parent, false)
        {
            // The cast throws InvalidCastException when Parent is not a Project, so this
            // collection can only be built for a project.
            parentProject = (Project)Parent;
        }

        #endregion

        #region IReportCatalogCollection Members

        /// <summary>
        /// Always returns true; the base refresh runs first so handlers of Refreshed see the
        /// reloaded contents.
        /// </summary>
        public bool Refresh()
        {
            base.Refresh(true);

            OnRefreshed(new ReportCatalogCollectionEventArgs(this));
            return true;
        }

        public IReportCatalog Add(string name, string description, 
            ReportCatalogType reportCatalogType)
        {
            // Any catalog type other than TorvodexOnVision creates an Excel catalog.
            ReportingEx reportCatalog = (ReportingEx)base.Add((reportCatalogType == ReportCatalogType.TorvodexOnVision)
                ? ExtenderEReportingType.Id(EReportingType.OnVision)
                : ExtenderEReportingType.Id(EReportingType.Excel));

            reportCatalog.Name = name;
            reportCatalog.Description = description;
            // Update runs before Added fires, so handlers get a catalog whose name and description
            // are already applied.
            reportCatalog.Update();

            OnAdded(new ReportCatalogEventArgs(reportCatalog));
            return reportCatalog;
        }

        #endregion

        #region OnAdded, OnRefreshed

        private void OnAdded(ReportCatalogEventArgs e)
        {
            // Added is null when nobody has subscribed; checking first avoids a
            // NullReferenceException.
            if(Added != null)
            {
                Added.Invoke(this, e);
            }
        }

        private void OnRefreshed(ReportCatalogCollectionEventArgs e)
        {
            if(Refreshed != null)
            {
                Refreshed.Invoke(this, e);
            }
        }

        #endregion

        #region IEnumerable Members

        public System.Collections.IEnumerator GetEnumerator()
        {
            return this.Dictionary.Values.GetEnumerator();
        }

        #endregion
    }
}
