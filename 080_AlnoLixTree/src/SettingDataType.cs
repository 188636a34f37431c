using System;
using System.Collections.Specialized;
using System.Data;
using System.Security.Cryptography;
using System.Reflection;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;


namespace AlnoLix.Tree
{
	/// <summary>
	///	IMPORTANT!! 
	/// </summary>
	/// <remarks>
	///	DO NOT MODIFY THIS FILE - IT IS AUTO-GENERATED.<br></br>
	///	ALL MANUAL CHANGES WILL BE LOST!
	/// </remarks> 
	public class SettingDataType : DataObjectBase
	{
		internal const string CLASSNAME = "SettingDataType";
		internal const string OBJECT_TYPE = "SettingDataType";
		internal const bool OBJECTGROUP_SSO = false;
		
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ENUM = "Enum";

		
		// MetaData
		private Guid m_ID;	
		private string m_Description;	
		private int m_Enum;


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
		internal override StringCollection DataMembers()
		{			
			StringCollection sc = new StringCollection();
			sc.Add(MEMBER_ID);
			sc.Add(MEMBER_NAME);
			sc.Add(MEMBER_DESCRIPTION);
			sc.Add(MEMBER_ENUM);
			return sc;		
		}

		// Attributes		
		private string m_Name = String.Empty;


		protected internal SettingDataType(DataCollectionBase Parent, bool ReadOnly) : base( Parent, ReadOnly ){}

		public override Guid Identification()
		{	return m_ID;	}
		
		internal override void Identification( Guid ID )
		{	m_ID = ID;	}

		/// <summary>
		/// The ID column serves as key for lookups and updates.
		/// </summary>
		internal override string IdentificationColumn()
		{	return MEMBER_ID;	}
				
		internal override bool IsSsoMember(){ return OBJECTGROUP_SSO; }
		
		internal override bool MultipleParentType(){ return true; }

		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}
					
		public override string ObjectType()  
		{
            return "SettingDataType";
		}

		public static string ObjectName()
		{
			return "SettingDataType";
		}


		// ---- Lazy-Load collections 
		
		/// <remarks>
		/// Use this method to refresh the forign collections whenever  the parent primary key has been changed 
		/// </remarks>		
		protected override void RefreshCollections()
		{
			// With an empty id there is nothing to reload; this type has no child collections.
			if (ID == Guid.Empty)
			{
				return;
			}
		}

		
		
		protected override bool MakeNameUnique()	
		{
			return false;
		}


		// -------- Load Methods

		protected internal override void Clear()
		{
			base.Clear();

			m_Name = String.Empty;
			m_Description = null;
			m_Enum = 0;


		}
		// -------- for LazyLoad

		internal override bool SupportLazyLoading()
		{	return false;	}	
		
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString()); 

			// Name is cast directly, so a DBNull name throws here, while Description accepts
			// DBNull as null.
			m_Name = (string)dr[MEMBER_NAME];
			
			if(!(dr[MEMBER_DESCRIPTION] is DBNull))
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			else
				m_Description = null;
			
			// Convert accepts any numeric column type for the enum value.
			m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]);
		}
		
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Columns are placed by name, so the order of the table columns does not matter.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID; 
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ENUM)] = m_Enum;
		}
		protected override void UpdateMemberFinished(){}
		
		// -------- lazy load
		protected override void LoadLazy(DataRow dr, bool refresh)
		{				
			if (IsValid)
			{			
			}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{}


		// -------- MetaData attribute access

		/// <summary>
		/// Updates linked collections with the parent collection.
		/// </summary>
		/// <param name="recursive">true: (default) call all childs to update themselfs - false: only this one.</param>
		/// <param name="throwException">Determines wether exceptions are thrown if was an error.</param>
		/// <returns><i>True</i> on success otherwise <i>false</i><br></br>
		/// The error is traced and written to the log.<br></br>
		/// If you want to get the error details, then call the <i>LastErrorMessage</i> property.</returns>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Invalid objects and ones neither checked out nor new have nothing to save and count
			// as success.
			if(!IsValid)
				return true;
			if(!IsCheckedout && !IsNew)
				return true;
			if (!this.Update(throwException))
				return false;

			return true;
		}
		
		public   Guid ID
		{
			get { return m_ID; }
		}
		
		public SettingDataTypes Parent
		{
			get
			{
				OnAccess();
				return (SettingDataTypes)m_Parent; 
			}
		}
		public string Name
		{
			get
			{
				OnAccess();
				return this.m_Name; 
			}
			set
			{
				// A setter refreshes the object first only when the root allows it;
				// CanChange(true) decides whether the value is taken at all.
				if(Root().AllowSetterToRefreshMember)
					OnAccess();
				if(this.CanChange(true))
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
				return this.m_Description; 
			}
			set
			{
				if(Root().AllowSetterToRefreshMember)
					OnAccess();
				if(this.CanChange(true))
				{
					this.m_Description = value;
                    SetChanged();
				}

			}
		}
		public int Enum
		{
			get
			{
				OnAccess();
				return this.m_Enum; 
			}
			set
			{
				if(Root().AllowSetterToRefreshMember)
					OnAccess();
				if(this.CanChange(true))
				{
					this.m_Enum = value;
                    SetChanged();
				}
			}
		}


		// ------------------ helpers

		/// <summary>
		/// Gets the Guid from an enum
		/// </summary>
		/// <param name="enumKey">Enum value</param>
		/// <returns>Guid</returns>		
		public static Guid GetEnumID(ESettingDataType enumKey)
		{
			// Returns Guid.Empty when the enum field carries no identification attribute.
			Guid newGuid = Guid.Empty;
			Type t = enumKey.GetType();
			FieldInfo fi = t.GetField(enumKey.ToString(), BindingFlags.Static|BindingFlags.Public);
			if (fi != null)	
			{
				object[] atts = fi.GetCustomAttributes(false);
				for (int i = 0; i < atts.Length; i++)
				{
					// Exact type comparison, so a subclass of the attribute is not recognised.
					if (atts[i].GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						newGuid = new Guid(((EnumMetaIdentificationAttribute)(atts[i])).ID);
						break;
					}
				}
			}
			return newGuid;
		}

	}

}
