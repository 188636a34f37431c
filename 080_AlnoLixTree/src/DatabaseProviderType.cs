/*
 * Represents one data row with an ID, a project reference, a database provider reference, a Name,
 * a Caption and an optional Description, as an object in the tree. RefreshMember copies a DataRow
 * into the fields, and UpdateMember writes them back at the matching DataTable column positions.
 * Setters change a field only when CanChange allows it, then mark the object changed. The Project
 * and DatabaseProvider getters resolve their stored Guid first through the root's cache and
 * otherwise by loading a collection filtered on that ID. History asks the factory for a history
 * collection on every read.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;

namespace AlnoLix.Tree
{
    public class DatabaseProviderType : DataObjectBase
    {
        #region member names
        /// <summary>
        /// Column names in the data row and table, also returned by DataMembers and the Property_
        /// accessors.
        /// </summary>
        internal const string CLASSNAME = "DatabaseProviderType";
        internal const string OBJECT_TYPE = "DatabaseProviderType";
        internal const bool OBJECTGROUP_SSO = false;
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDPROJECT = "IDProject";
        internal const string MEMBER_IDDATABASEPROVIDER = "IDDatabaseProvider";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_CAPTION = "Caption";
        internal const string MEMBER_DESCRIPTION = "Description";
        #endregion

        #region Property Names
        public static string Property_ID { get { return MEMBER_ID; } }
        public static string Property_IDProject { get { return MEMBER_IDPROJECT; } }
        public static string Property_IDDatabaseProvider { get { return MEMBER_IDDATABASEPROVIDER; } }
        public static string Property_Name { get { return MEMBER_NAME; } }
        public static string Property_Caption { get { return MEMBER_CAPTION; } }
        public static string Property_Description { get { return MEMBER_DESCRIPTION; } }
        #endregion

        internal override StringCollection DataMembers()
        {
            // Returns a new collection on each call, in the order ID, IDProject,
            // IDDatabaseProvider, Name, Caption, Description.
            return new StringCollection() { MEMBER_ID, MEMBER_IDPROJECT, MEMBER_IDDATABASEPROVIDER, MEMBER_NAME, MEMBER_CAPTION, MEMBER_DESCRIPTION };
        }

        private Guid m_ID;
        private Guid m_IDProject;
        private Guid m_IDDatabaseProvider;
        /// <summary>
        /// Name and Caption start empty and Description starts null. Clear returns to these values
        /// and also sets both reference IDs to Guid.Empty.
        /// </summary>
        private string m_Name = string.Empty;
        private string m_Caption = string.Empty;
        private string m_Description;

        protected internal DatabaseProviderType(DataCollectionBase Parent, bool ReadOnly) :
            base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// The object's identity is m_ID. The internal overload sets it without marking a change.
        /// </summary>
        public override System.Guid Identification() { return m_ID; }
        internal override void Identification(Guid ID) { m_ID = ID; }
        internal override string IdentificationColumn() { return MEMBER_ID; }
        internal override bool IsSsoMember() { return false; }
        internal override bool MultipleParentType() { return true; }
        public override string IdentificationName()
        {
            OnAccess();
            return m_Name;
        }

        public override string ObjectType() { return OBJECT_TYPE; }
        public static string ObjectName() { return OBJECT_TYPE; }

        protected override void RefreshCollections() { if (ID != Guid.Empty) { } }
        /// <summary>
        /// Returns true for this type.
        /// </summary>
        protected override bool MakeNameUnique() { return true; }

        /// <summary>
        /// Resets every field except m_ID, so the object keeps its identity.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_IDProject = Guid.Empty;
            m_IDDatabaseProvider = Guid.Empty;
            m_Name = string.Empty;
            m_Caption = string.Empty;
            m_Description = null;
        }
        internal override bool SupportLazyLoading() { return false; }

        /// <summary>
        /// The three ID columns are read as text and converted by DWConvertion.ToGuid. Name and
        /// Caption are cast straight to string, so a null in either throws an InvalidCastException,
        /// while Description maps a database null to null.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDProject = DWConvertion.ToGuid(dr[MEMBER_IDPROJECT].ToString());
            m_IDDatabaseProvider = DWConvertion.ToGuid(dr[MEMBER_IDDATABASEPROVIDER].ToString());
            m_Name = (string)dr[MEMBER_NAME];
            m_Caption = (string)dr[MEMBER_CAPTION];
            if (!(dr[MEMBER_DESCRIPTION] is DBNull))
            {
                m_Description = (string)dr[MEMBER_DESCRIPTION];
            }
            else
            {
                m_Description = null;
            }
        }

        /// <summary>
        /// Writes each field at its column's position in dt. A column missing from dt gives IndexOf
        /// -1, and the write then throws an IndexOutOfRangeException.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
            arr[dt.Columns.IndexOf(MEMBER_IDDATABASEPROVIDER)] = m_IDDatabaseProvider;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
            arr[dt.Columns.IndexOf(MEMBER_CAPTION)] = m_Caption;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
        }
        protected override void UpdateMemberFinished()
        {
        }
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (IsValid) { }
        }
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }
        /// <summary>
        /// Writes only when valid and checked out or new. Returns false only when that Update
        /// fails.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Reads the field without OnAccess.
        /// </summary>
        public Guid ID { get { return m_ID; } }

        public DatabaseProviderTypes Parent
        {
            get
            {
                OnAccess();
                return ((DatabaseProviderTypes)(m_Parent));
            }
        }

        /// <summary>
        /// Each read calls the factory with the root and this object; nothing is kept here.
        /// </summary>
        public DatabaseProviderTypeHistories History
        {
            get
            {
                return Root().Factory.CreateDatabaseProviderTypeHistories(Root(), this);
            }
        }

        public Guid IDProject
        {
            get
            {
                OnAccess();
                return m_IDProject;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_IDProject = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Returns null when no project is set. Otherwise the root's cache is tried first. If the
        /// cache holds no Project under that ID, a new collection, read-only like this object, is
        /// loaded with a where clause of WC_PREFIX and ID='&lt;upper-case guid&gt;', then indexed
        /// by that ID.
        /// </summary>
        public Project Project
        {
            get
            {
                OnAccess();
                if (m_IDProject != System.Guid.Empty)
                {
                    ITreeBase Obj = Root().Cache.GetObject(m_IDProject);
                    if (Obj is Project)
                    {
                        return (Project)Obj;
                    }
                    Projects coll = Root().Factory.CreateProjects(null, IsReadOnly);
                    coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProject.ToString().ToUpper() + "'");
                    return coll[m_IDProject];
                }
                return null;
            }
        }

        /// <summary>
        /// Reads and writes the field directly, with no OnAccess, CanChange or SetChanged, so a
        /// value set here is not marked as a change.
        /// </summary>
        public Guid DatabaseProviderID
        {
            get
            {
                return m_IDDatabaseProvider;
            }
            internal set
            {
                m_IDDatabaseProvider = value;
            }
        }

        public DatabaseProvider DatabaseProvider
        {
            get
            {
                OnAccess();
                // Unlike Project, an unset provider makes the getter throw
                // EmptyMemberPropertyException rather than return null.
                if (m_IDDatabaseProvider != System.Guid.Empty)
                {
                    ITreeBase Obj = Root().Cache.GetObject(m_IDDatabaseProvider);
                    if (Obj is DatabaseProvider)
                    {
                        return (DatabaseProvider)Obj;
                    }
                    DatabaseProviders coll = Root().Factory.CreateDatabaseProviders(null, IsReadOnly);
                    coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDDatabaseProvider.ToString().ToUpper() + "'");
                    return coll[m_IDDatabaseProvider];
                }
                throw new EmptyMemberPropertyException(ObjectType(),Identification(),"DatabaseProvider");
            }
            // Inside the CanChange gate, a null value throws DWCoreEmptyArgumentException, and a
            // provider from another root throws InconsistentMemberPropertyException naming both
            // CosIDs. SetChanged runs only after a successful assignment. When CanChange returns
            // false, nothing is checked or set.
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (Root() == value.Root())
                        {
                            m_IDDatabaseProvider = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("DatabaseProvider");
                    }
                    SetChanged();
                }
            }
        }

        public string Name
        {
            get
            {
                OnAccess();
                return m_Name;
            }
            // Refreshes first only if the root allows it. A false CanChange drops the value
            // without marking a change, and the Caption and Description setters work the same way.
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Name = value;
                    SetChanged();
                }
            }
        }

        public string Caption
        {
            get
            {
                OnAccess();
                return m_Caption;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Caption = value;
                    SetChanged();
                }
            }
        }

        public string Description
        {
            get
            {
                OnAccess();
                return m_Description;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Description = value;
                    SetChanged();
                }
            }
        }
    }
}
