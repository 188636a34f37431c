using System;
using System.Collections.Specialized;
using System.Data;
using System.Reflection;
using AlnoLix.ServerAPI.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// DatabaseProviderAuthentication Object
	/// </summary>
	public class DatabaseProviderAuthentication : DataObjectBase
	{
		/// <summary>
		/// Objecttype of this object: "DatabaseProviderAuthentication"
		/// </summary>
		internal const string CLASSNAME="DatabaseProviderAuthentication";
		/// <summary>
		/// This type string is also used for exceptions and the history lookup.
		/// </summary>
		internal const string OBJECT_TYPE="DatabaseProviderAuthentication";
		internal const bool OBJECTGROUP_SSO=false;

		/// <summary>
		/// Database name of Member DatabaseProviderAuthentication.ID. 
		/// </summary>
		internal const string MEMBER_ID="ID";

		/// <summary>
		/// Database name of Member DatabaseProviderAuthentication.IDDatabaseProvider. 
		/// </summary>
		internal const string MEMBER_IDDATABASEPROVIDER="IDDatabaseProvider";

		/// <summary>
		/// Database name of Member DatabaseProviderAuthentication.IDDatabaseAuthenticationType. 
		/// </summary>
		internal const string MEMBER_IDDATABASEAUTHENTICATIONTYPE="IDDatabaseAuthenticationType";

		/// <summary>
		/// Returns with the database name of the member 'ID'.
		/// </summary>
		/// <remarks>
		/// Can be used to query this object through the Torvodex.DW.DWCFramework interface.
		/// </remarks>
		public static string Property_ID
		{
			get {	return MEMBER_ID;}
		}

		/// <summary>
		/// Returns with the database name of the member 'IDDatabaseProvider'.
		/// </summary>
		/// <remarks>
		/// Can be used to query this object through the Torvodex.DW.DWCFramework interface.
		/// </remarks>
		public static string Property_IDDatabaseProvider
		{
			get {	return MEMBER_IDDATABASEPROVIDER;}
		}

		/// <summary>
		/// Returns with the database name of the member 'IDDatabaseAuthenticationType'.
		/// </summary>
		/// <remarks>
		/// Can be used to query this object through the Torvodex.DW.DWCFramework interface.
		/// </remarks>
		public static string Property_IDDatabaseAuthenticationType
		{
			get {	return MEMBER_IDDATABASEAUTHENTICATIONTYPE;}
		}

		/// <summary>
		/// Members of DatabaseProviderAuthentication
		/// </summary>
		private System.Guid m_ID;
		private System.Guid m_IDDatabaseProvider;
		private System.Guid m_IDDatabaseAuthenticationType;

		/// <summary>
		/// Returns all database names of all members of this object. 
		/// </summary>
		/// <returns>A <see cref="StringCollection"/> containing these names.</returns>
		internal override StringCollection DataMembers()
		{
			StringCollection ret=new StringCollection();

			ret.Add(MEMBER_ID);
			ret.Add(MEMBER_IDDATABASEPROVIDER);
			ret.Add(MEMBER_IDDATABASEAUTHENTICATIONTYPE);

			return ret;
		}

		/// <summary>
		/// Initializes a new instance of the DatabaseProviderAuthentication class.
		/// </summary>
		/// <param name="Parent">The parent of this object.</param>
		/// <param name="ReadOnly">Whether this should be a read-only collection.</param>
		protected internal DatabaseProviderAuthentication(DataCollectionBase Parent, bool ReadOnly) 
			: base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// Returns the identification of this object.
		/// </summary>
		/// <returns>The identification as a <see cref="System.Guid"/></returns>
		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Internal function to set the identification
		/// </summary>
		/// <param name="ID">The identification to set to.</param>
		/// <remarks>Do not use.</remarks>
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		/// <summary>
		/// Returns the Identification member.
		/// </summary>
		/// <returns>"ID"</returns>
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
		/// Returns the name of the (in most cases unique) identificating member of this class. (Mostly: "Name")
		/// </summary>
		/// <returns>An empty string.</returns>
		public override string IdentificationName()
		{
			// There is no naming member, so name-based identification is empty.
			return string.Empty;
		}

		/// <summary>
		/// Returns the actual object type of this object. 
		/// </summary>
		/// <returns>See <see cref="OBJECT_TYPE"/>.</returns>
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		/// <summary>
		/// Returns the object type of this object.
		/// </summary>
		/// <returns>See <see cref="OBJECT_TYPE"/>.</returns>
		static public string ObjectName()
		{
			return OBJECT_TYPE;
		}
		#region Overridings

		/// <summary>
		/// Refreshes all sub-collections.
		/// </summary>
		/// <remarks>This function does nothing as this object has no collections.</remarks>
		protected override void RefreshCollections()
		{
		}

		/// <summary>
		/// Use this function to give the object a new, unique name.
		/// </summary>
		/// <returns>Always <see langword="false"/>.</returns>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// Clears all data.
		/// </summary>
		protected internal override void Clear()
		{
			// The ID is left as is; only the two references are reset to Guid.Empty.
			base.Clear();//clears all inherited stuff
			m_IDDatabaseProvider = System.Guid.Empty;
			m_IDDatabaseAuthenticationType = System.Guid.Empty;
		}

		/// <summary>
		/// Supports lazy loading (by default returns <c>false</c>).
		/// </summary>
		/// <returns><c>true</c> when lazy loading is supported <c>false</c> if this object does not support lazy loading.</returns>
		internal override bool SupportLazyLoading()
        {
            return false;
        }

		/// <summary>
		/// Refresh members from the specified data row.
		/// </summary>
		/// <param name="dr">The data row.</param>
		internal override void RefreshMember(DataRow dr)
		{
			// All three columns must be present in the row; their text goes through
			// DWConvertion.ToGuid.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDDatabaseProvider = DWConvertion.ToGuid(dr[MEMBER_IDDATABASEPROVIDER].ToString());
			m_IDDatabaseAuthenticationType = DWConvertion.ToGuid(dr[MEMBER_IDDATABASEAUTHENTICATIONTYPE].ToString());
		}

		/// <summary>
		/// Updates the member in the databse.
		/// Internal function
		/// </summary>
		/// <param name="dt">The datatable to update.</param>
		/// <param name="arr">The data row array.</param>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Column positions are looked up by name, so a table missing a column gives index -1
			// and the write throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDDATABASEPROVIDER)] = m_IDDatabaseProvider;
			arr[dt.Columns.IndexOf(MEMBER_IDDATABASEAUTHENTICATIONTYPE)] = m_IDDatabaseAuthenticationType;
		}

		/// <summary>
		/// Called when Update of object finished successfully.
		/// </summary>
		protected override void UpdateMemberFinished()
		{
			//NOP
		}
		/// <summary>
		/// Performs loading of a lazy property.
		/// </summary>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
		}

		/// <summary>
		/// Frees lazy loading properties if unmodified.
		/// </summary>
		/// <param name="recursive">Also free sub-objects lazy properties.</param>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <summary>
		/// Updates this object.
		/// </summary>
		/// <param name="recursive">When <c>true</c> then also update sub-objects.</param>
		/// <param name="throwException">When <c>true</c> then throw an Exception if the update fails.</param>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// store member changes
			if (this.IsValid)
			{
				// Only valid objects that are checked out or new are written; any other state
				// counts as success.
				if ((this.IsCheckedout || this.IsNew))
				{ 
					if (this.Update(throwException) == false)
					{	// update of member failed return false 
						return false;
					}
				}
			}
			return true;
		}
		#endregion

		#region Properties

		/// <summary>
		/// Returns the Identification of this object.
		/// </summary>
		public System.Guid ID
		{
			get {	return m_ID;}
		}

		/// <summary>
		/// Returns the parent collection.
		/// </summary>
		public DatabaseProviderAuthentications Parent
		{
			get
			{
				OnAccess();
				return (DatabaseProviderAuthentications)m_Parent;
			}
		}

		/// <summary>
		/// Returns the history of this object
		/// </summary>
		public DatabaseProviderAuthenticationHistories History
		{
			get
			{
				// Each access builds a new histories object through the factory, so the result
				// should be held by the caller instead of read again.
				return this.Root().Factory.CreateDatabaseProviderAuthenticationHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// Returns the Identification of the referenced object.
		/// </summary>
		public System.Guid DatabaseProviderID
		{
			get {	return m_IDDatabaseProvider;}
			// The internal setter skips the CanChange and SetChanged steps that the object setter
			// performs.
			internal set {	m_IDDatabaseProvider = value;}
		}

		/// <summary>
		/// Returns the referenced DatabaseProvider object.
		/// </summary>
		/// <value>The DatabaseProvider.</value>
		public DatabaseProvider DatabaseProvider
		{
			get
			{
				// An empty reference throws instead of returning null, because the provider is
				// required.
				if (m_IDDatabaseProvider != System.Guid.Empty)
				{
					// Object is a cacheobject
					ITreeBase myObject = this.Root().Cache.GetObject(m_IDDatabaseProvider);
					// INSTANCEOF supports derived types as well
					if ((myObject is DatabaseProvider))
					{
						return (DatabaseProvider)myObject;
					}
					// cache did not find object so try to load it
                    DatabaseProviders objects = this.Root().Factory.CreateDatabaseProviders(null, IsReadOnly);
                    // When the cache misses, the provider is loaded with a filter on the
                    // upper-cased Guid, and the Guid indexer decides between null and an
                    // exception.
                    string where = WC_PREFIX +  "ID='" + this.m_IDDatabaseProvider.ToString().ToUpper() + "'";
                    objects.Init(where);
                    return objects[this.m_IDDatabaseProvider];
				}
				// the referenced guy is also db required so he must not be empty here
				throw new EmptyMemberPropertyException(ObjectType(),this.Identification(),"DatabaseProvider");
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember == true)
				{
					//First call OnAccess()
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value != null)
					{
						// The referenced object must belong to the same root; otherwise the setter
						// throws before anything is changed.
						if (this.Root() == value.Root())
						{
							m_IDDatabaseProvider = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,this.ObjectType(),this.Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						// Null is rejected; a provider reference cannot be cleared through this
						// setter.
						throw new DWCoreEmptyArgumentException("DatabaseProvider");
					}
					// The object is marked changed only after a successful assignment inside
					// CanChange.
					SetChanged();
				}
			}
		}	


		/// <summary>
		/// Returns or sets the DatabaseAuthenticationType as an enumerator.
		/// </summary>
		/// <value>The DatabaseAuthenticationType.</value>
		public EDatabaseAuthenticationType DatabaseAuthenticationTypeEnum
		{
			get
			{
				OnAccess();
				Type t_Enum = typeof(EDatabaseAuthenticationType);
				// The stored Guid is matched against each enum field's
				// EnumMetaIdentificationAttribute ID, compared as an upper-case string, so the
				// attribute IDs must be written in upper case to match.
				FieldInfo[] fi_EnumFields = t_Enum.GetFields(BindingFlags.Static | BindingFlags.Public);
			
				foreach (FieldInfo fi_EnumField in fi_EnumFields)
				{
					object[] obj_CustomAttributes = fi_EnumField.GetCustomAttributes(false);
				
					for (int i_AttributeIndex = 0; i_AttributeIndex < obj_CustomAttributes.Length; i_AttributeIndex++)
					{
						if (obj_CustomAttributes[i_AttributeIndex].GetType() == typeof(EnumMetaIdentificationAttribute))
						{
							if (this.m_IDDatabaseAuthenticationType.ToString().ToUpper() == ((EnumMetaIdentificationAttribute)obj_CustomAttributes[i_AttributeIndex]).ID )
							{	
								return (EDatabaseAuthenticationType)fi_EnumField.GetValue(fi_EnumField);
							}
						}
					}
				}
				// An ID with no matching field maps to Unknown rather than failing.
				return EDatabaseAuthenticationType.Unknown;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember == true)
				{
					//First call OnAccess()
					OnAccess();
				}
				Type t_Enum = value.GetType();
				// A value with no named field, such as a cast integer, gives null and is ignored
				// without a change.
				FieldInfo fi_EnumField = t_Enum.GetField(value.ToString(), BindingFlags.Static | BindingFlags.Public);
			
				if (CanChange(true) && fi_EnumField != null)
				{
					object[] obj_CustomAttributes = fi_EnumField.GetCustomAttributes(false);
				
					for (int i_AttributeIndex = 0; i_AttributeIndex < obj_CustomAttributes.Length; i_AttributeIndex++)
					{
						if (obj_CustomAttributes[i_AttributeIndex].GetType() == typeof(EnumMetaIdentificationAttribute))
						{
							// A field without the attribute leaves the ID unchanged.
							m_IDDatabaseAuthenticationType = new System.Guid(((EnumMetaIdentificationAttribute)obj_CustomAttributes[i_AttributeIndex]).ID);
							SetChanged();
						}
					}
				}
			}

		}

        /// <summary>
        /// Returns the Identification of the referenced object.
        /// </summary>
        public System.Guid DatabaseAuthenticationTypeID
        {
            get { return m_IDDatabaseAuthenticationType; }
            // The internal setter skips change tracking.
            internal set { m_IDDatabaseAuthenticationType = value; }
        }

		/// <summary>
		/// Returns the referenced DatabaseAuthenticationType object.
		/// </summary>
		/// <value>The DatabaseAuthenticationType.</value>
		public DatabaseAuthenticationType DatabaseAuthenticationType
		{
			get
			{
				// An empty reference throws, because the authentication type is required.
				if (m_IDDatabaseAuthenticationType != System.Guid.Empty)
				{
					// Object is a cacheobject
					ITreeBase myObject = this.Root().Cache.GetObject(m_IDDatabaseAuthenticationType);
					// INSTANCEOF supports derived types as well
					if ((myObject is DatabaseAuthenticationType))
					{
						return (DatabaseAuthenticationType)myObject;
					}
					// cache did not find object so try to load it
                    DatabaseAuthenticationTypes objects = this.Root().Factory.CreateDatabaseAuthenticationTypes(null, IsReadOnly);
                    // When the cache misses, the type is loaded with a filter on the upper-cased
                    // Guid.
                    string where = WC_PREFIX + "ID='" + this.m_IDDatabaseAuthenticationType.ToString().ToUpper() + "'";
                    objects.Init(where);
                    return objects[this.m_IDDatabaseAuthenticationType];
				}
				// the referenced guy is also db required so he must not be empty here
				throw new EmptyMemberPropertyException(ObjectType(),this.Identification(),"DatabaseAuthenticationType");
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember == true)
				{
					//First call OnAccess()
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value != null)
					{
						// Both objects must share a root; a mismatch throws and leaves the
						// reference unchanged.
						if (this.Root() == value.Root())
						{
							m_IDDatabaseAuthenticationType = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,this.ObjectType(),this.Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						// Null is rejected, so the reference cannot be cleared here.
						throw new DWCoreEmptyArgumentException("DatabaseAuthenticationType");
					}
					SetChanged();
				}
			}
		}	

		#endregion
	}
}
