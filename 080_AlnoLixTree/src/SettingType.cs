using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.LogAPI;
using AlnoLix.LogAPI.TransactionLog;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Contains all requested data of a SettingType (see ohter members of this Class).
	/// </summary>
	public class SettingType : DataObjectBase
	{
		internal const string CLASSNAME = "SettingType";
		internal const string OBJECT_TYPE = "SettingType";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ENUM = "Enum";

		private Guid m_ID;
		/// <summary>
		/// Name starts empty and is reset to empty by Clear, while Description uses null for no
		/// value.
		/// </summary>
		private string m_Name = string.Empty;
		private string m_Description;//NULL
		private int m_Enum;


		/// <summary>
		/// Provides the name of the unic ID.
		/// </summary>
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}
		/// <summary>
		/// Provides the name of the identifing name Member /SettingType.Name.
		/// </summary>
		public static string Property_Name
		{
			get
			{
				return MEMBER_NAME;
			}
		}
		/// <summary>
		/// Provides the name of the Member /SettingType.Description.
		/// </summary>
		public static string Property_Description
		{
			get
			{
				return MEMBER_DESCRIPTION;
			}
		}
		/// <summary>
		/// Provides the name of the Member /SettingType.Enum.
		/// </summary>
		public static string Property_Enum
		{
			get
			{
				return MEMBER_ENUM;
			}
		}

		internal override StringCollection DataMembers()
		{
			StringCollection StrCol = new StringCollection();
			StrCol.AddRange(new string[]{	MEMBER_ID,
											MEMBER_NAME,
											MEMBER_DESCRIPTION,
											MEMBER_ENUM});
			return StrCol;
		}
		
		protected internal SettingType(DataCollectionBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}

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
			return false;
		}

		internal override bool MultipleParentType()
		{  
			return true;
		}

		/// <summary>
		/// The name serves as identification and is loaded before being returned.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return this.m_Name;
		}

		
		/// <summary>
		/// Returns the name of this class (DataObject.SettingType).<b><u>The returned type will be language independent by using DWResource</u></b> 
		/// </summary>
		/// <returns>The type of this class (DataObject.SettingType)</returns>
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

			if (this.ID == Guid.Empty)
			{
				//This is a new created object, so no Refresh is needed.
				return; 
			}
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Clears all data properties except ID.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			
			m_Name = string.Empty;
			this.m_Description = null;
			m_Enum = 0;
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Initializes the Data of the Object with the values of the DataRow dr containing NZO data(FOR INTERNAL USE). 
		///		After that the Status is set to Stamp.
		/// </summary>
		/// <param name="dr">Data Row containing the DataDataObject</param>
		internal override void RefreshMember(DataRow dr)
		{

			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());			
			// Name is cast without a DBNull check, so the column must never be NULL.
			m_Name = (string)dr[MEMBER_NAME];
				
				
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
				
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			else
				m_Description = null;
			// Enum goes through Convert.ToInt32, which accepts any numeric column type.
			m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			// A null Description is written as null; the data layer must map it to a NULL column.
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ENUM)] = m_Enum;
		}

		protected override void UpdateMemberFinished()
		{

		}

		/// <summary>
		/// Lazy loading of columns.
		/// </summary>
		/// <param name="dr">Data Row containing the DataObject</param>
		/// <param name="refresh">true if, the needed Range-Property should be refreshed</param>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (this.IsValid)
			{

			}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{

		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (this.IsValid)
			{
				if (this.IsCheckedout || this.IsNew)
				{
					if (!this.Update(throwException))
						return false;
				}
			}
			return true;
		}


		/// <summary>
		/// ID of the DataObject.SettingType as guid.
		/// </summary>
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// Gets the parent-SettingTypes of this type (SettingType).
		/// </summary>
		/// <returns>the parent SettingTypes of this type (SettingType)</returns>
		public SettingTypes Parent
		{
			get
			{
				OnAccess();
				return (SettingTypes)m_Parent;
			}
		}

		/// <summary>
        /// Gets or sets Property:/SettingType.Name .
		/// </summary>
		/// <value>value of type string</value>
		/// <returns>value of type string</returns>
		/// <exception cref="MemberValueShouldNotBeEmptyException">if value-setter should NOT set it to an empty DataObject</exception>
		/// <exception cref="EmptyMemberPropertyException">if value-getter is of type DataObject and is filled with an empty value</exception>
		/// <exception cref="InconsistentMemberPropertyException">if check for Root-Inconsistency within value-setter failed</exception>
		/// <exception cref="DWCoreEmptyArgumentException">if value-setter is set to an empty value</exception>
		/// <exception cref="ObjectOfCheckedOutCollectionHasToBeCheckedOutException">if an object of a checked-out-parent-collection itsself is not checked-out</exception>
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
					OnAccess();


				// Setters change the value only when CanChange allows; otherwise the assignment is
				// silently ignored.
				if (CanChange(true))
				{
					m_Name = value;
					
					SetChanged();
				}
			}
		}

		/// <summary>
        /// Gets or sets Property:/SettingType.Description .
		/// </summary>
		/// <value>value of type string</value>
		/// <returns>value of type string</returns>
		/// <exception cref="MemberValueShouldNotBeEmptyException">if value-setter should NOT set it to an empty DataObject</exception>
		/// <exception cref="EmptyMemberPropertyException">if value-getter is of type DataObject and is filled with an empty value</exception>
		/// <exception cref="InconsistentMemberPropertyException">if check for Root-Inconsistency within value-setter failed</exception>
		/// <exception cref="DWCoreEmptyArgumentException">if value-setter is set to an empty value</exception>
		/// <exception cref="ObjectOfCheckedOutCollectionHasToBeCheckedOutException">if an object of a checked-out-parent-collection itsself is not checked-out</exception>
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
					OnAccess();


				if (CanChange(true))
				{
					m_Description = value;
					
					SetChanged();
				}
			}
		}

		/// <summary>
        /// Gets or sets Property:/SettingType.Enum .
		/// </summary>
		/// <value>value of type int</value>
		/// <returns>value of type int</returns>
		/// <exception cref="MemberValueShouldNotBeEmptyException">if value-setter should NOT set it to an empty DataObject</exception>
		/// <exception cref="EmptyMemberPropertyException">if value-getter is of type DataObject and is filled with an empty value</exception>
		/// <exception cref="InconsistentMemberPropertyException">if check for Root-Inconsistency within value-setter failed</exception>
		/// <exception cref="DWCoreEmptyArgumentException">if value-setter is set to an empty value</exception>
		/// <exception cref="ObjectOfCheckedOutCollectionHasToBeCheckedOutException">if an object of a checked-out-parent-collection itsself is not checked-out</exception>
		public int Enum
		{
			get
			{
				OnAccess();
				return m_Enum;
			}
			set
			{
				
				
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();


				if (CanChange(true))
				{
					m_Enum = value;
					
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Looks up the public static enum field by its name and reads the Guid from its
		/// EnumMetaIdentificationAttribute.
		/// </summary>
		public static Guid GetEnumID(ESettingType enumKey)
		{
			Guid objID = Guid.Empty;

			Type type = enumKey.GetType();
			System.Reflection.FieldInfo fi = type.GetField(enumKey.ToString(), System.Reflection.BindingFlags.Static|System.Reflection.BindingFlags.Public);
			// An enum value with no matching field, as for a combined flags value, yields
			// Guid.Empty.
			if (fi != null)
			{
				object[] attrs = fi.GetCustomAttributes(false);
				for (int i = 0;i<attrs.Length;i++)
				{
					// The exact type is compared, so a subclass of the attribute is not
					// recognised.
					if (attrs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						// The attribute's ID string must be a valid Guid, otherwise this throws
						// FormatException.
						objID = new Guid(((EnumMetaIdentificationAttribute)attrs[i]).ID);
						break;
					}
				}
			}
			return objID;
		}
	}
}
