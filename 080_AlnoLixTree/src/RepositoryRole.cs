using System;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	// --------------------------------------------------
	/// <summary>
	/// Generated class to wrap the megaclass object type.
	/// </summary>
	[Serializable()]
	public class RepositoryRole : DataObjectBase
	{
		internal const string CLASSNAME = "RepositoryRole";
		internal const string OBJECT_TYPE = "RepositoryRole";
		internal const bool OBJECTGROUP_SSO = false; 
		
		// property names
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";

		// property values
		private Guid m_ID;
		private string m_Name = string.Empty;
		private string m_Description;

		// Property Accessors
		/// <summary>
		///	Name of the property representing a dependent member of RepositoryRole - ID
		///	Megaclass object type unique id
		/// </summary>
		public static string Property_ID
		{
			get{ return MEMBER_ID; }
		}

		/// <summary>
		///	Name of the property representing a dependent member of RepositoryRole - Name
		///	Megaclass object type name
		/// </summary>
		public static string Property_Name
		{
			get{ return MEMBER_NAME; }
		}

		/// <summary>
		///	Name of the property representing a dependent member of RepositoryRole - Description
		///	Megaclass object type description
		/// </summary>
		public static string Property_Description
		{
			get{ return MEMBER_DESCRIPTION; }
		}

		// collections
		private AuthorizationObjectRepositoryRoles	m_AuthorizationObjectRepositoryRoles;
		private RepositoryRolePermissions	m_RepositoryRolePermissions;

		// DataMembers
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection() 
			{ 
				MEMBER_ID, 
				MEMBER_NAME, 
				MEMBER_DESCRIPTION
			};
		}

		// Constructor
		/// <summary>
		/// Generated internal constructor for class.
		/// </summary>
		/// <param name="Parent">Parent for this object</param>
		/// <param name="ReadOnly">Read only access</param>
		protected internal RepositoryRole(DataCollectionBase Parent, bool ReadOnly): base (Parent, ReadOnly)
		{} // RepositoryRole


		// *******************************************
		// General methods 

		// --------------------------------------------------
		/// <summary>
		/// Returns the unuque id of the object.
		/// </summary>
		/// <returns></returns>
		public override System.Guid Identification()
		{
			return m_ID;
		}

		// --------------------------------------------------
		///<summary>Sets the identification of the object.</summary>
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the Identification column for this object.
		/// </summary>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return RepositoryRole.MEMBER_ID;
		}

		// --------------------------------------------------
		/// <summary>
		/// determines whether the member is in SSO security 
		/// </summary>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			return RepositoryRole.OBJECTGROUP_SSO;
		}
		
		// --------------------------------------------------
		/// <summary>
		/// determines whether the parent of this collection could be another type than it's parent
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the object's name.
		/// </summary>
		/// <returns></returns>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the object's type.
		/// </summary>
		/// <returns>The string representing the type of megaclass object type.</returns>
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the object's static name.
		/// </summary>
		/// <returns>The string representing the type of megaclass object type.</returns>
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		// --------------------------------------------------
		/// <summary>
		/// Refreshes all collections for this object.
		/// </summary>
		protected override void RefreshCollections()
		{
			// A role whose id is empty has no stored children, so there is nothing to reload.
			if (ID == System.Guid.Empty) return; // nothing to do, new megaclass object type
			if (m_AuthorizationObjectRepositoryRoles != null) m_AuthorizationObjectRepositoryRoles.ForceRefresh();
			if (m_RepositoryRolePermissions != null) m_RepositoryRolePermissions.ForceRefresh();

		} // RefreshCollections()

		// --------------------------------------------------
		/// <summary>
		/// Since there is no unique member along the clsuter it should pass through.
		/// </summary>
		/// <returns></returns>
		protected override bool MakeNameUnique()
		{
			// Returning false means name uniqueness is not enforced for roles.
			return false;
		} // MakeNameUnique()


		// --------------------------------------------------
		/// <summary>
		/// Clears the member variables of the object.
		/// </summary>
		protected internal override void Clear()
		{
			// The base state is cleared first, then the fields and the cached child collections.
			// The children are rebuilt on their next access.
			base.Clear();
			m_Name = string.Empty;
			m_Description = null;
			m_AuthorizationObjectRepositoryRoles = null;
			m_RepositoryRolePermissions = null;
		}

		// --------------------------------------------------
		/// <summary>
		/// Determines whether member collections should be loaded on demand.
		/// </summary>
		/// <returns></returns>
		internal override bool SupportLazyLoading()
		{
			return false;
		}

		// --------------------------------------------------
		/// <summary>
		/// Refresh the megaclass object type member variables from the supplied DataRow.
		/// </summary>
		/// <param name="dr"></param>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			// A DBNull name makes this cast throw, because only the description is null-checked.
			m_Name = (string)dr[MEMBER_NAME];
			// DBNull in the description is kept as null, not as an empty string, so it writes back
			// as a null value.
			if (!(dr[MEMBER_DESCRIPTION] is DBNull)) 
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			else
				m_Description = null;
		} // RefreshMember

		// --------------------------------------------------
		/// <summary>
		/// Sets values of member variables to the supplied DataRow.
		/// </summary>
		/// <param name="dt">DataTable</param>
		/// <param name="arr">the object array that will be supplied to the dt.Rows.Add method.</param>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
		} // UpdateMember

		// --------------------------------------------------
		/// <summary>
		/// Method being called once the megaclass object type has been succesfully updated, inserted or deleted.
		/// </summary>
		protected override void UpdateMemberFinished()
		{}
		
		// --------------------------------------------------
		/// <summary>
		/// Used when loading the member's collection on demand.
		/// </summary>
		/// <param name="dr"></param>
		/// <param name="refresh"></param>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			// Lazy loading is turned off for this type, so this has no work to do.
			if (IsValid) 
			{
				return;
			}			
		} // LoadLazy

		// --------------------------------------------------
		/// <summary>
		/// Used when unloading the object's unchanged lazily loaded properties (collections) as a step in releasing collection memory in a collection cache.
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// Only recursive unloading reaches child collections that are already loaded;
			// collections that were never created are skipped.
			if (recursive) 
			{
				if (m_AuthorizationObjectRepositoryRoles != null) m_AuthorizationObjectRepositoryRoles.UnloadLazyProperties(recursive);
				if (m_RepositoryRolePermissions != null) m_RepositoryRolePermissions.UnloadLazyProperties(recursive);
			}
		}

		// --------------------------------------------------
		/// <summary>
		/// The method updates the object and all its children.
		/// </summary>
		/// <param name="recursive">Whether to invoke the UpdateChilds for all children recursively</param>
		/// <param name="throwException">throws exception on failure when set</param>
		/// <returns></returns>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid) 
			{
				// The role itself is written only when it is checked out or new; the children are
				// still updated afterwards.
				if (IsCheckedout || IsNew)
				{
					// A failed update stops the walk before any child collection is saved.
					if (!Update(throwException))
						return false; // disappeared
				}
				// Permissions are saved before authorization links, and the first child failure
				// ends the whole update with false.
				if (recursive && m_RepositoryRolePermissions != null && !m_RepositoryRolePermissions.UpdateChilds(recursive, throwException)) return false;
				if (recursive && m_AuthorizationObjectRepositoryRoles != null && !m_AuthorizationObjectRepositoryRoles.UpdateChilds(recursive, throwException)) return false;
			}
			return true;
		}

				
		// Properties
		/// <summary>
		/// Megaclass object type unique id. Access is read only.
		/// </summary>
		public Guid ID
		{
			get 
			{ 
				return m_ID; 
			}
		} // ID

		// --------------------------------------------------
		/// <summary>
		/// Gets the parent object of this object
		/// </summary>
		public RepositoryRoles Parent
		{
			get 
			{ 
				OnAccess();
				return (RepositoryRoles)m_Parent; 
			}
		} // Parent

		// --------------------------------------------------
		/// <summary>
		/// Gets the History collection for this object.
		/// </summary>
		public RepositoryRoleHistories History
		{
			get 
			{ 
				// A fresh history collection is built on every read and is never cached.
				return Root().Factory.CreateRepositoryRoleHistories(Root(), this);
			}
		} // History

		// --------------------------------------------------
		/// <summary>
		/// Megaclass object type name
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
				// The member is reloaded before the set only when Root allows it; otherwise the
				// value may be applied to fields that were never loaded.
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				
				// When CanChange refuses, the assignment is dropped without an exception and the
				// object is not marked as changed.
				if (CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
		} // Name

		// --------------------------------------------------
		/// <summary>
		/// Megaclass object type description
		/// </summary>
		public string Description
		{
			get 
			{ 
				OnAccess();
				return m_Description; 
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		} // Description

		// --------------------------------------------------
		/// <summary>
		/// Gets the child collection of type AuthorizationObjectRepositoryRoles.
		/// </summary>
		public AuthorizationObjectRepositoryRoles AuthorizationObjectRepositoryRoles
		{
			get
			{
				// The collection stays null while the id is empty, so callers must handle null for
				// an object with no id yet.
				if (m_AuthorizationObjectRepositoryRoles == null && Identification() != System.Guid.Empty)
				{
					m_AuthorizationObjectRepositoryRoles = Root().Factory.CreateAuthorizationObjectRepositoryRoles(this, IsReadOnly);
					// The filter uses the upper-case id text. The second argument asks for a
					// database load only when the role is not new, because a new role has no
					// stored rows.
					m_AuthorizationObjectRepositoryRoles.Init(WC_PREFIX + "IDRepositoryRole='" + Identification().ToString().ToUpper() + "'", !IsNew);
				}
				return m_AuthorizationObjectRepositoryRoles;
			} 
		}
	
		// --------------------------------------------------
		/// <summary>
		/// Gets the child collection of type RepositoryRolePermissions.
		/// </summary>
		public RepositoryRolePermissions RepositoryRolePermissions
		{
			get
			{
				if (m_RepositoryRolePermissions == null && Identification() != System.Guid.Empty)
				{
					m_RepositoryRolePermissions = Root().Factory.CreateRepositoryRolePermissions(this, IsReadOnly);
					m_RepositoryRolePermissions.Init(WC_PREFIX + "IDRepositoryRole='" + Identification().ToString().ToUpper() + "'", !IsNew);
				}
				return m_RepositoryRolePermissions;
			} 
		}
		  
	} // RepositoryRole

	// --------------------------------------------------

} // namespace AlnoLix.Tree
