// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelDocumentationExcel</c> represents a ModelDocumentationExcel.
	/// </summary>
	public partial class ModelDocumentationExcel : DataObjectBase
	{
		/// <summary>
		/// ObjectType returns OBJECT_TYPE and the static ObjectName returns CLASSNAME; both hold
		/// the same text.
		/// </summary>
		internal const string CLASSNAME = "ModelDocumentationExcel";
		internal const string OBJECT_TYPE = "ModelDocumentationExcel";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These column names feed DataMembers and the column lookups in UpdateMember, so the two
		/// must stay in step with the table's columns.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODEL = "IDModel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_DESTINATIONFILENAME = "DestinationFilename";
		internal const string MEMBER_TEMPLATENAME = "Templatename";
		internal const string MEMBER_IDMODELSQLLIST = "IDModelSQLList";

		private Guid m_ID;
		private Guid m_IDModel;
		/// <summary>
		/// A new object starts with an empty Name. RefreshMember can make it null from a DBNull
		/// column, and Clear also sets it to null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private string m_DestinationFilename;
		private string m_Templatename;
		private Guid m_IDModelSQLList;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDModel
		{
			get { return MEMBER_IDMODEL; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_DestinationFilename
		{
			get { return MEMBER_DESTINATIONFILENAME; }
		}

		public static string Property_Templatename
		{
			get { return MEMBER_TEMPLATENAME; }
		}

		public static string Property_IDModelSQLList
		{
			get { return MEMBER_IDMODELSQLLIST; }
		}

		/// <summary>
		/// Builds a new collection on every call that lists the seven persisted columns in the
		/// order they are declared.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODEL, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_DESTINATIONFILENAME, MEMBER_TEMPLATENAME, MEMBER_IDMODELSQLLIST};
		}

		protected internal ModelDocumentationExcel(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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

		/// <summary>
		/// Name is the identification name, so it can be null or empty.
		/// </summary>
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
		/// Resets every member except m_ID after base.Clear, so the object keeps its identity while
		/// its data is wiped. Name goes to null, not to the empty string it starts with.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModel = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_DestinationFilename = default(string);
			m_Templatename = default(string);
			m_IDModelSQLList = default(Guid);
		}

		/// <summary>
		/// DBNull text columns become null strings. Guid columns go to DWConvertion.ToGuid without
		/// a DBNull check here. A column missing from the row makes the indexer throw.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_DestinationFilename = dr["DestinationFilename"] is DBNull ? null : dr["DestinationFilename"].ToString();
			this.m_Templatename = dr["Templatename"] is DBNull ? null : dr["Templatename"].ToString();
			this.m_IDModelSQLList = DWConvertion.ToGuid(dr["IDModelSQLList"]);
		}

		/// <summary>
		/// Each member is placed at the index of its named column in dt. If a name is missing,
		/// IndexOf gives -1 and the assignment throws, so dt must contain all seven columns.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_DESTINATIONFILENAME)] = m_DestinationFilename;
			arr[dt.Columns.IndexOf(MEMBER_TEMPLATENAME)] = m_Templatename;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELSQLLIST)] = m_IDModelSQLList;
		}

		/// <summary>
		/// Calls Update only when the object is valid and is checked out or new, and returns false
		/// only when that Update fails. Only this object's own Update is called; the
		/// ModelDocumentationExcelSteps collection is not saved here.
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
		/// ID reads the field directly and, unlike the other getters, does not call OnAccess.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ModelDocumentationExcels Parent
		{
			get
			{
				OnAccess();
				return (ModelDocumentationExcels)(m_Parent);
			}
		}

		/// <summary>
		/// Asks the factory for a history collection on every read, passing the Root and this
		/// object; nothing is kept here, so each access yields what the factory builds anew.
		/// </summary>
		public ModelDocumentationExcelHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelDocumentationExcelHistories(this.Root(), this);
			}
		}

		public Guid IDModel
		{
			get
			{
				OnAccess();
				return m_IDModel;
			}
			// OnAccess runs only when the Root allows setters to refresh members. The raw ID is
			// stored without checking that a Model with that ID exists, and is marked changed only
			// when CanChange(true) returns true.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModel = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null when IDModel is empty. Otherwise it returns the cached object if it is a
		/// Model; if not, it builds a Models collection from a filter on the upper-case ID and
		/// indexes it by that ID.
		/// </summary>
		public Model Model
		{
			get
			{
				if (m_IDModel != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModel);
					if (ic is Model)
					{
						return (Model)ic;
					}
					// The lookup collection has no parent and takes this object's read-only flag.
					Models parent = this.Root().Factory.CreateModels(null, this.IsReadOnly);
					// The Guid is upper-cased to match the form used by the other ID filters built
					// here. For example, the filter reads WC_PREFIX followed by ID='<upper-case
					// Guid>'.
					parent.Init(WC_PREFIX + @"ID='" + m_IDModel.ToString().ToUpper() + @"'");
					return parent[m_IDModel];
				}
				return null;
			}
			// A null value clears IDModel to Guid.Empty, and a Model from another Root throws.
			// Otherwise only the Model's Identification is stored, not the object itself.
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
						this.m_IDModel = System.Guid.Empty;
					}
					else
					{
						// The exception carries both CosID values, so a cross-Root assignment can
						// be traced.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModel = value.Identification();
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
				// Name is stored without any uniqueness check in this setter; the value is kept
				// only when CanChange(true) returns true.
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

		public string DestinationFilename
		{
			get
			{
				OnAccess();
				return m_DestinationFilename;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DestinationFilename = value;
					SetChanged();
				}
			}
		}

		public string Templatename
		{
			get
			{
				OnAccess();
				return m_Templatename;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Templatename = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Sets the raw ID; no check is made that a ModelSQLList with that ID exists.
		/// </summary>
		public Guid IDModelSQLList
		{
			get
			{
				OnAccess();
				return m_IDModelSQLList;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelSQLList = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Follows the same order as Model: null for an empty ID, then the Root cache, and then a
		/// fresh ModelSQLLists collection filtered by the upper-case ID.
		/// </summary>
		public ModelSQLList ModelSQLList
		{
			get
			{
				if (m_IDModelSQLList != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelSQLList);
					if (ic is ModelSQLList)
					{
						return (ModelSQLList)ic;
					}
					ModelSQLLists parent = this.Root().Factory.CreateModelSQLLists(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelSQLList.ToString().ToUpper() + @"'");
					return parent[m_IDModelSQLList];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// A null value clears the ID, a ModelSQLList from another Root throws, and
				// otherwise its Identification is stored and the object is marked changed.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDModelSQLList = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelSQLList = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while this object's Identification is Guid.Empty. Otherwise it builds a new
		/// collection on every read, filtered on IDModelDocumentationExcel equal to the upper-case
		/// ID, and passes !IsNew to Init.
		/// </summary>
		public ModelDocumentationExcelSteps ModelDocumentationExcelSteps
		{
			get
			{
				ModelDocumentationExcelSteps collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelDocumentationExcelSteps(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModelDocumentationExcel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
