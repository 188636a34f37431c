namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.Collections.Specialized;
	using AlnoLix.Tools;
	using global::AlnoLix.ServerAPI.Database;

	/// <summary>
	///   Represents an instance of class [ObjectType]
	/// </summary>
	public class ProjectTask : DataObjectBase
	{
		#region "Declarations"
		internal const string CLASSNAME = "ProjectTask";
		
		internal const string OBJECT_TYPE = "ProjectTask";
		
		internal const bool OBJECTGROUP_SSO = false;
		
		internal const string MEMBER_ID = "ID";
        public static string Property_ID { get { return MEMBER_ID; } }
		
		internal const string MEMBER_IDPROJECT = "IDProject";
        public static string Property_IDProject { get { return MEMBER_IDPROJECT; } }
		
		internal const string MEMBER_NAME = "Name";
        public static string Property_Name { get { return MEMBER_NAME; } }
		
		internal const string MEMBER_DESCRIPTION = "Description";
        public static string Property_Description { get { return MEMBER_DESCRIPTION; } }
		
		internal const string MEMBER_STARTTIME = "Starttime";
        public static string Property_Starttime { get { return MEMBER_STARTTIME; } }
		
		internal const string MEMBER_PERIODICAL = "Periodical";
        public static string Property_Periodical { get { return MEMBER_PERIODICAL; } }
		
		internal const string MEMBER_DAYOFWEEK = "DayOfWeek";
        public static string Property_DayOfWeek { get { return MEMBER_DAYOFWEEK; } }
		
		internal const string MEMBER_XML = "XML";
        public static string Property_XML { get { return MEMBER_XML; } }

		internal const string MEMBER_IDXMLDEFINITION = "IDXMLDefinition";
        public static string Property_IDXMLDefinition { get { return MEMBER_IDXMLDEFINITION; } }

		
		private global::System.Guid m_ID;
		
		private global::System.Guid m_IDProject;
		
		private string m_Name = String.Empty;
		
		private string m_Description;
		
		private global::System.DateTime m_Starttime = System.DateTime.Now;
		
		/// <summary>
		/// Periodical starts as a null IntValue, which is saved as DBNull until a value is set.
		/// </summary>
		private IntValue m_Periodical = new IntValue(IntValue.DefaultValue, false);
		
		private string m_DayOfWeek;
		
		private string m_XML;
		/// <summary>
		/// True once XML has been read from the row or set; false means it must still be lazy
		/// loaded.
		/// </summary>
		private bool m_Lazy_XML;

		/// <summary>
		/// Marks XML as set since the last save, so FreeUnchangedLazyProperties keeps it.
		/// </summary>
		private bool m_Changed_XML;

		private Guid m_IDXMLDefinition;

		private ReportingTaskReports m_ReportingTaskReports;

		private ProjectTaskUsers m_ProjectTaskUsers;
		#endregion

		/// <summary>
		/// Lists the mapped column names; XML is included even though it loads lazily.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			StringCollection retCol = new StringCollection();
			retCol.Add(MEMBER_ID);
			retCol.Add(MEMBER_IDPROJECT);
			retCol.Add(MEMBER_NAME);
			retCol.Add(MEMBER_DESCRIPTION);
			retCol.Add(MEMBER_STARTTIME);
			retCol.Add(MEMBER_PERIODICAL);
			retCol.Add(MEMBER_DAYOFWEEK);
			retCol.Add(MEMBER_XML);
			retCol.Add(MEMBER_IDXMLDEFINITION);
			return retCol;
		}
		#region "Constructor"

		/// <summary>
		///   Initializes a new instance of the <b>ProjectTask</b>.
		/// </summary>
		/// <param name="Parent">
		///   should be kept null.
		/// </param>
		/// <param name="ReadOnly">
		///   whether the object is read only.
		/// </param>
		protected internal ProjectTask(DataCollectionBase Parent, bool ReadOnly) : 
				base(Parent, ReadOnly)
		{
		}
		#endregion

		#region "Overrides"

		/// <summary>
		///   Overrides Identification method of DataObjectBase class.
		/// </summary>
		public override global::System.Guid Identification()
		{
			return this.m_ID;
		}

		/// <summary>
		///   Sets the identification of an instance of the class
		/// </summary>
		/// <param name="ID">
		///   a GUID value will be set as ID of instance.
		/// </param>
		internal override void Identification(global::System.Guid ID)
		{
			this.m_ID = ID;
		}

		/// <summary>
		///   This property indicates the name of the identification column in database table.
		/// </summary>
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		/// <summary>
		///   Whether the instances of the class are of single SSO type or not.
		/// </summary>
		internal override bool IsSsoMember()
		{
			return false;
		}

		/// <summary>
		///   Determines whether multiple instance of the class can have the same parents or not.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		///   Overloads IdentificationName method of DataObjectBase.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		/// <summary>
		///   Returns the class name (ProjectTask).
		/// </summary>
		public override string ObjectType()
		{
			return "ProjectTask";
		}

		/// <summary>
		///   Returns the class name (ProjectTask).
		/// </summary>
		public static string ObjectName()
		{
			return "ProjectTask";
		}

		/// <summary>
		///   Overrides RefreshCollections method of DataObjectBase class.
		/// </summary>
		protected override void RefreshCollections()
		{
			#region "refreshcollections"
			// An unsaved object with an empty ID has no child rows to reload.
			if ((this.ID == System.Guid.Empty))
			{
				return;
			}
			if ((this.m_ReportingTaskReports != null))
			{
				this.m_ReportingTaskReports.ForceRefresh();
			}
			if ((this.m_ProjectTaskUsers != null))
			{
				this.m_ProjectTaskUsers.ForceRefresh();
			}
			#endregion
		}

		/// <summary>
		///   Determines if this object can have the same name with an other object in same level or not.
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		///   Clears the instance.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			this.m_IDProject = System.Guid.Empty;
			this.m_Name = String.Empty;
			
			this.m_Description = null;
			this.m_Periodical.SetNull();
			this.m_DayOfWeek = null;
			this.m_XML = null;
			this.m_IDXMLDefinition = Guid.Empty;
			this.m_ReportingTaskReports = null;
			this.m_ProjectTaskUsers = null;
		}

		/// <summary>
		///   Whether the members of this collection are be lazy loaded or not.
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return true;
		}

		/// <summary>
		///   Overrides RefreshMember of the DataObjectBase class
		/// </summary>
		/// <param name="dr">
		///   a data row contains properties of an instance of the class
		/// </param>
		internal override void RefreshMember(DataRow dr)
		{
			#region "RefreshCode"
			// Name and Starttime are cast directly, so a DBNull in either column throws here.
			this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			this.m_IDProject = DWConvertion.ToGuid(dr[MEMBER_IDPROJECT].ToString());
			this.m_Name = ((string)(dr[MEMBER_NAME]));
			if ((!(dr[MEMBER_DESCRIPTION] is DBNull)))
			{
				this.m_Description = ((string)(dr[MEMBER_DESCRIPTION]));
			}
			else
			{
				this.m_Description = null;
			}
			// XML is not read here; it loads separately through LoadLazy.
			this.m_Starttime = ((DateTime)(dr[MEMBER_STARTTIME]));
			if ((!(dr[MEMBER_PERIODICAL] is DBNull)))
			{
				this.m_Periodical.Value = Convert.ToInt32(dr[MEMBER_PERIODICAL]);
			}
			else
			{
				this.m_Periodical.SetNull();
			}
			if ((!(dr[MEMBER_DAYOFWEEK] is DBNull)))
			{
				this.m_DayOfWeek = ((string)(dr[MEMBER_DAYOFWEEK]));
			}
			else
			{
				this.m_DayOfWeek = null;
			}
			if ((!(dr[MEMBER_IDXMLDEFINITION] is DBNull)))
			{
				this.m_IDXMLDefinition = DWConvertion.ToGuid(dr[MEMBER_IDXMLDEFINITION].ToString());
			}
			else
			{
				this.m_IDXMLDefinition = Guid.Empty;
			}
			#endregion
		}

		/// <summary>
		///   Overrides UpdateMember of the DataObjectBase class
		/// </summary>
		/// <param name="dt">
		///   a data table contains properties of an instance of the class
		/// </param>
		/// <param name="arr">
		///   an array contains properties of an instance of the class
		/// </param>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			#region "updateproperties"
			// Lazy fields are loaded before saving, otherwise the unloaded XML would be written
			// back as null.
			if (!LazyLoaded())
			{
				LoadLazyProperties(true);
			}
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = this.m_IDProject;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
			arr[dt.Columns.IndexOf(MEMBER_STARTTIME)] = this.m_Starttime;
			if ((this.m_Periodical.Null == true))
			{
				arr[dt.Columns.IndexOf(MEMBER_PERIODICAL)] = DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_PERIODICAL)] = this.m_Periodical.Value;
			}
			arr[dt.Columns.IndexOf(MEMBER_DAYOFWEEK)] = this.m_DayOfWeek;
			arr[dt.Columns.IndexOf(MEMBER_XML)] = this.m_XML;
			// An empty definition ID is stored as DBNull rather than the empty Guid.
			if ((this.m_IDXMLDefinition == Guid.Empty))
			{
				arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = this.m_IDXMLDefinition;
			}
			#endregion
		}

		/// <summary>
		///   When an update finished this method will be invoked
		/// </summary>
		protected override void UpdateMemberFinished()
		{
			#region "updategroup"
			this.m_Changed_XML = false;
			#endregion
		}

		/// <summary>
		///   add lazy properties of the object to the command object
		/// </summary>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (this.IsValid)
			{
				#region "Lazy"
				// XML is read on the first load, or again only when a refresh is asked for.
				if (((this.m_Lazy_XML == false) 
							|| ((this.m_Lazy_XML == true) 
							&& (refresh != false))))
				{
					if ((!(dr[MEMBER_XML] is DBNull)))
					{
						this.m_XML = ((string)(dr[MEMBER_XML]));
					}
					else
					{
						this.m_XML = null;
					}
					this.m_Lazy_XML = true;
					this.m_Changed_XML = false;
				}
				#endregion
			}
		}

		/// <summary>
		///   free all lazy properties of the object
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			#region "LoadLazyProperties"
			// Only XML that was loaded and not changed is dropped; an unsaved edit is kept.
			if (((this.m_Lazy_XML == true) 
						&& (this.m_Changed_XML == false)))
			{
				this.m_Lazy_XML = false;
				this.m_XML = null;
			}
			if ((recursive == true))
			{
				if ((this.m_ReportingTaskReports != null))
				{
					this.m_ReportingTaskReports.UnloadLazyProperties(true);
				}
				if ((this.m_ProjectTaskUsers != null))
				{
					this.m_ProjectTaskUsers.UnloadLazyProperties(true);
				}
			}
			#endregion
		}

		/// <summary>
		///   Save all changes to database.
		/// </summary>
		/// <param name="recursive">
		///   whether update the objects in child collections or not.
		/// </param>
		/// <param name="throwException">
		///   whether to throw exception if failed or not.
		/// </param>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			#region "childs"
			if (this.IsValid)
			{
				// Only new or checked-out objects are written; child collections are still saved
				// when this object is not.
				if (((this.IsCheckedout == true) || (this.IsNew == true)))
				{
					if (Update(throwException) == false)
					{
						return false;
					}
				}
				// Task users are saved before reports; because of short-circuit evaluation, a
				// failure there skips the reports and returns false.
				if (((((recursive == true) && (this.m_ProjectTaskUsers != null)) 
							&& (this.m_ProjectTaskUsers.UpdateChilds(recursive, throwException) == false)) 
							|| (((recursive == true) 
							&& (this.m_ReportingTaskReports != null)) 
							&& (this.m_ReportingTaskReports.UpdateChilds(recursive, throwException) == false))))
				{
					return false;
				}
			}
			return true;
			#endregion
		}
		#endregion

		#region "Properties"

		/// <summary>
		///   returns the uniqe identification (GUID) of [ObjectType].
		/// </summary>
		public global::System.Guid ID
		{
			get
			{
				return this.m_ID;
			}
		}

		/// <summary>
		///   the list which contains the [ObjectType] , belongs to.
		/// </summary>
		public ProjectTasks Parent
		{
			get
			{
				OnAccess();
				return ((ProjectTasks)(m_Parent));
			}
		}

		/// <summary>
		///   Returns an instance of <C>ProjectTaskHistories</C> , belongs to the object.
		/// </summary>
		public ProjectTaskHistories History
		{
			get
			{
				// A new history collection is created on every read, so each access queries again.
				return this.Root().Factory.CreateProjectTaskHistories(this.Root(), this);
			}
		}

		/// <summary>
		///   Attribute : IDProject
		/// </summary>
		public global::System.Guid IDProject
		{
			get
			{
				OnAccess();
				return this.m_IDProject;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				#region ValueSetterCode
				if (CanChange(true))
				{
					this.m_IDProject = value;
					SetChanged();
				}
				#endregion
			}
		}

		/// <summary>
		///   <br>Object from another type:</br>
		///   <br>Linked by attribute IDProject</br>
		///   <br>using property Identification()</br>
		///   Project
		/// </summary>
		public Project Project
		{
			get
			{
				// The project is taken from the cache if present; otherwise it is loaded by a
				// filter on the upper-cased ID, which may return null.
				if ((this.m_IDProject != System.Guid.Empty))
				{
					ITreeBase ao = this.Root().Cache.GetObject(this.m_IDProject);
					if ((ao is Project))
					{
						return ((Project)(ao));
					}
					else
					{
						Projects coll = this.Root().Factory.CreateProjects(null, this.IsReadOnly);
						coll.Init((DataObjectBase.WC_PREFIX + ("ID=\'" 
										+ (this.m_IDProject.ToString().ToUpper() + "\'"))));
						return coll[this.m_IDProject];
					}
				}
				return null;
			}
		}

		/// <summary>
		///   Attribute : Name
		/// </summary>
		public string Name
		{
			get
			{
				OnAccess();
				return this.m_Name;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				#region ValueSetterCode
				if (CanChange(true))
				{
					this.m_Name = value;
					SetChanged();
				}
				#endregion
			}
		}

		/// <summary>
		///   Attribute : Description
		/// </summary>
		public string Description
		{
			get
			{
				OnAccess();
				return this.m_Description;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				#region ValueSetterCode
				if (CanChange(true))
				{
					this.m_Description = value;
					SetChanged();
				}
				#endregion
			}
		}

		/// <summary>
		///   Attribute : Starttime
		/// </summary>
		public global::System.DateTime Starttime
		{
			get
			{
				OnAccess();
				return this.m_Starttime;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				#region ValueSetterCode
				if (CanChange(true))
				{
					this.m_Starttime = value;
					SetChanged();
				}
				#endregion
			}
		}

		/// <summary>
		///   Attribute : Periodical
		/// </summary>
		public IntValue Periodical
		{
			get
			{
				OnAccess();
				return this.m_Periodical;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				#region ValueSetterCode
				if (CanChange(true))
				{
					this.m_Periodical = value;
					SetChanged();
				}
				#endregion
			}
		}

		/// <summary>
		///   Attribute : DayOfWeek
		/// </summary>
		public string DayOfWeek
		{
			get
			{
				OnAccess();
				return this.m_DayOfWeek;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				#region ValueSetterCode
				if (CanChange(true))
				{
					this.m_DayOfWeek = value;
					SetChanged();
				}
				#endregion
			}
		}

		/// <summary>
		///   Attribute : XML
		/// </summary>
		public string XML
		{
			get
			{
				OnAccess();
				// Reading XML forces the lazy load unless it was already loaded or set.
				if (((this.m_Lazy_XML == false) 
							&& (this.LazyLoaded() == false)))
				{
					LoadLazyProperties(true);
				}
				return this.m_XML;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				#region ValueSetterCode
				if (CanChange(true))
				{
					this.m_XML = value;
					// Setting XML counts as loaded and changed, so a later lazy load or free will
					// not overwrite or drop it.
					this.m_Lazy_XML = true;
					this.m_Changed_XML = true;
					SetChanged();
				}
				#endregion
			}
		}

		public Guid XMLDefinitionID
		{
			get
			{
				return this.m_IDXMLDefinition;
			}
			// This setter skips CanChange and SetChanged, so the change is not marked for saving.
			internal set
			{
				this.m_IDXMLDefinition = value;
			}
		}
		/// <summary>
		///   <br>Object from another type:</br>
		///   <br>Linked by attribute IDXMLDefinition</br>
		///   <br>using property Identification()</br>
		///   XMLType
		/// </summary>
		public XMLType XMLDefinition
		{
			get
			{
				OnAccess();
				if ((this.m_IDXMLDefinition != System.Guid.Empty))
				{
					ITreeBase ao = this.Root().Cache.GetObject(this.m_IDXMLDefinition);
					if ((ao is XMLType))
					{
						return ((XMLType)(ao));
					}
					else
					{
						XMLTypes coll = this.Root().Factory.CreateXMLTypes(null, this.IsReadOnly);
						coll.Init((DataObjectBase.WC_PREFIX + ("ID=\'" 
										+ (this.m_IDXMLDefinition.ToString().ToUpper() + "\'"))));
						return coll[this.m_IDXMLDefinition];
					}
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				#region ValueSetterCode
				if (CanChange(true))
				{
					if ((value != null))
					{
						// A definition from another root is not linked; the ID is cleared instead.
						if ((this.Root() == value.Root()))
						{
							this.m_IDXMLDefinition = value.Identification();
						}
						else
						{
							this.m_IDXMLDefinition = System.Guid.Empty;
						}
					}
					else
					{
						this.m_IDXMLDefinition = System.Guid.Empty;
					}
					SetChanged();
				}
				#endregion
			}
		}

		/// <summary>
		///   Returns the collection of <B>ReportingTaskReports</B> which belong to the instance.
		/// </summary>
		public ReportingTaskReports ReportingTaskReports
		{
			get
			{
					// The child collection is created once and only for an object with an ID;
					// before that the property returns null.
					if ((((m_ReportingTaskReports == null)
								&& (this.Identification() != System.Guid.Empty))))
				{
					this.m_ReportingTaskReports = this.Root().Factory.CreateReportingTaskReports(this, this.IsReadOnly);
					// Rows are filtered by the task ID, and a new task skips loading from the
					// database.
					this.m_ReportingTaskReports.Init((DataObjectBase.WC_PREFIX + ("IDReportingTask" + ("=\'" 
											+ (this.Identification().ToString().ToUpper() + "\'")))), (this.IsNew == false));
				}
				return this.m_ReportingTaskReports;
			}
		}

		/// <summary>
		///   Returns the collection of <B>ProjectTaskUsers</B> which belong to the instance.
		/// </summary>
		public ProjectTaskUsers ProjectTaskUsers
		{
			get
			{
					if ((((m_ProjectTaskUsers == null)
								&& (this.Identification() != System.Guid.Empty))))
				{
					this.m_ProjectTaskUsers = this.Root().Factory.CreateProjectTaskUsers(this, this.IsReadOnly);
					this.m_ProjectTaskUsers.Init((DataObjectBase.WC_PREFIX + ("IDProjectTask" + ("=\'" 
											+ (this.Identification().ToString().ToUpper() + "\'")))), (this.IsNew == false));
				}
				return this.m_ProjectTaskUsers;
			}
		}
		#endregion

	} // end of ProjectTask
} // end of root namespace
