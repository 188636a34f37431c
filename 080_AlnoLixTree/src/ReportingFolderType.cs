/*
 * Holds one reporting folder type record as an object with four columns: a Guid ID, a name, an
 * optional description and an integer enum value. RefreshMember copies a DataRow into the private
 * fields, the setters change them and mark the object changed, and UpdateMember writes them back
 * into a row array by column name. The type has no child collections, so its refresh, lazy-load
 * and recursive-save overrides add little to the base class. GetEnumID maps an
 * EReportingFolderType value to a Guid read from an attribute on the enum field.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using System.Reflection;





namespace AlnoLix.Tree
{
    public class ReportingFolderType : DataObjectBase
    {
        // constants
        internal const string CLASSNAME = "ReportingFolderType";
        internal const string OBJECT_TYPE = "ReportingFolderType";
        internal const bool OBJECTGROUP_SSO = false;
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_ENUM = "Enum";

        #region Members
        private System.Guid m_ID;
        private string m_Name = string.Empty;
        private string m_Description;
        private Int32 m_Enum;
		#endregion

        

		#region " GET Functions "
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
		
		#endregion

		/// <summary>
		/// These are the column names that RefreshMember and UpdateMember read and write; the ID
		/// column is also the identification column.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			
			return new StringCollection() {MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ENUM};
		}

		protected internal ReportingFolderType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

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
			return false;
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
			return "ReportingFolderType";
		}

		public static string ObjectName()
		{
			return "ReportingFolderType";
		}

		protected override void RefreshCollections()
		{
			if ((this.ID == System.Guid.Empty))
			{
				return;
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
			 m_Description = null;
			 m_Enum = 0;
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Name and Enum are cast and converted with no DBNull check, so a row with a null in
		/// either throws; only Description maps DBNull to null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			 m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			 m_Name = (string)dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			 m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]);
		}

		/// <summary>
		/// Each field goes into the slot of its own column. The table must hold all four columns,
		/// because IndexOf returns -1 for a missing one and the array write then throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ENUM)] = this.m_Enum;
			
		}

		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid)
			{
				return;
			}
			
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <summary>
		/// Only a valid object that is checked out or new is written. An invalid one returns true
		/// without saving, and with no child collections the recursive flag has no effect.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if(IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					if(!Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}

		#region " GET Routines "

		public Guid ID
		{
			get
			{
				
				return m_ID;
			}
		}

		public ReportingFolderTypes Parent
		{
			get
			{
				OnAccess();
				return (ReportingFolderTypes)m_Parent;
			}
		}

		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			// When the root allows it, OnAccess runs first so that current values are loaded
			// before the write. The value is stored and SetChanged called only when
			// CanChange(true) passes; otherwise the field keeps its old value.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				
				if (this.CanChange(true))
				{
					m_Name = value;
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
				
				if (this.CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}
		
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
				{
					OnAccess();
				}
				
				if (this.CanChange(true))
				{
					m_Enum = value;
					SetChanged();
				}
			}
		}

		#endregion

		#region
		/// <summary>
		/// Reflects on the public static field whose name matches the enum value's text. It takes
		/// the ID of the first attribute whose exact type is EnumMetaIdentificationAttribute, so a
		/// subclass would not match. Guid.Empty comes back when no field has that name, as for a
		/// value with no named member, or when the field has no such attribute.
		/// </summary>
		public static Guid GetEnumID(EReportingFolderType enumKey)
		{
			Guid tID = Guid.Empty;

			Type type = enumKey.GetType();
			FieldInfo fi = type.GetField(enumKey.ToString(), BindingFlags.Static | BindingFlags.Public);
			if (fi != null)
			{
				object[] tmpAttrib = fi.GetCustomAttributes(false);

				for (int i = 0; i < tmpAttrib.Length; i++)
				{
					if (tmpAttrib[i].GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						tID = new Guid(((EnumMetaIdentificationAttribute)tmpAttrib[i]).ID);
						break;
					}
				}
			}

			return tID;
		}
		#endregion

	}
}
