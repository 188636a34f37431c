/*
 * Represents one project alias record: its scalar columns, links to a project and to a project
 * data source, and three child collections of cube attributes, dimension attributes and
 * calculations. RefreshMember reads a DataRow into the fields, and UpdateMember writes them back
 * into a row array by column name; both are driven by the MEMBER_ constants. A public setter
 * changes its field only when CanChange(true) allows it, and then calls SetChanged. The child
 * collections are created on first access and filtered by this alias's ID.
 * UpdateWithChildCollections saves the alias before any of them.
 */
using System;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for ProjectAlias.
	/// </summary>
	public class ProjectAlias : DataObjectBase
	{
		#region Members
		internal const string CLASSNAME = "ProjectAlias";
		internal const string OBJECT_TYPE = "ProjectAlias";
		internal const bool OBJECTGROUP_SSO = false;
		/// <summary>
		/// Column names shared by DataMembers, RefreshMember, UpdateMember and the Property_
		/// getters. Renaming one changes the column that is read and written everywhere.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECT = "IDProject";
		internal const string MEMBER_IDPROJECTDATASOURCE = "IDProjectDataSource";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_DATABASENAME = "DatabaseName";
		internal const string MEMBER_OLDNAME = "OldName";

		private System.Guid m_ID;
		private System.Guid m_IDProject;
		private System.Guid m_IDProjectDataSource;
		private string m_Name=string.Empty;
		private string m_Description;
		private string m_DatabaseName;
		private string m_OldName;
		/// <summary>
		/// Child collections stay null until their property is first read, and Clear sets them back
		/// to null. RefreshCollections, FreeUnchangedLazyProperties and UpdateWithChildCollections
		/// touch only the ones already created.
		/// </summary>
		private ProjectCubeAttributes m_ProjectCubeAttributes;
		private ProjectDimensionAttributes m_ProjectDimensionAttributes;
		private ProjectCalculations m_ProjectCalculations;
		#endregion

		#region primite properties

		/// <summary> System.Guid: ID of the element </summary>
		public static string Property_ID
		{
			// The Property_ getters return a column name, not a value, so callers can name a
			// column without an instance.
			get { return MEMBER_ID; }
		}

		/// <summary> System.Guid: Property ID of a project </summary>
		public static string Property_IDProject
		{
			get { return MEMBER_IDPROJECT; }
		}

		/// <summary> System.Guid: Property ID of an data source </summary>
		public static string Property_IDProjectDataSource
		{
			get { return MEMBER_IDPROJECTDATASOURCE; }
		}

		/// <summary> System.String: Name </summary>
		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		/// <summary> System.String: Description </summary>
		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		/// <summary> System.String: Database-Name </summary>
		public static string Property_DatabaseName
		{
			get { return MEMBER_DATABASENAME; }
		}

		/// <summary> System.String: Old Name </summary>
		public static string Property_OldName
		{
			get { return MEMBER_OLDNAME; }
		}

		#endregion


		/// SERVERUSE ONLY -> returns the list of all members 
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
            // Seven names, in the same order as the fields and the MEMBER_ constants.
            System.Collections.Specialized.StringCollection retVal =
				new System.Collections.Specialized.StringCollection();
			retVal.Add(MEMBER_ID);
			retVal.Add(MEMBER_IDPROJECT);
			retVal.Add(MEMBER_IDPROJECTDATASOURCE);
			retVal.Add(MEMBER_NAME);
			retVal.Add(MEMBER_DESCRIPTION);
			retVal.Add(MEMBER_DATABASENAME);
			retVal.Add(MEMBER_OLDNAME);
			return retVal;
		}

		#region CTOR ------------------------------------

		/// <summary>
		/// Constructor to be called from a collection
		/// </summary>
		/// <param name="Parent">Parent Collection</param>
		/// <param name="ReadOnly">Readonly flag</param>
		protected internal ProjectAlias(DataCollectionBase Parent, bool ReadOnly) : base (Parent, ReadOnly) {}

		#endregion 

		#region DataObject Overrides


		public override System.Guid Identification()
		{
			// Returns the field directly, without calling OnAccess, unlike IdentificationName.
			return m_ID;
		}

		internal override void Identification(System.Guid ID)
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

		/// <summary>returns the name which identifies the object within a project</summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		#endregion

		#region Methods

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		/// <summary>
		///  Returns the object type name.
		/// </summary>
		/// <returns>The object type string.</returns>
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
			// An alias without an ID has nothing to refresh. Collections that were never created
			// are left alone; they query fresh data when first read.
			if (ID == System.Guid.Empty) return;
			if (m_ProjectCubeAttributes != null) m_ProjectCubeAttributes.ForceRefresh();
			if (m_ProjectDimensionAttributes != null) m_ProjectDimensionAttributes.ForceRefresh();
			if (m_ProjectCalculations != null) m_ProjectCalculations.ForceRefresh();
		}


		protected override bool MakeNameUnique()
		{
			// Reports success without changing the name.
			return true;
		}

		protected internal override void Clear()
		{
			// Base state is cleared first. m_ID is not reset, so the object keeps its identity.
			// The other fields go back to their initial values (empty Name, null strings, empty
			// GUIDs), and the child collections are dropped so they are rebuilt on the next
			// access.
			base.Clear ();
			m_IDProject = System.Guid.Empty;
			m_IDProjectDataSource = System.Guid.Empty;
			m_Name=string.Empty;
			m_Description=null;
			m_DatabaseName=null;
			m_OldName=null;
			m_ProjectCubeAttributes = null;
			m_ProjectDimensionAttributes = null;
			m_ProjectCalculations = null;
		}

		#endregion 

		internal override bool SupportLazyLoading()
		{
			// Returns false. RefreshMember reads every column at once, and LoadLazy takes nothing
			// from its row.
			return false;
		}

		internal override void RefreshMember(System.Data.DataRow dr)
		{
			//assume that the original data exists already in the database.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());

			// GUID columns are converted through their string form. Name is cast directly, so a
			// DBNull Name throws InvalidCastException; the three optional strings map DBNull to
			// null.
			m_IDProject = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPROJECT].ToString());
			m_IDProjectDataSource = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPROJECTDATASOURCE].ToString());
			m_Name = (string)dr[MEMBER_NAME];
			if(!(dr[MEMBER_DESCRIPTION] is DBNull)) m_Description = (string)dr[MEMBER_DESCRIPTION];
			else m_Description=null;
			if(!(dr[MEMBER_DATABASENAME] is DBNull)) m_DatabaseName = (string)dr[MEMBER_DATABASENAME];
			else m_DatabaseName=null;
			if(!(dr[MEMBER_OLDNAME] is DBNull)) m_OldName = (string)dr[MEMBER_OLDNAME];
			else m_OldName=null;
		}

		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// Each value goes into the slot of its column name in dt, so the table's column order
			// does not matter. A missing column makes IndexOf return -1, and the write throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTDATASOURCE)] = m_IDProjectDataSource;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_DATABASENAME)] = m_DatabaseName;
			arr[dt.Columns.IndexOf(MEMBER_OLDNAME)] = m_OldName;
		}

		protected override void UpdateMemberFinished()
		{
		}

		#region Lazy Loading
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			bool valid = IsValid;
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// Without recursion nothing is freed, since this object has no lazy properties of its
			// own. With recursion, each child collection already created is asked to unload.
			if (recursive)
			{
				if (m_ProjectCubeAttributes != null) m_ProjectCubeAttributes.UnloadLazyProperties(recursive);
				if (m_ProjectDimensionAttributes != null) m_ProjectDimensionAttributes.UnloadLazyProperties(recursive);
				if (m_ProjectCalculations != null) m_ProjectCalculations.UnloadLazyProperties(recursive);
			}
				
		}
		#endregion

		/// <summary>
		/// Handles the update of all new child myobjects
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// An invalid object is skipped and reported as success.
			if (IsValid)
			{
				// Only a checked-out or new alias is written; an unchanged one goes straight to
				// its children.
				if (IsCheckedout || IsNew)
				{
					if (!this.Update(throwException)) return false;
				}
				// Children are saved in a fixed order: cube attributes, dimension attributes,
				// calculations. The first failure returns false, and the later collections are not
				// saved.
				if (recursive && m_ProjectCubeAttributes != null)
				{
					if (!m_ProjectCubeAttributes.UpdateChilds(recursive, throwException)) return false;
				}
				if (recursive && m_ProjectDimensionAttributes != null)
				{
					if (!m_ProjectDimensionAttributes.UpdateChilds(recursive, throwException)) return false;
				}
				if (recursive && m_ProjectCalculations != null)
				{
					if (!m_ProjectCalculations.UpdateChilds(recursive, throwException)) return false;
				}
			}	
			return true;
		}

		#region datamember property
				
		/// <summary>System.Guid: ID of the element </summary>
		/// <remarks>READONLY!!! </remarks>
		/// <remarks>DatabaseType:uniqueidentifier</remarks>
		public System.Guid ID
		{
			// Read without OnAccess and without a setter; the ID changes only through
			// Identification(Guid) or RefreshMember.
			get { return m_ID; }
		}
		//Problem: nullable and not
		/// <summary>Link to the parent object.</summary>
		public ProjectAliass Parent
		{
			get
			{
				OnAccess();
				return (ProjectAliass)m_Parent;
			}
		}

        /// <summary>Tree History for this object</summary>
        public ProjectAliasHistories History
        {
            get
            {
                // Calls the factory on every read; nothing is stored in this object.
                return this.Root().Factory.CreateProjectAliasHistories(this.Root(), this);
            }
        }

		//Problem: nullable and not
		/// <summary>System.Guid: Property ID of a project </summary>
		public System.Guid ProjectID
		{
			get
			{
				// Unlike Project, this getter skips OnAccess. The internal setter skips CanChange
				// and SetChanged, so a change made through it is not marked as changed.
				return m_IDProject; 
			}
			internal set
			{
				m_IDProject=value;
			}
		}

		/// <summary>Link to a project</summary>
		public Project Project
		{
			get
			{
				OnAccess();
				// An empty ID throws EmptyMemberPropertyException. Otherwise the cache is asked
				// first. If it holds no Project under that ID, a Projects collection is built with
				// a filter on the upper-cased ID and indexed by the GUID.
				if (m_IDProject != System.Guid.Empty)
				{
					ITreeBase parent = this.Root().Cache.GetObject(m_IDProject);
					if (parent is Project) return (Project)parent;
					else
					{
						Projects projects = this.Root().Factory.CreateProjects(null, IsReadOnly);
						projects.Init (WC_PREFIX + "ID='" + m_IDProject.ToString().ToUpper() + "'");
						return projects[m_IDProject];
					}
				}
				else throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Project");
			}
			set
			{
				// OnAccess runs only when the root allows setters to refresh. A null project
				// throws DWCoreEmptyArgumentException, and a project from another root throws
				// InconsistentMemberPropertyException. SetChanged runs only after a successful
				// assignment, and not at all when CanChange is false.
				if (Root().AllowSetterToRefreshMember) OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						if (Root() == value.Root())
							m_IDProject = value.Identification();
						else throw new InconsistentMemberPropertyException( InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
					}
					else throw new AlnoLix.Tools.DWCoreEmptyArgumentException("Project");
					this.SetChanged();
				}
			}
		}

		//Problem: nullable and not
		/// <summary>System.Guid: Property ID of an data source </summary>
		public System.Guid IDProjectDataSource
		{
			get
			{
				OnAccess();
				return m_IDProjectDataSource; 
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) OnAccess();
				if (CanChange(true))
				{
					// Any GUID is accepted, including Guid.Empty, which makes ProjectDataSource
					// return null.
					m_IDProjectDataSource=value; 
					this.SetChanged();
				}
			}
		}

		/// <summary>Link to a project data source</summary>
		public ProjectDataSource ProjectDataSource
		{
			get
			{
				// There is no OnAccess here, and an empty ID gives null instead of the exception
				// Project throws. The lookup is the same as in Project: cache first, then a
				// collection filtered by ID.
				if (m_IDProjectDataSource != System.Guid.Empty)
				{
					ITreeBase parent = this.Root().Cache.GetObject(m_IDProjectDataSource);
					if (parent is ProjectDataSource) return (ProjectDataSource)parent;
					else
					{
						ProjectDataSources projectdatasources = this.Root().Factory.CreateProjectDataSources(null, IsReadOnly);
						projectdatasources.Init (WC_PREFIX + "ID='" + m_IDProjectDataSource.ToString().ToUpper() + "'");
						return projectdatasources[m_IDProjectDataSource];
					}
				}
				else return null; 
			}
		}

		/// <summary>System.String: Name </summary>
		public string Name
		{
			get
			{
				OnAccess();
				return m_Name; 
			}
			set
			{
				// Same setter pattern as the other strings: OnAccess runs only if the root allows
				// it, then the field is assigned and marked changed only if CanChange(true)
				// allows.
				if (Root().AllowSetterToRefreshMember) OnAccess();
				if (CanChange(true))
				{
					m_Name=value; 
					this.SetChanged();
				}
			}
		}

		/// <summary>System.String: Description </summary>
		public string Description
		{
			get
			{
				OnAccess();
				return m_Description; 
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) OnAccess();
				if (CanChange(true))
				{
					m_Description=value; 
					this.SetChanged();
				}
			}
		}

		/// <summary>System.String: Database-Name </summary>
		public string DatabaseName
		{
			get
			{
				OnAccess();
				return m_DatabaseName; 
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) OnAccess();
				if (CanChange(true))
				{
					m_DatabaseName=value; 
					this.SetChanged();
				}
			}
		}

		/// <summary>System.String: OldName </summary>
		public string OldName
		{
			get
			{
				OnAccess();
				return m_OldName; 
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) OnAccess();
				if (CanChange(true))
				{
					m_OldName=value; 
					this.SetChanged();
				}
			}
		}


		/// <summary> Application.OLAPObjects.ProjectCubeAttributes Collection <para />
		/// Collection of all cube atributes</summary>
		/// <remarks>COMPOSITION (1 and more)</remarks>
		public ProjectCubeAttributes ProjectCubeAttributes
		{
			get
			{
				// Created only when still null and the alias has an ID, so an alias with an empty
				// ID gets null. The filter selects rows whose IDProjectAlias equals this ID in
				// upper case, and the second Init argument is false for a new alias.
				if (m_ProjectCubeAttributes == null && Identification() != System.Guid.Empty)
				{
					m_ProjectCubeAttributes = this.Root().Factory.CreateProjectCubeAttributes (this, IsReadOnly);
					m_ProjectCubeAttributes.Init (WC_PREFIX + "IDProjectAlias='" + Identification().ToString().ToUpper() + "'", !IsNew);
				}
				return m_ProjectCubeAttributes;
			}
		}

		/// <summary> Application.OLAPObjects.ProjectDimensionAttributes Collection <para />
		/// Collection of all DimensionAtributes</summary>
		/// <remarks>COMPOSITION (1 and more)</remarks>
		public ProjectDimensionAttributes ProjectDimensionAttributes
		{
			get
			{
				// Built the same way as ProjectCubeAttributes, under the same conditions.
				if (m_ProjectDimensionAttributes == null && Identification() != System.Guid.Empty)
				{
					m_ProjectDimensionAttributes = this.Root().Factory.CreateProjectDimensionAttributes (this, IsReadOnly);
					m_ProjectDimensionAttributes.Init (WC_PREFIX + "IDProjectAlias='" + Identification().ToString().ToUpper() + "'", !IsNew);
				}
				return m_ProjectDimensionAttributes;
			}
		}

		/// <summary> Application.OLAPObjects.ProjectCalculations Collection
		/// </summary>
		/// <remarks>COMPOSITION (1 and more)</remarks>
		public ProjectCalculations ProjectCalculations
		{
			get
			{
				// Built the same way as ProjectCubeAttributes, under the same conditions.
				if (m_ProjectCalculations == null && Identification() != System.Guid.Empty)
				{
					m_ProjectCalculations = this.Root().Factory.CreateProjectCalculations (this, IsReadOnly);
					m_ProjectCalculations.Init (WC_PREFIX + "IDProjectAlias='" + Identification().ToString().ToUpper() + "'", !IsNew);
				}
				return m_ProjectCalculations;
			}
		}

		#endregion
	}
}
