/*
 * Represents one stored value of a project variable, optionally tied to a role; an empty role ID
 * marks the default value. RefreshMember fills the ID and both relation IDs from a data row.
 * Content is loaded separately through LoadLazy and tracked by two flags: one says it is loaded or
 * set, the other says it was changed locally. UpdateMember writes all four columns back, and
 * UpdateMemberFinished clears the change flag so FreeUnchangedLazyProperties may drop the text
 * again. Relation getters resolve IDs through the root's cache first and fall back to a filtered
 * collection query.
 */
using System;
using System.Data;

using AlnoLix.Tools;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tree;
using AlnoLix.Tree.Query;

namespace AlnoLix.Tree
{
    public class ProjectVariableRoleValue : DataObjectBase
    {
        #region Constants

        internal const string CLASSNAME = "ProjectVariableRoleValue";

        /// <summary>
        /// Returned by both ObjectType and the static ObjectName, so both report the same type
        /// string.
        /// </summary>
        internal const string OBJECT_TYPE = "ProjectVariableRoleValue";

        /// <summary>
        /// IsSso Classification of this class
        /// </summary>
        internal const bool OBJECTGROUP_SSO = false;

        #endregion

        #region PublicPropertyNames

        /// <summary>
        /// These static properties expose the column names below, for callers that build queries or
        /// read rows.
        /// </summary>
        public static string Property_ID
        {
            get
            {
                return MEMBER_ID;
            }
        }

        public static string Property_IDProjectVariable
        {
            get
            {
                return MEMBER_IDPROJECTVARIABLE;
            }
        }

        public static string Property_IDRole
        {
            get
            {
                return MEMBER_IDROLE;
            }
        }

        public static string Property_Content
        {
            get
            {
                return MEMBER_CONTENT;
            }
        }
        #endregion

        /// <summary>
        /// Column names shared by DataMembers, RefreshMember, UpdateMember and LoadLazy; renaming
        /// one changes every read and write.
        /// </summary>
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDPROJECTVARIABLE = "IDProjectVariable";
        internal const string MEMBER_IDROLE = "IDRole";
        internal const string MEMBER_CONTENT = "Content";

        internal override System.Collections.Specialized.StringCollection DataMembers()
        {
            // A new collection is built on each call, so callers may modify it without affecting
            // later calls.
            return new System.Collections.Specialized.StringCollection { MEMBER_ID, MEMBER_IDPROJECTVARIABLE, MEMBER_IDROLE, MEMBER_CONTENT };
        }

        #region constructor

        protected internal ProjectVariableRoleValue(DataCollectionBase Parent, bool ReadOnly): base(Parent, ReadOnly)
        {
        }

        #endregion

        #region Members

        /// <summary>
        /// Set only through Identification(Guid) or RefreshMember; there is no public setter.
        /// </summary>
        private Guid m_ID;
        #region Basic Properties

        public Guid ID
        {
            get
            {
                return m_ID;
            }
        }

        #endregion

        #region Parent Relation

        public ProjectVariableRoleValues Parent
        {
            get
            {
                OnAccess();
                // The parent field is cast to the values collection, so a parent of another type
                // makes this cast throw.
                return (ProjectVariableRoleValues)m_Parent;
            }
        }
        #endregion

        #region Children Relation

        #endregion

        #region History and Archive
        /// <summary>
        /// Gets the Histories. Use this to get info on the object's saving history.
        /// </summary>
        public ProjectVariableRoleValueHistories History
        {
            get
            {

                // Each access asks the factory for a new histories object with this instance as
                // its parent.
                return Root().Factory.CreateProjectVariableRoleValueHistories(Root(), this);
            }
        }

        #endregion

        #region Properties

        // GET/SET Functions
        //Obligatory Relation Member

        // IDProjectVariable
        private Guid m_IDProjectVariable;



        public Guid ProjectVariableID
        {
            get
            {

                return m_IDProjectVariable;
            }
            // The internal setter assigns the raw ID without CanChange or SetChanged, so the
            // object is not marked changed.
            internal set
            {

                m_IDProjectVariable = value;
            }
        }

        public ProjectVariable ProjectVariable
        {
            get
            {
                OnAccess();
                if (m_IDProjectVariable != Guid.Empty)
                {

                    // The cache is tried first. If it holds no ProjectVariable under this ID, a
                    // collection filtered on the upper-cased ID is loaded and indexed by the ID.
                    ITreeBase obj = Root().Cache.GetObject(m_IDProjectVariable);
                    if (obj is ProjectVariable)
                        return (ProjectVariable)obj;
                    ProjectVariables coll = Root().Factory.CreateProjectVariables(null, IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDProjectVariable.ToString().ToUpper() + "'");
                    return coll[m_IDProjectVariable];
                }
                else
                {
                    // The variable relation is obligatory, so an empty ID throws instead of
                    // returning null.
                    throw new EmptyMemberPropertyException(ObjectType(), this.Identification(), "ProjectVariable");
                }

            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                    OnAccess();
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        // Both objects must share one root; a variable from another root throws
                        // with both root IDs.
                        if (Root() == value.Root())
                        {
                            m_IDProjectVariable = value.Identification();

                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("ProjectVariable");
                    }

                    // Reached only when CanChange allowed the edit; a refused edit leaves the ID
                    // and change state untouched.
                    SetChanged();

                }
            }


        }
        // optional Relation Member

        // IDProjectOrModelRole
        private Guid m_IDRole;


        public Guid ProjectOrModelRoleID
        {
            get
            {

                // Holds the same field that ProjectRole reads and writes, so either setter changes
                // both properties.
                return m_IDRole;
            }
            internal set
            {

                m_IDRole = value;
            }
        }

        public ReportingRole ProjectOrModelRole
        {
            get
            {

                OnAccess();
                if (m_IDRole != Guid.Empty)
                {

                    ITreeBase obj = Root().Cache.GetObject(m_IDRole);
                    if (obj is ReportingRole)
                        return (ReportingRole)obj;
                    ReportingRoles coll = Root().Factory.CreateReportingRoles(null, IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
                    return coll[m_IDRole];
                }
                else
                {
                    // The role is optional, so an empty ID yields null rather than an exception.
                    return null;
                }



            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                    OnAccess();
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (Root() == value.Root())
                        {
                            m_IDRole = value.Identification();
                        }
                        else
                        {
                            // Unlike the variable setter, a role from a foreign root is not
                            // rejected; it clears the role and so turns this into the default
                            // value.
                            m_IDRole = Guid.Empty;
                        }
                    }
                    else
                    {
                        m_IDRole = Guid.Empty;
                    }

                    SetChanged();

                }
            }


        }
        // optional Atom Member


        // Content
        private string m_Content;
        /// <summary>
        /// True once Content has been loaded from a row or assigned, so the getter need not load it
        /// again.
        /// </summary>
        private bool m_Lazy_Content;
        /// <summary>
        /// True from a local assignment until the update finishes or a reload replaces the text; it
        /// keeps FreeUnchangedLazyProperties from dropping unsaved text.
        /// </summary>
        private bool m_Changed_Content;


        public string Content
        {
            get
            {

                OnAccess();
                if (!m_Lazy_Content)
                {
                    // Loads only when the base reports the lazy data as not yet loaded; passing
                    // true forces a fresh read.
                    if (!LazyLoaded())
                        LoadLazyProperties(true);
                }
                return m_Content;
            }

            set
            {
                if (Root().AllowSetterToRefreshMember)
                    OnAccess();
                if (CanChange(true))
                {
                    m_Content = value;
                    // Marking the value as loaded stops the next get from reloading and
                    // overwriting the text just assigned.
                    m_Lazy_Content = true;
                    m_Changed_Content = true;
                    SetChanged();
                }
            }
        }
        #endregion

        #region ExtendedProperties
        /// <summary>
        /// Gets a value indicating whether the value is default (i.e. the value without role association, IDRole = Empty).
        /// </summary>
        public bool IsDefault
        {
            get
            {
                // A null role is stored as an empty ID by RefreshMember and written back as DBNull
                // by UpdateMember.
                return m_IDRole == Guid.Empty;
            }
        }
        /// <summary>
        /// extended property: role info
        /// returns Project Role, but may be read-only (model) role
        /// </summary>
        public ProjectRole ProjectRole
        {
            get
            {
                OnAccess();
                if (m_IDRole != Guid.Empty)
                {
                    // The ID is the same as for ProjectOrModelRole, but typed as ProjectRole. If
                    // the cache holds some other role type, a query is run, and an empty result
                    // gives null.
                    ITreeBase obj = Root().Cache.GetObject(m_IDRole);
                    if (obj is ProjectRole)
                        return (ProjectRole)obj;
                    ProjectRoles coll = Root().Factory.CreateProjectRoles(null, IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
                    if (coll.Count > 0)
                        return coll[m_IDRole];
                }
                return null;
            }
            set
            {


                // Unlike the other setters, this one does not refresh first.
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (Root() == value.Root())
                        {
                            m_IDRole = value.Identification();
                        }
                        else
                        {
                            m_IDRole = Guid.Empty;
                        }
                    }
                    else
                    {
                        m_IDRole = Guid.Empty;
                    }

                    SetChanged();

                }
            }
        }


        #endregion

        #region internal

        public override Guid Identification()
        {
            return m_ID;
        }
        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }

        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }
        internal override bool IsSsoMember()
        {
            return OBJECTGROUP_SSO;
        }
        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// An empty name is returned, so this object has no display name to show or keep unique.
        /// </summary>
        public override string IdentificationName()
        {

            return string.Empty;

        }
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }
        protected override void RefreshCollections()
        {
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }
        /// <summary>
        /// The ID is kept while the relations and Content return to their unloaded state, so the
        /// next Content read loads again.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_IDProjectVariable = Guid.Empty;
            m_IDRole = Guid.Empty;
            m_Content = null;
            m_Lazy_Content = false;
            m_Changed_Content = false;
        }
        internal override bool SupportLazyLoading()
        {
            return true;
        }
        /// <summary>
        /// Only the eager columns are read here; Content is left to LoadLazy. A DBNull role becomes
        /// Guid.Empty, which makes this the default value.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {

            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDProjectVariable = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTVARIABLE].ToString());
            if (!(dr[MEMBER_IDROLE] is System.DBNull))
            {
                m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
            }
            else
            {
                m_IDRole = Guid.Empty;
            }



        }
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // load all lazy atomic properties that are not set before an update process, otherwise null values will be saved to DB. 
            if (!LazyLoaded()) { LoadLazyProperties(true); }


            // Each slot is found by column name, so the order of columns in the table does not
            // matter.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDPROJECTVARIABLE)] = m_IDProjectVariable;

            // An empty role is written as DBNull, which matches the reverse mapping in
            // RefreshMember.
            if (m_IDRole == Guid.Empty)
                arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = DBNull.Value;
            else
                arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
            arr[dt.Columns.IndexOf(MEMBER_CONTENT)] = m_Content;



        }
        protected override void UpdateMemberFinished()
        {
            // After a save the text counts as unchanged again, so it may be freed and reloaded
            // later.
            m_Changed_Content = false;

        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (IsValid)
            {
                // property member Content
                if (!m_Lazy_Content || (m_Lazy_Content && (refresh != false)))
                {
                    if (!(dr[MEMBER_CONTENT] is System.DBNull))
                    {
                        m_Content = (string)dr[MEMBER_CONTENT];
                    }
                    else
                    {
                        m_Content = null;
                    }



                    m_Lazy_Content = true;
                    m_Changed_Content = false;


                }
            }
        }
        /// <summary>
        /// Drops Content only when it is loaded and unchanged; the next get reloads it, while
        /// edited text stays until saved.
        /// </summary>
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            // property member Content
            if (m_Lazy_Content)
            {
                if (!m_Changed_Content)
                {
                    m_Lazy_Content = false;
                    m_Content = null;
                }
            }
        }

        /// <summary>
        /// This object has no child collections. It updates itself only when valid and either
        /// checked out or new, and it returns false only when that update fails.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!Update(throwException))
                        return false;
                }
            }
            return true;
        }
        #endregion
        #endregion
    }
}
