/*
 * Ties the tree's string hierarchy classes to the object model and builds in-memory custom
 * hierarchies. The class factory has the tree create the collection and member classes declared
 * here, and these expose members with a brace-form GUID as unique name, a caption from their
 * project string, a previous sibling by child order, and copy and paste through the XML builder
 * and loader. CustomHierarchyFactory turns a member collection or an OLAP metadata tree into a
 * CustomHierarchy, which answers root, child, descendant and ancestor queries by walking
 * ParentUniqueName links over a list fixed when it is built. The remaining types are comparers, a
 * length cap for text, and interfaces of the common subsystem.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Common.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseObjectModel;
using Torvodex.Reporting.DatabaseObjectModel.Custom;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>Reads the unique name of an element.</summary>
    public delegate string GetUniqueName<T>(T element);

    /// <summary>Gives an element its caption.</summary>
    public delegate void SetCaption<T>(T element, string caption);

    /// <summary>The string hierarchies of the project.</summary>
    internal sealed class ProjectStringHierarchiesEx : ProjectStringHierarchys, IStringHierarchyCollection
    {
        internal readonly IProject _parentProject;

        public ProjectStringHierarchiesEx(DataObjectBase parent)
            : base(parent, false)
        {
            // Stays null when the parent object does not implement IProject.
            _parentProject = parent as IProject;
        }

        /// <summary>The subsystem that first read the collection.</summary>
        public OlapSubSystem ParentOlapSubSystem { get; set; }

        public new IStringHierarchy this[string uniqueName]
        {
            // ContainsName is checked before the base indexer is read; a name that is absent, or
            // an entry that is not an IStringHierarchy, gives null.
            get { return ContainsName(uniqueName) ? base[uniqueName] as IStringHierarchy : null; }
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            // Enumerates through the base DataCollectionBase, so the non-generic interface yields
            // the same entries the tree collection holds.
            foreach (object hierarchy in (DataCollectionBase)this)
            {
                yield return hierarchy;
            }
        }
    }

    /// <summary>
    /// A member of a string hierarchy: a project string placed among its siblings by its child
    /// order, with members of its own below it.
    /// </summary>
    internal sealed class ProjectStringHierarchyMemberEx : ProjectStringHierarchyMember, IStringHierarchyMember, IMember
    {
        /// <summary>
        /// Written only by SetSiblings; it is null until that runs and does not follow later
        /// changes of child order until it runs again.
        /// </summary>
        private IStringHierarchyMember prev;

        public ProjectStringHierarchyMemberEx(DataCollectionBase parent)
            : base(parent, false)
        {
        }

        public IStringHierarchy StringHierarchy
        {
            // Both this and StringMembers use an as cast, so they are null where the tree object
            // does not implement the interface.
            get { return ProjectStringHierarchy as IStringHierarchy; }
        }

        public IStringHierarchyMemberCollection StringMembers
        {
            get { return ProjectStringHierarchyMembers as IStringHierarchyMemberCollection; }
        }

        /// <summary>The sibling placed right before this member (null for the first one).</summary>
        public IStringHierarchyMember Prev
        {
            get { return prev; }
        }

        /// <summary>Finds the sibling before this member among the members of the collection.</summary>
        internal void SetSiblings(IStringHierarchyMemberCollection siblings)
        {
            // Resets first so a repeated call does not keep the sibling from an earlier order.
            prev = null;
            // Walks the siblings in child order and keeps the last one seen before this member; if
            // this member is not among them, prev ends as the last sibling in that order.
            foreach (ProjectStringHierarchyMemberEx member in siblings.SortedByPosition)
            {
                if (member == this)
                {
                    break;
                }
                prev = member;
            }
        }

        public string UniqueName
        {
            // The "B" format gives the GUID in braces, such as
            // {00000000-0000-0000-0000-000000000000} in shape.
            get { return ID.ToString("B"); }
        }

        /// <summary>The text of the member's project string, or its name where it has none.</summary>
        public string Caption
        {
            // Falls back to the member's own Name when no project string is attached.
            get { return ProjectSharedString == null ? Name : ProjectSharedString.Name; }
        }

        public string ParentUniqueName
        {
            get
            {
                // Parent here is the member collection that holds this member; the parent member
                // is read from that collection, and null is returned for a top-level member or
                // where the collection is not the Ex kind.
                ProjectStringHierarchyMemberEx parentMember = Parent == null ? null : ParentObjectOf(Parent);
                return parentMember == null ? null : parentMember.UniqueName;
            }
        }

        private static ProjectStringHierarchyMemberEx ParentObjectOf(ProjectStringHierarchyMembers collection)
        {
            ProjectStringHierarchyMembersEx members = collection as ProjectStringHierarchyMembersEx;
            // Gives null when the collection is not a ProjectStringHierarchyMembersEx or its
            // parentHierarchyMember is not a ProjectStringHierarchyMemberEx.
            return members == null ? null : members.parentHierarchyMember as ProjectStringHierarchyMemberEx;
        }

        public new bool Delete()
        {
            // Removal goes through DWCoreObjectUpdater with the tree's object name for members;
            // this method returns true whatever the updater does.
            DWCoreObjectUpdater.Delete(this, new string[] { ProjectStringHierarchyMember.ObjectName() });
            return true;
        }

        public new bool Refresh()
        {
            return base.Refresh(true);
        }

        public void Copy(XmlBuilder builder)
        {
            builder.BeginElement("StringHierarchyMember");
            builder.AddElement("Name", Name);
            // Invariant culture keeps the written number independent of the current locale, for
            // example a negative child order.
            builder.AddElement("ChildOrder", ChildOrder.ToString(System.Globalization.CultureInfo.InvariantCulture));
            builder.BeginElement("ProjectString");
            builder.AddElement("ID", ProjectSharedStringID);
            builder.EndElement();
            // Child members are written nested inside this member's element, so a copy carries the
            // whole subtree.
            if (StringMembers != null)
            {
                StringMembers.Copy(builder);
            }
            // Closes the StringHierarchyMember element opened first; every BeginElement above has
            // its matching EndElement.
            builder.EndElement();
        }

        public void Overwrite(XmlLoader loader)
        {
            string name;
            // Of the elements Copy writes, this reads Name and, below, the nested members; the
            // name is stored through DWCoreObjectUpdater before the children are pasted.
            loader.ReadElement("Name", out name);
            Name = name;
            DWCoreObjectUpdater.Update(this);
            if (StringMembers != null && loader.SelectElement("StringHierarchyMembers"))
            {
                StringMembers.Paste(loader);
                // The loader is moved back out of the selected child element so the caller keeps
                // reading at the level it expects.
                loader.UnselectElement();
            }
        }
    }

    /// <summary>Orders members by the text of their strings.</summary>
    internal sealed class StringHierarchyMemberLocalizedNameComparer : IComparer
    {
        public int Compare(object x, object y)
        {
            // Casts both arguments to IMember, so other types throw; case is ignored under the
            // current culture's rules.
            return string.Compare(((IMember)x).Caption, ((IMember)y).Caption, StringComparison.CurrentCultureIgnoreCase);
        }
    }

    /// <summary>Orders members by their child order.</summary>
    internal sealed class StringHierarchyMemberPositionComparer : IComparer
    {
        public int Compare(object x, object y)
        {
            // Orders by the integer ChildOrder alone, so members with equal child order compare as
            // equal.
            return ((ProjectStringHierarchyMember)x).ChildOrder.CompareTo(((ProjectStringHierarchyMember)y).ChildOrder);
        }
    }

    /// <summary>The tree creates the string hierarchies and their members as the object model's classes.</summary>
    internal sealed class ClassFactoryStringHierarchyEx : ClassFactoryStringHierarchy
    {
        /// <summary>
        /// Every create method returns the Ex class, so objects the tree makes through this factory
        /// can be cast to the object model's interfaces.
        /// </summary>
        protected override ProjectStringHierarchy CreateProjectStringHierarchy(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectStringHierarchyEx(Parent);
        }

        protected override ProjectStringHierarchys CreateProjectStringHierarchys(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectStringHierarchiesEx(Parent);
        }

        protected override ProjectStringHierarchyMember CreateProjectStringHierarchyMember(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ProjectStringHierarchyMemberEx(Parent);
        }

        protected override ProjectStringHierarchyMembers CreateProjectStringHierarchyMembers(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectStringHierarchyMembersEx(Parent);
        }
    }

    /// <summary>Limits of the repository's text columns.</summary>
    internal static class MaxValues
    {
        /// <summary>
        /// Cuts the value in place to its first maxLength characters; for example "abcdef" with 4
        /// becomes "abcd", and null or shorter values stay as they are.
        /// </summary>
        public static void EnsureStringMaxLength(ref string value, int maxLength)
        {
            if (value != null && value.Length > maxLength)
            {
                value = value.Substring(0, maxLength);
            }
        }
    }
}

namespace Torvodex.Reporting.OlapObjects.Collections
{
    using Torvodex.Reporting.DatabaseObjectModel;

    /// <summary>Members collected in hierarchy order.</summary>
    public sealed class MemberBaseCollection : IMembers
    {
        /// <summary>
        /// Keeps members in the order added and accepts duplicates; nothing checks unique names.
        /// </summary>
        private readonly List<IMember> members = new List<IMember>();

        public int Count
        {
            get { return members.Count; }
        }

        public void Add(IMember member)
        {
            members.Add(member);
        }

        public IEnumerator<IMember> GetEnumerator()
        {
            return members.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

}

namespace Torvodex.Reporting.DatabaseObjectModel.Custom
{
    using Torvodex.Reporting.OlapObjects.Collections;

    /// <summary>Makes custom hierarchies from member collections and from the OLAP metadata tree.</summary>
    public static class CustomHierarchyFactory
    {
        public static ICustomHierarchy MemberCollectionToCustomHierarchy(IMembers members, Guid id)
        {
            return new CustomHierarchy(id, members);
        }

        /// <summary>The metadata tree as a hierarchy: each node a member under its parent node.</summary>
        public static ICustomHierarchy GetOlapMetaDataHierarchy(IOlapMetaDataMember root, Guid id)
        {
            // The root itself is not added: its children become the top-level members, each with a
            // null ParentUniqueName.
            MemberBaseCollection members = new MemberBaseCollection();
            if (root != null)
            {
                foreach (IOlapMetaDataMember child in root.Children)
                {
                    AddMetaData(members, child, null);
                }
            }
            return new CustomHierarchy(id, members);
        }

        private static void AddMetaData(MemberBaseCollection members, IOlapMetaDataMember node, string parent)
        {
            // Builds a bracketed path from the ancestors: a top node "Sales" gives "[Sales]" and
            // its child "Cubes" gives "[Sales].[Cubes]".
            string uniqueName = parent == null ? "[" + node.UniqueName + "]" : parent + ".[" + node.UniqueName + "]";
            members.Add(new Member(uniqueName, node.Caption, parent));
            // Adds depth first, so each parent precedes its children in the collection.
            foreach (IOlapMetaDataMember child in node.Children)
            {
                AddMetaData(members, child, uniqueName);
            }
        }

        private sealed class Member : IMember
        {
            public Member(string uniqueName, string caption, string parent)
            {
                UniqueName = uniqueName;
                Caption = caption;
                ParentUniqueName = parent;
            }

            public string UniqueName { get; private set; }
            public string Caption { get; private set; }
            public string ParentUniqueName { get; private set; }
        }

        private sealed class Reader : IMemberDataReader
        {
            private readonly IEnumerator<IMember> members;

            public Reader(IEnumerable<IMember> members)
            {
                // The enumerator is taken once; Read must return true before Current is valid, and
                // a filtered sequence is evaluated as Read advances.
                this.members = members.GetEnumerator();
            }

            public bool Read()
            {
                return members.MoveNext();
            }

            public IMember Current
            {
                get { return members.Current; }
            }
        }

        private sealed class Ascendants : IAscendants
        {
            private readonly Dictionary<string, IList<string>> ascendants = new Dictionary<string, IList<string>>();

            public IList<string> this[string member]
            {
                get
                {
                    IList<string> list;
                    // Names never added give null rather than an empty list.
                    return ascendants.TryGetValue(member, out list) ? list : null;
                }
            }

            public void Add(string member, IList<string> list)
            {
                // A name added twice keeps the last list.
                ascendants[member] = list;
            }
        }

        private sealed class CustomHierarchy : ICustomHierarchy
        {
            private readonly Guid id;
            private readonly List<IMember> members;

            public CustomHierarchy(Guid id, IEnumerable<IMember> members)
            {
                this.id = id;
                // The members are copied into a list here, so later additions to the source
                // collection are not seen.
                this.members = members.ToList();
            }

            public Guid ID { get { return id; } }
            public string UniqueName { get { return id.ToString("B"); } }
            /// <summary>
            /// The caption is the brace-form unique name, since the hierarchy has no name of its
            /// own.
            /// </summary>
            public string Caption { get { return UniqueName; } }
            public string Description { get { return null; } }

            public IMemberDataReader Members
            {
                get { return new Reader(members); }
            }

            public IMemberDataReader GetMembers(string parentUniqueName, bool rootMembersOnly, bool recursive)
            {
                // rootMembersOnly or a null parent both give the members whose ParentUniqueName is
                // null.
                if (rootMembersOnly || parentUniqueName == null)
                {
                    return new Reader(members.Where(m => m.ParentUniqueName == null));
                }
                if (!recursive)
                {
                    return new Reader(members.Where(m => m.ParentUniqueName == parentUniqueName));
                }
                // Descendants at every depth: with A, B under A and C under B, GetPath gives [A]
                // for B and [A, B] for C, so parent A yields B and C but not A itself.
                return new Reader(members.Where(m => GetPath(m.UniqueName).Contains(parentUniqueName)));
            }

            public IMember GetMember(string uniqueName)
            {
                // String equality here is ordinal and case-sensitive; the first match wins and
                // null means no such member.
                return members.FirstOrDefault(m => m.UniqueName == uniqueName);
            }

            public IAscendants GetAscendants(string[] names)
            {
                Ascendants result = new Ascendants();
                // Each name is mapped to its ancestor path; an unknown name gets an empty list,
                // and a repeated name keeps its last path.
                foreach (string name in names)
                {
                    result.Add(name, GetPath(name));
                }
                return result;
            }

            /// <summary>The ancestors of a member from the top down.</summary>
            private IList<string> GetPath(string uniqueName)
            {
                List<string> path = new List<string>();
                IMember member = GetMember(uniqueName);
                // Climbs through ParentUniqueName and inserts each ancestor at the front, so the
                // list reads from the top down; the climb ends at a root or at a parent name that
                // has no member.
                while (member != null && member.ParentUniqueName != null)
                {
                    path.Insert(0, member.ParentUniqueName);
                    member = GetMember(member.ParentUniqueName);
                }
                return path;
            }
        }
    }
}

namespace Torvodex.Common.ObjectModel
{
    using Torvodex.Reporting.Common;

    /// <summary>A variable of the project.</summary>
    public interface IVariable : IVariableBase
    {
    }

    public interface IVariables : IEnumerable
    {
        /// <summary>
        /// Variables are looked up by their GUID.
        /// </summary>
        IVariable this[Guid id] { get; }
    }

    public enum StringType
    {
        Label,
        Text,
        /// <summary>Strings of the string table that no object owns.</summary>
        FreeString
    }

    /// <summary>A string of the string table of the project.</summary>
    public interface IString
    {
        Guid ID { get; }
        string Name { get; }
        /// <summary>The text in the current language.</summary>
        string LocalizedText { get; }
        /// <summary>Reads the string again (after it was edited).</summary>
        bool Refresh();
    }

    /// <summary>The language a project's strings are shown in.</summary>
    public interface ILanguage : IRepositoryObjectServiceProvider
    {
        Guid ID { get; }
    }

    public interface IStrings : IEnumerable
    {
        IString this[Guid id] { get; }
        /// <summary>
        /// Adds a string of the given kind with its name and text and returns it.
        /// </summary>
        IString Add(StringType type, string name, string value);
    }

    public class LanguageEventArgs : EventArgs
    {
        public LanguageEventArgs(string language)
        {
            Language = language;
        }

        public string Language { get; private set; }
    }

    /// <summary>The common subsystem of a project: its variables, strings and language.</summary>
    public interface ICommonSubSystem
    {
        IVariables Variables { get; }
        IStrings Strings { get; }
        /// <summary>The current language; null where none is set.</summary>
        ILanguage Language { get; }
        /// <summary>The pictures, icons, sounds and movies of the project.</summary>
        System.Collections.Generic.IEnumerable<ISharedMedium> SharedMedia { get; }
        /// <summary>
        /// Carries the new language as a string in LanguageEventArgs.
        /// </summary>
        event EventHandler<LanguageEventArgs> LanguageChanged;
    }

    /// <summary>Whether an object was added to or removed from its content package.</summary>
    public enum ContentObjectState
    {
        None,
        Added,
        Removed
    }

    /// <summary>An object that a content package can carry.</summary>
    public interface IContentPackageObject
    {
        IContentPackage Package { get; }
        ContentObjectState ContentState { get; set; }
        bool AddToPackage(IContentPackage package);
        bool RemoveFromPackage();
    }

    /// <summary>The service an object offers to content packages (the object itself).</summary>
    public interface IContentPackageObjectService
    {
    }

    /// <summary>A repository object that hands out the repository objects behind it.</summary>
    public interface IRepositoryObjectServiceProvider
    {
        /// <summary>
        /// The class constraint limits the requested service to reference types.
        /// </summary>
        T Service<T>() where T : class;
    }
}
