using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
namespace AlnoLix.Tree
{
	/// <summary>
	/// ModelReplicationItemType class.<br />
	/// Table name: STR_ModelReplicationItemType
	/// </summary>
	[Serializable]
    public class ModelReplicationItemType : DataObjectBase
    {
		/// <summary>Name of the class</summary>
		internal const string CLASSNAME = "ModelReplicationItemType";

		/// <summary>Type of the object in the DB2 table</summary>
		internal const string OBJECT_TYPE = "ModelReplicationItemType";

		/// <summary>Determines whether if the class is a member of the SingleSignOn class group of not.
		/// If not then the business layer of this object will manage the identifications of the object.</summary>
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>Name of ID member</summary>
		internal const string MEMBER_ID = "ID";

		/// <summary>Name of Name member</summary>
		internal const string MEMBER_NAME = "Name";

		/// <summary>Name of Description member</summary>
		internal const string MEMBER_DESCRIPTION = "Description";

		/// <summary>Name of Enum member</summary>
		internal const string MEMBER_ENUM = "Enum";

		/// <summary>ID member</summary>
		private Guid m_ID;

		/// <summary>Name member</summary>
		private string m_Name = string.Empty;

		/// <summary>Description member</summary>
		private string m_Description;

		/// <summary>Enum member</summary>
		private int m_Enum;


		// - Property Name Methods

		/// <summary>
		///<P>Returns the name of ID member.</P>
		/// </summary>
		public static string Property_ID 
		{
			get 
			{
				return ModelReplicationItemType.MEMBER_ID;
			}
         
		}
  
		/// <summary>
		///<P>Returns the name of Name member.</P>
		/// </summary>
		public static string Property_Name 
		{
			get 
			{
				return ModelReplicationItemType.MEMBER_NAME;
			}
         
		}
  
		/// <summary>
		///<P>Returns the name of Description member.</P>
		/// </summary>
		public static string Property_Description 
		{
			get 
			{
				return ModelReplicationItemType.MEMBER_DESCRIPTION;
			}
         
		}
  
		/// <summary>
		///<P>Returns the name of Enum member.</P>
		/// </summary>
		public static string Property_Enum 
		{
			get 
			{
				return ModelReplicationItemType.MEMBER_ENUM;
			}
         
		}


		/// <summary>Returns the list of memeber names in the current object.</summary>
		/// <returns>List of member names as a StringCollection.</returns>
		internal override StringCollection DataMembers()
		{
			return new StringCollection { MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ENUM };
		}

		#region Initialization

		protected internal ModelReplicationItemType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}

		#endregion

		#region Identification

        public override Guid Identification() 
        {
			return this.m_ID; 
		}

		internal override void Identification(Guid ID) 
		{ 
			m_ID = ID; 
		}

		internal override string IdentificationColumn() 
		{ 
			return "ID"; 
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
			return "ModelReplicationItemType";
		}

		public static string ObjectName()
		{
			return "ModelReplicationItemType";
		}



		protected override void RefreshCollections()
		{
			if (ID != Guid.Empty)
			{

			}
		}

		protected override bool MakeNameUnique() { return false; }

		/// <summary>
		/// Clear does not reset m_ID, so the identity survives a clear.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			this.m_Name = string.Empty;
			this.m_Description = null;
			this.m_Enum = 0;
		}

		#endregion
		#region Initializing from DB

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Name is cast directly and Enum is read with Convert.ToInt32, so DBNull in either column
		/// throws. Description maps DBNull to null.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			this.m_Name = (string) dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				this.m_Description = null;
			}
			this.m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]);

		}
		#endregion
		#region Update to DB

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
			// A null Description is stored in the row array as null, not as DBNull.Value.
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ENUM)] = this.m_Enum;

		}

		protected override void UpdateMemberFinished()
		{
		}

		#endregion

		#region Lazy Loading

		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (this.IsValid) {}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive) {}

		
		/// <summary>
		/// There are no child collections. Only this object is written, and only when it is checked
		/// out or new.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{

			if (IsValid)
			{
				if(IsCheckedout || IsNew) if(!Update(throwException)) return false;
				
			}
			return true;
		}

		#endregion

		public Guid ID
		{
			get
			{
				return this.m_ID;
			}
		}

		/// <summary>
		/// <P><span>
		///Returns an instance of the collection in which this object is a member</span>
		/// </P>
		/// </summary>
		public ModelReplicationItemTypes Parent 
		{
			get 
			{
				OnAccess();
				return (ModelReplicationItemTypes)this.m_Parent; 
			}
		}


		/// <summary>
		/// <P>PropertyType : String</P>
		/// <P>Default Value : ""</P>
		/// </summary>
		public string Name 
		{
			get 
			{
				this.OnAccess();
				return this.m_Name;
			}
			set 
			{
				if (Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				}
               
				if (this.CanChange(true))
				{
					m_Name = value;
					this.SetChanged();
				}
			}
		}
  
		/// <summary>
		/// <P>PropertyType : String</P>
		/// <P>Default Value : </P>
		/// </summary>
		public string Description 
		{
			get 
			{
				this.OnAccess();
				return this.m_Description;
			}
			set 
			{
				if (Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				}
               
				if (this.CanChange(true))
				{
					m_Description = value;
					this.SetChanged();
				}
			}
		}
  
		/// <summary>
		/// <P>PropertyType : Ordinal</P>
		/// <P>Default Value : "0"</P>
		/// </summary>
		public int Enum 
		{
			get 
			{
				this.OnAccess();
				return this.m_Enum;
			}
			set 
			{
				if (Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				}
               
				if (this.CanChange(true))
				{
					m_Enum = value;
					this.SetChanged();
				}
			}
		}

        /// <summary>
        /// Looks for the first EnumMetaIdentificationAttribute on the enum field and parses its ID
        /// as a Guid. Returns Guid.Empty when the value is not a named field or has no such
        /// attribute.
        /// </summary>
        public static Guid GetEnumID(EModelReplicationItemType enumKey)
        {
            Guid retVal = Guid.Empty;
            Type type = enumKey.GetType();
            // ToString gives a field name only for defined single values. Undefined or combined
            // values give no field and fall through to Guid.Empty.
            System.Reflection.FieldInfo fieldInfo = type.GetField(enumKey.ToString(), System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
            if (fieldInfo != null)
            {
                object[] attribArray = fieldInfo.GetCustomAttributes(false);
                for (int i = 0; i < attribArray.Length; i++)
                {
                    // An exact type match is required, so subclasses of the attribute are ignored.
                    if (attribArray[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        // An ID that is not valid Guid text throws a FormatException here.
                        retVal = new Guid(((EnumMetaIdentificationAttribute)attribArray[i]).ID);
                        break;
                    }
                }
            }
            return retVal;
        }
    }
}
