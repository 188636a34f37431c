/*
 * Data object for one row that joins a role permission Guid (IDRolePerm) with a registered
 * application Guid (IDRegisterredApplication), identified by its own ID. The column names in the
 * constants serve both RefreshMember, which reads a DataRow, and UpdateMember, which writes each
 * value at its named column's index in a row array. Lazy loading is off and there are no child
 * collections, so UpdateWithChildCollections saves only this object. The two object-valued
 * properties resolve their Guid through the root cache first and otherwise through a collection
 * loaded with a where clause on ID. Their setters store the target's Guid after null and root
 * checks and then mark the object changed.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using System.Drawing; // For Icon
using AlnoLix;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Utils;
using AlnoLix.Exceptions;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.Validation;
using AlnoLix.ServerConnect;
using AlnoLix.SSOAuthentication.External;
using AlnoLix.Replication;
using Torvodex.Common.Tools;
using AlnoLix.Resource;
namespace AlnoLix.Tree
{
	/// <summary>
	/// This class has been automatically generated.
	/// </summary>
	public class ApplicationPlanningRegisterredRolePermission: DataObjectBase
	{
		/// <summary>
		/// CLASSNAME constant
		/// </summary>
		internal const string CLASSNAME="ApplicationPlanningRegisterredRolePermission";

		/// <summary>
		/// OBJECT_TYPE constant
		/// </summary>
		internal const string OBJECT_TYPE="RegisterredModelRolePermission";

		/// <summary>
		/// OBJECTGROUP_SSO constant
		/// </summary>
		internal const bool OBJECTGROUP_SSO=false;

		/// <summary>
		/// MEMBER_ID constant
		/// </summary>
		internal const string MEMBER_ID="ID";

		/// <summary>
		/// MEMBER_IDROLEPERM constant
		/// </summary>
		internal const string MEMBER_IDROLEPERM="IDRolePerm";

		/// <summary>
		/// MEMBER_IDREGISTERREDAPPLICATION constant
		/// </summary>
		internal const string MEMBER_IDREGISTERREDAPPLICATION="IDRegisterredApplication";

		private System.Guid m_ID;

		/// <summary>
		/// While this is Guid.Empty, the ApplicationPlanningRolePermission getter throws
		/// EmptyMemberPropertyException.
		/// </summary>
		private System.Guid m_IDRolePerm;

		/// <summary>
		/// While this is Guid.Empty, the RegisterredApplication getter throws
		/// EmptyMemberPropertyException.
		/// </summary>
		private System.Guid m_IDRegisterredApplication;

		/// <summary>
		/// Property Name ID
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		/// <summary>
		/// Property Name IDRolePerm
		/// </summary>
		public static string Property_IDRolePerm
		{
			get { return MEMBER_IDROLEPERM; }
		}

		/// <summary>
		/// Property Name IDRegisterredApplication
		/// </summary>
		public static string Property_IDRegisterredApplication
		{
			get { return MEMBER_IDREGISTERREDAPPLICATION; }
		}

		internal override StringCollection DataMembers()
		{
			// Lists the three mapped column names, the same constants that RefreshMember and
			// UpdateMember use.
			return new StringCollection(){MEMBER_ID,MEMBER_IDROLEPERM,MEMBER_IDREGISTERREDAPPLICATION};
		}

		protected internal ApplicationPlanningRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly):base(Parent,ReadOnly)
		{
		} 

		public override Guid Identification()
		{
			// The identification is the ID column value, the same field the ID property returns.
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

		public override string IdentificationName()
		{
			return string.Empty;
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
			 if (ID == Guid.Empty) return;
		}

		protected override bool MakeNameUnique()
		{
			 
			// This collections does not support making names
			// unique.
			return false;
		}

		protected internal override void Clear()
		{
			// Resets both reference Guids after the base clear. This override does not touch m_ID
			// itself.
			base.Clear();
			m_IDRolePerm = Guid.Empty;
			m_IDRegisterredApplication = Guid.Empty;
		}

		internal override bool SupportLazyLoading() {return false;}

		internal override void RefreshMember(DataRow dr) 
		{ 
			// Each column is converted through its string form with DWConvertion.ToGuid, and all
			// three fields are overwritten from the row.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString()); 
			m_IDRolePerm = DWConvertion.ToGuid(dr[MEMBER_IDROLEPERM].ToString()); 
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString()); 
		}
			
		protected override void UpdateMember(DataTable dt, ref Object[] arr) 
		{ 
			// Values are placed by looking up each column's index in dt, so the array must follow
			// dt's column layout, not the order of DataMembers.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID; 
			arr[dt.Columns.IndexOf(MEMBER_IDROLEPERM)] = m_IDRolePerm; 
			arr[dt.Columns.IndexOf(MEMBER_IDREGISTERREDAPPLICATION)] = m_IDRegisterredApplication; 
		}
			
		protected override void UpdateMemberFinished(){ ; }


		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{ 
			if (IsValid)
			{
			}
		}
			
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{ 
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{ 
			if(IsValid)
			{
				// Saves only when the object is valid and either checked out or new. A failed
				// Update returns false, and otherwise the result is true, also when nothing needed
				// saving.
				if (IsCheckedout || IsNew)
				{
					if(!Update(throwException))return false;
				}
			}
			return true;
		}

		#region Build-in-properties
		/// <summary>
		/// Get the ID member. 
		/// </summary>
		public System.Guid ID
		{
			get	{ return m_ID;}
		}

		/// <summary>
		/// Get Parent. 
		/// </summary>
		public ApplicationPlanningRegisterredRolePermissions Parent
		{
			// OnAccess runs before the owning collection is returned, cast from the base parent.
			get	{				OnAccess(); return (ApplicationPlanningRegisterredRolePermissions)m_Parent;}
		}

		/// <summary>
		/// Get history. 
		/// </summary>
		public ApplicationPlanningRegisterredRolePermissionHistories History
		{
			// Each read asks the root's factory for the history collection, with this object as
			// its parent.
			get	{				return this.Root().Factory.CreateApplicationPlanningRegisterredRolePermissionHistories(Root(),this);}
		}

		/// <summary>
		/// Get the IDRolePerm member. 
		/// </summary>
		public System.Guid ApplicationPlanningRolePermissionID
		{
			get {return m_IDRolePerm;}
			// The internal setter writes the Guid directly, without the CanChange check or
			// SetChanged that the object setter performs.
			internal set {m_IDRolePerm = value;}
		}

		/// <summary>
		/// Get or set the IDRolePerm member. 
		/// </summary>
		public ApplicationPlanningRolePermission ApplicationPlanningRolePermission
		{
			get
			{
				if(m_IDRolePerm != Guid.Empty)
				{
					// The cache is tried first. If it holds no object of this type under the Guid,
					// a fresh collection is initialised with a where clause on the upper-case Guid
					// and the member is read from it by that Guid.
					ITreeBase obj = Root().Cache.GetObject(m_IDRolePerm);
					if(obj is ApplicationPlanningRolePermission)
						return (ApplicationPlanningRolePermission)obj;
					else
					{
						ApplicationPlanningRolePermissions col = Root().Factory.CreateApplicationPlanningRolePermissions(null,IsReadOnly) ;
						col.Init(WC_PREFIX+ "ID='" + m_IDRolePerm.ToString().ToUpper() + "'" );
						return col[m_IDRolePerm];
					}
				}
				else
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ApplicationPlanningRolePermission");
			}

			set
			{
				// With AllowSetterToRefreshMember set, OnAccess runs first. When CanChange(true)
				// returns false, nothing is stored and nothing is marked changed.
				if(Root().AllowSetterToRefreshMember)OnAccess();
				if(CanChange(true))
				{	if(value!=null)
					{	if(Root() == value.Root())
						{
							// Accepted only when the value has the same root as this object.
							// Otherwise InconsistentMemberPropertyException carries both roots'
							// CosID, and a null value throws DWCoreEmptyArgumentException.
							m_IDRolePerm = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(),Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ApplicationPlanningRolePermission");
					}
					// SetChanged runs only after the Guid has been stored, so either exception
					// above leaves the object unmodified.
					SetChanged();
				}
			}
		
		}

		/// <summary>
		/// Get the IDRegisterredApplication member. 
		/// </summary>
		public System.Guid RegisterredApplicationID
		{
			get {return m_IDRegisterredApplication;}
			// Stores the Guid without change tracking, unlike the RegisterredApplication setter.
			internal set {m_IDRegisterredApplication = value;}
		}

		/// <summary>
		/// Get or set the IDRegisterredApplication member. 
		/// </summary>
		public RegisterredApplication RegisterredApplication
		{
			get
			{
				if(m_IDRegisterredApplication != Guid.Empty)
				{
					// The root cache is checked first. Otherwise the application is loaded through
					// a collection filtered on its upper-case ID and taken from it by Guid.
					ITreeBase obj = Root().Cache.GetObject(m_IDRegisterredApplication);
					if(obj is RegisterredApplication)
						return (RegisterredApplication)obj;
					else
					{
						RegisterredApplications col = Root().Factory.CreateRegisterredApplications(null,IsReadOnly) ;
						col.Init(WC_PREFIX+ "ID='" + m_IDRegisterredApplication.ToString().ToUpper() + "'" );
						return col[m_IDRegisterredApplication];
					}
				}
				else
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "RegisterredApplication");
			}

			set
			{
				// OnAccess runs first only when the root allows setters to refresh. If
				// CanChange(true) is false, the assignment is dropped.
				if(Root().AllowSetterToRefreshMember)OnAccess();
				if(CanChange(true))
				{	if(value!=null)
					{	if(Root() == value.Root())
						{
							// Only an application with the same root is accepted. A different root
							// or a null value throws before anything is stored.
							m_IDRegisterredApplication = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(),Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("RegisterredApplication");
					}
					// Marks the object changed only after a successful assignment.
					SetChanged();
				}
			}
		
		}

		#endregion

	}
}
