using System; 
using System.Data;
using System.Collections.Specialized; 
using System.ComponentModel; 
using AlnoLix.Tools; 
using AlnoLix.Resource; 
using EmptyArgumentException = AlnoLix.Tools.DWCoreEmptyArgumentException; 	

namespace AlnoLix.Tree
{
	/// <summary>
	/// This object represents the AuthorizationSettingValue.
	/// </summary>
	public class AuthorizationSettingValue : DataObjectBase
	{
		
		#region static Properties

		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Static properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		#region static Properties

		internal const string CLASSNAME		= "AuthorizationSettingValue";
		/// <summary>
		/// The object type string, used by ObjectType and ObjectName, is the same text as
		/// CLASSNAME.
		/// </summary>
		internal const string OBJECT_TYPE	= "AuthorizationSettingValue";
		internal const bool	 OBJECTGROUP_SSO= false;

		/// <summary>
		/// These member names must match the database column names exactly, because RefreshMember
		/// reads the DataRow by them and UpdateMember looks up column indexes by them.
		/// </summary>
		internal const string MEMBER_ID							= "ID";
		internal const string MEMBER_IDSETTING					= "IDSetting";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT		= "IDAuthorizationObject";
		internal const string MEMBER_VALUE						= "Value";
		#endregion

		#region static Case sensitive Property Names
		/// <summary>
		/// This property returns the string ID
		/// </summary>
		public static string	Property_ID							{ get { return MEMBER_ID; } }
		/// <summary>
		/// This property returns the string IDSetting
		/// </summary>
		public static string	Property_IDSetting					{ get { return MEMBER_IDSETTING; } }
		/// <summary>
		/// This property returns the string IDAuthorizationObject
		/// </summary>
		public static string	Property_IDAuthorizationObject		{ get { return MEMBER_IDAUTHORIZATIONOBJECT; } }
		/// <summary>
		/// This property returns the string Value
		/// </summary>
		public static string	Property_Value						{ get { return MEMBER_VALUE; } }
		#endregion

		/// <summary>
		/// Lists the data members in the order ID, IDSetting, IDAuthorizationObject, Value. A new
		/// column has to be added here as well as in RefreshMember and UpdateMember.
		/// </summary>
		internal override StringCollection DataMembers() 
		{
			return new StringCollection() 
			{ 
				MEMBER_ID ,
				MEMBER_IDSETTING ,
				MEMBER_IDAUTHORIZATIONOBJECT ,
				MEMBER_VALUE 
				};
		}
		#endregion

		#region private Members

		private System.Guid m_ID;
		private System.Guid m_IDSetting;
		private System.Guid m_IDAuthorizationObject;
		private string m_Value;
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
		protected internal AuthorizationSettingValue(DataCollectionBase Parent, System.Boolean ReadOnly) : base(Parent, ReadOnly)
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
			return AuthorizationSettingValue.OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}
		/// <summary>
		/// This object has no name, so an empty string is returned instead of a display name.
		/// </summary>
		public override string IdentificationName()
		{
			return String.Empty;
		}

		/// <summary>
		/// Returns this object's type
		/// </summary>
		public override string ObjectType()
		{
			return AuthorizationSettingValue.OBJECT_TYPE;
		}

		/// <summary>
		/// Returns this object's type
		/// </summary>
		public static string ObjectName()
		{
			return AuthorizationSettingValue.OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
			 
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Resets the foreign keys to Guid.Empty and Value to null. m_ID is left alone, so the
		/// object keeps its identity after Clear.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			
			m_IDSetting = System.Guid.Empty;
			m_IDAuthorizationObject = System.Guid.Empty;
			m_Value = null;
		}
		
		/// <summary>
		/// Determines if an AuthorizationSettingValue object supports LazyLoading
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		/// <summary>
		/// Initiates an AuthorizationSettingValue by copying the values from a DataRow.
		/// </summary>
		/// <param name="dr">A valid DataRow containing valid database values.</param>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// The ID columns are read as text and converted, so their stored form must be a string
			// that DWConvertion.ToGuid can parse.
			m_ID						= DWConvertion.ToGuid(dr[AuthorizationSettingValue.MEMBER_ID].ToString());
			m_IDSetting					= DWConvertion.ToGuid(dr[AuthorizationSettingValue.MEMBER_IDSETTING].ToString());
			m_IDAuthorizationObject		= DWConvertion.ToGuid(dr[AuthorizationSettingValue.MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			// Value is the only column here that may be DBNull. It is mapped to null so that the
			// string cast below does not fail.
			if (dr[AuthorizationSettingValue.MEMBER_VALUE] is System.DBNull)
			{
				m_Value = null;
			}
			else
			{
				m_Value					= (string)dr[AuthorizationSettingValue.MEMBER_VALUE];
			}
		}

		/// <summary>
		/// Initiates the values of an AuthorizationSettingValue and populates all values in
		/// the DataRow.
		/// </summary>
		/// <param name="dt">A DataTable with columns that corresponds to this object's
		/// data members.</param>
		/// <param name="arr">A DataRow that will be populated with data member values.</param>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(AuthorizationSettingValue.MEMBER_ID)]						= m_ID;
			arr[dt.Columns.IndexOf(AuthorizationSettingValue.MEMBER_IDSETTING)]					= m_IDSetting;
			arr[dt.Columns.IndexOf(AuthorizationSettingValue.MEMBER_IDAUTHORIZATIONOBJECT)]		= m_IDAuthorizationObject;
			// A null m_Value is written as null, not DBNull. Converting it for the database is
			// left to the caller of UpdateMember.
			arr[dt.Columns.IndexOf(AuthorizationSettingValue.MEMBER_VALUE)]						= m_Value;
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
		/// Update the AuthorizationSettingValue in database within the attached transaction in the Root object and child collections with the corresponding childs.
		/// </summary>
		/// <param name="recursive">Set to true to update all child collections.</param>
		/// <param name="throwException">
		/// Set to true to throw an exception if the object was not successfully updated.
		/// Set to false to return the result as a boolean (true = successfully updated)
		/// </param>
		/// <returns>True if succeded, False if failed and throwException is set to false.</returns>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{

			// Only valid objects that are checked out or new are written. Anything else counts as
			// success and returns true without any database call.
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
		public AuthorizationSettingValues Parent
		{
			get
			{
				OnAccess();
				return (AuthorizationSettingValues)this.m_Parent;
			}
		}
		/// <summary>
		/// A new history collection is built through the factory on every access, so callers should
		/// keep the result if they read it more than once.
		/// </summary>
		public AuthorizationSettingValueHistories History
		{
			get
			{
				return this.Root().Factory.CreateAuthorizationSettingValueHistories(this.Root(), this);
			}
		}


		
		public System.Guid SettingID
		{
			get
			{
				return m_IDSetting;
			}
			internal set
			{
				this.m_IDSetting = value;
			}
		}
		public AlnoLix.Tree.Setting Setting
		{
			get 
			{
                OnAccess();
				// Guid.Empty means no Setting is assigned, and the getter throws instead of
				// returning null.
				if (m_IDSetting != System.Guid.Empty)
				{
					// The root cache is tried first. If it misses, one row is loaded by ID and the
					// Setting is read from that collection.
					ITreeBase m = this.Root().Cache.GetObject(m_IDSetting);
                    if (m is AlnoLix.Tree.Setting)
					{
                        return (AlnoLix.Tree.Setting)m;
					}
					else
					{
					
                        AlnoLix.Tree.Settings collection = this.Root().Factory.CreateSettings(null, this.IsReadOnly);
						// The ID is upper-cased so the where clause matches the form in which IDs
						// are compared in the database.
						collection.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDSetting.ToString().ToUpper() + "'");
						return collection[m_IDSetting];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Setting");
				}
			}
			set
			{
				// A refresh before the write is optional and depends on the root setting. When it
				// is skipped, the current in-memory state is changed directly.
				if(Root().AllowSetterToRefreshMember)
					this.OnAccess();
				if (this.CanChange(true))
				{
					if (value != null)
					{
						// Set the value if the AuthorizationSettingValue and the
						// Setting are both inside the same Root object.
						if (this.Root() == value.Root())
						{
							this.m_IDSetting = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(
								InconsistentMemberPropertyException.Property.Root, 
								this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new EmptyArgumentException("Setting");
					}
					// SetChanged runs only after a valid assignment. The null and cross-root paths
					// throw before it is reached.
					this.SetChanged();
				}
			}
		}



		public System.Guid AuthorizationObjectID
		{
			get
			{
				return m_IDAuthorizationObject;
			}
			internal set
			{
				this.m_IDAuthorizationObject = value;
			}
		}
		public AlnoLix.Tree.AuthorizationObject AuthorizationObject
		{
			get 
			{
                OnAccess();
				// This works the same way as Setting: an empty ID throws, the cache is tried
				// first, and otherwise a single-row load by upper-cased ID follows.
				if (m_IDAuthorizationObject != System.Guid.Empty)
				{
					ITreeBase m = this.Root().Cache.GetObject(m_IDAuthorizationObject);
                    if (m is AlnoLix.Tree.AuthorizationObject)
					{
                        return (AlnoLix.Tree.AuthorizationObject)m;
					}
					else
					{
					
                        AlnoLix.Tree.AuthorizationObjects collection = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
						collection.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
						return collection[m_IDAuthorizationObject];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "AuthorizationObject");
				}
			}
			set
			{
				if(Root().AllowSetterToRefreshMember)
					this.OnAccess();
				// CanChange(true) gates the write. If it returns false, the assignment is silently
				// ignored.
				if (this.CanChange(true))
				{
					if (value != null)
					{
						// Set the value if the AuthorizationSettingValue and the
						// AuthorizationObject are both inside the same Root object.
						if (this.Root() == value.Root())
						{
							this.m_IDAuthorizationObject = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(
								InconsistentMemberPropertyException.Property.Root, 
								this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new EmptyArgumentException("AuthorizationObject");
					}
					this.SetChanged();
				}
			}
		}




		public string Value
		{
			get
			{
				OnAccess();
				return m_Value;
			}
			set
			{
                if(Root().AllowSetterToRefreshMember)
					this.OnAccess();
				if (this.CanChange(true))
				{
					m_Value = value;
					this.SetChanged();
				}
			}
		}



		#endregion


	}
}
