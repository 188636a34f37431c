// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ProjectCalculation</c> represents a ProjectCalculation.
	/// </summary>
	public partial class ProjectCalculation : DataObjectBase
	{
		internal const string CLASSNAME = "ProjectCalculation";
		internal const string OBJECT_TYPE = "ProjectCalculation";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECT = "IDProject";
		internal const string MEMBER_IDPROJECTALIAS = "IDProjectAlias";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDXMLDEFINITION = "IDXMLDefinition";
		internal const string MEMBER_XML = "XML";
		internal const string MEMBER_OWNERID = "OwnerID";
		internal const string MEMBER_OLDNAME = "OldName";

		/// <summary>
		/// m_ID has no public setter. It changes only through Identification(Guid) and
		/// RefreshMember.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDProject;
		private Guid m_IDProjectAlias;
		private string m_Name = "";
		private string m_Description;
		private Guid m_IDXMLDefinition;
		private string m_XML;
		private string m_OwnerID;
		private string m_OldName;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProject
		{
			get { return MEMBER_IDPROJECT; }
		}

		public static string Property_IDProjectAlias
		{
			get { return MEMBER_IDPROJECTALIAS; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_IDXMLDefinition
		{
			get { return MEMBER_IDXMLDEFINITION; }
		}

		public static string Property_XML
		{
			get { return MEMBER_XML; }
		}

		public static string Property_OwnerID
		{
			get { return MEMBER_OWNERID; }
		}

		public static string Property_OldName
		{
			get { return MEMBER_OLDNAME; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// The list names the same nine members that RefreshMember reads, UpdateMember writes
			// and Clear resets, except that Clear keeps m_ID.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECT, MEMBER_IDPROJECTALIAS, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_IDXMLDEFINITION, MEMBER_XML, MEMBER_OWNERID, MEMBER_OLDNAME};
		}

		protected internal ProjectCalculation(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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

		protected internal override void Clear()
		{
			// Every member except m_ID goes back to its type default: Guid.Empty for the three ID
			// links, and null for the strings. Name therefore becomes null rather than its initial
			// empty string.
			base.Clear();
			m_IDProject = default(Guid);
			m_IDProjectAlias = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_IDXMLDefinition = default(Guid);
			m_XML = default(string);
			m_OwnerID = default(string);
			m_OldName = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			// String columns holding DBNull become null. The four Guid columns are passed straight
			// to DWConvertion.ToGuid.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			this.m_IDProjectAlias = DWConvertion.ToGuid(dr["IDProjectAlias"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
			this.m_XML = dr["XML"] is DBNull ? null : dr["XML"].ToString();
			this.m_OwnerID = dr["OwnerID"] is DBNull ? null : dr["OwnerID"].ToString();
			this.m_OldName = dr["OldName"] is DBNull ? null : dr["OldName"].ToString();
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value is placed at the index of its column in dt, so the order of the table's
			// columns does not matter. A member name missing from dt gives IndexOf -1, and the
			// write throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTALIAS)] = m_IDProjectAlias;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = m_IDXMLDefinition;
			arr[dt.Columns.IndexOf(MEMBER_XML)] = m_XML;
			arr[dt.Columns.IndexOf(MEMBER_OWNERID)] = m_OwnerID;
			arr[dt.Columns.IndexOf(MEMBER_OLDNAME)] = m_OldName;
		}

		/// <summary>
		/// The result is false only when a valid object that is checked out or new fails
		/// Update(throwException). An invalid object, or one that is neither checked out nor new,
		/// returns true without writing.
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

		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ProjectCalculations Parent
		{
			get
			{
				OnAccess();
				return (ProjectCalculations)(m_Parent);
			}
		}

		public ProjectCalculationHistories History
		{
			get
			{
				// Each read asks the factory for a new history collection tied to this object and
				// its root. Nothing is cached here.
				return this.Root().Factory.CreateProjectCalculationHistories(this.Root(), this);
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
				// OnAccess runs first only when the root's AllowSetterToRefreshMember is true. The
				// new value is stored and SetChanged is called only when CanChange(true) returns
				// true; otherwise the assignment is dropped without an error.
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

		public Project Project
		{
			get
			{
				// An empty IDProject returns null without any lookup.
				if (m_IDProject != System.Guid.Empty)
				{
					// The root cache is tried first. If the cache holds something under this ID
					// that is not a Project, the code falls through to loading from the database.
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProject);
					if (ic is Project)
					{
						return (Project)ic;
					}
					// The collection is created with no parent and filtered to the single
					// upper-cased ID. The indexer then returns the entry for m_IDProject from that
					// result.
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
				if (CanChange(true))
				{
					// Assigning null clears the link to Guid.Empty and still marks the object as
					// changed.
					if (value == null)
					{
						this.m_IDProject = System.Guid.Empty;
					}
					else
					{
						// A project that belongs to a different root is rejected with
						// InconsistentMemberPropertyException, which carries both roots' CosID.
						// The check runs before the field changes.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						// Only the project's identification is stored. The Project object itself
						// is looked up again on every get.
						this.m_IDProject = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDProjectAlias
		{
			get
			{
				OnAccess();
				return m_IDProjectAlias;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectAlias = value;
					SetChanged();
				}
			}
		}

		public ProjectAlias ProjectAlias
		{
			get
			{
				// The lookup works the same way as for Project: an empty ID gives null, then the
				// root cache is tried, then a ProjectAliass collection is filtered to the
				// upper-cased ID.
				if (m_IDProjectAlias != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectAlias);
					if (ic is ProjectAlias)
					{
						return (ProjectAlias)ic;
					}
					ProjectAliass parent = this.Root().Factory.CreateProjectAliass(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectAlias.ToString().ToUpper() + @"'");
					return parent[m_IDProjectAlias];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDProjectAlias = System.Guid.Empty;
					}
					else
					{
						// As in the Project setter, an alias from another root throws before
						// m_IDProjectAlias is touched. A null value clears the link to Guid.Empty.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectAlias = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// IdentificationName returns this same field, so changing Name also changes what
		/// IdentificationName reports.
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

		public string Description
		{
			get
			{
				OnAccess();
				return m_Description;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Description = value;
					SetChanged();
				}
			}
		}

		public Guid IDXMLDefinition
		{
			get
			{
				OnAccess();
				return m_IDXMLDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDXMLDefinition = value;
					SetChanged();
				}
			}
		}

		public string XML
		{
			get
			{
				OnAccess();
				return m_XML;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XML = value;
					SetChanged();
				}
			}
		}

		public string OwnerID
		{
			get
			{
				OnAccess();
				return m_OwnerID;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_OwnerID = value;
					SetChanged();
				}
			}
		}

		public string OldName
		{
			get
			{
				OnAccess();
				return m_OldName;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_OldName = value;
					SetChanged();
				}
			}
		}
	}
}
