using System;
using System.Collections.Specialized;
using System.Data;
using System.Reflection;
using AlnoLix.Tools;
using AlnoLix.ServerConnect;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Search;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Lookup row for a script language; Enum holds the integer that matches the row.
	/// </summary>
	public class ReportingScriptLanguage : DataObjectBase
	{
        	#region Internal
		internal const string CLASSNAME = "ReportingScriptLanguage";
		internal const string OBJECT_TYPE = "ReportingScriptLanguage";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ENUM = "Enum";
		
		internal override StringCollection DataMembers()
		{
			return new StringCollection { 
			MEMBER_ID,
			MEMBER_NAME,
			MEMBER_DESCRIPTION,
			MEMBER_ENUM};
		}
		private System.Guid m_ID = System.Guid.Empty;
		private string m_Name = String.Empty;
		private string m_Description = null;
		private int m_Enum = 0;

        #region Property fieldnames

        public static string Property_ID
        {
            get { return MEMBER_ID; }
        }
        public static string Property_Name
        {
            get { return MEMBER_NAME; }
        }
        public static string Property_Description
        {
            get { return MEMBER_DESCRIPTION; }
        }
        public static string Property_Enum
        {
            get { return MEMBER_ENUM; }
        }
        #endregion //Property fieldnames

		#endregion //Internal

		#region Construction
        protected internal ReportingScriptLanguage(DataCollectionBase Parent,bool ReadOnly) : base(Parent,ReadOnly) { }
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
		/// Unlike link objects, this object is named by Name, which makes name lookups possible.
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

        #endregion //Construction

        #region Refresh
    
		protected override void RefreshCollections()
		{
			if(ID == Guid.Empty) return;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}
		#endregion //Refresh
		#region Load
		protected internal override void Clear()
		{
			base.Clear ();
			m_Name = String.Empty;
			m_Description = null;
			m_Enum = 0;
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			// Name is cast straight from the row; a DBNull value there throws
			// InvalidCastException.
			m_Name = (string)dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else 
			{
				m_Description = null;
			}
			// Convert.ToInt32 throws on DBNull, so the Enum column must be filled.
			m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]);
		}
		#endregion //Load

		#region LazyLoad and update
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			// A null Description goes to the row as null; whether that gives DBNull depends on how
			// the base writes the array.
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ENUM)] = m_Enum;
		}

		protected override void UpdateMemberFinished()
		{}
		
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid) return;
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					if (!this.Update(throwException)) {
						return false;
					}
				}
			} 
			return true; 
		}
    #endregion //LazyLoad and update

        #region Properties

		public ReportingScriptLanguages Parent 
		{
			get
			{
				OnAccess();
				return (ReportingScriptLanguages)m_Parent;
			}
		}




		/// <summary>
		/// Gets the object id.
		/// </summary>
		/// <value>The object id.</value>
		public System.Guid ID 
		{
			get
			{
				return m_ID;
			}
		}

		public string Name 
		{
			/// <Remarks>This property needs to be executed in OnAccess, which can lead to recursion.
			/// This boost tree does not support Lazy Loading, so this member field is preloaded with the object and refreshed on setting.</Remarks>
			get
			{
				OnAccess();
				return m_Name;
			}
			/// <Remarks>This property must be allowed to be set in OnCreated(), therefore no OnAccess() is used befored CanChange().</Remarks>
			set
			{
				if (this.Root().AllowSetterToRefreshMember) OnAccess();
				if (CanChange(true))
				{
					// There is no validation: null or duplicate names are accepted, and
					// MakeNameUnique returns false.
					m_Name = value;
					SetChanged();
				}
			}
		}

		public string Description 
		{
			/// <Remarks>This property needs to be executed in OnAccess, which can lead to recursion.
			/// This boost tree does not support Lazy Loading, so this member field is preloaded with the object and refreshed on setting.</Remarks>
			get
			{
				OnAccess();
				return m_Description;
			}
			/// <Remarks>This property must be allowed to be set in OnCreated(), therefore no OnAccess() is used befored CanChange().</Remarks>
			set
			{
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
			/// <Remarks>This property needs to be executed in OnAccess, which can lead to recursion.
			/// This boost tree does not support Lazy Loading, so this member field is preloaded with the object and refreshed on setting.</Remarks>
			get
			{
				OnAccess();
				return m_Enum;
			}
			/// <Remarks>This property must be allowed to be set in OnCreated(), therefore no OnAccess() is used befored CanChange().</Remarks>
			set
			{
				if (this.Root().AllowSetterToRefreshMember) OnAccess();
				if (CanChange(true))
				{
					m_Enum = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Reads the GUID from the EnumMetaIdentificationAttribute on the enum field; an undefined
		/// enum value or a missing attribute gives Guid.Empty.
		/// </summary>
		public static System.Guid GetEnumID(EReportingScriptLanguage enumKey)
		{
			System.Guid retID = System.Guid.Empty;
			Type type = enumKey.GetType();
			// ToString of an undefined enum value gives a number, so GetField finds no field.
			FieldInfo info = type.GetField(enumKey.ToString(), BindingFlags.Static | BindingFlags.Public);
			if (info != null)
			{
				object[] attrs = info.GetCustomAttributes(false);
				for (int i = 0; i < attrs.Length; i++)
				{
					if (attrs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						retID = new Guid(((EnumMetaIdentificationAttribute)attrs[i]).ID);
						break;
					}
				}
			}
			return retID;
		}
        #endregion Properties
	}
}
