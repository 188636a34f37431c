// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingBookUserSetting</c> represents a ReportingBookUserSetting.
	/// </summary>
	public partial class ReportingBookUserSetting : DataObjectBase
	{
		internal const string CLASSNAME = "ReportingBookUserSetting";
		/// <summary>
		/// The object type is not the class name, so ObjectType() and ObjectName() return different
		/// values.
		/// </summary>
		internal const string OBJECT_TYPE = "ReportingObjectUserSetting";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDFOLDERREPORT = "IDFolderReport";
		internal const string MEMBER_IDAUTHORIZATIONUSER = "IDAuthorizationUser";
		internal const string MEMBER_IDSETTING = "IDSetting";
		internal const string MEMBER_VALUE = "Value";

		/// <summary>
		/// m_ID is the identity and survives Clear(). The three Guids are foreign keys, where
		/// Guid.Empty means none, and m_Value is free text that may be null.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDFolderReport;
		private Guid m_IDAuthorizationUser;
		private Guid m_IDSetting;
		private string m_Value;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDFolderReport
		{
			get { return MEMBER_IDFOLDERREPORT; }
		}

		public static string Property_IDAuthorizationUser
		{
			get { return MEMBER_IDAUTHORIZATIONUSER; }
		}

		public static string Property_IDSetting
		{
			get { return MEMBER_IDSETTING; }
		}

		public static string Property_Value
		{
			get { return MEMBER_VALUE; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDFOLDERREPORT, MEMBER_IDAUTHORIZATIONUSER, MEMBER_IDSETTING, MEMBER_VALUE};
		}

		protected internal ReportingBookUserSetting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// The display name is the identity Guid as a string, because no name column exists.
			return m_ID.ToString();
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
			base.Clear();
			// After the base reset, the three keys go to Guid.Empty and Value to null; m_ID is
			// kept.
			m_IDFolderReport = default(Guid);
			m_IDAuthorizationUser = default(Guid);
			m_IDSetting = default(Guid);
			m_Value = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			// Each column must exist in the row, or the DataRow indexer throws and leaves later
			// fields with their old values.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]);
			this.m_IDAuthorizationUser = DWConvertion.ToGuid(dr["IDAuthorizationUser"]);
			this.m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]);
			// A DBNull Value becomes null; anything else is converted with ToString().
			this.m_Value = dr["Value"] is DBNull ? null : dr["Value"].ToString();
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Positions come from dt by column name, so a column missing from dt gives -1 and the
			// write throws; a null m_Value goes in as null.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDFOLDERREPORT)] = m_IDFolderReport;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONUSER)] = m_IDAuthorizationUser;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only a valid object that is checked out or new is written, and false comes back only
			// when Update(throwException) returns false.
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
				// This returns m_ID without calling OnAccess.
				return m_ID;
			}
		}

		public ReportingBookUserSettings Parent
		{
			get
			{
				OnAccess();
				return (ReportingBookUserSettings)(m_Parent);
			}
		}

		public ReportingBookUserSettingHistories History
		{
			get
			{
				// A new history collection is created on every read, parented to this object.
				return this.Root().Factory.CreateReportingBookUserSettingHistories(this.Root(), this);
			}
		}

		public Guid IDFolderReport
		{
			get
			{
				OnAccess();
				return m_IDFolderReport;
			}
			set
			{
				// OnAccess runs only when the root allows setters to refresh. A refused
				// CanChange(true) drops the value with no SetChanged.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDFolderReport = value;
					SetChanged();
				}
			}
		}

		public Guid IDAuthorizationUser
		{
			get
			{
				// No property here resolves IDAuthorizationUser or IDFolderReport to objects; only
				// IDSetting has one, below.
				OnAccess();
				return m_IDAuthorizationUser;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDAuthorizationUser = value;
					SetChanged();
				}
			}
		}

		public Guid IDSetting
		{
			get
			{
				OnAccess();
				return m_IDSetting;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					// This raw setter skips the same-root check that the Setting setter applies.
					this.m_IDSetting = value;
					SetChanged();
				}
			}
		}

		public Setting Setting
		{
			get
			{
				// Guid.Empty gives null. A cached Setting is returned if present; otherwise a new
				// parentless Settings collection with the same read-only flag is filtered on
				// ID='<upper-case Guid>' after WC_PREFIX and indexed by the Guid.
				if (m_IDSetting != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDSetting);
					if (ic is Setting)
					{
						return (Setting)ic;
					}
					Settings parent = this.Root().Factory.CreateSettings(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDSetting.ToString().ToUpper() + @"'");
					return parent[m_IDSetting];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Assigning null clears the key. A Setting from a different root throws
				// InconsistentMemberPropertyException before m_IDSetting changes; otherwise its
				// Identification() is stored and the object is marked changed.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDSetting = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDSetting = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public string Value
		{
			get
			{
				OnAccess();
				return m_Value;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					// null is accepted and later written to the Value column as null.
					this.m_Value = value;
					SetChanged();
				}
			}
		}
	}
}
