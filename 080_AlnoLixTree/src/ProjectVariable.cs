/*
 * Represents a named project variable with an optional link to project content and two child
 * collections, role values and per-user values, that are created on first access. Persistence
 * follows the DataObjectBase cycle: RefreshMember fills fields from a row, UpdateMember writes
 * them back, and UpdateWithChildCollections saves the row and then any child collections already
 * created. The lookup methods build filtered value collections from the variable's upper-case ID.
 * GetInheritedValue picks the current user's value first, then the value for the user's preferred
 * reporting role, then the global value. m_UserVariableValue caches the current user's value and
 * is shared by CurrentUserValue and CreateVariableValue.
 */
using AlnoLix.ServerAPI.Serialize;
using AlnoLix.Tools;
using System;
using System.Collections.Specialized;
using System.Data;
using System.Xml.Serialization;

namespace AlnoLix.Tree
{
    public class ProjectVariable : DataObjectBase
    {
        #region  Member Constants
        internal const string CLASSNAME = "ProjectVariable";
        internal const string OBJECT_TYPE = "ProjectVariable";
        internal const bool OBJECTGROUP_SSO = false;
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDPROJECT = "IDProject";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_OLDNAME = "OldName";
        internal const string MEMBER_PERSISTENCY = "Persistency";
        internal const string MEMBER_IDPROJECTCONTENT = "IDProjectContent";
        internal const string MEMBER_PROJECTCONTENTSTATE = "ProjectContentState";
        #endregion

        #region Attributes
        private Guid m_ID;
        private Guid m_IDProject;
        /// <summary>
        /// Starts as an empty string rather than null, and Clear resets it the same way.
        /// </summary>
        private string m_Name = String.Empty;
        private string m_Description;
        private string m_OldName;
        private int m_Persistency;
        private Guid m_IDProjectContent;
        private int m_ProjectContentState;

        public static string Property_ID { get { return MEMBER_ID; } }
        public static string Property_IDProject { get { return MEMBER_IDPROJECT; } }
        public static string Property_Name { get { return MEMBER_NAME; } }
        public static string Property_Description { get { return MEMBER_DESCRIPTION; } }
        public static string Property_OldName { get { return MEMBER_OLDNAME; } }
        public static string Property_Persistency { get { return MEMBER_PERSISTENCY; } }
        public static string Property_IDProjectContent { get { return MEMBER_IDPROJECTCONTENT; } }
        public static string Property_ProjectContentState { get { return MEMBER_PROJECTCONTENTSTATE; } }

        /// <summary>
        /// Lists the eight persisted columns, which must stay in step with RefreshMember and
        /// UpdateMember.
        /// </summary>
        internal override StringCollection DataMembers()
        {
        	StringCollection sc = new StringCollection();
        	sc.Add(MEMBER_ID);
        	sc.Add(MEMBER_IDPROJECT);
        	sc.Add(MEMBER_NAME);
        	sc.Add(MEMBER_DESCRIPTION);
        	sc.Add(MEMBER_OLDNAME);
        	sc.Add(MEMBER_PERSISTENCY);
        	sc.Add(MEMBER_IDPROJECTCONTENT);
        	sc.Add(MEMBER_PROJECTCONTENTSTATE);
        	return sc;
        }


        #endregion
        #region Constructors
        //=== These are internal constructors
        protected internal ProjectVariable(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {

        }
        #endregion

        //... OPERATIONAL METHODS ...
        #region Identity
        //=== Returns the ID of the object
        public override Guid Identification()
        {
            return m_ID;
        }
        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }
        //=== Returns the Identification MEMBER of the object
        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }
        //=== Returns true if the object is a sso member
        internal override bool IsSsoMember()
        {
            return false;
        }
        //=== Returns true if the object can have multiple parent types
        internal override bool MultipleParentType()
        {
            return true;
        }
        //=== Returns the Identification NAME of the object
        public override string IdentificationName()
        {
            // The identification name is the Name value after the member is loaded; MakeNameUnique
            // returns true for this type.
            OnAccess();
            return m_Name;
        }
        //=== Returns a string that describes the Object Name
        public override string ObjectType()
        {
            // Returns a literal equal to OBJECT_TYPE; keep the two in step if either changes.
            return "ProjectVariable";
        }
        //=== Returns a string that describes the Object Name
        public static string ObjectName()
        {
            return "ProjectVariable";
        }
        #endregion
        #region Refresh
        //=== Forces the re-initialization of the collection members
        protected override void RefreshCollections()
        {
            if (this.ID == Guid.Empty)
            {
                return;
            }

            if (m_ProjectVariableRoleValues != null)
            {
                m_ProjectVariableRoleValues.ForceRefresh();
            }

            if (m_ProjectVariableValues != null)
            {
                m_ProjectVariableValues.ForceRefresh();
            }
        }
        #endregion
        #region Check
        //=== Return true if object needs to make sure that it shares a unique name with other instances
        protected override bool MakeNameUnique()
        {
            return true;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Dropping both child collection references makes the next property read create and
        /// initialise them again. m_ID and m_UserVariableValue are not reset here.
        /// </summary>
        protected internal override void Clear()
        {
        	base.Clear();
            	m_IDProject = Guid.Empty;
            	m_Name = String.Empty;
            	m_Description = null;
            	m_OldName = null;
            	m_Persistency = 0;
            	m_IDProjectContent = Guid.Empty;
            	m_ProjectContentState = 0;
            	m_ProjectVariableRoleValues = null;
            	m_ProjectVariableValues = null;
        }
        #endregion
       #region Lazy Loading
        //=== Returns true if this class supports lazy loading
        internal override bool SupportLazyLoading()
        {
        	return false;
        }
        #endregion
        #region Persistence INTERNAL
        /// <summary>
        /// Name is cast with no DBNull check, and Persistency and ProjectContentState go through
        /// Convert.ToInt32, so those columns must hold values; a NULL there throws
        /// InvalidCastException. Description and OldName may be NULL and become null, and a NULL
        /// IDProjectContent becomes Guid.Empty.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDProject = DWConvertion.ToGuid(dr[MEMBER_IDPROJECT].ToString());
            m_Name = (String)dr[MEMBER_NAME];
            if (dr[MEMBER_DESCRIPTION] is System.DBNull)
            {
                m_Description = null;
            }
            else
            {
                m_Description = (String)dr[MEMBER_DESCRIPTION];

            }
            if (dr[MEMBER_OLDNAME] is System.DBNull)
            {
                m_OldName = null;
            }
            else
            {
                m_OldName = (String)dr[MEMBER_OLDNAME];

            }
            m_Persistency = Convert.ToInt32(dr[MEMBER_PERSISTENCY]);
            if (dr[MEMBER_IDPROJECTCONTENT] is System.DBNull)
            {
                m_IDProjectContent = Guid.Empty;
            }
            else
            {
                m_IDProjectContent =  DWConvertion.ToGuid(dr[MEMBER_IDPROJECTCONTENT].ToString());

            }
            m_ProjectContentState = Convert.ToInt32(dr[MEMBER_PROJECTCONTENTSTATE]);
        }

        /// <summary>
        /// Values are placed at their column indexes in dt, so arr must match dt's columns. An
        /// empty content link is written as DBNull, which RefreshMember reads back as Guid.Empty.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
            arr[dt.Columns.IndexOf(MEMBER_OLDNAME)] = m_OldName;
            arr[dt.Columns.IndexOf(MEMBER_PERSISTENCY)] = m_Persistency;
            if (m_IDProjectContent == Guid.Empty)
            {
            	arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCONTENT)] = DBNull.Value;                
            }
            else
            {
            	arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCONTENT)] = m_IDProjectContent;
            }
            arr[dt.Columns.IndexOf(MEMBER_PROJECTCONTENTSTATE)] = m_ProjectContentState;
        }


        protected override void UpdateMemberFinished()
        {

        }
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            // Only reads IsValid; nothing is loaded lazily for this type.
            bool isvalid = IsValid;; // use it to supress warning
        }

        #endregion
        #region Persistence INTERNAL Lazy
        /// <summary>
        /// A non-recursive call does nothing. A recursive call passes the request on to the child
        /// collections that already exist.
        /// </summary>
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            if (recursive)
            {
                if (m_ProjectVariableRoleValues != null)
                {
                    m_ProjectVariableRoleValues.UnloadLazyProperties(recursive);
                }
                if (m_ProjectVariableValues != null)
                {
                    m_ProjectVariableValues.UnloadLazyProperties(recursive);
                }
            }
        }
        #endregion
        #region Persistence
        /// <summary>
        /// Saves in a fixed order: this row, then role values, then values. The first failure
        /// returns false, so later collections stay unsaved. Children are saved only when recursive
        /// is true, and an invalid object returns true without saving anything, children included.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }

                if ((recursive) && (m_ProjectVariableRoleValues != null))
                {
                    if (!m_ProjectVariableRoleValues.UpdateChilds(recursive, throwException))
                    {
                        return false;
                    }
                }
                if ((recursive) && (m_ProjectVariableValues != null))
                {
                    if (!m_ProjectVariableValues.UpdateChilds(recursive, throwException))
                    {
                        return false;
                    }
                }
            }
            return true;
        }
        #endregion
        #region object members
        
        /// <value>
        /// Returns the identifier of the member.
        /// </value>
        public Guid ID
        {
            get
            {
                return m_ID;
            }
        }

        /// <value>
        /// Returns the collection this member is part of.
        /// </value>
        public ProjectVariables Parent
        {
            get
            {
                OnAccess();
                return (ProjectVariables)m_Parent;
            }
        }

        /// <value>
        /// Returns a collection with all previous revisions of this relation.
        /// </value>
        public ProjectVariableHistories History
        {
            get
            {
                // Each read creates a new history collection through the factory.
                return Root().Factory.CreateProjectVariableHistories(Root(), this);
            }
        }
        /// <value>
        /// Gets or sets the idproject value identifying the refered Project
        /// 
        /// </value>
        /// <seealso cref="Project"/>
        public Guid IDProject
        {
            get 
            {
                OnAccess();            
                return m_IDProject; 
            }
            set
            {
                // lazy loading for setting identifier can be practical
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                // CanChange(true) gates every setter in this class; when it returns false the
                // assignment is dropped without an error.
                if (CanChange(true))
                {
                    m_IDProject = value;
                    SetChanged();
                }
            }
        }
        
        /// <value>
        /// Gets the Project that the IDProject member is related to
        /// 
        /// </value>
        /// <seealso cref="Project"/>
        public Project Project
        {
            get 
            {
                // A cache hit is returned directly. Otherwise a Projects collection filtered on
                // the upper-case ID is loaded and indexed by the Guid. An empty IDProject gives
                // null.
                OnAccess();
                if (m_IDProject != Guid.Empty)
                {
                    ITreeBase o = Root().Cache.GetObject(m_IDProject);
                    if (o is Project)
                    {
                        return (Project)o;
                    }
                    Projects objs = Root().Factory.CreateProjects(null, IsReadOnly);
                    objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProject.ToString().ToUpper() + "'");
                    return objs[m_IDProject];
                }
                return null;
            }
        }
        /// <value>
        /// Sets and gets the Name member
        /// 
        /// </value>
        public string Name
        {
            get 
            {
                OnAccess();            
                return m_Name; 
            }
            set
            {
                // lazy loading for setting identifier can be practical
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
        
        /// <value>
        /// Sets and gets the Description member
        /// 
        /// </value>        
        public string Description
        {
            get 
            {
                OnAccess();            
                return m_Description; 
            }
            set
            {
                // lazy loading for setting identifier can be practical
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
        
        /// <value>
        /// Sets and gets the OldName member
        /// 
        /// </value>        
        public string OldName
        {
            get 
            {
                OnAccess();            
                return m_OldName; 
            }
            set
            {
                // lazy loading for setting identifier can be practical
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_OldName = value;
                    SetChanged();
                }
            }
        }
        
        /// <value>
        /// Sets and gets the Persistency member
        /// 
        /// </value>        
        public int Persistency
        {
            get 
            {
                OnAccess();            
                return m_Persistency; 
            }
            set
            {
                // lazy loading for setting identifier can be practical
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Persistency = value;
                    SetChanged();
                }
            }
        }


        /// <summary>
        /// The internal setter writes the field without CanChange or SetChanged, so the object is
        /// not marked changed.
        /// </summary>
        public Guid ProjectContentID
        {
            get
            {
                return m_IDProjectContent;
            }
            internal set
            {
                m_IDProjectContent = value;
            }
        }
        
        /// <value>
        /// Gets the ProjectContent that the IDProjectContent member is related to
        /// 
        /// </value>
        /// <seealso cref="ProjectContent"/>
        public ProjectContent ProjectContent
        {
            get 
            {
                OnAccess();            
                if (m_IDProjectContent != Guid.Empty)
                {
                    ITreeBase o = Root().Cache.GetObject(m_IDProjectContent);
                    if (o is ProjectContent)
                    {
                        return (ProjectContent)o;
                    }
                    ProjectContents objs = Root().Factory.CreateProjectContents(null, IsReadOnly);
                    objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProjectContent.ToString().ToUpper() + "'");
                    return objs[m_IDProjectContent];
                }
                return null;
            }
            // Roots are compared with ==, whereas ProjectUserSetting uses Equals. A null value, or
            // content from another root, clears the link to Guid.Empty, and SetChanged still runs.
            set
            {
                // lazy loading for setting identifier can be practical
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
                            m_IDProjectContent = value.Identification();
                        }
                        else
                        {
                            m_IDProjectContent = Guid.Empty;
                        }
                    }
                    else
                    {
                        m_IDProjectContent = Guid.Empty;
                    }
                    SetChanged();
                }
            }
        }
        
        /// <value>
        /// Sets and gets the ProjectContentState member
        /// 
        /// </value>        
        public int ProjectContentState
        {
            get 
            {
                OnAccess();            
                return m_ProjectContentState; 
            }
            set
            {
                // lazy loading for setting identifier can be practical
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_ProjectContentState = value;
                    SetChanged();
                }
            }
        }

        #region Variable Lazy Members
        private ProjectVariableRoleValues m_ProjectVariableRoleValues;
        /// <summary>
        /// Created on first read, and only when the variable has an ID; before that the getter
        /// returns null. The filter is IDProjectVariable equal to the upper-case ID, and the second
        /// Init argument is true for stored variables and false for new ones.
        /// </summary>
        public ProjectVariableRoleValues ProjectVariableRoleValues
        {
            get 
            {
                if (m_ProjectVariableRoleValues == null)
                {
                    if (Identification() != Guid.Empty)
                    {
                        m_ProjectVariableRoleValues = Root().Factory.CreateProjectVariableRoleValues(this, IsReadOnly);
                        m_ProjectVariableRoleValues.Init(WC_PREFIX + "IDProjectVariable='" + Identification().ToString().ToUpper() + "'", !IsNew);
                    }
                }
                return m_ProjectVariableRoleValues;               
            }
        }
        private ProjectVariableValues m_ProjectVariableValues;
        /// <summary>
        /// Built the same way as the role values collection, with the same ID filter and the same
        /// null result while the ID is empty.
        /// </summary>
        public ProjectVariableValues ProjectVariableValues
        {
            get 
            {
                if (m_ProjectVariableValues == null)
                {
                    if (Identification() != Guid.Empty)
                    {
                        m_ProjectVariableValues = Root().Factory.CreateProjectVariableValues(this, IsReadOnly);
                        m_ProjectVariableValues.Init(WC_PREFIX + "IDProjectVariable='" + Identification().ToString().ToUpper() + "'", !IsNew);
                    }
                }
                return m_ProjectVariableValues;               
            }
        }
        #endregion
        #endregion

    #region //... New Methods ...

        /// <summary>
        /// Returns the content of the project variable for the current user.
        /// 
        /// Usage: ProjectVariable VAR = CurrentProject.ProjectVariables["User"]; 
        /// string WorkingDirectory =  VAR.CurrentUserValueContent();
        /// 
        /// If exists variable value "C:\temp" in User Value, 
        /// the return value will be "C:\temp".
        /// </summary>
        public string CurrentUserValueContent()
        {
            // Passes only the upper-case variable ID to the root's data layer; the current user is
            // not passed from here.
            return Root().Data.GetProjectVariable(Identification().ToString().ToUpper());
        }

        /// <summary>
        /// Caches the current user's value object. It is set by CurrentUserValue and
        /// CreateVariableValue and cleared by CurrentUserValue on a miss.
        /// </summary>
        private ProjectVariableValue m_UserVariableValue = null;
        /// <summary>
        /// Create a ProjectVariableValue for the current user and return it.
        /// If the ProjectVariableValue already exists, the existing object is returned. 
        /// </summary>
        /// <param name="content">The content to be created</param>
        /// <returns>The ProjectVariableValue object of the current user.</returns>
        public ProjectVariableValue CreateVariableValue(string content)
        {
            // When a value already exists, either cached or found by CurrentUserValue, it is
            // returned and content is ignored. Only when none exists is a new value added, linked
            // to the current user and this variable, given the content and checked in.
            if (m_UserVariableValue == null)
            {
                ProjectVariableValue testValue = CurrentUserValue();
                if (testValue == null)
                {
                    ProjectVariableValues valueCollection = Root().Factory.CreateProjectVariableValues(null, IsReadOnly);
                    // This clause matches no rows, so Init loads nothing and the collection serves
                    // only as a container for Add.
                    string dummyWhere = "0=1";
                    valueCollection.Init(dummyWhere);
                    ProjectVariableValue newValue = valueCollection.Add();
                    newValue.AuthorizationObject = Root().User();
                    newValue.ProjectVariable = this;
                    newValue.Content = content;
                    newValue.Checkin();
                    m_UserVariableValue = newValue; 
                }
            }
            return m_UserVariableValue;
        }

        /// <summary>
        /// Returns the current user value object.
        /// </summary>
        public ProjectVariableValue CurrentUserValue()
        {
            // The cached object is reused only while it is still valid. Otherwise the database is
            // queried by variable ID and the current user's ID, and the first row found becomes
            // the new cache. A miss, or a variable with no ID, resets the cache to null.
            if (Identification()!= Guid.Empty)
            {
                //cached value
                if (m_UserVariableValue != null && m_UserVariableValue.IsValid )
                {
                    return m_UserVariableValue;
                }

                //check database value
                string projectVariableColumn = "IDProjectVariable";
                string userColumn = "IDUser";
                ProjectVariableValues valueCollection = Root().Factory.CreateProjectVariableValues(null, IsReadOnly);
                string clause = WC_PREFIX + projectVariableColumn + " = '" + Identification().ToString().ToUpper() + "' AND (" + WC_PREFIX + userColumn + " = '"  + Root().User().ID.ToString().ToUpper() + "')";
                valueCollection.Init(clause);
                if (valueCollection.Count > 0)
                {
                    ProjectVariableValue uservalue = valueCollection[0];
                    m_UserVariableValue = uservalue;
                    return m_UserVariableValue;
                }
            }
            m_UserVariableValue = null;
            return m_UserVariableValue;
        }

        /// <summary>
        /// Returns the user value object of the given authorization object.
        /// </summary>
        public ProjectVariableValue UserValue(Guid authorizationObjectID)
        {
            // Nothing is cached here. An empty authorization ID returns null without a query, and
            // the first matching row wins when there are several.
            if (authorizationObjectID != Guid.Empty)
            {
                //check database value
                string projectVariableColumn = "IDProjectVariable";
                string userColumn = "IDUser";
                ProjectVariableValues valueCollection = Root().Factory.CreateProjectVariableValues(null, IsReadOnly);
                string clause = WC_PREFIX + projectVariableColumn + " = '" + Identification().ToString().ToUpper() + "' AND (" + WC_PREFIX + userColumn + " = '" + authorizationObjectID.ToString().ToUpper() + "')";
                valueCollection.Init(clause);
                if (valueCollection.Count > 0)
                {
                    return valueCollection[0];
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the project variables role values using the input filters.
        /// <note>The defined control values are not considered.</note>
        /// </summary>
        public ProjectVariableRoleValues SelectProjectVariableRoleValues(SelectionFilters filters)
        {
            // A null filter, or one whose text is empty, returns the lazy child collection, which
            // is null for a variable without an ID. Any other filter gives a new, writable
            // collection with no parent, filtered on this variable's ID AND the filter text.
            string fragment = string.Empty;
            if (filters != null)
            {
                fragment = filters.ToString();
            }
            if (fragment.Length <= 0)
            {
                return ProjectVariableRoleValues;
            }
            ProjectVariableRoleValues roleValues = Root().Factory.CreateProjectVariableRoleValues(null, false);
            string clause = WC_PREFIX + "IDProjectVariable='" + Identification().ToString().ToUpper() + "'";
            roleValues.Init(clause + " AND " + fragment);
            return roleValues;
        
        }

        /// <summary>
        /// Returns the current global value object of the project variable.
        /// </summary>
        public ProjectVariableRoleValue CurrentGlobalValue()
        {
            // An empty-Guid IDRole and a NULL IDRole both count as the global value; the first
            // matching row is returned.
            if (Identification() != Guid.Empty)
            {
                //check database value
                ProjectVariableRoleValues globalValueCollection = Root().Factory.CreateProjectVariableRoleValues(null, IsReadOnly);
                string clause = WC_PREFIX + "IDProjectVariable = '" + Identification().ToString().ToUpper() + "' AND (" + WC_PREFIX + "IDRole = '" + Guid.Empty.ToString().ToUpper() + "' or " + WC_PREFIX + "IDRole is null)";
                globalValueCollection.Init(clause);
                if (globalValueCollection.Count > 0)
                {
                    return globalValueCollection[0];
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the current preferred (by priority) reporting role variable value object.
        /// </summary>
        /// <param name="ReportCatalog">The reporting catalog were the relevant role names for the user are defined.</param>
        public ProjectVariableRoleValue CurrentReportingPreferredRoleValue(Reporting ReportCatalog)
        {
            // Returns null when the variable has no ID, the catalog is null, or the catalog has no
            // preferred role for the current user.
            if (Identification() != Guid.Empty && ReportCatalog != null)
            {
                //check database value
                ReportingRole reportingRole = ReportCatalog.GetPreferredRole(Root().User());
                if(reportingRole != null)
                {
                    ProjectVariableRoleValues roleValueCollection = Root().Factory.CreateProjectVariableRoleValues(null, IsReadOnly);
                    string clause = WC_PREFIX + "IDProjectVariable = '" + Identification().ToString().ToUpper() + "' AND (" + WC_PREFIX + "IDRole = '" + reportingRole.ID.ToString().ToUpper() + "')";
                    roleValueCollection.Init(clause);
                    if (roleValueCollection.Count > 0)
                    {
                        return roleValueCollection[0];
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the current value using the variable value priorities, in 
        /// order UserValue, RoleValue or GlobalValue.
        /// </summary>
        public object GetInheritedValue(Reporting ReportCatalog)
        {
            // The result is typed as object: a ProjectVariableValue, a ProjectVariableRoleValue or
            // null, so callers must check the type. For example, with no user value and a null
            // catalog the role step returns null, so the global value is used. The first step also
            // updates the user-value cache.
            object returnValue = null;
            ProjectVariableValue userValue = CurrentUserValue();
            if (userValue != null)
            {
                returnValue = userValue;
            }
			else
            {
				ProjectVariableRoleValue value = CurrentReportingPreferredRoleValue(ReportCatalog);
				if(value != null)
				{
					returnValue = value;
				}
                else
				{
                    ProjectVariableRoleValue globalValue = CurrentGlobalValue();
                    if (globalValue != null)
                    {
                        returnValue = globalValue;
                    }
				}
            }
            return returnValue;
        }

    #endregion
    }
}
