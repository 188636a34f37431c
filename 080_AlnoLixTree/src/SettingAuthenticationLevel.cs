/*
 * A data object for one setting row with ID, Name, Description and Enum columns. RefreshMember
 * copies a DataRow into the fields, and UpdateMember writes them back into an object array at each
 * column's index. Property setters store a value and mark the object changed only when CanChange
 * allows. There is no lazy loading or child collection. GetEnumID maps an
 * ESettingAuthenticationLevel value to the Guid held in its EnumMetaIdentificationAttribute.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using System.Reflection;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Automatically generated class.
	/// </summary>
	public class SettingAuthenticationLevel : DataObjectBase
	{
		internal const String CLASSNAME = "SettingAuthenticationLevel";
		internal const String OBJECT_TYPE = "SettingAuthenticationLevel";
		internal const bool OBJECTGROUP_SSO = false;
		internal const String MEMBER_ID = "ID";
		internal const String MEMBER_NAME = "Name";
		internal const String MEMBER_DESCRIPTION = "Description";
		internal const String MEMBER_ENUM = "Enum";
		
		/// <summary>
		/// The object's identity comes from the row or the internal Identification setter; ID
		/// exposes it read-only.
		/// </summary>
		System.Guid m_ID;
		/// <summary>
		/// Name starts empty and returns to empty on Clear; IdentificationName returns it.
		/// </summary>
		string m_Name = string.Empty;
		string m_Description;
		int m_Enum;
		
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}
		
		public static string Property_Name
		{
			get
			{
				return MEMBER_NAME;
			}
		}
		
		public static string Property_Description
		{
			get
			{
				return MEMBER_DESCRIPTION;
			}
		}
		
		public static string Property_Enum
		{
			get
			{
				return MEMBER_ENUM;
			}
		}
		
		internal override StringCollection DataMembers()
		{
			// These are the four column names this object reads and writes.
			return new StringCollection(){MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ENUM};
		}
		protected internal SettingAuthenticationLevel(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		
		public override System.Guid Identification()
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
			return false;
		}
		
		
		internal override bool MultipleParentType()
		{
			return (true);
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
			return OBJECT_TYPE;
		}
		
		protected override void RefreshCollections()
		{
			if (ID != System.Guid.Empty)
			{
			}
		}
		
		protected override bool MakeNameUnique()
		{
			
			return false;
		
		}
		
		protected internal override void Clear()
		{
			base.Clear();
			m_Name = string.Empty;
			m_Description= null;
			m_Enum= 0;
		}
		
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		internal override void RefreshMember(DataRow dr)
		{
			// The ID column is parsed as text into a Guid. Name is cast straight to string, so the
			// row must hold a non-null name. A DBNull description becomes null. Enum goes through
			// Convert.ToInt32.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[SettingAuthenticationLevel.MEMBER_ID].ToString());

			m_Name = (string)dr[SettingAuthenticationLevel.MEMBER_NAME];
			if (!(dr[SettingAuthenticationLevel.MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string)dr[SettingAuthenticationLevel.MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}

			m_Enum = Convert.ToInt32(dr[SettingAuthenticationLevel.MEMBER_ENUM]);

		}
		
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value lands at the position of its column name in dt. The table must contain
			// all four columns, since IndexOf returns -1 for a missing one.
			arr[dt.Columns.IndexOf(SettingAuthenticationLevel.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(SettingAuthenticationLevel.MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(SettingAuthenticationLevel.MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(SettingAuthenticationLevel.MEMBER_ENUM)] = m_Enum;

		}
		
		protected override void UpdateMemberFinished()
		{			
		}
		
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid)
			{
			}
		}
		
		
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <summary>
		/// Saving happens only for a valid object that is checked out or new. The result is false
		/// only when Update reports failure, and true otherwise, including when nothing was saved.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// object itself
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
		    	if (!Update(throwException)) return false;
				}
			}
			return true;
		}
		public System.Guid ID
		{
			get {
				return m_ID;
			}
		}
		
		public SettingAuthenticationLevels Parent
		{
			get {
					OnAccess();
					return (SettingAuthenticationLevels) m_Parent;
			}
		}
		
		public string Name
		{
			get {
					OnAccess();
					return m_Name;
			}
			set {
					// The setter refreshes the object first only when the root allows it. When
					// CanChange is false, the value is dropped without error.
					if (this.Root().AllowSetterToRefreshMember) OnAccess();
					if (CanChange(true))
					{
						m_Name = value;
						SetChanged();
					}
			}
		}
		
		public string Description
		{
			get {
					OnAccess();
					return m_Description;
			}
			set {
					if (this.Root().AllowSetterToRefreshMember) OnAccess();
					if (CanChange(true))
					{
						m_Description = value;
						SetChanged();
					}
			}
		}
		
		public int Enum
		{
			get {
					OnAccess();
					return m_Enum;
			}
			set {
					if (this.Root().AllowSetterToRefreshMember) OnAccess();
					if (CanChange(true))
					{
						m_Enum = value;
						SetChanged();
					}
			}
		}
		
		// AutoGenIsPartFor:Enum; Nur für Interface ESettingAuthenticationLevel
		public static Guid GetEnumID(ESettingAuthenticationLevel enumKey)
		{
			// The enum field named by ToString is looked up by reflection, and the ID of its first
			// EnumMetaIdentificationAttribute is parsed as a Guid. An undefined value such as
			// (ESettingAuthenticationLevel)99 has ToString "99", so GetField returns null and
			// Guid.Empty is returned. A field without the attribute also yields Guid.Empty. The
			// type comparison is exact, so subclasses of the attribute are not matched.
			Guid id = System.Guid.Empty;
			Type myEnumType = enumKey.GetType();
			FieldInfo activityInfo = myEnumType.GetField (enumKey.ToString(),BindingFlags.Static | BindingFlags.Public);
			if (activityInfo!= null)
			{
				object[] attribs = activityInfo.GetCustomAttributes(false);
				for (int i=0; i<attribs.Length; i++) 
				{
					if (attribs[i].GetType() == typeof(EnumMetaIdentificationAttribute)) 
					{
						id = new Guid(((EnumMetaIdentificationAttribute)attribs[i]).ID);
						break;
					}
				}
			}
			return id;
		}

	} // class
} // namespace
