// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ProjectList</c> represents a ProjectList.
	/// </summary>
	public partial class ProjectList : DataObjectBase
	{
		/// <summary>
		/// OBJECT_TYPE is the value ObjectType returns, and OBJECTGROUP_SSO is the value
		/// IsSsoMember returns.
		/// </summary>
		internal const string CLASSNAME = "ProjectList";
		internal const string OBJECT_TYPE = "ProjectList";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These column names are shared by DataMembers, IdentificationColumn, the Property_
		/// accessors and UpdateMember, while RefreshMember repeats them as literals, so renaming a
		/// column means changing both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_PROJECTLISTTYPEID = "ProjectListTypeID";
		internal const string MEMBER_IDPROJECT = "IDProject";

		private Guid m_ID;
		/// <summary>
		/// The name starts as an empty string, but Clear and a DBNull column in RefreshMember both
		/// set it to null.
		/// </summary>
		private string m_Name = "";
		private Guid m_ProjectListTypeID;
		private Guid m_IDProject;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_ProjectListTypeID
		{
			get { return MEMBER_PROJECTLISTTYPEID; }
		}

		public static string Property_IDProject
		{
			get { return MEMBER_IDPROJECT; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_PROJECTLISTTYPEID, MEMBER_IDPROJECT};
		}

		protected internal ProjectList(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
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

		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return CLASSNAME;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Resets the name and both link GUIDs after the base reset, but leaves m_ID as it is, so
		/// the object keeps its identity.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_Name = default(string);
			m_ProjectListTypeID = default(Guid);
			m_IDProject = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_ProjectListTypeID = DWConvertion.ToGuid(dr["ProjectListTypeID"]);
			this.m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
		}

		/// <summary>
		/// Writes each field into the row array at the position of its column. The table must
		/// contain all four columns, because IndexOf returns -1 for a missing one and indexing the
		/// array with -1 throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_PROJECTLISTTYPEID)] = m_ProjectListTypeID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
		}

		/// <summary>
		/// Saves this object only. Update runs when the object is valid and either checked out or
		/// new; it returns false only when Update returns false, and true in every other case,
		/// including when nothing was saved.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					if (!(Update(throwException)))
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Unlike the other getters, this one returns the field without calling OnAccess.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ProjectLists Parent
		{
			get
			{
				OnAccess();
				return (ProjectLists)(m_Parent);
			}
		}

		/// <summary>
		/// Each read asks the factory for a new history collection for this object.
		/// </summary>
		public ProjectListHistories History
		{
			get
			{
				return this.Root().Factory.CreateProjectListHistories(this.Root(), this);
			}
		}

		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			// OnAccess runs first only when the root's AllowSetterToRefreshMember is set; the
			// value is stored and SetChanged called only when CanChange(true) returns true,
			// otherwise the field is left unchanged.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Name = value;
					SetChanged();
				}
			}
		}

		public Guid ProjectListTypeID
		{
			get
			{
				OnAccess();
				return m_ProjectListTypeID;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ProjectListTypeID = value;
					SetChanged();
				}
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
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProject = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Reads m_IDProject directly without OnAccess. An empty ID returns null with no lookup;
		/// otherwise a Project found in the root cache is returned, and if none is cached a
		/// Projects collection is loaded with a filter on the upper-cased ID and indexed by that
		/// ID.
		/// </summary>
		public Project Project
		{
			get
			{
				if (m_IDProject != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProject);
					if (ic is Project)
					{
						return (Project)ic;
					}
					Projects parent = this.Root().Factory.CreateProjects(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProject.ToString().ToUpper() + @"'");
					return parent[m_IDProject];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Assigning null stores Guid.Empty; a Project from another root throws
				// InconsistentMemberPropertyException carrying both CosID values before anything
				// is changed.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDProject = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProject = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while this object has an empty ID; otherwise a new collection is built on
		/// each read, filtered by IDProjectList, with !IsNew passed as the second Init argument.
		/// </summary>
		public ReportingPOVSettings ReportingPOVSettings
		{
			get
			{
				ReportingPOVSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingPOVSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProjectList='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
