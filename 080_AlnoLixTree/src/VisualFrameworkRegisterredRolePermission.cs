using System;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.Tools.Exceptions;
using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary;
using AlnoLix.ServerAPI.Alerts;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ServerFunctions;

namespace AlnoLix.Tree
{
	/// <summary>
	///The VisualFrameworkRegisterredRolePermission (Child) is a member of the object collection VisualFrameworkRegisterredRolePermissions<br/>
	///<br/>
	/// This object can be checked out
	/// </summary>
	/// <remarks>
	///BEWARE: This object should never be instantianted directly(using New), but always invoked through 
	///a VisualFrameworkRegisterredRolePermissions. The VisualFrameworkRegisterredRolePermissions is the Parent<br/>
	///</remarks>
	public class VisualFrameworkRegisterredRolePermission : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME holds the class name, while OBJECT_TYPE is what ObjectType and ObjectName
		/// report. The two differ, so code that keys on object type must use OBJECT_TYPE.
		/// </summary>
		internal const string CLASSNAME = "VisualFrameworkRegisterredRolePermission";
		internal const string OBJECT_TYPE = "RegisterredModelRolePermission";
		internal const bool OBJECTGROUP_SSO = false;
		// member-variable names 
		internal const string MEMBER_ID = "ID";      
		/// <summary>
		/// These constants also serve as DataRow column names in RefreshMember and UpdateMember, so
		/// renaming one changes the column that is read and written.
		/// </summary>
		internal const string MEMBER_IDROLEPERM = "IDRolePerm";      
		internal const string MEMBER_IDREGISTERREDAPPLICATION = "IDRegisterredApplication";      

		// member-variables 
		private System.Guid m_ID; //Primary key in ordre to guaranty uniqueness on Get
		private System.Guid m_IDRolePerm; 
		private System.Guid m_IDRegisterredApplication; 
		// return the property-names for the data-members
		/// <summary>
		/// This static funcion returns the name of the ID-property in ordre to use it as parameter for the Add function to the Sort property
		/// </summary>
		/// <returns>"ID"</returns>
		public static string Property_ID
		{
			get { return MEMBER_ID; }            
		}        
		/// <summary>
		/// This static funcion returns the name of the VisualFrameworkRolePermissionID-property in ordre to use it as parameter for the Add function to the Sort property
		/// </summary>
		/// <returns>"IDRolePerm"</returns>
		public static string Property_IDRolePerm
		{
			get { return MEMBER_IDROLEPERM; }            
		}        
		/// <summary>
		/// This static funcion returns the name of the RegisterredApplicationID-property in ordre to use it as parameter for the Add function to the Sort property
		/// </summary>
		/// <returns>"IDRegisterredApplication"</returns>
		public static string Property_IDRegisterredApplication
		{
			get { return MEMBER_IDREGISTERREDAPPLICATION; }            
		}        
		/// <summary>
		/// This method returns a StringCollection containing the names of the dataMembers needed for saving the object
		/// It is overriding the method inherited from DataObjectBase
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// This list names the members that are saved. Keep it in step with RefreshMember and
			// UpdateMember when adding a column.
			return new System.Collections.Specialized.StringCollection {MEMBER_ID, MEMBER_IDROLEPERM, MEMBER_IDREGISTERREDAPPLICATION};
		}
		/// <summary>
		/// Protected internal so that only the parent collection or the factory builds instances.
		/// The parent and read-only flag go to the base.
		/// </summary>
		protected internal VisualFrameworkRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{ }
		// return the object identification
		/// <summary>
		/// This method returns the value of the first member if it is a primary key
		/// !!It should only be used if it's unambigiously whis member that identifies the record!!
		/// </summary>
		/// <returns>ID</returns>

		public override System.Guid Identification()
		{
		    // m_ID is the primary key. ID has no setter, so the internal overload below is the
		    // only way to change it after load.
		    return m_ID;
		}        
		/// <summary>
		/// This method is used to change the value of the first member if it is a primary key
		/// </summary>
		internal override void Identification(System.Guid ID)
		{
			 m_ID = ID;
		}        
		/// <summary>
		///returns the column of the which represents the identification of the object.    
		/// </summary>
		/// <returns>"ID"</returns>
		internal override string IdentificationColumn()
		{
		    return MEMBER_ID;
		}        
		/// <summary>
		///returns true if the object is a SSO-object.    
		/// </summary>
		/// <returns>false</returns>
		internal override bool IsSsoMember()
		{
		    return false;
		}        
		/// <summary>
		///returns true if the object has multiple parents.   
		/// </summary>
		/// <returns>true</returns>
		internal override bool MultipleParentType()
		{
		    // True, so the object may belong to more than one parent collection.
		    return true;
		}        
		// all members that identify the object (non-unique also)
		/// <summary>
		/// This method returns all the members that identify the object separated by |     
		/// </summary>
		/// <returns>Empty string</returns>
		public override string IdentificationName()
		{
		    // Empty because this object has no name columns, which is also why MakeNameUnique
		    // returns false.
		    return string.Empty;
		}        
		/// <summary>
		///returns the object type of the object.    
		/// </summary>
		/// <returns>"RegisterredModelRolePermission"</returns>
		public override string ObjectType()
		{
		    return OBJECT_TYPE;
		}        
		// return the objectname in a static way
		/// <summary>
		///This static function returns the objectname    
		/// </summary>
		/// <returns>"RegisterredModelRolePermission"</returns>
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}        
		protected override void RefreshCollections()
		{
		}
		/// <summary>
		/// Always return false
		/// !!This method should only be implemented by objects inheriting from ObjectBase (with name-columns!!
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		// clear the object
		/// <summary>
		/// This method clears the object of all values
		/// </summary>
		protected internal override void Clear()
		{
			// m_ID is not reset here, so a cleared object keeps its identity.
			base.Clear(); //Clears common values
			// Clear all members               
			m_IDRolePerm = System.Guid.Empty;
			m_IDRegisterredApplication = System.Guid.Empty;
		}
		/// <summary>
		///This function returns false always as there are not childs that support lazy loading  
		/// </summary>
		internal override bool SupportLazyLoading()
		{
		    return false;
		}
		/// <summary>
		/// This function returns the data for a new object
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// Refreshing members-variables 
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());          
			// Each column is read by name. A row without one of these columns makes the DataRow
			// indexer throw.
			m_IDRolePerm = DWConvertion.ToGuid(dr[MEMBER_IDROLEPERM].ToString());          
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString());          
		}
		/// <summary>
		/// This function returns the update values for a new object
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// Positions come from the table's column names, so the table's column order need not
			// match DataMembers.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLEPERM)] = m_IDRolePerm;
			arr[dt.Columns.IndexOf(MEMBER_IDREGISTERREDAPPLICATION)] = m_IDRegisterredApplication;
		}
		/// <summary>
		/// This object is not allowed to inherit anything   
		/// </summary>
		protected override void UpdateMemberFinished() { }
		/// <summary>
		/// Not used, due to no childs supports lazy-loading 
		/// </summary>
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
			{
				//No lazy-objects exists
			}
		}
		/// <summary>
		/// Not used, due to no childs supports lazy-loading  
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		/// <summary>
		/// This method saves all confirmed transactions to the database
		/// </summary>
		/// <param name="recursive">Update child objects or not</param>
		/// <param name="throwException">Throw exception if update fails (only for this object!)</param>
		internal override bool UpdateWithChildCollections(Boolean recursive, Boolean throwException)
		{
			// Only a valid object that is checked out or new is written. Every other case returns
			// true, so true does not mean a write happened.
			if (IsValid)
			{
				if ((IsCheckedout || IsNew))
				{
					if (!Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}
		/// <summary>
		/// NB: This object should never be instantianed directly(using New), but always invoked through 
		/// a <see cref="VisualFrameworkRegisterredRolePermissions"/>. The <see cref="VisualFrameworkRegisterredRolePermissions"/> is the Parent
		/// </summary>
		/// <value>the Value of the this.ID (Guid) </value>
		public Guid ID        
		{
			// Property to return the object identification
			get { return m_ID; }
			// no set function! The set of ID is not allowed   
		}        
        
		// properties
		/// <summary>
		///Gets the Sort Parent properties giving access to parents
		///through that object hierarchy.
		/// </summary>
		/// <value>The sort collection that this object is child of</value>
		public VisualFrameworkRegisterredRolePermissions Parent
		{
			get { OnAccess(); return (VisualFrameworkRegisterredRolePermissions) m_Parent; }
		}    
		public VisualFrameworkRegisterredRolePermissionHistories History
		{
			get
			{
				// The factory builds a new history collection on every access. Keep the result
				// instead of reading History repeatedly.
				return Root().Factory.CreateVisualFrameworkRegisterredRolePermissionHistories(Root(),this);                
			}            
		}        
		/// <summary>
		/// This method is used to set the VisualFrameworkRolePermissionID value 
		///<para>
		///The value of the VisualFrameworkRolePermissionID attribute in the database is Guid</para>
		/// </summary>
		/// <value>The value of the VisualFrameworkRolePermissionID attribute as a Guid (System.Guid)</value>
		public Guid VisualFrameworkRolePermissionID
		{
			get { return m_IDRolePerm; }
			
			internal set { m_IDRolePerm = value; }
		}        
		/// <summary>
		/// This method is used to set the VisualFrameworkRegisterredRolePermission from the object-model only (internal use only). Use the VisualFrameworkRolePermission property instead
		/// </summary>
		/// <value>VisualFrameworkRolePermission</value>
		public VisualFrameworkRolePermission VisualFrameworkRolePermission
		{
			get {
				if (m_IDRolePerm!= System.Guid.Empty)
				{
					// The cache is tried first. On a miss, a fresh collection loads only the row
					// whose upper-case ID matches.
					ITreeBase temp_obj = Root().Cache.GetObject(m_IDRolePerm);
					if (temp_obj is VisualFrameworkRolePermission)
					{
					return (VisualFrameworkRolePermission) temp_obj;
				}
					else
					{
				// The collection has no parent and uses this object's read-only flag, so the
				// loaded object is not attached here. What comes back for a missing row depends on
				// that collection's indexer.
				VisualFrameworkRolePermissions coll = Root().Factory.CreateVisualFrameworkRolePermissions(null, IsReadOnly);
				coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDRolePerm.ToString().ToUpper() + "'");
				return coll[m_IDRolePerm];
				}
				}
				else
				{
				// An unset link throws instead of returning null.
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "VisualFrameworkRolePermission");		
			}
			}
			set
			{
				// OnAccess runs only when the root allows setters to refresh members.
				if (Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// When CanChange returns false, the value is not stored and SetChanged is not
				// called.
				if (CanChange(true))
				{
					if (value != null)
					{
						// An object from a different root is refused, and both CosIDs are
						// reported.
						if (Root() == value.Root())
						{
							m_IDRolePerm = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID); 							
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("VisualFrameworkRolePermission");
					}
					// SetChanged is reached only after a successful assignment. The throws above
					// leave the object unmarked.
					SetChanged();
				}
			}        
		}        
		/// <summary>
		/// This method is used to set the RegisterredApplicationID value 
		///<para>
		///The value of the RegisterredApplicationID attribute in the database is Guid</para>
		/// </summary>
		/// <value>The value of the RegisterredApplicationID attribute as a Guid (System.Guid)</value>
		public Guid RegisterredApplicationID
		{
			get { return m_IDRegisterredApplication; }
			
			internal set { m_IDRegisterredApplication = value; }
		}        
		/// <summary>
		/// This method is used to set the RegisterredApplication from the object-model only (internal use only). Use the RegisterredApplication property instead
		/// </summary>
		/// <value>RegisterredApplication</value>
		public RegisterredApplication RegisterredApplication
		{
			// Same lookup as VisualFrameworkRolePermission: cache first, then a single-row load by
			// upper-case ID, and a throw when unset.
			get {
				if (m_IDRegisterredApplication!= System.Guid.Empty)
				{
					ITreeBase temp_obj = Root().Cache.GetObject(m_IDRegisterredApplication);
					if (temp_obj is RegisterredApplication)
					{
					return (RegisterredApplication) temp_obj;
				}
					else
					{
				RegisterredApplications coll = Root().Factory.CreateRegisterredApplications(null, IsReadOnly);
				coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDRegisterredApplication.ToString().ToUpper() + "'");
				return coll[m_IDRegisterredApplication];
				}
				}
				else
				{
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "RegisterredApplication");		
			}
			}
			set
			{
				// Same rules as the VisualFrameworkRolePermission setter: same root required, null
				// refused, SetChanged only on success.
				if (Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value != null)
					{
						if (Root() == value.Root())
						{
							m_IDRegisterredApplication = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID); 							
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("RegisterredApplication");
					}
					SetChanged();
				}
			}        
		}        
	}
}
