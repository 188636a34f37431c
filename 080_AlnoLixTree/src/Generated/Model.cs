// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>Model</c> represents a Model.
	/// </summary>
	public partial class Model : DataObjectBase
	{
		/// <summary>
		/// ObjectName and ObjectType return these, and IsSsoMember returns the false flag below.
		/// </summary>
		internal const string CLASSNAME = "Model";
		internal const string OBJECT_TYPE = "Model";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These column names drive DataMembers, IdentificationColumn and UpdateMember;
		/// RefreshMember reads the same five columns by literal name.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECT = "IDProject";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDDEFAULTTARGET = "IDDefaultTarget";

		private Guid m_ID;
		private Guid m_IDProject;
		private string m_Name = "";
		/// <summary>
		/// Unlike m_Name, this has no initial value, so it is null until it is set or loaded.
		/// </summary>
		private string m_Description;
		private Guid m_IDDefaultTarget;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProject
		{
			get { return MEMBER_IDPROJECT; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_IDDefaultTarget
		{
			get { return MEMBER_IDDEFAULTTARGET; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECT, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_IDDEFAULTTARGET};
		}

		protected internal Model(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Every member except m_ID goes back to its default: both foreign IDs become Guid.Empty
		/// and both strings become null.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProject = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_IDDefaultTarget = default(Guid);
		}

		/// <summary>
		/// The two Guid columns go through DWConvertion.ToGuid, while NULL strings are stored as
		/// null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_IDDefaultTarget = DWConvertion.ToGuid(dr["IDDefaultTarget"]);
		}

		/// <summary>
		/// Slots are found by column name; a table without one of these five columns makes IndexOf
		/// return -1 and the write throw.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDDEFAULTTARGET)] = m_IDDefaultTarget;
		}

		/// <summary>
		/// Only an object that is valid and either checked out or new is written; everything else
		/// returns true unchanged, and only a failed Update returns false.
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
		/// Unlike the other member getters, this one does not call OnAccess and returns the field
		/// as it stands.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public Models Parent
		{
			get
			{
				OnAccess();
				return (Models)(m_Parent);
			}
		}

		/// <summary>
		/// Each read asks the factory for a new history collection built from the root and this
		/// model; nothing is cached here.
		/// </summary>
		public ModelHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelHistories(this.Root(), this);
			}
		}

		public Guid IDProject
		{
			get
			{
				OnAccess();
				return m_IDProject;
			}
			// OnAccess runs first only when the root allows setters to refresh members; when
			// CanChange(true) fails, the ID is not stored and SetChanged is not called.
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
		/// Resolves IDProject to an object: Guid.Empty gives null, then the root cache is checked,
		/// and otherwise a Projects collection is loaded by ID.
		/// </summary>
		public Project Project
		{
			get
			{
				if (m_IDProject != System.Guid.Empty)
				{
					// The cached object is returned only if it is a Project; an object of another
					// type under the same ID falls through to the load below.
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProject);
					if (ic is Project)
					{
						return (Project)ic;
					}
					// The collection is created with a null parent and takes the read-only flag
					// from this model.
					Projects parent = this.Root().Factory.CreateProjects(null, this.IsReadOnly);
					// The filter uses the uppercase text of the Guid, for example
					// ab12cd34-5e6f-7a8b-9c0d-1e2f3a4b5c6d becomes
					// ID='AB12CD34-5E6F-7A8B-9C0D-1E2F3A4B5C6D'.
					parent.Init(WC_PREFIX + @"ID='" + m_IDProject.ToString().ToUpper() + @"'");
					return parent[m_IDProject];
				}
				return null;
			}
			// Stores only the project's ID, not the object; the getter resolves it again on each
			// read.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// Assigning null clears the link to Guid.Empty, and SetChanged still runs.
					if (value == null)
					{
						this.m_IDProject = System.Guid.Empty;
					}
					else
					{
						// A project from another root is rejected with an exception before
						// anything changes, so m_IDProject keeps its old value.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProject = value.Identification();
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

		public Guid IDDefaultTarget
		{
			get
			{
				OnAccess();
				return m_IDDefaultTarget;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDDefaultTarget = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Like every child collection below, this returns null while the model has no ID, and
		/// otherwise builds a new collection on each read.
		/// </summary>
		public ModelApplicationViews ModelApplicationViews
		{
			get
			{
				ModelApplicationViews collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelApplicationViews(this, this.IsReadOnly);
					// Rows are filtered by IDModel equal to this model's uppercase ID; the second
					// argument is false for a new model and true otherwise.
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Filtered by IDModel like the other child collections; a model with an empty ID gets
		/// null, not an empty collection.
		/// </summary>
		public ModelAttributeTables ModelAttributeTables
		{
			get
			{
				ModelAttributeTables collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelAttributeTables(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Each read calls the factory and Init again, so keep the returned collection rather than
		/// reading the property in a loop.
		/// </summary>
		public ModelAttributes ModelAttributes
		{
			get
			{
				ModelAttributes collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelAttributes(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelCubes ModelCubes
		{
			get
			{
				ModelCubes collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelCubes(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelDimensions ModelDimensions
		{
			get
			{
				ModelDimensions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelDimensions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelDocumentationExcels ModelDocumentationExcels
		{
			get
			{
				ModelDocumentationExcels collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelDocumentationExcels(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelDocumentationWords ModelDocumentationWords
		{
			get
			{
				ModelDocumentationWords collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelDocumentationWords(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Same IDModel filter and the same null result for an empty ID as the collections above.
		/// </summary>
		public ModelParameterFiles ModelParameterFiles
		{
			get
			{
				ModelParameterFiles collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelParameterFiles(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelPreferredRoles ModelPreferredRoles
		{
			get
			{
				ModelPreferredRoles collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelPreferredRoles(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelReplicationVariableSets ModelReplicationVariableSets
		{
			get
			{
				ModelReplicationVariableSets collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelReplicationVariableSets(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelReplications ModelReplications
		{
			get
			{
				ModelReplications collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelReplications(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// The collection takes its parent and read-only flag from this model.
		/// </summary>
		public ModelRoles ModelRoles
		{
			get
			{
				ModelRoles collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelRoles(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelRuleGroups ModelRuleGroups
		{
			get
			{
				ModelRuleGroups collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelRuleGroups(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelRules ModelRules
		{
			get
			{
				ModelRules collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelRules(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelSQLLists ModelSQLLists
		{
			get
			{
				ModelSQLLists collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelSQLLists(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Built fresh on every read, filtered by IDModel, with !IsNew as the second Init argument.
		/// </summary>
		public ModelScripts ModelScripts
		{
			get
			{
				ModelScripts collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelScripts(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelStoredProcedures ModelStoredProcedures
		{
			get
			{
				ModelStoredProcedures collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelStoredProcedures(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelTables ModelTables
		{
			get
			{
				ModelTables collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelTables(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// As with the others, a model whose Identification is Guid.Empty gets null here.
		/// </summary>
		public ModelViews ModelViews
		{
			get
			{
				ModelViews collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelViews(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
