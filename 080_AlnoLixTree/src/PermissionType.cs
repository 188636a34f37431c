/*
 * Editable permission type record with a name, an optional description and an integer Enum value,
 * mapped to the ID, Name, Description and Enum columns. RefreshMember fills the fields from a row,
 * and UpdateMember writes them back by column position. Public getters call OnAccess first, and
 * setters change a field only when CanChange(true) allows it, then call SetChanged. GetEnumID maps
 * an EPermissionType value to a Guid by reading an EnumMetaIdentificationAttribute on the matching
 * enum field.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>PermissionType Class</summary>
	public class PermissionType : DataObjectBase
	{
		internal const string CLASSNAME = "PermissionType";
		internal const string OBJECT_TYPE = "PermissionType";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ENUM = "Enum";
		private System.Guid m_ID;
		/// <summary>
		/// Starts as an empty string, the same value Clear restores.
		/// </summary>
		private string m_Name = string.Empty;
		private string m_Description;
		/// <summary>
		/// Stored as a plain int; Clear resets it to 0.
		/// </summary>
		private int m_Enum;
		
		public static string Property_ID { get {return MEMBER_ID;} }
		public static string Property_Name { get {return MEMBER_NAME;} }
		public static string Property_Description { get {return MEMBER_DESCRIPTION;} }
		public static string Property_Enum { get {return MEMBER_ENUM;} }


		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
		   return new System.Collections.Specialized.StringCollection(){MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ENUM};
		}


		#region Constructor and factory methods
		protected internal PermissionType(DataCollectionBase Parent, bool ReadOnly) : base (Parent, ReadOnly){}

		#endregion Constructor and factory methods

		#region DataObjectBase Overrides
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
		/// The name serves as this object's identification name and is read after OnAccess.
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
			return OBJECT_TYPE;
		}
		
		protected override void RefreshCollections()
		{
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}
		
		protected internal override void Clear()
		{
			base.Clear ();
			m_Name = string.Empty;
			 m_Description = null;
m_Enum = 0;
		}

		internal override bool SupportLazyLoading()
		{
			return OBJECTGROUP_SSO;
		}
				
		/// <summary>
		/// Name is cast directly and must not be DBNull, while Description becomes null on DBNull.
		/// Enum goes through Convert.ToInt32, so any numeric column type is accepted, but a DBNull
		/// there throws.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_Name = (string) dr[MEMBER_NAME];
			if(!(dr[MEMBER_DESCRIPTION] is System.DBNull)){ m_Description = (string) dr[MEMBER_DESCRIPTION]; } else{ m_Description=null;};
			m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]);
		}

		/// <summary>
		/// Each field is written at its column index in dt, and Description may be written as null.
		/// </summary>
		protected override void UpdateMember(DataTable dt,ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ENUM)] = m_Enum;
		}
		
		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if(IsValid)
			{
			}
		}
		
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		
		/// <summary>
		/// Writes only when the object is valid and also checked out or new; returns false only if
		/// Update fails.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if(IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException)) 
					{
						return false;
					}
				}
			}
			return true;
		}
		#endregion DataObjectBase Overrides

		#region Fixed Members
		public System.Guid ID { get { return m_ID; } }

		public PermissionTypes Parent
		{
			get 
			{
				OnAccess();
				return (PermissionTypes) m_Parent;
			}
		}

		/// <summary>
		/// Setter: when the root allows it, OnAccess runs first, then CanChange(true) decides
		/// whether the value is stored and the object is marked changed. If CanChange returns
		/// false, the value is dropped.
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
				if(Root().AllowSetterToRefreshMember) OnAccess(); // for validation, checkout, read-only, Collection.Changed()
				if (CanChange(true))
				{
					m_Name = value; 
					SetChanged();
				}
			} 
		} 			
		#endregion Fixed Members

		#region Additional Properties (TVDataAccessTool: {Protected})

		#region prop set Description
		public string Description 
		{ 
			get 
			{ 
				OnAccess();
				return m_Description; 
			} 
			set 
			{
				if(Root().AllowSetterToRefreshMember) OnAccess(); // for validation, checkout, read-only, Collection.Changed()
				if (CanChange(true))
				{
					m_Description = value; 
					SetChanged();
				}
			} 
		} 			
		#endregion prop set Description

		#region prop set Enum
		/// <summary>
		/// Same guard sequence as Name. Any int is stored; no check ties it to an EPermissionType
		/// value.
		/// </summary>
		public int Enum 
		{ 
			get 
			{ 
				OnAccess();
				return m_Enum; 
			} 
			set 
			{
				if(Root().AllowSetterToRefreshMember) OnAccess(); // for validation, checkout, read-only, Collection.Changed()
				if (CanChange(true))
				{
					m_Enum = value; 
					SetChanged();
				}
			} 
		} 			
		#endregion prop set Enum
		#endregion Additional Properties (TVDataAccessTool: {Protected})

		#region TVDataAccessTool: {Public, Protected} Methods
		/// <summary>
		/// Looks up the public static field named by enumKey.ToString() and returns the Guid parsed
		/// from the ID of its EnumMetaIdentificationAttribute. A value with no such field, such as
		/// an undefined number whose ToString is "5", or a field without the attribute, yields
		/// Guid.Empty. Attributes are matched by exact type, so subclasses are ignored, and an ID
		/// that is not a valid Guid string makes the Guid constructor throw FormatException.
		/// </summary>
		public static Guid GetEnumID(EPermissionType enumKey)
		{
			Guid enumID = Guid.Empty;

			Type type = enumKey.GetType();
			System.Reflection.FieldInfo fi = type.GetField(enumKey.ToString(), System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
			if (fi != null)
			{
				object[] attrs = fi.GetCustomAttributes(false);
				for (int i = 0; i < attrs.Length; i++)
				{
					if (attrs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						enumID = new Guid(((EnumMetaIdentificationAttribute)attrs[i]).ID);
						break;
					}
				}
			}
			return enumID;
		}
		#endregion TVDataAccessTool: {Public, Protected} Methods
	}
}
