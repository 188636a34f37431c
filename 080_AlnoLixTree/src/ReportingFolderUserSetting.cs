/*
 * Represents one per-user setting value on a reporting folder as a DataObjectBase record with ID,
 * folder, authorization user, setting and Value columns. RefreshMember reads a DataRow into the
 * fields, and UpdateMember writes them back into a row array by column name, mapping an empty user
 * GUID to and from DBNull. Public setters pass through CanChange and call SetChanged, and most
 * getters call OnAccess first. FolderReport, AuthorizationUser and Setting resolve their GUIDs
 * through Root's cache, falling back to a collection queried by ID. UpdateWithChildCollections
 * saves only valid objects that are new or checked out.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ReportingFolderUserSetting : DataObjectBase
	{
		internal const string CLASSNAME = "ReportingFolderUserSetting";
		/// <summary>
		/// OBJECT_TYPE, not CLASSNAME, is what ObjectType and ObjectName report.
		/// </summary>
		internal const string OBJECT_TYPE = "ReportingObjectUserSetting";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDFOLDERREPORT = "IDFolderReport";
		internal const string MEMBER_IDAUTHORIZATIONUSER = "IDAuthorizationUser";
		internal const string MEMBER_IDSETTING = "IDSetting";
		internal const string MEMBER_VALUE = "Value";

		private Guid m_ID;
		private Guid m_IDFolderReport;
		private Guid m_IDAuthorizationUser;
		private Guid m_IDSetting;
		private string m_Value;

		/// <summary>
		/// The Property_* accessors expose the column-name constants; Property_ID also builds the
		/// where clauses used to load the linked objects below.
		/// </summary>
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

		/// <summary>
		/// The five column names this object reads and writes, matching the MEMBER constants used
		/// by RefreshMember and UpdateMember.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			return new StringCollection() { MEMBER_ID, 
				MEMBER_IDFOLDERREPORT, 
				MEMBER_IDAUTHORIZATIONUSER, 
				MEMBER_IDSETTING, 
				MEMBER_VALUE };
		}

		protected internal ReportingFolderUserSetting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

		public override Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification(Guid ID)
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
			// There is no name column, so the identification name is always an empty string.
			return String.Empty;
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
			if (ID == Guid.Empty)
				return;
			
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		protected internal override void Clear() 
		{
			// Only the four data fields are reset by this method; m_ID is not touched here.
			base.Clear();
			
			m_IDFolderReport = Guid.Empty;
			m_IDAuthorizationUser = Guid.Empty;
			m_IDSetting = Guid.Empty;
			m_Value = null;
		}

		internal override bool SupportLazyLoading()
		{
			// Lazy loading is off, which is why LoadLazy and FreeUnchangedLazyProperties have
			// nothing to load or free.
			return false;
		}

		internal override void RefreshMember(DataRow dr)
		{
			// Each column goes through ToString before ToGuid. Only IDAuthorizationUser is checked
			// for DBNull, and it maps to Guid.Empty, the reverse of UpdateMember.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDFolderReport = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDFOLDERREPORT].ToString());
			if (!(dr[MEMBER_IDAUTHORIZATIONUSER] is DBNull))
			{
				m_IDAuthorizationUser = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONUSER].ToString());
			}
			else
				m_IDAuthorizationUser = Guid.Empty;
			m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDSETTING].ToString());
			if (!(dr[MEMBER_VALUE] is DBNull))
			{
				m_Value = (String)dr[MEMBER_VALUE];
			}
			else
				m_Value = null;
		
		}
	
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// arr must be sized to dt's columns; a column missing from dt gives IndexOf -1, and
			// the assignment then throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDFOLDERREPORT)] = m_IDFolderReport;
			// Guid.Empty is written as DBNull so an unset user is stored as NULL.
			if (m_IDAuthorizationUser == System.Guid.Empty)
				arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONUSER)] = DBNull.Value;
			else
				arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONUSER)] = m_IDAuthorizationUser;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
		}

		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid)
				return;
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				// Only valid objects that are checked out or new are written, and a failed Update
				// returns false. Every other case reports success without saving.
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
						return false;
				}
			}
			return true;
		}

		#region public interface
		public Guid ID
		{
			get
			{
				return m_ID; 
			}
		}

		#region Parent

		public ReportingFolderUserSettings Parent
		{
            // Returns null when the owning collection is not a ReportingFolderUserSettings.
            get { OnAccess();  return m_Parent as ReportingFolderUserSettings; }
		}

		#endregion

		#region History

		public ReportingFolderUserSettingHistories History
		{
			get
			{
				// Each read asks the factory for a history collection again, passing this object
				// as its parent.
				return Root().Factory.CreateReportingFolderUserSettingHistories(Root(), this);
			}
		}

		#endregion

		#region IDFolderReport
		public Guid IDFolderReport
		{
			set 
			{ 
				// OnAccess runs in a setter only when Root allows setters to refresh the member;
				// CanChange(true) then decides whether the write happens.
				if(Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_IDFolderReport = value;
					SetChanged();
				}
			}
			get 
			{
				OnAccess();
				return m_IDFolderReport; 
			}
		}
		#endregion

		#region FolderReport
		public ReportingFolder FolderReport
		{
			get
			{
				// Reads m_IDFolderReport without calling OnAccess. An empty GUID gives null, and a
				// cached ReportingFolder is returned directly. Otherwise a folders collection
				// filtered on the upper-cased ID is indexed by the GUID.
				if (m_IDFolderReport != Guid.Empty)
				{
					ITreeBase objCache = Root().Cache.GetObject(m_IDFolderReport);
					if (objCache is ReportingFolder)
						return (ReportingFolder)objCache;
					ReportingFolders col = Root().Factory.CreateReportingFolders(null, IsReadOnly);
					col.Init(WC_PREFIX + Property_ID + "='" + m_IDFolderReport.ToString().ToUpper() + "'");

					return col[m_IDFolderReport];
				}
				return null;
			}
		}
		#endregion

		#region AuthorizationUserID
		public Guid AuthorizationUserID
		{
			// The internal setter writes the field directly, skipping CanChange and SetChanged, so
			// the object is not marked changed.
			internal set
			{
				m_IDAuthorizationUser = value;
			}
			get 
			{
				return m_IDAuthorizationUser;
			}

		}
		#endregion	

		#region AuthorizationUser
		public AuthorizationObject AuthorizationUser
		{
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						// An AuthorizationObject from another Root clears the link to Guid.Empty
						// instead of failing, unlike the Setting setter, which throws.
						if (Root() == value.Root())
						{
							m_IDAuthorizationUser = value.Identification();
						}
						else
						{
							m_IDAuthorizationUser = Guid.Empty;
						}
					}
					else
					{
						m_IDAuthorizationUser = Guid.Empty;
                    }
                    
					// Runs for null and foreign values too, so clearing the user also marks the
					// object changed.
					SetChanged();
				}
			}
			get
			{
				OnAccess();
				if (m_IDAuthorizationUser != Guid.Empty)
				{
					ITreeBase objCache = Root().Cache.GetObject(m_IDAuthorizationUser);
					if (objCache is AuthorizationObject)
						return (AuthorizationObject)objCache;
					AuthorizationObjects col = Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
					col.Init(WC_PREFIX + Property_ID + "='" + m_IDAuthorizationUser.ToString().ToUpper() + "'");

					return col[m_IDAuthorizationUser];
				}
				return null;
			}
		}
		#endregion	
		
		#region SettingID
		public Guid SettingID
		{
			internal set
			{
				m_IDSetting = value;
			}
			get 
			{
				return m_IDSetting;
			}

		}
		#endregion		

		#region Setting
		public Setting Setting
		{
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						// A setting is mandatory. A foreign Root throws
						// InconsistentMemberPropertyException and null throws
						// DWCoreEmptyArgumentException, so SetChanged runs only after a successful
						// assignment.
						if (Root() == value.Root())
						{
							m_IDSetting = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(
								InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
						}
					}
					else
					{
                        throw new DWCoreEmptyArgumentException("Setting");
                    }
                    
					SetChanged();
				}
			}
			get
			{
				OnAccess();
				if (m_IDSetting != Guid.Empty)
				{
					ITreeBase objCache = Root().Cache.GetObject(m_IDSetting);
					if (objCache is Setting)
						return (Setting)objCache;
					Settings col = Root().Factory.CreateSettings(null, IsReadOnly);
					col.Init(WC_PREFIX + Property_ID + "='" + m_IDSetting.ToString().ToUpper() + "'");

					return col[m_IDSetting];
				}
				// Unlike FolderReport and AuthorizationUser, an empty setting GUID throws instead
				// of returning null.
				throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Setting");
			}
		}
		#endregion	

		#region Value
		public string Value
		{
			set 
			{ 
				if(Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					// Null is accepted and is passed to the row array unchanged by UpdateMember.
					m_Value = value;
					SetChanged();
				}
			}
			get 
			{
				OnAccess();
				return m_Value; 
			}
		}
		#endregion

		#endregion

	}
}
