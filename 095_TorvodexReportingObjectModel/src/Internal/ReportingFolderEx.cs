/*
 * Presents a report catalog's repository folders and reports through the IFolder,
 * IFolderCollection, IReportCollection and IReport contracts. ReportingFolderEx builds a new
 * FolderCollection or ReportCollection on each read of Folders or Reports, so every read reflects
 * the catalog's collections as they are at that moment. ReportCollection lists a folder's
 * undeleted reports sorted by name, and while enumerating it sets each report's Folder to the
 * listing folder. ReportingReportEx reads its type, parent, catalog and check-out right through
 * that Folder, so these stay null, Report or false until the report has been enumerated through a
 * folder. Folder permissions come from the catalog's inherited Edit and Delete object permissions.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Reporting.Base;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.Reporting.ObjectModel.Internal
{
    /// <summary>Folders of a catalog, in their child order, as <see cref="IFolderCollection"/>.</summary>
    internal sealed class FolderCollection : IFolderCollection
    {
        /// <summary>
        /// Snapshot taken in the constructor; later changes to the catalog's folders are not seen
        /// by this instance.
        /// </summary>
        private readonly List<IFolder> folders;

        /// <summary>The folders of the catalog's folder collection lying in parent (Guid.Empty: the root folders).</summary>
        public FolderCollection(ReportingFolders all, Guid parent)
        {
            // A null collection, as for a folder with no catalog, leaves the list empty, so Count
            // is 0.
            List<ReportingFolder> members = new List<ReportingFolder>();
            if (all != null)
                foreach (ReportingFolder folder in all)
                    members.Add(folder);
            // Guid.Empty as parent selects the root folders. Deleted folders are dropped, and
            // OfType keeps only folders that implement IFolder, such as ReportingFolderEx,
            // skipping any others.
            folders = members.Where(f => f.IDReportingParentFolder == parent && !f.IsDeleted)
                .OrderBy(f => f.ChildOrder).OfType<IFolder>().ToList();
        }

        public int Count
        {
            get { return folders.Count; }
        }

        public IEnumerator GetEnumerator()
        {
            return folders.GetEnumerator();
        }
    }

    /// <summary>A repository folder of a report catalog seen as <see cref="IFolder"/>.</summary>
    internal sealed class ReportingFolderEx : ReportingFolder, IFolder
    {
        public ReportingFolderEx(DataCollectionBase parent, bool readOnly)
            : base(parent, readOnly)
        {
        }

        /// <summary>
        /// Null where the owning Reporting is not a ReportingEx.
        /// </summary>
        private ReportingEx Catalog
        {
            get { return Reporting as ReportingEx; }
        }

        public string LocalizedName
        {
            get { return Name; }
        }

        public string UniqueName
        {
            get { return Name; }
        }

        /// <summary>
        /// Built recursively from the root down: root "A" gives "/A", and its child "B" gives
        /// "/A/B".
        /// </summary>
        public string UniquePath
        {
            get
            {
                IFolder parent = ((IFolder)this).Parent;
                return (parent == null ? string.Empty : parent.UniquePath) + "/" + Name;
            }
        }

        /// <summary>Template folders hold templates, private folders are the user's own; the others are normal.</summary>
        public FolderTypeEnum FolderType
        {
            get { return IsTemplate ? FolderTypeEnum.Templates : IsPrivate ? FolderTypeEnum.MyReports : FolderTypeEnum.Normal; }
        }

        /// <summary>Read, and Write/Delete where the user holds Edit/Delete on the catalog.</summary>
        public MapPermission Permission
        {
            get
            {
                // Read is always granted; a read-only folder or one without a catalog stays at
                // Read. Example: Edit held but Delete not gives Read|Write, value 3.
                MapPermission permission = MapPermission.Read;
                AlnoLix.Tree.Reporting catalog = Reporting;
                if (catalog != null && !IsReadOnly)
                {
                    if (catalog.GetInheritedPermission(PermissionID.ObjectPermission.Edit))
                        permission |= MapPermission.Write;
                    if (catalog.GetInheritedPermission(PermissionID.ObjectPermission.Delete))
                        permission |= MapPermission.Delete;
                }
                return permission;
            }
        }

        IFolder IFolder.Parent
        {
            get
            {
                // Root folders and folders without a catalog have no parent. The lookup is by id
                // in the catalog's folder collection, and yields null where the entry is missing
                // or is not an IFolder.
                if (IDReportingParentFolder == Guid.Empty || Reporting == null)
                    return null;
                return Reporting.ReportingFolders[IDReportingParentFolder] as IFolder;
            }
        }

        public IFolderCollection Folders
        {
            // Passing this folder's own ID as the parent id selects its direct subfolders.
            get { return new FolderCollection(Reporting == null ? null : Reporting.ReportingFolders, ID); }
        }

        public IReportCollection Reports
        {
            get { return new ReportCollection(this); }
        }

        public IEnumerable<IReportBase> AllReports
        {
            get
            {
                // Lazy and depth-first: this folder's reports sorted by name come first, then each
                // subfolder's reports, with subfolders taken in child order.
                foreach (IReportBase report in Reports)
                    yield return report;
                foreach (IFolder folder in Folders)
                    foreach (IReportBase report in folder.AllReports)
                        yield return report;
            }
        }

        onVision.IReportCatalog IFolder.Catalog
        {
            // Null unless RealReporting has been set on the catalog.
            get { return Catalog == null ? null : Catalog.RealReporting; }
        }

        public IHistories History
        {
            get { return null; }
        }

        public CheckStatus CheckStatus
        {
            get { return DWCoreObjectUpdater.GetCheckStatus(this); }
        }

        /// <summary>Checked out where the folder or anything in it is; else the folder's own state.</summary>
        public CheckStatus CheckStatusRecursive
        {
            get
            {
                // A checkout anywhere in the subtree, whether of a report or a subfolder, makes
                // the result Checkout; Any stops at the first match found. Otherwise the folder's
                // own status is returned.
                if (CheckStatus == CheckStatus.Checkout || AllReports.Any(r => r.CheckStatus == CheckStatus.Checkout)
                    || Folders.Cast<IFolder>().Any(f => f.CheckStatusRecursive == CheckStatus.Checkout))
                    return CheckStatus.Checkout;
                return CheckStatus;
            }
        }

        public bool IsRootFolder
        {
            get { return IDReportingParentFolder == Guid.Empty; }
        }

        public IEnumerable PointOfViews
        {
            get
            {
                foreach (ReportingPOV pov in ReportingPOVs)
                    yield return pov;
            }
        }

        public RepositoryPermission PermissionRecursive
        {
            get
            {
                MapPermission permission = Permission;
                // Translates the map flags to repository flags: Write becomes Edit, Delete stays
                // Delete, and Read is always set.
                return RepositoryPermission.Read
                    | ((permission & MapPermission.Write) != 0 ? RepositoryPermission.Edit : RepositoryPermission.None)
                    | ((permission & MapPermission.Delete) != 0 ? RepositoryPermission.Delete : RepositoryPermission.None);
            }
        }

        public bool CanCheckOut(CheckOutFlag flag)
        {
            // Check-out needs the Write permission and a folder that is currently checked in.
            return (Permission & MapPermission.Write) != 0 && CheckStatus == CheckStatus.CheckIn;
        }
    }

    /// <summary>The reports of a repository folder as <see cref="IReportCollection"/>.</summary>
    internal sealed class ReportCollection : IReportCollection
    {
        private readonly ReportingFolderEx folder;
        private readonly ReportingReports reports;

        public ReportCollection(ReportingFolderEx folder)
        {
            this.folder = folder;
            // The folder's report collection is captured once; Count and GetEnumerator walk it
            // again on every call.
            reports = folder.ReportingReports;
        }

        public int Count
        {
            // Enumerates the undeleted reports on each call rather than caching a number.
            get { return Members().Count(); }
        }

        /// <summary>Read, and Create/Delete where the collection may be changed.</summary>
        public ObjectPermissionEnum Permission
        {
            // A missing or read-only collection yields Read only.
            get { return reports == null || reports.IsReadOnly ? ObjectPermissionEnum.Read : ObjectPermissionEnum.Read | ObjectPermissionEnum.Create | ObjectPermissionEnum.Delete; }
        }

        private IEnumerable<ReportingReport> Members()
        {
            if (reports != null)
                foreach (ReportingReport report in reports)
                    if (!report.IsDeleted)
                        yield return report;
        }

        public IEnumerator GetEnumerator()
        {
            // Sorted by name with current-culture, case-insensitive comparison. Setting Folder
            // during enumeration is what links a report to its folder; a report listed later
            // through another folder takes that folder instead.
            return Members().OrderBy(r => r.Name, StringComparer.CurrentCultureIgnoreCase).OfType<ReportingReportEx>().Select(r => { r.Folder = folder; return (IReportBase)r; }).GetEnumerator();
        }
    }

    /// <summary>A report of a repository folder seen as <see cref="IReport"/>.</summary>
    public class ReportingReportEx : ReportingReport, IReport
    {
        public ReportingReportEx(DataCollectionBase parent, bool readOnly)
            : base(parent, readOnly)
        {
        }

        /// <summary>The folder the report was listed in.</summary>
        internal ReportingFolderEx Folder { get; set; }

        public string UniqueName
        {
            get { return Name; }
        }

        public string LocalizedName
        {
            get { return Name; }
        }

        public string Description
        {
            get { return string.Empty; }
        }

        /// <summary>A template where it lies in a template folder; a plain report else.</summary>
        public ReportType Type
        {
            // Until the report has been listed through a folder, Folder is null and the type is
            // Report.
            get { return Folder != null && Folder.IsTemplate ? ReportType.Template : ReportType.Report; }
        }

        IFolder IReportBase.Parent
        {
            get { return Folder; }
        }

        object IReport.Parent
        {
            get { return Folder; }
        }

        public IReportStyle Style
        {
            get { return null; }
        }

        public IReportCatalog Catalog
        {
            // Null before the report has been listed, or where the folder's Reporting is not an
            // IReportCatalog.
            get { return Folder == null ? null : Folder.Reporting as IReportCatalog; }
        }

        public ReportLocation ReportLocation
        {
            get { return ReportLocation.Repository; }
        }

        public new IHistories History
        {
            get { return null; }
        }

        public CheckStatus CheckStatus
        {
            get { return DWCoreObjectUpdater.GetCheckStatus(this); }
        }

        public bool CanCheckOut(CheckOutFlag flag)
        {
            // Requires a known folder with the Write permission and a report that is currently
            // checked in.
            return Folder != null && (Folder.Permission & MapPermission.Write) != 0 && CheckStatus == CheckStatus.CheckIn;
        }

        public IReportSettings Settings
        {
            get { return null; }
        }

        public IReportContext FindContext(EngineContextID context)
        {
            return null;
        }
    }
}
