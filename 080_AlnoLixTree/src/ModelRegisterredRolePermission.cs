using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerConnect;
using AlnoLix.ServerAPI.Module;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    /// <summary>
    /// @INTERFACE
    /// BaseClass to manage single references to elements from the database.
    /// </summary>
    public class ModelRegisterredRolePermission : DataObjectBase
	{
		#region FINALS

		internal const string CLASSNAME		= "ModelRegisterredRolePermission"; 
		/// <summary>
		/// OBJECT_TYPE is spelled differently from CLASSNAME, and ObjectType, ObjectName and any
		/// filters use this value.
		/// </summary>
		internal const string OBJECT_TYPE	= "RegisterredModelRolePermission"; 
		internal const bool OBJECTGROUP_SSO = false;
		
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLEPERM = "IDRolePerm";
		internal const string MEMBER_IDREGISTERREDAPPLICATION = "IDRegisterredApplication";

		#endregion

		#region MEMBERS
		private Guid		m_ID =			Guid.Empty;
		private Guid		m_IDRolePerm =			Guid.Empty;
		private Guid		m_IDRegisterredApplication =			Guid.Empty;
		#endregion

		#region SCHEMA

		/// <summary>
		/// @INTERFACE
		/// ModelRegisterredRolePermission member property name "ID".
		/// </summary>
		public static string Property_ID { get{return MEMBER_ID;} }
		
		/// <summary>
		/// @INTERFACE
		/// ModelRegisterredRolePermission member property name "IDRolePerm".
		/// </summary>
		public static string Property_IDRolePerm { get{return MEMBER_IDROLEPERM;} }
		
		/// <summary>
		/// @INTERFACE
		/// ModelRegisterredRolePermission member property name "IDRegisterredApplication".
		/// </summary>
		public static string Property_IDRegisterredApplication { get{return MEMBER_IDREGISTERREDAPPLICATION;} }

		/// <summary>
		/// Column names read in RefreshMember and written in UpdateMember, in the same order.
		/// </summary>
		internal override StringCollection DataMembers() 
		{
			return new StringCollection() {
				MEMBER_ID,
				MEMBER_IDROLEPERM,
				MEMBER_IDREGISTERREDAPPLICATION 
			};
		}		
		#endregion
		
		#region CREATION

		/// <summary>
		/// @INTERFACE
		/// Default creator of a ModelRegisterredRolePermission object.
		/// </summary>
		protected internal ModelRegisterredRolePermission(DataCollectionBase Parent,bool ReadOnly) : base(Parent,ReadOnly) 
		{
		}
		#endregion

		#region INTERFACE METHODS

		/// <summary>
		/// @INTERFACE
		/// Returns the unique identification of a ModelRegisterredRolePermission object.
		/// </summary>
		/// <returns>
		/// Identification of a ModelRegisterredRolePermission object.
		/// </returns>
		public override Guid Identification() 
		{
			return m_ID; 
		}

		/// <summary>
		/// @DRIVER
		/// Sets the ID of the object.
		/// </summary>
		/// <returns>
		/// Identification of a ModelRegisterredRolePermission object.
		/// </returns>
		internal override void Identification(Guid ID) 
		{
			m_ID = ID; 
		}

		/// <summary>
		/// @INTERFACE
		/// Returns the unique identification property name of a 
		/// ModelRegisterredRolePermission object. Is used for filter statements.
		/// <pre>
		/// WhereClause of a ModelRegisterredRolePermissions collection object:
		/// ID = 'b08971ae-cbdc-4df2-b79d-9e033491a0ac'
		/// </pre>
		/// <c>IdentificationColumn</c> returns:
		/// ID
		/// </summary>
		/// <returns>
		/// Identification of a ModelRegisterredRolePermission object.
		/// </returns>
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
		/// @INTERFACE
		/// Returns a string that represents the internal name of the object.
		/// This object has no name, an empty string is returned.
		/// </summary>
		/// <returns>
		/// Empty string.
		/// </returns>
		public override string  IdentificationName()
		{
			// No name exists, so name uniqueness does not apply to these objects.
			return string.Empty;
		}

		/// <summary>
		/// @INTERFACE
		/// Returns the type of of a ModelRegisterredRolePermission object.
		/// </summary>
		/// <returns>
		/// String with object type identifier.
		/// </returns>
		public override string ObjectType() 
		{
			return OBJECT_TYPE; 
		}

		/// <summary>
		/// @INTERFACE
		/// Returns the (SSO-) name, required for SSO access, not for this object.
		/// </summary>
		/// <returns>
		/// String with object type identifier.
		/// </returns>
		public static string ObjectName() 
		{
			return OBJECT_TYPE; 
		}
 
		/// <summary>
		/// @INTERFACE
		/// Method to force the collections to refresh. The collections
		/// will be refreshed from the database when they are accessed next time.
		/// <br></br>
		/// [Note: The object must be in a valid state when calling this method.]
		/// </summary>
		/// <exception cref="WrongObjectStateException">
		/// Thrown if the object not Valid.
		/// </exception>
		protected override void RefreshCollections()
		{
			// There are no child collections, so there is nothing to mark for refresh.
			if(this.ID == Guid.Empty)
				return; 
		}

		/// <summary>
		/// @INTERFACE 
		/// Check in members for additional MAKE_UNIQUE handlings.
		/// </summary>
		/// <returns>
		/// True if the object has a name, false otherwise.
		/// </returns>
		protected override bool MakeNameUnique()
		{
			return false; 
		}

		/// <summary>
		/// @INTERFACE
		/// Clear all member properties. Reset in new state.
		/// </summary>
		protected internal override void Clear() 
		{
			// The base class resets shared state first; m_ID is not cleared here.
			base.Clear();

			//super:

			m_IDRolePerm =	Guid.Empty;
			m_IDRegisterredApplication =	Guid.Empty;
		}

		/// <summary>
		/// @INTERFACE
		/// Check if this object supports lazy loading. Overwrite in
		/// objects with properties eligible for lazy loading.
		/// </summary>
		/// <returns>Boolean</returns>
		internal override bool SupportLazyLoading()
		{
			// All three columns are loaded with the row, so LoadLazy and
			// FreeUnchangedLazyProperties do nothing.
			return false; 
		}
		#endregion
		
		#region IMPLEMENTATION

		/// <summary>
		/// @DRIVER
		/// Method to refresh the object from a given database row.
		/// </summary>
		/// <exception cref="DBGenericException">
		/// Thrown if an unexpected database error occurs.
		/// </exception>
		internal override void RefreshMember(DataRow dr) 
		{
			//part with guid			
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			// Both references are read as GUID strings through DWConvertion, so the row alone
			// decides their values.
			m_IDRolePerm = DWConvertion.ToGuid(dr[MEMBER_IDROLEPERM].ToString());
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString());
			
		}
		/// <summary>
		/// @DRIVER
		/// Method that assigns member properties to the object array.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLEPERM)] = m_IDRolePerm;
			arr[dt.Columns.IndexOf(MEMBER_IDREGISTERREDAPPLICATION)] = m_IDRegisterredApplication;
		}
		
		protected override void UpdateMemberFinished()
		{
		}
		
		/// <summary>
		/// @DRIVER
		/// Implementation of abstract method LazyLoadProperties of 
		/// DataObjectBase. This object has no lazy properties.
		/// </summary>
		/// <param name="refresh">
		/// True if refresh is forced.
		/// </param>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if(IsValid)
			{
			}
		}

		/// <summary>
		/// @DRIVER
		/// Implementation of abstract method FreeUnchangedLazyProperties.
		/// This object has no lazy properties.
		/// </summary>
		/// <param name="recursive">
		/// True if method is to be called recursively.
		/// </param>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		
		/// <summary>
		/// @DRIVER
		/// Updates the object and also saves all child collections.
		/// </summary>
		/// <param name="recursive">
		/// True if recursively saving.
		/// </param>
		/// <param name="throwException">
		/// True if to throw expection on error.
		/// </param>
		/// <exception cref="DBGenericException">
		/// Thrown on database error. Only if throwException==true.
		/// False is returned otherwise
		/// </exception>
		internal override bool UpdateWithChildCollections(bool recursive,bool throwException)
		{
			if(IsValid)
			{
				// Saved only when checked out or new; with no child collections, nothing else is
				// written.
				if(IsCheckedout 
					|| IsNew)
				{
					if (!this.Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}
		#endregion
		
		#region PROPERTIES

		/// <summary>
		/// @INTERFACE
		/// Getter accessor for ModelRegisterredRolePermission Property 'ID'
		/// </summary>
		public Guid ID
		{
			get 
			{
				//propeties don't trigger onAccess
				return m_ID;
			}
		}
		
        /// <summary>
        /// @INTERFACE
        /// Accessor for referenced parent object.
        /// </summary>
        public ModelRegisterredRolePermissions Parent
        {
            get
            {
                OnAccess();
                return (ModelRegisterredRolePermissions)m_Parent;
            }
        }
		
		/// <summary>
		/// @INTERFACE
		/// Accessor for the history of this object.
		/// </summary>
		public ModelRegisterredRolePermissionHistories History
		{
			get
			{
			    // A new history collection comes from the factory on each read; none is cached on
			    // this object.
			    return this.Root().Factory.CreateModelRegisterredRolePermissionHistories(this.Root(), this);
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Getter for ModelRegisterredRolePermission Property 'IDRolePerm'.
		/// </summary>
		public Guid ModelRolePermissionID
		{
			get 
			{
				//properties don't trigger onAccess
			    return m_IDRolePerm;
			}
			// The internal setter writes the ID without CanChange or SetChanged, so the change is
			// not tracked for saving.
			internal set 
			{
				m_IDRolePerm = value; 
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Accessor for reference object ModelRolePermission.
		/// </summary>
		public ModelRolePermission ModelRolePermission 
		{
			get 
			{
				if(m_IDRolePerm != Guid.Empty)
				{
					// The root cache is tried first; a database query by ID runs only on a cache
					// miss.
					ITreeBase obj = this.Root().Cache.GetObject(m_IDRolePerm);
					if(obj is ModelRolePermission)
						return (ModelRolePermission)obj;
					

					ModelRolePermissions colM = this.Root().Factory.CreateModelRolePermissions(null,IsReadOnly);
					colM.Init(WC_PREFIX + "ID='" + m_IDRolePerm.ToString().ToUpper() + "'");

					return colM[m_IDRolePerm];
				}
				// Unlike ModelScript.Model, an empty reference throws instead of returning null.
				throw new EmptyMemberPropertyException(this.ObjectType(),this.Identification(),"ModelRolePermission");
			}
			set 
			{
					if (this.Root().AllowSetterToRefreshMember)
					{
						OnAccess();
					}

					if (CanChange(true))
					{
						if(value != null)
						{
							// Only objects from the same root are accepted, since the stored ID is
							// resolved through this root's cache and factory.
							if(this.Root() == value.Root())
							{
								m_IDRolePerm = value.Identification();
							}
							else 
							{
								throw new InconsistentMemberPropertyException(
									InconsistentMemberPropertyException.Property.Root,
									this.ObjectType(),
									this.Root().CosID,
									value.Root().CosID); 
							}
						}
						else 
						{
							// Null is refused, so the reference cannot be cleared through this
							// setter.
							throw new DWCoreEmptyArgumentException("ModelRolePermission"); 
						}
						// Reached only once a valid ID is stored, because both invalid paths throw
						// first.
						SetChanged();

					}
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Getter for ModelRegisterredRolePermission Property 'IDRegisterredApplication'.
		/// </summary>
		public Guid RegisterredApplicationID
		{
			get 
			{
				//properties don't trigger onAccess
			    return m_IDRegisterredApplication;
			}
			// The internal setter writes the ID without CanChange or SetChanged, so the change is
			// not tracked for saving.
			internal set 
			{
				m_IDRegisterredApplication = value; 
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Accessor for reference object RegisterredApplication.
		/// </summary>
		public RegisterredApplication RegisterredApplication 
		{
			get 
			{
				if(m_IDRegisterredApplication != Guid.Empty)
				{
					// The root cache is tried first; a database query by ID runs only on a cache
					// miss.
					ITreeBase obj = this.Root().Cache.GetObject(m_IDRegisterredApplication);
					if(obj is RegisterredApplication)
						return (RegisterredApplication)obj;
					

					RegisterredApplications colM = this.Root().Factory.CreateRegisterredApplications(null,IsReadOnly);
					colM.Init(WC_PREFIX + "ID='" + m_IDRegisterredApplication.ToString().ToUpper() + "'");

					return colM[m_IDRegisterredApplication];
				}
				// An empty reference throws instead of returning null.
				throw new EmptyMemberPropertyException(this.ObjectType(),this.Identification(),"RegisterredApplication");
			}
			set 
			{
					if (this.Root().AllowSetterToRefreshMember)
					{
						OnAccess();
					}

					if (CanChange(true))
					{
						if(value != null)
						{
							// Only objects from the same root are accepted, since the stored ID is
							// resolved through this root's cache and factory.
							if(this.Root() == value.Root())
							{
								m_IDRegisterredApplication = value.Identification();
							}
							else 
							{
								throw new InconsistentMemberPropertyException(
									InconsistentMemberPropertyException.Property.Root,
									this.ObjectType(),
									this.Root().CosID,
									value.Root().CosID); 
							}
						}
						else 
						{
							// Null is refused, so the reference cannot be cleared through this
							// setter.
							throw new DWCoreEmptyArgumentException("RegisterredApplication"); 
						}
						SetChanged();

					}
			}
		}
		#endregion    
    }
} // namespace
