using System;
using System.Collections;
using System.Collections.Generic;

namespace Torvodex.Reporting.DatabaseInterfaces
{
    /// <summary>
    /// The host's access to database drivers: opens the database behind a connection string (for
    /// an OLAP alias an object of the OLAP database object model).
    /// </summary>
    public interface IDatabaseDriverBridge
    {
        object Open(DatabaseDescriptor descriptor, string connectionString, string user, string password);
    }
}

namespace Torvodex.Reporting.DatabaseObjectModel
{
    /// <summary>An object of a database with its names.</summary>
    public interface INamedDbObject
    {
        string UniqueName { get; }
        string Caption { get; }
        string Description { get; }
    }

    /// <summary>A member of a custom (project-defined) hierarchy.</summary>
    public interface IMember
    {
        string UniqueName { get; }
        string Caption { get; }
        string ParentUniqueName { get; }
    }

    /// <summary>Members of a custom hierarchy in hierarchy order (each parent before its children).</summary>
    public interface IMembers : IEnumerable<IMember>
    {
        int Count { get; }
        void Add(IMember member);
    }

    /// <summary>Reads members one after another.</summary>
    public interface IMemberDataReader
    {
        bool Read();
        IMember Current { get; }
    }

    /// <summary>The ancestors of members, each from the top down.</summary>
    public interface IAscendants
    {
        IList<string> this[string member] { get; }
    }

    /// <summary>A hierarchy of any database (OLAP, custom, list).</summary>
    public interface IHierarchyBase : INamedDbObject
    {
    }

    /// <summary>
    /// A node of the OLAP metadata tree (aliases, cubes, dimensions) that the built-in metadata
    /// hierarchy lists.
    /// </summary>
    public interface IOlapMetaDataMember
    {
        string UniqueName { get; }
        string Caption { get; }
        IEnumerable<IOlapMetaDataMember> Children { get; }
    }
}

namespace Torvodex.Reporting.DatabaseObjectModel.Olap
{
    /// <summary>Cube kinds as the OLAP server reports them.</summary>
    public enum CubeType
    {
        UNKNOWN,
        DATACUBE,
        ALEAVIRTUALCUBE,
        ALEACUBEACCESS,
        ALEADIMENSIONACCESS,
        ALEAMULTIDIMENSIONACCESS,
        ALEASYSTEM
    }

    public enum CubeWritableState
    {
        ReadOnly,
        Writable
    }

    /// <summary>A key performance indicator of a cube.</summary>
    public interface IKPI : INamedDbObject
    {
        string DisplayFolder { get; }
    }

    /// <summary>A named set of a dimension or hierarchy.</summary>
    public interface INamedSet : INamedDbObject
    {
        string Expression { get; }
    }

    /// <summary>Receives what the server knows of a validated member.</summary>
    public interface IOlapMemberInfo
    {
        void SetMemberInfo(string uniqueName, string caption, int levelNumber);
    }

    public enum SapVariableEntryType
    {
        Optional,
        Mandatory,
        MandatoryNotInitial
    }

    /// <summary>A variable of an SAP BW query cube, read from the server.</summary>
    public class SapVariable
    {
        private readonly SapVariables parent;

        public SapVariable(SapVariables parent)
        {
            this.parent = parent;
        }

        public SapVariables Parent
        {
            get { return parent; }
        }

        public string UniqueName { get; set; }
        public string Caption { get; set; }
        public SapVariableEntryType EntryType { get; set; }

        /// <summary>The value the variable is sent with; a database keeps the one it read.</summary>
        public virtual string Value
        {
            get { return DefaultValue; }
        }

        public string DefaultValue { get; set; }

        /// <summary>The database alias (object model) the cube of the variable was read through.</summary>
        public object ParentDatabaseAlias
        {
            get { return parent == null ? null : parent.ParentDatabaseAlias; }
        }

        public string ParentCubeUniqueName
        {
            get { return parent == null ? null : parent.ParentCubeUniqueName; }
        }
    }

    /// <summary>The SAP variables of one cube.</summary>
    public class SapVariables : IEnumerable<SapVariable>
    {
        private readonly List<SapVariable> items = new List<SapVariable>();

        public object ParentDatabaseAlias { get; set; }
        public string ParentCubeUniqueName { get; set; }

        public int Count
        {
            get { return items.Count; }
        }

        public SapVariable this[string uniqueName]
        {
            get { return items.Find(v => string.Equals(v.UniqueName, uniqueName, StringComparison.OrdinalIgnoreCase)); }
        }

        public void Add(SapVariable variable)
        {
            items.Add(variable);
        }

        public IEnumerator<SapVariable> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>
    /// Creates the objects a database hands to the object model, so that the object model can
    /// put its own derived classes in their place.
    /// </summary>
    public interface IOlapFactory
    {
        SapVariables CreateSapVariables(object databaseAlias, string cubeUniqueName);
        SapVariable CreateSapVariable(SapVariables parent);
    }
}

namespace Torvodex.Reporting.DatabaseObjectModel.Custom
{
    /// <summary>A hierarchy whose members the project defines (string hierarchies).</summary>
    public interface ICustomHierarchy : IHierarchyBase
    {
        Guid ID { get; }
        IMemberDataReader Members { get; }
        IMemberDataReader GetMembers(string parentUniqueName, bool rootMembersOnly, bool recursive);
        IMember GetMember(string uniqueName);
        IAscendants GetAscendants(string[] members);
    }
}

namespace Torvodex.Reporting.DatabaseObjectModel.DataLink
{
    /// <summary>A DataLink (relational query) database behind an alias.</summary>
    public interface IDataLinkDatabase
    {
    }
}

namespace Torvodex.Reporting.DatabaseObjectModel.BIS
{
    /// <summary>A BIS (export service) database behind an alias.</summary>
    public interface IBISDatabase
    {
    }
}

namespace Torvodex.Reporting.DatabaseObjectModel.Olap
{
    /// <summary>Whether a member property is one of the server's own (KEY, ID, NAME) or a user one.</summary>
    public enum MemberPropertyType
    {
        Unknown,
        SYSTEM,
        USER
    }
}
