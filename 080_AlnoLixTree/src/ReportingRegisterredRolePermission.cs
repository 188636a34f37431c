/*
 * Holds one link record joining a reporting role permission to a registered application, stored as
 * three Guid columns: its own ID, the role permission ID and the application ID. RefreshMember
 * copies the row into fields, and UpdateMember writes them back by column name. Both links follow
 * the same pattern. An ID property has an internal setter that writes the field directly. An
 * object property has a getter that resolves the ID through the root's cache or a fresh filtered
 * collection, and a setter that stores the ID of a given object from the same root. The record has
 * no name, so IdentificationName always returns an empty string.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ReportingRegisterredRolePermission : DataObjectBase
	{
		// constants
		internal const string CLASSNAME = "ReportingRegisterredRolePermission";
		internal const string OBJECT_TYPE = "RegisterredModelRolePermission";
		internal const bool OBJECTGROUP_SSO = false;
		
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLEPERM = "IDRolePerm";
		internal const string MEMBER_IDREGISTERREDAPPLICATION = "IDRegisterredApplication";
		
		// members
		private System.Guid m_ID;
		private System.Guid m_IDRolePerm;
		private System.Guid m_IDRegisterredApplication;

		#region " GET Functions "
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}
		
		public static string Property_IDRolePerm
		{
			get
			{
				return MEMBER_IDROLEPERM;
			}
		}
		
		public static string Property_IDRegisterredApplication
		{
			get
			{
				return MEMBER_IDREGISTERREDAPPLICATION;
			}
		}
		
		#endregion

		internal override StringCollection DataMembers()
		{
			
			return new StringCollection() {MEMBER_ID, MEMBER_IDROLEPERM, MEMBER_IDREGISTERREDAPPLICATION};
		}

		protected internal ReportingRegisterredRolePermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification(System.Guid ID)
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
			if ((this.ID == System.Guid.Empty))
			{
				return;
			}

		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Resets both link IDs to Guid.Empty after the base class clears its own state.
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
		/// All three columns go through DWConvertion.ToGuid on their text, so the row must hold
		/// each of them.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			 m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			 m_IDRolePerm = DWConvertion.ToGuid(dr[MEMBER_IDROLEPERM].ToString());
			 m_IDRegisterredApplication = DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString());
		}

		/// <summary>
		/// The table needs all three columns; a missing one gives index -1 and the array write
		/// throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLEPERM)] = this.m_IDRolePerm;
			arr[dt.Columns.IndexOf(MEMBER_IDREGISTERREDAPPLICATION)] = this.m_IDRegisterredApplication;
			
		}

		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid)
			{
				return;
			}
			
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <summary>
		/// Saves only a valid object that is checked out or new. With no child collections the
		/// recursive flag is ignored, and an invalid object returns true.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if(IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					if(!Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}

		#region " GET Routines "

		public Guid ID
		{
			get
			{
				
				return m_ID;
			}
		}

		public ReportingRegisterredRolePermissions Parent
		{
			get
			{
				OnAccess();
				return (ReportingRegisterredRolePermissions)m_Parent;
			}
		}

		/// <summary>
		/// Each read asks the root's factory for a history collection of this record.
		/// </summary>
		public ReportingRegisterredRolePermissionHistories History
		{
			get
			{
				return this.Root().Factory.CreateReportingRegisterredRolePermissionHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// The internal setter stores the ID without calling CanChange or SetChanged.
		/// </summary>
		public Guid ReportingRolePermissionID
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
		/// A cache hit returns the cached object. Otherwise a ReportingRolePermissions collection
		/// with no parent is initialised with a where clause on the upper-case ID and then indexed
		/// by it. An empty ID throws EmptyMemberPropertyException.
		/// </summary>
		public ReportingRolePermission ReportingRolePermission
		{
			get
			{
				
				if (m_IDRolePerm != System.Guid.Empty)
				{
					ITreeBase obj;
					obj = this.Root().Cache.GetObject(m_IDRolePerm);
					if (obj is ReportingRolePermission)
					{
						return (ReportingRolePermission)obj;
					}
					else
					{
						ReportingRolePermissions objs;
						objs = this.Root().Factory.CreateReportingRolePermissions(null, this.IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + m_IDRolePerm.ToString().ToUpper() + "'");
						return objs[m_IDRolePerm];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ReportingRolePermission");
				}
			}
			
			#region " ReportingRolePermission = ReportingRolePermission "

			// When the root allows it, OnAccess loads current values first. Inside the CanChange
			// gate, null throws DWCoreEmptyArgumentException, and an object from another root
			// throws InconsistentMemberPropertyException carrying both roots' CosID. Only the ID
			// of an object from the same root is stored, followed by SetChanged.
			set
			{
				
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				}
				
				if (this.CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDRolePerm = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ReportingRolePermission");
					}
					
					SetChanged();
				}
			}
			#endregion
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
		/// Resolved the same way as ReportingRolePermission, against the registered applications
		/// collection.
		/// </summary>
		public RegisterredApplication RegisterredApplication
		{
			get
			{
				
				if (m_IDRegisterredApplication != System.Guid.Empty)
				{
					ITreeBase obj;
					obj = this.Root().Cache.GetObject(m_IDRegisterredApplication);
					if (obj is RegisterredApplication)
					{
						return (RegisterredApplication)obj;
					}
					else
					{
						RegisterredApplications objs;
						objs = this.Root().Factory.CreateRegisterredApplications(null, this.IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + m_IDRegisterredApplication.ToString().ToUpper() + "'");
						return objs[m_IDRegisterredApplication];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "RegisterredApplication");
				}
			}
			
			#region " RegisterredApplication = RegisterredApplication "

			// Same checks as the role permission setter: null and a foreign root both throw before
			// anything is stored.
			set
			{
				
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				}
				
				if (this.CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDRegisterredApplication = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("RegisterredApplication");
					}
					
					SetChanged();
				}
			}
			#endregion
		}
		

		#endregion

	}
}
