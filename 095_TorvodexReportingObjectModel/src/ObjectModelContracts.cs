using System;
using System.Collections;
using System.Collections.Generic;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Common.ObjectModel;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.ObjectModel
{
    /// <summary>Kind of report catalog: onVision or Excel reports.</summary>
    public enum ReportCatalogType
    {
        TorvodexOnVision,
        Excel
    }

    public interface IReport : onVision.IReportBase
    {
        onVision.IReportStyle Style { get; }
        IReportCatalog Catalog { get; }
        string LocalizedName { get; }
        string Description { get; }
        ReportLocation ReportLocation { get; }
        object Parent { get; }
    }

    public interface IReportCollection : IEnumerable
    {
        int Count { get; }
        ObjectPermissionEnum Permission { get; }
    }

    public interface IFolder
    {
        string Name { get; }
        Guid ID { get; }
        string LocalizedName { get; }
        string Description { get; }
        string UniqueName { get; }
        string UniquePath { get; }
        FolderTypeEnum FolderType { get; }
        MapPermission Permission { get; }
        IFolder Parent { get; }
        IFolderCollection Folders { get; }
        IReportCollection Reports { get; }
        /// <summary>The reports of the folder and of all its subfolders.</summary>
        IEnumerable<onVision.IReportBase> AllReports { get; }
        onVision.IReportCatalog Catalog { get; }
        onVision.IHistories History { get; }
        CheckStatus CheckStatus { get; }
        /// <summary>The check-out states of the folder and all its contents, combined.</summary>
        CheckStatus CheckStatusRecursive { get; }
        /// <summary>Whether the folder is a root folder of its catalog.</summary>
        bool IsRootFolder { get; }
        /// <summary>The points of view (IPointOfView) a point-of-view folder holds.</summary>
        IEnumerable PointOfViews { get; }
        /// <summary>The permissions the user has on the folder and all its contents alike.</summary>
        onVision.RepositoryPermission PermissionRecursive { get; }
        bool CanCheckOut(CheckOutFlag flag);
    }

    public interface IFolderCollection : IEnumerable
    {
        int Count { get; }
    }

    /// <summary>A report catalog of a project.</summary>
    public interface IReportCatalog
    {
        string Name { get; }
        string UniqueName { get; }
        IFolderCollection Folders { get; }
        IProject Parent { get; }
    }

    public interface IReportCatalogCollection : IEnumerable
    {
        int Count { get; }
        IReportCatalog this[int index] { get; }
        IReportCatalog this[Guid guid] { get; }
        IReportCatalog this[string name] { get; }
        CollectionPermissionAccess Permission { get; }
        ICollection SortedByName { get; }
        bool Refresh();
        IReportCatalog Add(string name, string description, ReportCatalogType reportCatalogType);
    }

    /// <summary>Orders report catalogs by name, ignoring case.</summary>
    public class ReportCatalogNameComparer : IComparer
    {
        public int Compare(object x, object y)
        {
            return string.Compare(((IReportCatalog)x).Name, ((IReportCatalog)y).Name, StringComparison.CurrentCultureIgnoreCase);
        }
    }

    /// <summary>A report variable (a variable of one report, as opposed to a project variable).</summary>
    public interface IReportVariable : IVariableBase
    {
        bool IsSystemUserVariable { get; }
        void Copy(XmlBuilder builder);
        void Overwrite(XmlLoader loader);
    }

    public interface IReportVariables : IEnumerable
    {
        IReportVariable this[Guid id] { get; }
        IReportVariable Add(string uniqueName, string description, string value, bool isPersistent);
    }

    /// <summary>A stored result of a report with the variable values it was made with.</summary>
    public class ReportSnapshot
    {
        public ReportSnapshot(IReport parent, onVision.IReportContext reportDefinitionContext)
        {
            Parent = parent;
            ReportDefinitionContext = reportDefinitionContext;
        }

        public IReport Parent { get; private set; }
        public onVision.IReportContext ReportDefinitionContext { get; private set; }
    }

    public interface IReportSnapshotParameter
    {
        IContextObject Variable { get; set; }
        string Value { get; set; }
        bool LoadXml(XmlLoader loader, ContextObjectIDManager updater);
        void SaveXml(XmlBuilder builder);
    }
}

namespace Torvodex.Reporting.ObjectModel.onVision
{
    /// <summary>The context a report is evaluated in (its report definition's context object).</summary>
    public interface IReportContext
    {
        IContextObject ContextObject { get; }
        /// <summary>The variables of the report evaluated in this context.</summary>
        IReportVariables ReportVariables { get; }
        /// <summary>The report objects (IReportObject) of the report in this context.</summary>
        System.Collections.IEnumerable ReportObjects { get; }
    }

    /// <summary>A report or report template of a catalog as the onVision client handles it.</summary>
    public interface IReportBase
    {
        Guid ID { get; }
        string Name { get; }
        string UniqueName { get; }
        string LocalizedName { get; }
        ReportType Type { get; }
        /// <summary>The folder the report lies in.</summary>
        IFolder Parent { get; }
        IHistories History { get; }
        CheckStatus CheckStatus { get; }
        bool CanCheckOut(CheckOutFlag flag);
        IReportSettings Settings { get; }
        /// <summary>The report's context in that engine page.</summary>
        IReportContext FindContext(Torvodex.Reporting.Base.EngineContextID context);
    }
}

namespace Torvodex.Reporting.ObjectModel.Internal
{
    /// <summary>A report catalog: the repository's Reporting object seen as <see cref="IReportCatalog"/>.</summary>
    internal sealed class ReportingEx : AlnoLix.Tree.Reporting, IConnectionReportCatalog
    {
        private IFolderCollection folders;

        public ReportingEx(DataCollectionBase parent)
            : base(parent, false)
        {
        }

        /// <summary>The project of the catalog (the project object of the parent collection).</summary>
        public new IProject Parent
        {
            get
            {
                ReportingsEx reportings = base.Parent as ReportingsEx;
                return reportings == null ? null : reportings.parentProject as IProject;
            }
        }

        public string UniqueName
        {
            get { return Name; }
        }

        /// <summary>The catalog's root folders (read once until ReleaseFolders).</summary>
        public IFolderCollection Folders
        {
            get { return folders ?? (folders = new FolderCollection(ReportingFolders, Guid.Empty)); }
        }

        public void ReleaseFolders()
        {
            folders = null;
        }

        /// <summary>The onVision catalog (engines, catalog settings) of the native host; not made here yet, so null.</summary>
        public onVision.IReportCatalog RealReporting { get; set; }

        /// <summary>The user's server-cache settings; not made here yet, so null.</summary>
        public onVision.IReportCatalogUserSettings UserSettings { get; set; }
    }
}

namespace Torvodex.Common.ObjectModel
{
    /// <summary>A variable of a project or a report.</summary>
    public interface IVariableBase
    {
        Guid ID { get; }
        string UniqueName { get; set; }
        string Description { get; set; }
        string Value { get; set; }
        string DefaultValue { get; set; }
        bool IsPersistent { get; set; }
        bool IsSystemVariable { get; }
        bool IsDeleted { get; }
        IContextObject ContextObject { get; }
        bool Update();
    }

    /// <summary>Content package (exported project objects) an import reads from.</summary>
    public interface IContentPackage
    {
        string Name { get; }
    }

    /// <summary>
    /// Maps the ids of pasted or imported objects to the ids of the objects created for them, so
    /// that references read later point at the new objects.
    /// </summary>
    public class ContextObjectIDManager
    {
        private readonly Dictionary<ContextObjectID, ContextObjectID> map = new Dictionary<ContextObjectID, ContextObjectID>();

        public bool Contains(ContextObjectID oldID)
        {
            return map.ContainsKey(oldID);
        }

        public void Add(ContextObjectID oldID, ContextObjectID newID)
        {
            map[oldID] = newID;
        }

        /// <summary>Replaces an old id by the new one where it was mapped.</summary>
        public void Update(ref ContextObjectID id)
        {
            ContextObjectID newID;
            if (map.TryGetValue(id, out newID))
                id = newID;
        }
    }
}

namespace Torvodex.Common.Tools.Diagnostics
{
    /// <summary>Creates the exceptions of the object model with their message.</summary>
    public static class CreateException
    {
        public static Exception InvalidOperation(string message)
        {
            return new InvalidOperationException(message);
        }
    }
}

namespace Torvodex.Reporting.Base
{
    /// <summary>Identifies one spreadsheet engine of the client.</summary>
    public struct EngineID
    {
        private readonly uint id;

        public EngineID(uint id)
        {
            this.id = id;
        }

        public uint ID { get { return id; } }
    }

    /// <summary>Identifies one page of a report.</summary>
    public struct PageID
    {
        private readonly int id;

        public PageID(int id)
        {
            this.id = id;
        }

        public int ID { get { return id; } }
    }

    /// <summary>An engine with the page it shows: the context a report is evaluated in.</summary>
    public struct EngineContextID
    {
        private readonly EngineID engine;
        private readonly PageID page;

        public EngineContextID(EngineID engine, PageID page)
        {
            this.engine = engine;
            this.page = page;
        }

        public EngineID Engine { get { return engine; } }
        public PageID Page { get { return page; } }
    }
}

namespace Torvodex.Reporting.ObjectModel.onVision.Engine
{
    using Torvodex.Reporting.Base;

    /// <summary>Which variables are copied between engines.</summary>
    [Flags]
    public enum ECopyVariablesType
    {
        None = 0,
        ReportVariables = 1,
        SystemVariables = 2,
        All = ReportVariables | SystemVariables
    }

    /// <summary>Calls from the object model into a spreadsheet engine.</summary>
    public interface IEngineCallback
    {
        string ConvertFormula(string formula, SpreadsheetFormulaConversion conversion);
        /// <summary>Whether a drawing object of the engine may be renamed from oldName to newName (no other object holds that name).</summary>
        bool CheckObjectName(string newName, string oldName);
    }

    public class EngineAddedEventArgs : EventArgs
    {
        public EngineAddedEventArgs(EngineID engine) { Engine = engine; }
        public EngineID Engine { get; private set; }
    }

    public class EngineRemovedEventArgs : EventArgs
    {
        public EngineRemovedEventArgs(EngineID engine) { Engine = engine; }
        public EngineID Engine { get; private set; }
    }

    public class ReportChangedEventArgs : EventArgs
    {
        public ReportChangedEventArgs(IReportBase report) { Report = report; }
        public IReportBase Report { get; private set; }
    }

    public class PageChangedEventArgs : EventArgs
    {
        public PageChangedEventArgs(PageID page) { Page = page; }
        public PageID Page { get; private set; }
    }
}
