/*
 * Data object linking a role permission Guid to a registered application Guid, read from and
 * written to data rows through the column names held in its constants. RefreshMember fills the
 * three Guid fields from a DataRow and UpdateMember writes them into an object array at the
 * table's column positions, so DataMembers, the constants and both methods have to name the same
 * columns. The two navigation properties resolve a stored Guid to an object through the root cache
 * first and then through a freshly queried collection. Their setters accept only an object from
 * the same root, store its Guid and call SetChanged.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.SSOAuthentication;
using AlnoLix.ServerAPI;
using AlnoLix.ServerConnect;
using AlnoLix.Replication;
using AlnoLix.LogAPI;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class AleaRegisterredRolePermission : DataObjectBase
	{
		#region Constant members
		/// <summary>
		/// Column names shared by DataMembers, RefreshMember, UpdateMember and the static Property_
		/// accessors; changing one changes the column read and written everywhere.
		/// </summary>
		internal const string CLASSNAME						= "AleaRegisterredRolePermission";
		internal const string OBJECT_TYPE					= "RegisterredModelRolePermission";
		internal const bool   OBJECTGROUP_SSO				= false;
		internal const string MEMBER_ID						= "ID";
		internal const string MEMBER_IDROLEPERM				= "IDRolePerm";
		internal const string MEMBER_IDREGISTERREDAPPLICATION = "IDRegisterredApplication";
		#endregion

		#region Member variables

		private Guid m_ID;
		private Guid m_IDRolePerm;
		private Guid m_IDRegisterredApplication;
		#endregion

		#region Public static properties
		public static string Property_ID										{ get { return MEMBER_ID; } }
		public static string Property_IDRolePerm									{ get { return MEMBER_IDROLEPERM; } }
		public static string Property_IDRegisterredApplication					{ get { return MEMBER_IDREGISTERREDAPPLICATION; } }
		#endregion

		#region Implemented abstract methods

		internal override StringCollection DataMembers()
		{
			return new StringCollection { MEMBER_ID, MEMBER_IDROLEPERM, MEMBER_IDREGISTERREDAPPLICATION };
		}

		protected internal AleaRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}

		public override Guid Identification()
		{
 			return m_ID;
		}
		/// <summary>
		/// Sets the key directly, without CanChange or SetChanged.
		/// </summary>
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
			return OBJECTGROUP_SSO;
		}		
		internal override bool MultipleParentType()
		{
			return true;
		}
		public override string IdentificationName()
		{
			return String.Empty;
		}
		
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}
		protected override void RefreshCollections()
		{
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}
		
		/// <summary>
		/// Resets both reference Guids to empty after the base clear; m_ID is not touched here.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();

			m_IDRolePerm = Guid.Empty;
			m_IDRegisterredApplication = Guid.Empty;
		}
		
		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Overwrites all three fields from the row, including the identity.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRolePerm = DWConvertion.ToGuid(dr[MEMBER_IDROLEPERM].ToString());
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString());
		}
		
		/// <summary>
		/// Each value goes to the slot of its column in dt, so arr must follow dt's column order; a
		/// column missing from dt makes IndexOf return -1 and the array assignment throws.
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
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
		}
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		#endregion
		
		#region Public Properties

		public Guid ID	{ get { return m_ID; } }
		public AleaRegisterredRolePermissions Parent
		{ 
			get 
			{
				OnAccess();
				return (AleaRegisterredRolePermissions)m_Parent;
			}
		}
		/// <summary>
		/// Asks the root factory for a new history collection on every read; nothing is cached
		/// here.
		/// </summary>
		public AleaRegisterredRolePermissionHistories History
		{ 
			get
			{
				return Root().Factory.CreateAleaRegisterredRolePermissionHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// The internal setter stores the Guid with no root check, CanChange or SetChanged, unlike
		/// the AleaRolePermission setter.
		/// </summary>
		public Guid AleaRolePermissionID
		{ 
			get
			{
				return m_IDRolePerm;
			}
			internal set
			{
				m_IDRolePerm = value;
			}
		}

		/// <summary>
		/// An empty Guid throws EmptyMemberPropertyException. Otherwise a cached AleaRolePermission
		/// is returned directly; on a miss a new collection is initialized with a where clause on
		/// the upper-case Guid text and the id is looked up in it.
		/// </summary>
		public AleaRolePermission AleaRolePermission
		{ 
			get
			{
				if (m_IDRolePerm != System.Guid.Empty) 
				{
					ITreeBase objCached = this.Root().Cache.GetObject(m_IDRolePerm);
					if (objCached is AleaRolePermission)
						return (AleaRolePermission)objCached;
					
					AleaRolePermissions myCollection = this.Root().Factory.CreateAleaRolePermissions(null , IsReadOnly);
					myCollection.Init(WC_PREFIX + "ID='" + m_IDRolePerm.ToString().ToUpper() + "'");
					return myCollection[m_IDRolePerm];					
				}
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AleaRolePermission");
			}
			// OnAccess runs only when the root allows setters to refresh, and nothing happens when
			// CanChange(true) is false. Null throws DWCoreEmptyArgumentException and an object
			// from another root throws InconsistentMemberPropertyException, both before any
			// assignment or SetChanged, so the stored Guid stays as it was.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDRolePerm = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("AleaRolePermission");
					}
					SetChanged();
				}
			}
		}
		
		public Guid RegisterredApplicationID
		{ 
			get
			{
				return m_IDRegisterredApplication;
			}
			internal set
			{
				m_IDRegisterredApplication = value;
			}
		}

		/// <summary>
		/// Same cache-then-query lookup and same setter rules as AleaRolePermission, applied to the
		/// application Guid.
		/// </summary>
		public RegisterredApplication RegisterredApplication
		{ 
			get
			{
				if (m_IDRegisterredApplication != System.Guid.Empty) 
				{
					ITreeBase objCached = this.Root().Cache.GetObject(m_IDRegisterredApplication);
					if (objCached is RegisterredApplication)
						return (RegisterredApplication)objCached;
					
					RegisterredApplications myCollection = this.Root().Factory.CreateRegisterredApplications(null , IsReadOnly);
					myCollection.Init(WC_PREFIX + "ID='" + m_IDRegisterredApplication.ToString().ToUpper() + "'");
					return myCollection[m_IDRegisterredApplication];					
				}
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "RegisterredApplication");
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDRegisterredApplication = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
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

		#endregion
		
		#region Validation logic
		/// <summary>
		/// Only a valid object that is checked out or new is written through Update; any other
		/// object counts as success. Returns false only when Update returns false.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (this.IsValid)
			{
				if (this.IsCheckedout || this.IsNew)
				{
					if (Update(throwException) == false)
					{
						return false;
					}
				}
			}

			return true;
		}

		#endregion

	}
}
