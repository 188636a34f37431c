using System;
using System.ComponentModel;
using System.Data;
using System.Xml;
using System.CodeDom.Compiler;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Xml;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.SSO;
using AlnoLix.ServerConnect;

using AlnoLix.Tools.Log;

namespace FendeZo
{
	/// <summary>
	/// A manual added user
	/// </summary>
	[ComVisible(true), Guid("16ea9466-ddea-440d-a29f-74f99611e341"), ClassInterface(ClassInterfaceType.AutoDual), Description("A manual added user")]
	public class SsoManualUser : DataObjectBase
	{
 		///<summary>
		///returns the name of the data type
		///</summary>
		[ComVisible(false)]
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		///<summary>
		///returns the name of the data type
		///</summary>
		[ComVisible(false)]
		static new public string ObjectName()
		{
			return OBJECT_TYPE;
		}
		///<summary>
		///type name constants
		///</summary>
		internal const string OBJECT_TYPE = "SsoManualUser";
		///<summary>
		///data type of the object group
		///</summary>
		internal const bool OBJECTGROUP_SSO = true;
		///<summary>
		///Identification column
		///</summary>
		internal const string MEMBER_ID = "ID";
		///<summary>
		///member names
		///</summary>
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_PASSWORD = "Password";
		internal const string MEMBER_PASSWORDDATE = "PasswordDate";
		internal const string MEMBER_FORCEPASSWORDCHANGE = "ForcePasswordChange";
		internal const string MEMBER_PASSWORDLIFETIMECHECKDISABLED = "PasswordLifetimeCheckDisabled";
		internal const string MEMBER_ACCOUNTDISABLED = "AccountDisabled";
		internal const string MEMBER_BADLOGINCOUNT = "BadLoginCount";
		internal const string MEMBER_PASSWORDHISTORY = "PasswordHistory";
		internal const string MEMBER_CULTURE = "Culture";
		internal const string MEMBER_USERSECURITY = "UserSecurity";
		internal const string MEMBER_VALIDITY = "Validity";
		private System.Guid m_ID;
		///<summary>
		///member variables
		///</summary>
		 
		private string m_Name = String.Empty;
		private string m_Description = null;
		private string m_Password = null;
		private System.DateTime m_PasswordDate = System.DateTime.Now;
		private bool m_ForcePasswordChange = false;
		private bool m_PasswordLifetimeCheckDisabled = false;
		private bool m_AccountDisabled = false;
		private int m_BadLoginCount = 0;
		private string m_PasswordHistory = null;
		private bool m_Lazy_PasswordHistory = false;
		private string m_Culture = null;
		private string m_UserSecurity = null;
		private string m_Validity = null;
		///<summary>
		///Instances for child collections.
		///</summary>
		 
		private SsoManualUserManualGroups m_SsoManualUserManualGroups;
		private SsoManualUserRoles m_SsoManualUserRoles;
		private SsoManualUserPropertyValues m_SsoManualUserPropertyValues;
 		///<summary>
		///constructor
		///</summary>
		protected internal SsoManualUser( DataCollectionBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}
 		///<summary>
		///Returns the identification value
		///</summary>
		 [ComVisible(false)]
		public override System.Guid Identification() 
		{ 
			return m_ID; 
		}
 		///<summary>
		///Sets the identification value
		///</summary>
		internal override void Identification(System.Guid ID) 
		{ 
			m_ID = ID; 
		}
 		///<summary>
		///returns the column name of the identification column
		///</summary>
		override internal string IdentificationColumn()
		{
			return MEMBER_ID;
		}
 		///<summary>
		///Returns true if the object is an SSO member
		///</summary>
		internal override bool IsSsoMember()
		{	
			return true;
		}
		///<summary>
		///Objects whose parents are reference can have different parent types
		///</summary>
		internal override bool MultipleParentType()
		{
			return true;
		}
 		///<summary>
		///Returns the name of the object in the collection
		///</summary>
		[ComVisible(false)]
		public override string IdentificationName() 
		{ 
			OnAccess();
			return m_Name; 
		}
		///<summary>
		///refresh child collections after refresh of this object
		///</summary>
		protected override void RefreshCollections()
		{
			// An object without an ID has no stored child rows, so there is nothing to refresh. ID
			// is m_ID as a string, so the empty case is compared with Guid.Empty.ToString().
			if (ID == System.Guid.Empty.ToString())
				return;

			// Only collections that were already opened are refreshed. Unopened ones are built on
			// first access from the current ID.
			if (m_SsoManualUserManualGroups != null)
				m_SsoManualUserManualGroups.ForceRefresh();
			if (m_SsoManualUserRoles != null)
				m_SsoManualUserRoles.ForceRefresh();
			if (m_SsoManualUserPropertyValues != null)
				m_SsoManualUserPropertyValues.ForceRefresh();
		}
		///<summary>
		///Indicates whether the member name must be unique in its collection or not
		///</summary>
		protected override bool MakeNameUnique()
		{
			// Several users in the parent collection may share a Name.
			return false; 
		}
		///<summary>
		///Clears all member variables to their default values
		///</summary>
		protected internal override void Clear()
		{
			base.Clear();

			// PasswordDate is not reset here, so after Clear it keeps its previous value, or the
			// time at which the object was constructed.
			m_Name = System.String.Empty;//NOT NULL
			m_Description = null;
			m_Password = null;
			//PasswordDate
			m_ForcePasswordChange = false;//NOT NULL
			m_PasswordLifetimeCheckDisabled = false;//NOT NULL
			m_AccountDisabled = false;//NOT NULL
			m_BadLoginCount = 0;//NOT NULL
			m_PasswordHistory = null;
			m_Culture = null;
			m_UserSecurity = null;
			m_Validity = null;

			// Dropping the collections makes the getters recreate them, filtered by whatever ID
			// the object has next.
			m_SsoManualUserManualGroups = null;
			m_SsoManualUserRoles = null;
			m_SsoManualUserPropertyValues = null;
		}
		///<summary>
		///Intenal Refresh function.
		///</summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// Name and PasswordDate are cast without a DBNull check, so the row must hold values
			// for them or the cast throws. PasswordHistory is not read here; LoadLazy fetches it.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_Name = (System.String)dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
				m_Description = (System.String)dr[MEMBER_DESCRIPTION];
			else
				m_Description = null;

			if (!(dr[MEMBER_PASSWORD] is System.DBNull))
				m_Password = (System.String)dr[MEMBER_PASSWORD];
			else
				m_Password = null;

			m_PasswordDate = (System.DateTime)dr[MEMBER_PASSWORDDATE];
			m_ForcePasswordChange = DWConvertion.ToBoolean(dr[MEMBER_FORCEPASSWORDCHANGE]);
			m_PasswordLifetimeCheckDisabled = DWConvertion.ToBoolean(dr[MEMBER_PASSWORDLIFETIMECHECKDISABLED]);
			m_AccountDisabled = DWConvertion.ToBoolean(dr[MEMBER_ACCOUNTDISABLED]);
			// Convert.ToInt32 throws on DBNull, so BadLoginCount must be non-null in the row.
			m_BadLoginCount = System.Convert.ToInt32(dr[MEMBER_BADLOGINCOUNT]);
			//PasswordHistory
			if (!(dr[MEMBER_CULTURE] is System.DBNull))
				m_Culture = (System.String)dr[MEMBER_CULTURE];
			else
				m_Culture = null;

			if (!(dr[MEMBER_USERSECURITY] is System.DBNull))
				m_UserSecurity = (System.String)dr[MEMBER_USERSECURITY];
			else
				m_UserSecurity = null;

			if (!(dr[MEMBER_VALIDITY] is System.DBNull))
				m_Validity = (System.String)dr[MEMBER_VALIDITY];
			else
				m_Validity = null;

		}
		///<summary>
		///Internal update function.
		///</summary>
		override protected void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// Makes sure the lazily loaded PasswordHistory has been fetched before it is copied
			// into the row array below.
			if (!LazyLoaded()) 
				LoadLazyProperties(true);

			// Positions come from the column names, so each MEMBER_ constant must name a column of
			// dt. An unknown name yields index -1, and the assignment throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORD)] = m_Password;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDDATE)] = m_PasswordDate;
			arr[dt.Columns.IndexOf(MEMBER_FORCEPASSWORDCHANGE)] = m_ForcePasswordChange;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDLIFETIMECHECKDISABLED)] = m_PasswordLifetimeCheckDisabled;
			arr[dt.Columns.IndexOf(MEMBER_ACCOUNTDISABLED)] = m_AccountDisabled;
			arr[dt.Columns.IndexOf(MEMBER_BADLOGINCOUNT)] = m_BadLoginCount;
			arr[dt.Columns.IndexOf(MEMBER_PASSWORDHISTORY)] = m_PasswordHistory;
			arr[dt.Columns.IndexOf(MEMBER_CULTURE)] = m_Culture;
			arr[dt.Columns.IndexOf(MEMBER_USERSECURITY)] = m_UserSecurity;
			arr[dt.Columns.IndexOf(MEMBER_VALIDITY)] = m_Validity;

		}
		///<summary>
		///Intenal lazy loading function.
		///</summary>
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
			{
				// This is the same as !m_Lazy_PasswordHistory || refresh: the column is read once,
				// and read again only when a refresh is requested.
				if (!m_Lazy_PasswordHistory || (m_Lazy_PasswordHistory && refresh))
				{
					if (!(dr[MEMBER_PASSWORDHISTORY] is System.DBNull))
						m_PasswordHistory = (System.String)dr[MEMBER_PASSWORDHISTORY];
					else
						m_PasswordHistory = null;
					// Marks the value as loaded, so the PasswordHistory getter does not fetch it
					// again.
					m_Lazy_PasswordHistory = true;
				}
			}
		}
		///<summary>
		///updates the child collections
		///</summary>
		internal override bool UpdateWithChildCollections(Boolean recursive, Boolean throwException)
		{
			if (IsValid)
			{
				// The object's own row is written only for checked-out or new objects. Child
				// collections are saved in either case.
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
						return false;
				}

				// Children are saved in this order: property values, manual groups, roles. The
				// first failure returns false, and the remaining collections are not attempted. A
				// null collection was never opened and has nothing to save.
				if (m_SsoManualUserPropertyValues != null)
				{
					if (!m_SsoManualUserPropertyValues.UpdateChilds(recursive, throwException))
						return false;
				}
				if (m_SsoManualUserManualGroups != null)
				{
					if (!m_SsoManualUserManualGroups.UpdateChilds(recursive, throwException))
						return false;
				}
				if (m_SsoManualUserRoles != null)
				{
					if (!m_SsoManualUserRoles.UpdateChilds(recursive, throwException))
						return false;
				}
			}
			return true;
		}
		/// <summary>
		/// read-only ID of the data object
		/// </summary>
		[DispId(50000), Description("read-only ID of the data object")]
		public System.String ID
		{
			get
			{
				// Guid.ToString gives the lower-case hyphenated form. The child filters below use
				// the upper-case form instead.
				return m_ID.ToString();
			}
		}
		/// <summary>
		/// Returns the parent object.
		/// </summary>
		[DispId(50001), Description("Returns the parent object.")]
		public new SsoManualUsers Parent
		{
			get
			{
				OnAccess();
				return (SsoManualUsers)m_Parent;
			}
		}
		/// <summary>
		/// return the SsoManualUserHistories collection
		/// </summary>
		[DispId(50002), Description("return the SsoManualUserHistories collection")]
		new public SsoManualUserHistories History
		{
			get
			{
				try
				{
					// A new history collection is built on every access; it is not cached.
					SsoManualUserHistories tempCollection = new SsoManualUserHistories(this.Root);
					tempCollection.Init(this);
					return tempCollection;
				}
				catch (System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
 		/// <summary>
		/// Name of the manual user
		/// </summary>
		[DispId(110), Description("Name of the manual user")] 
		public System.String Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{
				if (CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// Description of the manual user
		/// </summary>
		[DispId(120), Description("Description of the manual user")] 
		public System.String Description
		{
			get
			{
				OnAccess();
				return m_Description;
			}
			set
			{
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// Password of the manual user. It can be up to 100 characters.
		/// </summary>
		[DispId(130), Description("Password of the manual user. It can be up to 100 characters.")] 
		public System.String Password
		{
			get
			{
				OnAccess();
				return m_Password;
			}
			set
			{
				if (CanChange(true))
				{
					m_Password = value;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// Date of changed password
		/// </summary>
		[DispId(140), Description("Date of changed password")] 
		public System.DateTime PasswordDate
		{
			get
			{
				OnAccess();
				return m_PasswordDate;
			}
			set
			{
				if (CanChange(true))
				{
					m_PasswordDate = value;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// If set to true, the password has to be changed during next logon
		/// </summary>
		[DispId(150), Description("If set to true, the password has to be changed during next logon")] 
		public System.Boolean ForcePasswordChange
		{
			get
			{
				OnAccess();
				return m_ForcePasswordChange;
			}
			set
			{
				if (CanChange(true))
				{
					m_ForcePasswordChange = value;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// If set to true, the check of the password lifetime is disabled
		/// </summary>
		[DispId(160), Description("If set to true, the check of the password lifetime is disabled")] 
		public System.Boolean PasswordLifetimeCheckDisabled
		{
			get
			{
				OnAccess();
				return m_PasswordLifetimeCheckDisabled;
			}
			set
			{
				if (CanChange(true))
				{
					m_PasswordLifetimeCheckDisabled = value;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// If set to true, the account is disabled.
		/// </summary>
		[DispId(170), Description("If set to true, the account is disabled.")] 
		public System.Boolean AccountDisabled
		{
			get
			{
				OnAccess();
				return m_AccountDisabled;
			}
			set
			{
				if (CanChange(true))
				{
					m_AccountDisabled = value;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// Number of bad login attempts, set to 0 on valid logon
		/// </summary>
		[DispId(180), Description("Number of bad login attempts, set to 0 on valid logon")] 
		public System.Int32 BadLoginCount
		{
			get
			{
				OnAccess();
				return m_BadLoginCount;
			}
			set
			{
				if (CanChange(true))
				{
					m_BadLoginCount = value;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// List of n prior used passwords coded
		/// </summary>
		[DispId(190), Description("List of n prior used passwords coded")] 
		public System.String PasswordHistory
		{
			get 
			{	try
				{
					OnAccess();
					// Fetches the column only if neither this member nor the object's lazy set has
					// been loaded yet.
					if (!m_Lazy_PasswordHistory && !LazyLoaded())//lazy loaded member NOT NULL
						LoadLazyProperties(true);
					return m_PasswordHistory;
				}
				catch(Exception ex)
				{
				    throw new COMTreeException(ex);
				}
			}
			set
			{
				if (CanChange(true))
				{
					m_PasswordHistory = value;
					// Setting the flag keeps a later lazy load without refresh from overwriting
					// the assigned value.
					m_Lazy_PasswordHistory = true;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// Culture used for storing name and password
		/// </summary>
		[DispId(200), Description("Culture used for storing name and password")] 
		public System.String Culture
		{
			get
			{
				OnAccess();
				return m_Culture;
			}
			set
			{
				if (CanChange(true))
				{
					m_Culture = value;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// Contains Xml structure defining the user security of the object, otherwise null.
		/// </summary>
		[DispId(220), Description("Contains Xml structure defining the user security of the object, otherwise null.")] 
		public System.String UserSecurity
		{
			get
			{
				OnAccess();
				return m_UserSecurity;
			}
			set
			{
				if (CanChange(true))
				{
					m_UserSecurity = value;
					SetChanged();
				}
			}
		}
 		/// <summary>
		/// Contains Xml structure defining the validity of the object, otherwise null.
		/// </summary>
		[DispId(210), Description("Contains Xml structure defining the validity of the object, otherwise null.")] 
		public System.String Validity
		{
			get
			{
				OnAccess();
				return m_Validity;
			}
			set
			{
				if (CanChange(true))
				{
					m_Validity = value;
					SetChanged();
				}
			}
		}
		/// <summary>
		/// Returns the main SsoManualUserManualGroups collection.
		/// </summary>
		[DispId(113500), Description ("Returns the main SsoManualUserManualGroups collection.")]
		public SsoManualUserManualGroups SsoManualUserManualGroups 
		{
			get 
			{	
				try
				{
					// The collection is created once, on first access, and only for an object with
					// a non-empty ID; before that the getter returns null. Manual groups are
					// filtered on IDManualUser, whereas roles and property values below are
					// filtered on IDCombAuthObj.
					if (m_SsoManualUserManualGroups == null && Identification() != Guid.Empty)
					{
						m_SsoManualUserManualGroups = this.Root.Factory.CreateSsoManualUserManualGroups(this, IsReadOnly);
						m_SsoManualUserManualGroups.Init(WC_PREFIX + "IDManualUser='" + Identification().ToString().ToUpper() + "'");
					}
					return m_SsoManualUserManualGroups;
				}
				catch(Exception ex)
				{
				    throw new COMTreeException(ex);
				}
			}
		}
		/// <summary>
		/// Returns the main SsoManualUserRoles collection.
		/// </summary>
		[DispId(114300), Description ("Returns the main SsoManualUserRoles collection.")]			
		public SsoManualUserRoles SsoManualUserRoles 
		{
			get 
			{	
				try
				{	
				// Same rule as the manual groups: the collection stays null until the object has
				// an ID, and is then filtered on the upper-case ID.
				if (m_SsoManualUserRoles == null && Identification() != Guid.Empty)
				{
				    m_SsoManualUserRoles = this.Root.Factory.CreateSsoManualUserRoles(this, IsReadOnly);
				    m_SsoManualUserRoles.Init(WC_PREFIX + "IDCombAuthObj='" + Identification().ToString().ToUpper() + "'");
				}
				return m_SsoManualUserRoles;
				}
				catch(Exception ex)
				{
				    throw new COMTreeException(ex);
				}
			}
		}
		/// <summary>
		/// Returns the main SsoManualUserPropertyValues collection.
		/// </summary>
		[DispId(114000), Description ("Returns the main SsoManualUserPropertyValues collection.")]			
		public SsoManualUserPropertyValues SsoManualUserPropertyValues 
		{
			get 
			{	
				try
				{	
				if (m_SsoManualUserPropertyValues == null && Identification() != Guid.Empty)
				{
				    m_SsoManualUserPropertyValues = this.Root.Factory.CreateSsoManualUserPropertyValues(this, IsReadOnly);
				    m_SsoManualUserPropertyValues.Init(WC_PREFIX + "IDCombAuthObj='" + Identification().ToString().ToUpper() + "'");
				}
				return m_SsoManualUserPropertyValues;
				}
				catch(Exception ex)
				{
				    throw new COMTreeException(ex);
				}
			}
		}
		/// <summary>
		/// Get or set the validity object defineing the valid datetime range of the user
		/// </summary>
		[DispId(50010), Description("Get or set the validity object defineing the valid datetime range of the user")] 
		public ValidityDate ValidityObject
		{
			get
			{
				OnAccess();
				// A new ValidityDate is built from m_Validity on each read, so changes to the
				// returned object are stored only when it is assigned back.
				ValidityDate result = new ValidityDate();

				result.Deserialize(m_Validity);

				return result;
			}
			set
			{
				if (CanChange(true))
				{
					// A null value throws here, since Serialize is called on it.
					m_Validity = value.Serialize();
					SetChanged();
				}
			}
		}
	}
}
