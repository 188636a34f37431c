using System; 
using System.Data;
using System.Reflection;
using System.Collections.Specialized; 
using System.ComponentModel; 
using AlnoLix.Tools; 
using AlnoLix.Resource; 
using EmptyArgumentException = AlnoLix.Tools.DWCoreEmptyArgumentException; 	

namespace AlnoLix.Tree
{
	/// <summary>
	/// This object represents the ApplicationBookingType.
	/// </summary>
	public class ApplicationBookingType : DataObjectBase
	{
		
		#region static Properties

		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Static properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		#region static Properties

		internal const string CLASSNAME		= "ApplicationBookingType";
		/// <summary>
		/// The object type string is the same text as CLASSNAME. Member names below must equal the
		/// column names.
		/// </summary>
		internal const string OBJECT_TYPE	= "ApplicationBookingType";
		internal const bool	 OBJECTGROUP_SSO= false;

		internal const string MEMBER_ID					= "ID";
		internal const string MEMBER_NAME				= "Name";
		internal const string MEMBER_DESCRIPTION		= "Description";
		internal const string MEMBER_ENUM				= "Enum";
		#endregion

		#region static Case sensitive Property Names
		/// <summary>
		/// This property returns the string ID
		/// </summary>
		public static string	Property_ID					{ get { return MEMBER_ID; } }
		/// <summary>
		/// This property returns the string Name
		/// </summary>
		public static string	Property_Name				{ get { return MEMBER_NAME; } }
		/// <summary>
		/// This property returns the string Description
		/// </summary>
		public static string	Property_Description		{ get { return MEMBER_DESCRIPTION; } }
		/// <summary>
		/// This property returns the string Enum
		/// </summary>
		public static string	Property_Enum				{ get { return MEMBER_ENUM; } }
		#endregion

		internal override StringCollection DataMembers() 
		{
			return new StringCollection() 
			{ 
				MEMBER_ID ,
				MEMBER_NAME ,
				MEMBER_DESCRIPTION ,
				MEMBER_ENUM 
				};
		}
		#endregion

		#region private Members

		private System.Guid m_ID;
		/// <summary>
		/// Name starts as an empty string instead of null, and Clear resets it the same way, so
		/// IdentificationName never sees null from these paths.
		/// </summary>
		private string m_Name = String.Empty;
		private string m_Description;
		private int m_Enum;
		#endregion
		
		#region static Constructors
		
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Constructors
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------

		#region static Constructors
		#endregion

		#region Constructors
		
		/// <summary>
		/// Constructors for internal use
		/// </summary>
		/// <param name="Parent"></param>
		/// <param name="ReadOnly"></param>
		protected internal ApplicationBookingType(DataCollectionBase Parent, System.Boolean ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#endregion
		#endregion

		#region static Methods

		#endregion

		#region internal Methods

		public override System.Guid Identification()
		{
			return this.m_ID;
		}

		internal override void Identification(System.Guid ID)
		{
			this.m_ID = ID;
		}
		
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		internal override System.Boolean IsSsoMember()
		{
			return ApplicationBookingType.OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}
		/// <summary>
		/// The name is loaded first through OnAccess, because it serves as the object's identifying
		/// name.
		/// </summary>
		public override string IdentificationName()
		{
			this.OnAccess();
			return m_Name;
		}

		/// <summary>
		/// Returns this object's type
		/// </summary>
		public override string ObjectType()
		{
			return ApplicationBookingType.OBJECT_TYPE;
		}

		/// <summary>
		/// Returns this object's type
		/// </summary>
		public static string ObjectName()
		{
			return ApplicationBookingType.OBJECT_TYPE;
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
			base.Clear();
			
			m_Name = String.Empty;
			m_Description = null;
			// Clear sets Enum to 0 and keeps ID.
			m_Enum = 0;
		}
		
		/// <summary>
		/// Determines if an ApplicationBookingType object supports LazyLoading
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		/// <summary>
		/// Initiates an ApplicationBookingType by copying the values from a DataRow.
		/// </summary>
		/// <param name="dr">A valid DataRow containing valid database values.</param>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID						= DWConvertion.ToGuid(dr[ApplicationBookingType.MEMBER_ID].ToString());
			// Name is cast without a DBNull check, so the column must not be null. Description is
			// checked and may be DBNull.
			m_Name					= (string)dr[ApplicationBookingType.MEMBER_NAME];
			if (dr[ApplicationBookingType.MEMBER_DESCRIPTION] is System.DBNull)
			{
				m_Description = null;
			}
			else
			{
				m_Description			= (string)dr[ApplicationBookingType.MEMBER_DESCRIPTION];
			}
			// Convert.ToInt32 accepts any numeric column type here.
			m_Enum						= Convert.ToInt32(dr[ApplicationBookingType.MEMBER_ENUM]);
		}

		/// <summary>
		/// Initiates the values of an ApplicationBookingType and populates all values in
		/// the DataRow.
		/// </summary>
		/// <param name="dt">A DataTable with columns that corresponds to this object's
		/// data members.</param>
		/// <param name="arr">A DataRow that will be populated with data member values.</param>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(ApplicationBookingType.MEMBER_ID)]						= m_ID;
			arr[dt.Columns.IndexOf(ApplicationBookingType.MEMBER_NAME)]					= m_Name;
			arr[dt.Columns.IndexOf(ApplicationBookingType.MEMBER_DESCRIPTION)]					= m_Description;
			arr[dt.Columns.IndexOf(ApplicationBookingType.MEMBER_ENUM)]					= m_Enum;
		}

		protected override void UpdateMemberFinished()
		{
		}

		/// <summary>
		/// Copies all data members that has <lazyload>true</lazyload> from the specified DataRow.
		/// </summary>
		/// <param name="dr">A valid DataRow contining data member values.</param>
		/// <param name="refresh">Set to true to refresh from database. False will refresh from template,
		/// blank values.</param>
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (this.IsValid)
			{
			}
		}

		/* Free Lazy load data members if data member values are the same as database
		 * values
		 */
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <summary>
		/// Update the ApplicationBookingType in database within the attached transaction in the Root object and child collections with the corresponding childs.
		/// </summary>
		/// <param name="recursive">Set to true to update all child collections.</param>
		/// <param name="throwException">
		/// Set to true to throw an exception if the object was not successfully updated.
		/// Set to false to return the result as a boolean (true = successfully updated)
		/// </param>
		/// <returns>True if succeded, False if failed and throwException is set to false.</returns>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{

			// Only valid objects that are checked out or new are written. Any other state returns
			// true.
			if (this.IsValid)
			{
				if (base.IsCheckedout || base.IsNew)
				{
					
					// See if it succeeded the update.
					if (! this.Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}
		

		#endregion
	
		#region Public Properties
		/// <summary>
		/// This property returns the object's identification.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}
		/// <summary>
		/// This property returns the parent collection object.
		/// </summary>
		public ApplicationBookingTypes Parent
		{
			get
			{
				OnAccess();
				return (ApplicationBookingTypes)this.m_Parent;
			}
		}

		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{
                if(Root().AllowSetterToRefreshMember)
					this.OnAccess();
				if (this.CanChange(true))
				{
					m_Name = value;
					this.SetChanged();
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
                if(Root().AllowSetterToRefreshMember)
					this.OnAccess();
				if (this.CanChange(true))
				{
					m_Description = value;
					this.SetChanged();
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
                if(Root().AllowSetterToRefreshMember)
					this.OnAccess();
				if (this.CanChange(true))
				{
					m_Enum = value;
					this.SetChanged();
				}
			}
		}



		/// <summary>
		/// Returns the ID from the EnumMetaIdentificationAttribute on the enum field, or Guid.Empty
		/// when the field or the attribute is missing.
		/// </summary>
		public static System.Guid GetEnumID(EApplicationBookingType enumKey)
		{
            System.Guid id = System.Guid.Empty;
            System.Type myType = enumKey.GetType();
            // GetField uses the enum's name. A combined or undefined value gives a string that
            // names no field, and Guid.Empty comes back.
            FieldInfo field = myType.GetField(enumKey.ToString(),BindingFlags.Static | BindingFlags.Public );
            if (field != null)
            {
                //声明属性数组 获得字段的自定义属性
                object[] attrs = field.GetCustomAttributes(false);
                for (int i = 0; i < attrs.Length; i++)
                {
                    // The type is matched exactly, so a subclass of the attribute is ignored. The
                    // first match wins.
                    if (attrs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        // The attribute's ID must be a valid Guid string, otherwise the Guid
                        // constructor throws.
                        id = new System.Guid(((EnumMetaIdentificationAttribute)attrs[i]).ID);
                        break;
                    }
                }
            }
            return id;
        }
		#endregion


	}
}
