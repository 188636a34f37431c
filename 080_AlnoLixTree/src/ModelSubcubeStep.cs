namespace AlnoLix.Tree
{
    using AlnoLix.Tools;
    using System;
    using System.Collections.Specialized;
    using System.Data;
    
    /// <summary>
    /// <para>DWCore is a library to work with DW. To use DWCore functionalities like object access, before all is necessary a DWSubSession started with server.<see cref="AlnoLix.ServerConnect.DWSubSession"/></para>
    /// <para>Every instance of the server class hierarchy is derived of <see cref="AlnoLix.Tree.ITreeBase"/></para>
    /// <para>
    /// ModelSubcubeStep Class supports:
    /// <list type="table">
    /// <item><term>Represents a single, predefined data update step</term><description> </description></item>
    /// </list>
    /// </para>
    /// </summary>
    /// <remarks>
    /// <para>Example for Iteration: [Projectnames.ModelSubcubeSteps/ModelSubcubeStep]</para>
    /// <para>Example for Elements:  [Projectnames.ModelSubcubeSteps/ModelSubcubeStep]:[Elementname]</para>
    /// <para>Example for XPath in DWScript: [/ModelSubcubeSteps/ModelSubcubeStep]:[Elementname]</para>
    /// </remarks>

    public class ModelSubcubeStep : DataObjectBase
    {

        #region         MetaInformation

        /// <summary>
        /// ModelSubcubeStep is a string constant that stands for ModelSubcubeStep for instance used by Exceptions.
        /// </summary>
        internal const string CLASSNAME              = "ModelSubcubeStep";

        /// <summary>
        /// ObjectType of  ModelSubcubeStep instances as defined in dwconnect.xml.
        /// </summary>
        internal const string OBJECT_TYPE            = "ModelSubcubeStep";

        /// <summary>
        /// IsSSO is a boolean constant that stands for the value which is isso from the table in dwconnect.xml.
        /// </summary>
        internal const bool OBJECTGROUP_SSO          = false;

        /// <summary>
        /// Datamenber ID of ModelSubcubeStep instances stands for data base member ID. (It may be used in a DWScript when access the data base directly.)
        /// </summary>
        internal const string MEMBER_ID              = "ID";

        /// <summary>
        /// Datamenber Ordinal of ModelSubcubeStep instances stands for data base member Ordinal. (It may be used in a DWScript when access the data base directly.)
        /// </summary>
        internal const string MEMBER_ORDINAL         = "Ordinal";

        /// <summary>
        /// Datamenber IDModelSubcube of ModelSubcubeStep instances stands for data base member IDModelSubcube. (It may be used in a DWScript when access the data base directly.)
        /// </summary>
        internal const string MEMBER_IDMODELSUBCUBE  = "IDModelSubcube";

        /// <summary>
        /// Datamenber IDProjectCommand of ModelSubcubeStep instances stands for data base member IDProjectCommand. (It may be used in a DWScript when access the data base directly.)
        /// </summary>
        internal const string MEMBER_IDPROJECTCOMMAND = "IDProjectCommand";

        /// <summary>
        /// Datamenber MDXElementColumnSource of ModelSubcubeStep instances stands for data base member MDXElementColumnSource. (It may be used in a DWScript when access the data base directly.)
        /// </summary>
        internal const string MEMBER_MDXELEMENTCOLUMNSOURCE = "MDXElementColumnSource";

        /// <summary>
        /// Datamenber MDXElementRowSource of ModelSubcubeStep instances stands for data base member MDXElementRowSource. (It may be used in a DWScript when access the data base directly.)
        /// </summary>
        internal const string MEMBER_MDXELEMENTROWSOURCE = "MDXElementRowSource";

        /// <summary>
        /// Datamenber MDXSlicerMap of ModelSubcubeStep instances stands for data base member MDXSlicerMap. (It may be used in a DWScript when access the data base directly.)
        /// </summary>
        internal const string MEMBER_MDXSLICERMAP    = "MDXSlicerMap";
        #endregion






        /// <summary>
        /// Static accessors expose the column names so callers can build queries without
        /// hard-coding strings. Each returns the matching MEMBER_ constant, so renaming a constant
        /// changes the public value too.
        /// </summary>
        public static string Property_ID
        {
            get { return MEMBER_ID; }
        }
        public static string Property_Ordinal
        {
            get { return MEMBER_ORDINAL; }
        }
        public static string Property_IDModelSubcube
        {
            get { return MEMBER_IDMODELSUBCUBE; }
        }
        public static string Property_IDProjectCommand
        {
            get { return MEMBER_IDPROJECTCOMMAND; }
        }
        public static string Property_MDXElementColumnSource
        {
            get { return MEMBER_MDXELEMENTCOLUMNSOURCE; }
        }
        public static string Property_MDXElementRowSource
        {
            get { return MEMBER_MDXELEMENTROWSOURCE; }
        }
        public static string Property_MDXSlicerMap
        {
            get { return MEMBER_MDXSLICERMAP; }
        }

        /// <summary>
        /// The column list used for loading and saving. It must name every column that
        /// RefreshMember reads and UpdateMember writes, or those members will not round-trip.
        /// </summary>
        internal override StringCollection DataMembers()
        { return new StringCollection() { MEMBER_ID, MEMBER_ORDINAL, MEMBER_IDMODELSUBCUBE, MEMBER_IDPROJECTCOMMAND, MEMBER_MDXELEMENTCOLUMNSOURCE, MEMBER_MDXELEMENTROWSOURCE, MEMBER_MDXSLICERMAP }; }

        #region      Constructor
        /// <summary> 
        /// You should not call the Copnstructor yourself.
        /// </summary>
        internal protected ModelSubcubeStep(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }
        #endregion

        #region      Callbacks

        /// <summary>
        /// The Guid key of this step. Parent collections and the cache look objects up by this
        /// value.
        /// </summary>
        public override System.Guid Identification() { return m_ID; }

        internal override void Identification(Guid ID) { m_ID = ID; }

        /// <summary>
        /// The member ID, used in a DWScript for direct data base SQL query, independent of the current language. (It may be used in a query, but please check the data model yourself.)
        /// </summary>
        internal override string IdentificationColumn() { return MEMBER_ID; }

        /// <summary>
        /// The internal API uses this function to check results from the server.
        /// </summary>
        internal override bool IsSsoMember() { return false; }

        /// <summary>
        /// The internal API uses this function to check results from the server.
        /// </summary>
        internal override bool MultipleParentType() { return true; }

        /// <summary>
        /// Returns an empty string, instances of this class have no identifying name.
        /// </summary>
        public override string IdentificationName() { return string.Empty; }

        /// <summary>
        /// Returns a string that represents the type of this class, e.g. to use in a DWScript.
        /// </summary>
        public override string ObjectType() { return OBJECT_TYPE; }

        /// <summary>
        /// Returns an ObjectType() that represents the type of this  singular class instance, e.g. to use in a DWScript (NON locale depends).
        /// </summary>
        public static string ObjectName() { return OBJECT_TYPE; }

        protected override void RefreshCollections()
        {
            // A step with an empty ID counts as new. This step has no child collections to reload,
            // so nothing is done with the flag.
            bool isnew  = (ID == System.Guid.Empty);

        }

        /// <summary>
        /// Returns false, names of instances of this class need not be unique.
        /// </summary>
        protected override bool MakeNameUnique() { return false; }

        /// <summary>
        /// Resets every member to its unloaded default. Guids go back to Empty and the MDX strings
        /// go back to null, matching what RefreshMember sets for DBNull columns.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();

            m_Ordinal                  = 0;
            m_IDModelSubcube                  = System.Guid.Empty;
            m_IDProjectCommand                  = System.Guid.Empty;
            m_MDXElementColumnSource                  = null;
            m_MDXElementRowSource                  = null;
            m_MDXSlicerMap                  = null;
        }

        /// <summary>        
        /// The internal API uses this function to check if lazy loading is enabled.
        /// </summary>
        internal override bool SupportLazyLoading() { return false; }

        /// <summary>
        /// Copies one database row into the fields. ID, Ordinal and IDModelSubcube are read without
        /// a DBNull check, so those columns must always hold a value. The Guid columns are
        /// converted through their string form.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID                       = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_Ordinal                  = System.Convert.ToInt32(dr[MEMBER_ORDINAL]);
            m_IDModelSubcube                  = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDMODELSUBCUBE].ToString());
            // IDProjectCommand is optional. DBNull maps to Guid.Empty, and UpdateMember maps
            // Guid.Empty back to DBNull, so a missing command round-trips.
            if (dr[MEMBER_IDPROJECTCOMMAND] is System.DBNull == false)
            {
                m_IDProjectCommand                  = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPROJECTCOMMAND].ToString());
            }
            else
            {
                m_IDProjectCommand                  = System.Guid.Empty;
            }
            // The three MDX columns are optional. DBNull maps to null here, and null is written
            // back unchanged by UpdateMember.
            if (dr[MEMBER_MDXELEMENTCOLUMNSOURCE] is System.DBNull == false)
            {
                m_MDXElementColumnSource                  = (string)dr[MEMBER_MDXELEMENTCOLUMNSOURCE];
            }
            else
            {
                m_MDXElementColumnSource                  = null;
            }
            if (dr[MEMBER_MDXELEMENTROWSOURCE] is System.DBNull == false)
            {
                m_MDXElementRowSource                  = (string)dr[MEMBER_MDXELEMENTROWSOURCE];
            }
            else
            {
                m_MDXElementRowSource                  = null;
            }
            if (dr[MEMBER_MDXSLICERMAP] is System.DBNull == false)
            {
                m_MDXSlicerMap                  = (string)dr[MEMBER_MDXSLICERMAP];
            }
            else
            {
                m_MDXSlicerMap                  = null;
            }
        }

        /// <summary>
        /// Fills the row array by looking up column positions by name, so the column order of dt
        /// does not matter. Each name must exist in dt, or IndexOf returns -1 and the assignment
        /// throws.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
            arr[dt.Columns.IndexOf(MEMBER_IDMODELSUBCUBE)] = m_IDModelSubcube;
            // Guid.Empty means no project command and is stored as DBNull. The rule is symmetric
            // with RefreshMember.
            if (m_IDProjectCommand == System.Guid.Empty)
            {
                arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = m_IDProjectCommand;
            }
            arr[dt.Columns.IndexOf(MEMBER_MDXELEMENTCOLUMNSOURCE)] = m_MDXElementColumnSource;
            arr[dt.Columns.IndexOf(MEMBER_MDXELEMENTROWSOURCE)] = m_MDXElementRowSource;
            arr[dt.Columns.IndexOf(MEMBER_MDXSLICERMAP)] = m_MDXSlicerMap;
        }

        protected override void UpdateMemberFinished()
        {
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            bool valid = IsValid;
        }

        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }

        /// <summary>
        /// Saves only valid objects that are checked out or new. Other objects count as success
        /// without touching the database. This class has no child collections, so the recursive
        /// flag has no effect.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (Update(throwException) == false)
                    {
                        return false;
                    }
                }
            }
            return true;
        }
        #endregion



        public System.Guid ID
        {
            get { return m_ID; }
        }
        public ModelSubcubeSteps Parent
        {
            get { OnAccess(); return ((ModelSubcubeSteps)m_Parent); }
        }
        /// <summary>
        /// Each access builds a fresh history collection through the factory, with this step as its
        /// parent. Callers that need it more than once should keep the result.
        /// </summary>
        public ModelSubcubeStepHistories History
        {
            get
            {
                return this.Root().Factory.CreateModelSubcubeStepHistories(this.Root(), this);
            }
        }

        public int Ordinal
        {
            get
            {
                OnAccess();
                return m_Ordinal;
            }
            // The setter refreshes from the server first only when the root allows it. The value
            // is stored and the object marked changed only if CanChange(true) permits editing.
            set
            {
                if (this.Root().AllowSetterToRefreshMember == true)
                {
                    OnAccess();
                }
                if (this.CanChange(true))
                {
                    m_Ordinal = value;
                    SetChanged();
                }
            }
        }
        public System.Guid IDModelSubcube
        {
            get
            {
                OnAccess();
                return m_IDModelSubcube;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember == true)
                {
                    OnAccess();
                }
                if (this.CanChange(true))
                {
                    m_IDModelSubcube = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// The cache is checked first. On a miss, a one-row collection is loaded with a where
        /// clause on the upper-case Guid. Returns null when no subcube is set. Unlike the other
        /// getters, this one does not call OnAccess before reading the ID.
        /// </summary>
        public ModelSubcube ModelSubcube
        {
            get
            {
                if (m_IDModelSubcube != System.Guid.Empty)
                {
                    ITreeBase cached = this.Root().Cache.GetObject(m_IDModelSubcube);
                    if (cached is ModelSubcube)
                    {
                        return (ModelSubcube)cached;
                    }
                    ModelSubcubes coll = this.Root().Factory.CreateModelSubcubes(null, IsReadOnly);
                    coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDModelSubcube.ToString().ToUpper() + "'");
                    return coll[m_IDModelSubcube];
                }
                return null;
            }
        }
        /// <summary>
        /// Raw ID access with no OnAccess call and no change tracking. The internal setter bypasses
        /// CanChange and SetChanged, so the change is not marked for saving.
        /// </summary>
        public System.Guid ProjectCommandID
        {
            get
            {
                return m_IDProjectCommand;
            }
            internal set
            {
                m_IDProjectCommand=value;
            }
        }
        /// <summary>
        /// Resolves the referenced command the same way ModelSubcube does: the cache first, then a
        /// filtered load. Returns null when the ID is Guid.Empty.
        /// </summary>
        public ProjectCommand ProjectCommand
        {
            get
            {
                OnAccess();
                if (m_IDProjectCommand != System.Guid.Empty)
                {
                    ITreeBase cached = this.Root().Cache.GetObject(m_IDProjectCommand);
                    if (cached is ProjectCommand)
                    {
                        return (ProjectCommand)cached;
                    }
                    ProjectCommands coll = this.Root().Factory.CreateProjectCommands(null, IsReadOnly);
                    coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProjectCommand.ToString().ToUpper() + "'");
                    return coll[m_IDProjectCommand];
                }
                return null;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember == true)
                {
                    OnAccess();
                }
                if (this.CanChange(true))
                {
                    if (value != null)
                    {
                        // Only a command from the same root is linked. A command from another
                        // root, or null, clears the reference to Guid.Empty, which is still marked
                        // as a change.
                        if (this.Root() == value.Root())
                        {
                            m_IDProjectCommand = (value).Identification();
                        }
                        else
                        {
                            m_IDProjectCommand = System.Guid.Empty;
                        }
                    }
                    else
                    {
                        m_IDProjectCommand = System.Guid.Empty;
                    }
                    SetChanged();
                }
            }
        }
        public string MDXElementColumnSource
        {
            get
            {
                OnAccess();
                return m_MDXElementColumnSource;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember == true)
                {
                    OnAccess();
                }
                if (this.CanChange(true))
                {
                    m_MDXElementColumnSource = value;
                    SetChanged();
                }
            }
        }
        public string MDXElementRowSource
        {
            get
            {
                OnAccess();
                return m_MDXElementRowSource;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember == true)
                {
                    OnAccess();
                }
                if (this.CanChange(true))
                {
                    m_MDXElementRowSource = value;
                    SetChanged();
                }
            }
        }
        public string MDXSlicerMap
        {
            get
            {
                OnAccess();
                return m_MDXSlicerMap;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember == true)
                {
                    OnAccess();
                }
                if (this.CanChange(true))
                {
                    m_MDXSlicerMap = value;
                    SetChanged();
                }
            }
        }
        private System.Guid m_ID;
        private int m_Ordinal;
        private System.Guid m_IDModelSubcube;
        private System.Guid m_IDProjectCommand;
        private string m_MDXElementColumnSource;
        private string m_MDXElementRowSource;
        private string m_MDXSlicerMap;
    }
}
