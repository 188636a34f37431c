using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.List;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseObjectModel.Custom;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>Which lists a sub-collection of the subsystem holds.</summary>
    internal enum ListCollectionType
    {
        VariableLists
    }

    /// <summary>
    /// A list of the project. Its kind follows its repository list type, always global; the owner
    /// (the string hierarchy or export service it lists) is kept with the list.
    /// </summary>
    internal sealed class ProjectListEx : ProjectList, IList
    {
        private ProjectListContextObject contextObject;

        public ProjectListEx(DataCollectionBase parent)
            : base(parent, false)
        {
        }

        public string UniqueName
        {
            get { return Name; }
        }

        public ListType Type
        {
            get
            {
                EProjectListType type = EProjectListType.Unknown;
                foreach (EProjectListType t in Enum.GetValues(typeof(EProjectListType)))
                {
                    if (ProjectListType.GetEnumID(t) == ProjectListTypeID)
                    {
                        type = t;
                    }
                }
                switch (type)
                {
                    case EProjectListType.StringHierarchyList:
                        return ListType.String | ListType.Global;
                    case EProjectListType.OLAPList:
                    case EProjectListType.MDXList:
                        return ListType.Server | ListType.Global;
                    case EProjectListType.SQLList:
                        return ListType.Relational | ListType.Global;
                    case EProjectListType.onVisionClientList:
                        return ListType.Client | ListType.Global;
                    default:
                        return ListType.Global;
                }
            }
        }

        /// <summary>Name of the object the list is read from (hierarchy, alias-service path).</summary>
        public string OwnerID { get; set; }

        public IContextObject ContextObject
        {
            get
            {
                if (contextObject == null)
                {
                    contextObject = new ProjectListContextObject(this, null);
                }
                return contextObject;
            }
        }

        /// <summary>Points the list at its owner's new name when it was owned under the old one.</summary>
        internal void UpdateOwnerId(string oldName, string oldPath, ProjectStringHierarchyEx hierarchy)
        {
            if (OwnerID != null && string.Compare(OwnerID, oldName, true) == 0)
            {
                OwnerID = hierarchy.Name;
            }
        }

        public bool Refresh()
        {
            return Refresh(false);
        }

        public new bool Delete()
        {
            DWCoreObjectUpdater.Delete(this, new string[] { ProjectList.ObjectName() });
            return true;
        }

        /// <summary>The repository row of a project list holds no definition.</summary>
        public Torvodex.List.Executor.ListObjectModel.ListModel Model
        {
            get { return null; }
        }

        public IEnumerable<Torvodex.List.Executor.ListObjectModel.TypedString> Columns
        {
            get { return Enumerable.Empty<Torvodex.List.Executor.ListObjectModel.TypedString>(); }
        }

        /// <summary>A project list is calculated by the executor of its owner, not by itself.</summary>
        public IListDataReader Calculate(bool withData)
        {
            throw new NotSupportedException("Project list " + Name + " is calculated through its owner's list executor.");
        }

        public event EventHandler<EventArgs> Updated
        {
            add { }
            remove { }
        }

        /// <summary>A project list row is read with its collection; it is never refreshed alone.</summary>
        public event EventHandler<EventArgs> Refreshed
        {
            add { }
            remove { }
        }
    }

    /// <summary>The lists of the project.</summary>
    internal sealed class ProjectListsEx : ProjectLists, ILists
    {
        public ProjectListsEx(DataObjectBase parent)
            : base(parent, false)
        {
        }

        public new IList this[Guid id]
        {
            get { return Contains(id) ? base[id] as IList : null; }
        }

        public new IList this[string uniqueName]
        {
            get { return ContainsName(uniqueName) ? base[uniqueName] as IList : null; }
        }

        public new bool Refresh()
        {
            return base.Refresh(true);
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            foreach (object list in (DataCollectionBase)this)
            {
                yield return list;
            }
        }
    }

    /// <summary>
    /// The lists of the project that belong to one owner (a string hierarchy or an export service),
    /// or the variable lists of the subsystem; read-only.
    /// </summary>
    internal sealed class SubLists : ILists
    {
        private readonly Func<IEnumerable<IList>> source;

        public SubLists(IOlapSubSystem subSystem, ListCollectionType type)
        {
            // Variable lists are the local lists of the project's lists.
            source = () => subSystem.Lists.Cast<IList>().Where(l => (l.Type & ListType.Local) == ListType.Local);
        }

        public SubLists(ProjectStringHierarchyEx hierarchy)
        {
            source = () => OwnedBy(hierarchy.ParentOlapSubSystem, hierarchy.Name);
        }

        public SubLists(ExportService service)
        {
            source = () => OwnedBy(service.Parent.Alias.Parent(), service.UniquePath.ToString());
        }

        private static IEnumerable<IList> OwnedBy(IOlapSubSystem subSystem, string owner)
        {
            if (subSystem == null)
            {
                return Enumerable.Empty<IList>();
            }
            return subSystem.Lists.OfType<ProjectListEx>().Where(l => l.OwnerID != null && string.Compare(l.OwnerID, owner, true) == 0).Cast<IList>();
        }

        public int Count
        {
            get { return source().Count(); }
        }

        public IList this[Guid id]
        {
            get { return source().FirstOrDefault(l => l.ID == id); }
        }

        public IList this[string uniqueName]
        {
            get { return source().FirstOrDefault(l => string.Compare(l.UniqueName, uniqueName, true) == 0); }
        }

        public IEnumerator GetEnumerator()
        {
            return source().GetEnumerator();
        }
    }

    internal static class AliasParents
    {
        /// <summary>The OLAP subsystem an alias belongs to.</summary>
        public static IOlapSubSystem Parent(this IDatabaseAlias alias)
        {
            DatabaseAlias databaseAlias = alias as DatabaseAlias;
            return databaseAlias == null ? null : databaseAlias.Parent;
        }
    }

    /// <summary>
    /// A calculated member the project defines for a hierarchy of an alias: kept in the
    /// repository and created on the OLAP server while the alias is connected.
    /// </summary>
    internal sealed class ProjectCalculationEx : ProjectCalculation, ICalculation
    {
        private static int creationCounter;
        private readonly int creationOrder = ++creationCounter;
        private bool created;

        public ProjectCalculationEx(DataCollectionBase parent)
            : base(parent, false)
        {
        }

        /// <summary>The order the calculations were read or made in, which is the order the server gets them.</summary>
        public int CreationOrder
        {
            get { return creationOrder; }
        }

        /// <summary>The owning hierarchy; setting it stores its path as the owner.</summary>
        public IHierarchy Hierarchy
        {
            set
            {
                Hierarchy hierarchy = value as Hierarchy;
                OwnerID = hierarchy == null ? null : hierarchy.HierarchyUniquePath.ToString();
            }
        }

        /// <summary>Whether the calculation is defined on the connected server.</summary>
        internal bool IsCreated
        {
            get { return created; }
        }

        internal void Create()
        {
            created = true;
        }

        internal void Drop()
        {
            created = false;
        }

        internal void UpdateInternal(bool checkIn)
        {
            DWCoreObjectUpdater.Update(this);
            if (checkIn)
            {
                DWCoreObjectUpdater.CheckIn(this);
            }
        }

        public void Copy(XmlBuilder builder)
        {
            builder.BeginElement("Calculation");
            builder.AddElement("Name", Name);
            builder.AddElement("Description", Description);
            builder.AddElement("XML", XML);
            builder.EndElement();
        }

        public void Overwrite(XmlLoader loader)
        {
            string name;
            string description;
            string xml;
            loader.ReadElement("Name", out name);
            loader.ReadElement("Description", out description);
            loader.ReadElement("XML", out xml);
            Name = name;
            Description = description;
            XML = xml;
            UpdateInternal(false);
        }
    }

    /// <summary>The tree creates the project's lists and calculations as the object model's classes.</summary>
    internal sealed class ClassFactoryListEx : ClassFactoryList
    {
        protected override ProjectCalculation CreateProjectCalculation(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectCalculationEx(Parent);
        }

        protected override ProjectCalculations CreateProjectCalculations(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectCalculationsEx(Parent);
        }

        protected override ProjectList CreateProjectList(DataCollectionBase Parent, Guid idIDProjectListType, bool ReadOnly)
        {
            return new ProjectListEx(Parent);
        }

        protected override ProjectLists CreateProjectLists(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectListsEx(Parent);
        }
    }
}
