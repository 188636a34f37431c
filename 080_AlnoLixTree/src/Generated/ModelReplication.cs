// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelReplication</c> represents a ModelReplication.
	/// </summary>
	public partial class ModelReplication : DataObjectBase
	{
		/// <summary>
		/// ObjectName() returns CLASSNAME, ObjectType() returns OBJECT_TYPE, and IsSsoMember
		/// returns OBJECTGROUP_SSO.
		/// </summary>
		internal const string CLASSNAME = "ModelReplication";
		internal const string OBJECT_TYPE = "ModelReplication";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These nine strings are used as column names exactly as written. RefreshMember repeats
		/// them as literals, so a rename must change both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODEL = "IDModel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_USEEXTERNALFILE = "UseExternalFile";
		internal const string MEMBER_EXTERNALFILENAME = "ExternalFilename";
		internal const string MEMBER_IDLASTREPLICATIONVARIABLESET = "IDLastReplicationVariableSet";
		internal const string MEMBER_LASTVARIABLEINIT = "LastVariableInit";
		internal const string MEMBER_LASTPARMETERFILENAME = "LastParmeterFilename";

		private Guid m_ID;
		private Guid m_IDModel;
		/// <summary>
		/// A fresh object starts with an empty Name. Clear and a DBNull Name column both set it to
		/// null, so readers of Name must handle both "" and null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private bool m_UseExternalFile;
		private string m_ExternalFilename;
		private Guid m_IDLastReplicationVariableSet;
		private string m_LastVariableInit;
		private string m_LastParmeterFilename;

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

		public static string Property_UseExternalFile
		{
			get { return MEMBER_USEEXTERNALFILE; }
		}

		public static string Property_ExternalFilename
		{
			get { return MEMBER_EXTERNALFILENAME; }
		}

		public static string Property_IDLastReplicationVariableSet
		{
			get { return MEMBER_IDLASTREPLICATIONVARIABLESET; }
		}

		public static string Property_LastVariableInit
		{
			get { return MEMBER_LASTVARIABLEINIT; }
		}

		public static string Property_LastParmeterFilename
		{
			get { return MEMBER_LASTPARMETERFILENAME; }
		}

		/// <summary>
		/// Returns a new collection of the nine column names in declaration order on each call.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODEL, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_USEEXTERNALFILE, MEMBER_EXTERNALFILENAME, MEMBER_IDLASTREPLICATIONVARIABLESET, MEMBER_LASTVARIABLEINIT, MEMBER_LASTPARMETERFILENAME};
		}

		protected internal ModelReplication(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Unlike ID-keyed objects, the identification name here is Name. It can therefore be "" or
		/// null, as described for m_Name.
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
		/// Resets every payload field to its default, so Name becomes null rather than "". m_ID is
		/// not reset.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModel = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_UseExternalFile = default(bool);
			m_ExternalFilename = default(string);
			m_IDLastReplicationVariableSet = default(Guid);
			m_LastVariableInit = default(string);
			m_LastParmeterFilename = default(string);
		}

		/// <summary>
		/// DBNull strings become null and a DBNull UseExternalFile becomes false, so a stored null
		/// flag reads as false. Non-null text values are taken through ToString.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_UseExternalFile = dr["UseExternalFile"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseExternalFile"]);
			this.m_ExternalFilename = dr["ExternalFilename"] is DBNull ? null : dr["ExternalFilename"].ToString();
			this.m_IDLastReplicationVariableSet = DWConvertion.ToGuid(dr["IDLastReplicationVariableSet"]);
			this.m_LastVariableInit = dr["LastVariableInit"] is DBNull ? null : dr["LastVariableInit"].ToString();
			this.m_LastParmeterFilename = dr["LastParmeterFilename"] is DBNull ? null : dr["LastParmeterFilename"].ToString();
		}

		/// <summary>
		/// Positions come from IndexOf by name. A missing column gives -1 and the write throws
		/// IndexOutOfRangeException, so the table must hold all nine columns.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_USEEXTERNALFILE)] = m_UseExternalFile;
			arr[dt.Columns.IndexOf(MEMBER_EXTERNALFILENAME)] = m_ExternalFilename;
			arr[dt.Columns.IndexOf(MEMBER_IDLASTREPLICATIONVARIABLESET)] = m_IDLastReplicationVariableSet;
			arr[dt.Columns.IndexOf(MEMBER_LASTVARIABLEINIT)] = m_LastVariableInit;
			arr[dt.Columns.IndexOf(MEMBER_LASTPARMETERFILENAME)] = m_LastParmeterFilename;
		}

		/// <summary>
		/// Saves only this object, and only when it is valid and checked out or new. Other cases
		/// return true, and false comes only from a failed Update.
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

		/// <summary>
		/// The cast throws InvalidCastException if m_Parent is a collection of another type.
		/// </summary>
		public ModelReplications Parent
		{
			get
			{
				OnAccess();
				return (ModelReplications)(m_Parent);
			}
		}

		/// <summary>
		/// Each read asks the factory again for the histories of this object.
		/// </summary>
		public ModelReplicationHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelReplicationHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// Shares m_IDModel with the Model property, so setting the Guid here changes which Model
		/// that property resolves.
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
		/// Empty gives null. A Model found in the root cache is returned directly. Otherwise a
		/// Models collection with a null parent is loaded filtered on the upper-cased ID, for
		/// example ID='AB12CD34-...' after WC_PREFIX.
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
					Models parent = this.Root().Factory.CreateModels(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModel.ToString().ToUpper() + @"'");
					return parent[m_IDModel];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// When CanChange returns false, the value is ignored and SetChanged is skipped.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDModel = System.Guid.Empty;
					}
					else
					{
						// An object from another Root throws here, before m_IDModel is written.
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
			// Accepts null or empty text as given. Because IdentificationName returns Name, this
			// also changes the object's name.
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

		/// <summary>
		/// A DBNull flag loaded from the database already reads as false, the same as a stored
		/// false.
		/// </summary>
		public bool UseExternalFile
		{
			get
			{
				OnAccess();
				return m_UseExternalFile;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseExternalFile = value;
					SetChanged();
				}
			}
		}

		public string ExternalFilename
		{
			get
			{
				OnAccess();
				return m_ExternalFilename;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ExternalFilename = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Raw Guid with no resolving property, stored exactly as given.
		/// </summary>
		public Guid IDLastReplicationVariableSet
		{
			get
			{
				OnAccess();
				return m_IDLastReplicationVariableSet;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDLastReplicationVariableSet = value;
					SetChanged();
				}
			}
		}

		public string LastVariableInit
		{
			get
			{
				OnAccess();
				return m_LastVariableInit;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_LastVariableInit = value;
					SetChanged();
				}
			}
		}

		public string LastParmeterFilename
		{
			get
			{
				OnAccess();
				return m_LastParmeterFilename;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_LastParmeterFilename = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while the object's ID is Guid.Empty. Otherwise it builds a new collection,
		/// owned by this object, filtered on IDModelReplication. For example, ID ab12cd34-... gives
		/// IDModelReplication='AB12CD34-...' after WC_PREFIX.
		/// </summary>
		public ModelReplicationItems ModelReplicationItems
		{
			get
			{
				ModelReplicationItems collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelReplicationItems(this, this.IsReadOnly);
					// The second argument is !IsNew, which is false for an object that is still
					// new and true otherwise.
					collection.Init(WC_PREFIX + @"IDModelReplication='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
