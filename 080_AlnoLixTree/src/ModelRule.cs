using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.ServerConnect;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.XML;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.ConnectionPool.ApplicationPool;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is the entity class for ModelRule.
	/// </summary>
    /// <remarks>
    /// It is not recommended to use the <see cref="DataObjectBase"/> constructor. Creation of objects is highly dependent on the connection and make use of a factory method
    /// To create business objects correctly, use <see cref="MasterClass.Factory">MasterClass.Factory</see>
    /// <code>MasterClass.Factory.CreateModelRule</code>
    /// </remarks>
	public class ModelRule : DataObjectBase
	{
        
		#region " Constant fields "

		/// <summary>
		/// The name of the class.
		/// </summary>
		internal const string CLASSNAME = "ModelRule";
		internal const string OBJECT_TYPE = "ModelRule";
		internal const bool OBJECTGROUP_SSO = false;
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDMODEL = "IDModel";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_ISACCELERATOR = "IsAccelerator";
        internal const string MEMBER_TARGET = "Target";
        internal const string MEMBER_FORMULA = "Formula";
        internal const string MEMBER_ALEASTYLE = "AleaStyle";
        internal const string MEMBER_IDPROJECTCOMMAND = "IDProjectCommand";
        internal const string MEMBER_CELLTYPE = "CellType";
        internal const string MEMBER_IDMODELRULEGROUP = "IDModelRuleGroup";

        #endregion // End Constant Fields

        #region " Private fields "

        /// <summary>
        /// Private storage of the ID member value
        /// </summary>
        private Guid m_ID;
        /// <summary>
        /// Private storage of the IDModel member value
        /// </summary>
        private Guid m_IDModel;
        /// <summary>
        /// Private storage of the Name member value
        /// </summary>
        private string m_Name = string.Empty;
        /// <summary>
        /// Private storage of the Description member value
        /// </summary>
        private string m_Description;
        /// <summary>
        /// Private storage of the IsAccelerator member value
        /// </summary>
        private bool m_IsAccelerator;
        /// <summary>
        /// Private storage of the Target member value
        /// </summary>
        private string m_Target;
        /// <summary>
        /// Private storage of the Formula member value
        /// </summary>
        private string m_Formula;
        /// <summary>
        /// Set once Formula holds a value, either read by LoadLazy or assigned through the setter;
        /// while false the Formula getter triggers a lazy load.
        /// </summary>
        private bool m_Lazy_Formula;
        /// <summary>
        /// True only after the setter assigns Formula and until the save finishes, so
        /// FreeUnchangedLazyProperties never discards an unsaved formula.
        /// </summary>
        private bool m_Changed_Formula; 
        /// <summary>
        /// Private storage of the AleaStyle member value
        /// </summary>
        private BoolValue m_AleaStyle = new BoolValue(BoolValue.DefaultValue, false);
        /// <summary>
        /// Private storage of the IDProjectCommand member value
        /// </summary>
        private Guid m_IDProjectCommand;
        /// <summary>
        /// Private storage of the CellType member value
        /// </summary>
        private string m_CellType;
        /// <summary>
        /// Private storage of the IDModelRuleGroup member value
        /// </summary>
        private Guid m_IDModelRuleGroup;

        #endregion // End Class Members

		#region " Constructor "

        /// <summary>
        /// Constructor to use when a new response object is created
        /// </summary>
        /// <param name="Parent">The parent collection.</param>
        /// <param name="ReadOnly">if set to <c>true</c> [read only].</param>
        protected internal ModelRule(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {

        }


		#endregion // End Constructor

		#region " Properties "
        /// <summary>
        /// Gets the name of the ID column.
        /// </summary>
        public static string Property_ID
        {
            get
            {
                return MEMBER_ID;
            }
        }
        /// <summary>
        /// Gets the name of the IDModel column.
        /// </summary>
        public static string Property_IDModel
        {
            get
            {
                return MEMBER_IDMODEL;
            }
        }
        /// <summary>
        /// Gets the name of the Name column.
        /// </summary>
        public static string Property_Name
        {
            get
            {
                return MEMBER_NAME;
            }
        }
        /// <summary>
        /// Gets the name of the Description column.
        /// </summary>
        public static string Property_Description
        {
            get
            {
                return MEMBER_DESCRIPTION;
            }
        }
        /// <summary>
        /// Gets the name of the IsAccelerator column.
        /// </summary>
        public static string Property_IsAccelerator
        {
            get
            {
                return MEMBER_ISACCELERATOR;
            }
        }
        /// <summary>
        /// Gets the name of the Target column.
        /// </summary>
        public static string Property_Target
        {
            get
            {
                return MEMBER_TARGET;
            }
        }
        /// <summary>
        /// Gets the name of the Formula column.
        /// </summary>
        public static string Property_Formula
        {
            get
            {
                return MEMBER_FORMULA;
            }
        }
        /// <summary>
        /// Gets the name of the AleaStyle column.
        /// </summary>
        public static string Property_AleaStyle
        {
            get
            {
                return MEMBER_ALEASTYLE;
            }
        }
        /// <summary>
        /// Gets the name of the IDProjectCommand column.
        /// </summary>
        public static string Property_IDProjectCommand
        {
            get
            {
                return MEMBER_IDPROJECTCOMMAND;
            }
        }
        /// <summary>
        /// Gets the name of the CellType column.
        /// </summary>
        public static string Property_CellType
        {
            get
            {
                return MEMBER_CELLTYPE;
            }
        }
        /// <summary>
        /// Gets the name of the IDModelRuleGroup column.
        /// </summary>
        public static string Property_IDModelRuleGroup
        {
            get
            {
                return MEMBER_IDMODELRULEGROUP;
            }
        }
        /// <summary>
        /// Gets unique ID
        /// </summary>
        /// <value> The ID </value>
        public Guid ID
        {
            get
            {
                return m_ID;
            }
        }
        /// <summary>
        /// Gets the parent.
        /// </summary>
        /// <value>The parent.</value>
        public ModelRules Parent
        {
            get
            {
                OnAccess();
                return (ModelRules)m_Parent;
            }
        }
        /// <summary>
        /// Provides access to the History of the object
        /// </summary>
        /// <value>The history.</value>
        public ModelRuleHistories History
        {
            get
            {
                return Root().Factory.CreateModelRuleHistories(Root(), this); 
            }
        }


        /// <summary>
        /// Get / Set
        /// </summary>
        public Guid IDModel
        {
            get
            {
                OnAccess();
                return m_IDModel;
            }
            set
            {
                // When the root allows it, the setter refreshes the object first, so the new value
                // is applied on top of current data and not wiped by a later refresh.
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                    if (CanChange()==true)
                    {
                        m_IDModel = value;
                        SetChanged();
                    }
            }
        }

        /// <summary>
        /// Gets the model.
        /// </summary>
        /// <value>The model.</value>
        public Model Model
        {
            get
            {
                OnAccess();
                // An empty IDModel means no model is linked, and null is returned without
                // querying.
                if (m_IDModel != Guid.Empty)
                {
                    // if we have Model in cache , return it and do not create unnecessary new from database
                    ITreeBase obj = Root().Cache.GetObject(m_IDModel);
                    if (obj is Model)
                    {
                        return ((Model)(obj));
                    }
                    // Create Model and force the initializer to load
                    Models coll = Root().Factory.CreateModels(null, IsReadOnly); 
                    // The ID is written upper-case into the filter because the filter text is
                    // compared as a string; the fresh collection is not bound to this object.
                    coll.Init(WC_PREFIX + "ID='" + m_IDModel.ToString().ToUpper() + "'");
                    return coll[m_IDModel];
                }
                return null;
            }
        }
        /// <summary>
        /// Get / Set
        /// </summary>
        public string Name
        {
            get
            {
                OnAccess();
                return m_Name;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                    if (CanChange()==true)
                    {
                        m_Name = value;
                        SetChanged();
                    }
            }
        }
        /// <summary>
        /// Get / Set
        /// </summary>
        public string Description
        {
            get
            {
                OnAccess();
                return m_Description;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                    if (CanChange()==true)
                    {
                        m_Description = value;
                        SetChanged();
                    }
            }
        }
        /// <summary>
        /// Get / Set
        /// </summary>
        public bool IsAccelerator
        {
            get
            {
                OnAccess();
                return m_IsAccelerator;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                    if (CanChange()==true)
                    {
                        m_IsAccelerator = value;
                        SetChanged();
                    }
            }
        }
        /// <summary>
        /// Get / Set
        /// </summary>
        public string Target
        {
            get
            {
                OnAccess();
                return m_Target;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                    if (CanChange()==true)
                    {
                        m_Target = value;
                        SetChanged();
                    }
            }
        }
        /// <summary>
        /// Get / Set
        /// </summary>
        public string Formula
        {
            get
            {
                OnAccess();

                // Once the formula is in memory, whether loaded or set by the caller, no lazy load
                // runs, so a pending edit is not overwritten by the stored value.
                if (!m_Lazy_Formula)
                {
                    if (!LazyLoaded()) LoadLazyProperties(true);
                }
                return m_Formula;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                if (CanChange() == true)
                {
                    m_Formula = value;
                    // Marking the formula as loaded stops a later getter call or LoadLazy without
                    // refresh from replacing the new value with the stored one.
                    m_Lazy_Formula = true;
                    m_Changed_Formula = true;
                    SetChanged();
                }
            }
        }
        /// <summary>
        /// Get / Set
        /// </summary>
        public BoolValue AleaStyle
        {
            get
            {
                OnAccess();
                return m_AleaStyle;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                    if (CanChange()==true)
                    {
                        m_AleaStyle = value;
                        SetChanged();
                    }
            }
        }

        /// <summary>
        /// Gets or sets the projectcommand ID.
        /// </summary>
        /// <value>The projectcommand ID.</value>
        public Guid ProjectCommandID
        {
            // This getter skips OnAccess, so it returns the in-memory value even if the object has
            // not been refreshed yet.
            get
            {
                return m_IDProjectCommand;
            }
            internal set
            {
				m_IDProjectCommand = value;
            }
        }

        /// <summary>
        /// Gets or sets the ProjectCommand .
        /// </summary>
        /// <value>The ProjectCommand.</value>
        public ProjectCommand ProjectCommand
        {
            get
            {
                OnAccess();
                if (m_IDProjectCommand!= Guid.Empty)
                {
                    // if we have ProjectCommand in cache , return it and do not create unnecessary new from database
                    ITreeBase obj = Root().Cache.GetObject(m_IDProjectCommand);
                    if (obj is ProjectCommand)
                    {
                        return ((ProjectCommand)(obj));
                    }
                    // Create ProjectCommand and forces the initializer to run
                    ProjectCommands coll = Root().Factory.CreateProjectCommands(null, IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDProjectCommand.ToString().ToUpper() + "'");
                    return coll[m_IDProjectCommand];
                }
                return null;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                    if (CanChange()==true)
                    {
                        if (value != null)
                        {
                            // if the MasterClass is the same, we assign the content, elsewhere assign an empty GUID
                            if (Root() ==  value.Root())
                            {
                                m_IDProjectCommand = value.Identification();
                            }
                            else
                            {
                                m_IDProjectCommand = Guid.Empty;
                            }
                        }
                        else
                        {
                            m_IDProjectCommand = Guid.Empty;
                        }
                        // SetChanged runs even when the value was cleared, so assigning null or a
                        // foreign command still marks the object as modified.
                        SetChanged();
                    }
            }
        }
        /// <summary>
        /// Get / Set
        /// </summary>
        public string CellType
        {
            get
            {
                OnAccess();
                return m_CellType;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                if (CanChange() == true)
                {
                    m_CellType = value;
                    SetChanged();
                }
            }
        }
        /// <summary>
        /// Get/Set
        /// </summary>
        public Guid IDModelRuleGroup
        {
            get
            {
                OnAccess();
                return m_IDModelRuleGroup;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                if (CanChange() == true)
                {
                    m_IDModelRuleGroup =  value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Gets the ModelRuleParameters.
        /// </summary>
        /// <value>The ModelRuleParameters.</value>
        public ModelRuleParameters ModelRuleParameters
        {
            get
            {
                // The collection is created only once the object has an ID, because the child
                // filter is built from that ID; before that the property returns null.
                if (m_ModelRuleParameters == null && Identification() != Guid.Empty)
                {
                    m_ModelRuleParameters = Root().Factory.CreateModelRuleParameters(this, IsReadOnly);
                    // A new object has no stored parameters, so the collection is initialised with
                    // loading turned off (!IsNew).
                    m_ModelRuleParameters.Init(WC_PREFIX + "IDModelRule='" + Identification().ToString().ToUpper() + "'" , !IsNew);
                }
                return m_ModelRuleParameters;
            }
        }

		#endregion // End Properties

		#region " Methods "
        /// <summary>
        /// Returns the name of all columns.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            // The order and names here must match the columns read in RefreshMember and written in
            // UpdateMember.
            return new StringCollection { MEMBER_ID, MEMBER_IDMODEL, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ISACCELERATOR, MEMBER_TARGET, MEMBER_FORMULA, MEMBER_ALEASTYLE, MEMBER_IDPROJECTCOMMAND, MEMBER_CELLTYPE, MEMBER_IDMODELRULEGROUP};
        }
        /// <summary>
        /// Private storage of the ModelRuleParameters member value
        /// </summary>
        private ModelRuleParameters m_ModelRuleParameters; 
        /// <summary>
        /// Gets this object identification.
        /// </summary>
        public override Guid Identification()
        {
            return m_ID;
        }
        /// <summary>
        /// Sets the identification. For internal use only
        /// </summary>
        /// <param name="ID">The ID.</param>
        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }
        
        /// <summary>
        /// Returns the name of the unique identification column.
        /// </summary>
        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }

		/// <summary>
		/// Shows if the data of the object are secured with Role Based Security on server.
		/// </summary>
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		/// <summary>
		/// MultipleParentType
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// Gets this object identification.
		/// </summary>
		public override string IdentificationName()
		{
            OnAccess();
			return m_Name;
		}
        /// <summary>
        /// Refreshes child collections. Used for automatic refreshing properties of an object.
        /// </summary>
        protected override void RefreshCollections()
        {
            // A new object without an ID has no children on the server, so there is nothing to
            // refresh.
            if (ID == Guid.Empty)
                return;

            if (m_ModelRuleParameters != null) m_ModelRuleParameters.ForceRefresh();
			
		}


		#endregion // End Methods

		#region " Abstract Methods Implementation "

		/// <summary>
		/// Provides the name of the type of the object.
		/// </summary>
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		/// <summary>
		/// Provides the name of the type of the object (static).
		/// </summary>
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}
		/// <summary>
		/// Clears (unloads refreshed properties) in the DataObject.
		/// </summary>
		protected internal override void Clear()
		{
			// m_Lazy_Formula and m_Changed_Formula are reset here too, so the formula is loaded
			// again on next access.
			base.Clear();

			m_IDModel = Guid.Empty;
			m_Name = string.Empty;
			m_Description = null;
			m_IsAccelerator = false;
			m_Target = null;
			m_Formula = null; 
			m_Lazy_Formula = false;
			m_Changed_Formula = false;
			// AleaStyle is reset in place with SetNull rather than replaced, so the BoolValue
			// instance stays the same.
			m_AleaStyle.SetNull();
			m_IDProjectCommand = Guid.Empty;
			m_CellType = null;
			m_IDModelRuleGroup = Guid.Empty; 

			m_ModelRuleParameters = null;
		}
        /// <summary>
        /// Returns true if object supports lazy loading
        /// </summary>
        /// <returns></returns>
        internal override bool SupportLazyLoading()
        {
            return true;
        }
		/// <summary>
		/// Refreshes the member.
		/// </summary>
		/// <param name="dr">The dr.</param>
        internal override void RefreshMember(DataRow dr)
		{
			// Formula is not read here; it is loaded separately through LoadLazy so the list query
			// can leave out the large text column.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDModel = DWConvertion.ToGuid(dr[MEMBER_IDMODEL].ToString());
			// Name is cast directly, so a DBNull in this column throws; the column is expected to
			// be non-null.
			m_Name = (string)dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			m_IsAccelerator = DWConvertion.ToBoolean(dr[MEMBER_ISACCELERATOR]);
			if (!(dr[MEMBER_TARGET] is DBNull))
			{
				m_Target = (string)dr[MEMBER_TARGET];
			}
			else
			{
				m_Target = null;
			}
			if (!(dr[MEMBER_ALEASTYLE] is DBNull))
			{
				m_AleaStyle.Value = DWConvertion.ToBoolean(dr[MEMBER_ALEASTYLE]);
			}
			else
			{
				m_AleaStyle.SetNull();
			}
			if (!(dr[MEMBER_IDPROJECTCOMMAND] is DBNull))
			{
                m_IDProjectCommand = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTCOMMAND].ToString());
			}
			else
			{
				m_IDProjectCommand = Guid.Empty;
			}
			if (!(dr[MEMBER_CELLTYPE] is DBNull))
			{
				m_CellType = (string)dr[MEMBER_CELLTYPE];
			}
			else
			{
				m_CellType = null;
			}
			if (!(dr[MEMBER_IDMODELRULEGROUP] is DBNull))
			{
                m_IDModelRuleGroup = DWConvertion.ToGuid(dr[MEMBER_IDMODELRULEGROUP].ToString());
			}
			else
			{
				m_IDModelRuleGroup = Guid.Empty;
			}
		}

		/// <summary>
		/// Updates the member.
		/// </summary>
		/// <param name="arr">The arr.</param>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
            // The formula is loaded first, so a formula that was never read is not saved as null
            // over the stored value.
            if (!LazyLoaded()) { LoadLazyProperties(false); }
            
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ISACCELERATOR)] = m_IsAccelerator;
			arr[dt.Columns.IndexOf(MEMBER_TARGET)] = m_Target;
            arr[dt.Columns.IndexOf(MEMBER_FORMULA)] = m_Formula;
			if (m_AleaStyle.Null)
			{
				arr[dt.Columns.IndexOf(MEMBER_ALEASTYLE)] = DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_ALEASTYLE)] = m_AleaStyle.Value;
			}
			// Empty GUIDs are written as DBNull so that the optional foreign-key columns stay null
			// and do not hold a zero GUID.
			if (m_IDProjectCommand == Guid.Empty)
			{
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = DBNull.Value;
			}
			else
			{
                arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = m_IDProjectCommand;
			}
			arr[dt.Columns.IndexOf(MEMBER_CELLTYPE)] = m_CellType;
			if (m_IDModelRuleGroup == Guid.Empty)
			{
				arr[dt.Columns.IndexOf(MEMBER_IDMODELRULEGROUP)] = DBNull.Value;
			}
			else
			{
                arr[dt.Columns.IndexOf(MEMBER_IDMODELRULEGROUP)] = m_IDModelRuleGroup;
			}
		}

        /// <summary>
        /// Called after a successful save; the saved formula then counts as unchanged and can be
        /// freed by FreeUnchangedLazyProperties.
        /// </summary>
        protected override void UpdateMemberFinished()
        {
            m_Changed_Formula = false; 
        }



        /// <summary>
        /// Reads Formula from a lazily fetched row. An already loaded value is replaced only when
        /// refresh is true; invalid objects are skipped.
        /// </summary>
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (IsValid)
            {

                    if (!m_Lazy_Formula || (m_Lazy_Formula && refresh != false))
                    {
                        if (!(dr[MEMBER_FORMULA] is DBNull))
                        {
                            m_Formula = (string)dr[MEMBER_FORMULA];
                        }
                        else
                        {
                            m_Formula = null;
                        }
                        m_Lazy_Formula = true;
                        m_Changed_Formula = false; 
                    }
                }
        }

        /// <summary>
        /// Only a formula that was loaded and not edited is dropped, to save memory; an edited
        /// formula is kept until it is saved.
        /// </summary>
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            if (m_Lazy_Formula && !m_Changed_Formula)
            {
                m_Lazy_Formula = false;
                m_Formula = null;
            }

            if (recursive && m_ModelRuleParameters != null) m_ModelRuleParameters.UnloadLazyProperties(true);
        }



        /// <summary>
        /// Makes the name unique.
        /// </summary>
        protected override bool MakeNameUnique()
        {
			return false;
        }
		/// <summary>
		/// The object itself is saved only when it is checked out or new; with recursive set, its
		/// parameters are saved after it. Returns false on the first failed save.
		/// </summary>
		internal override bool UpdateWithChildCollections( bool recursive, bool throwException )
		{
			if ( IsValid )
			{
				if ((IsCheckedout || IsNew))
				{
					if (!( Update( throwException ) ))
					{
						return false;
					}
				}
				// Parameters are saved after the rule so that the parent row exists before any
				// child row that refers to it.
				if ( recursive && m_ModelRuleParameters != null)
				{
					if (!(m_ModelRuleParameters.UpdateChilds( recursive, throwException )))
						return false;
				}

			}
			return true;
		}
		#endregion // End Abstract Method Implementation

    }
}
