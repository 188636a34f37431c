/*
 * Represents one stored link row that ties a project role to an authorization object, holding its
 * own ID and the two foreign-key GUIDs. Loading from a DataRow and writing back into an array
 * ordered by a DataTable's columns both go through the MEMBER_ constants listed in DataMembers, so
 * any new column must be added in all three places. The ProjectRole and AuthorizationObject
 * properties resolve a stored key through the root's cache or, failing that, a one-row collection
 * query. Their setters accept only a non-null object from the same root, copy its key, and mark
 * this object changed.
 */
using AlnoLix.ServerAPI.Database;
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ProjectRoleAuthorizationObject : DataObjectBase
	{
		#region ProjectRoleAuthorizationObject const members

		internal const string CLASSNAME = "ProjectRoleAuthorizationObject";
		/// <summary>
		/// ObjectType and ObjectName return this string, not CLASSNAME.
		/// </summary>
		internal const string OBJECT_TYPE = "ModelRoleAuthorizationObject";
		internal const bool OBJECTGROUP_SSO = false;
	
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		
		public static string Property_ID { get {return MEMBER_ID;  }}
		public static string Property_IDRole { get {return MEMBER_IDROLE;  }}
		public static string Property_IDAuthorizationObject { get {return MEMBER_IDAUTHORIZATIONOBJECT;  }}
		
		#endregion

		#region ProjectRoleAuthorizationObject internal variables

		private Guid m_ID;
		private Guid m_IDRole;
		private Guid m_IDAuthorizationObject;
		
		#endregion
		
		#region constructor methods
		/// <summary>
		/// Column list shared with RefreshMember and UpdateMember; all three must name the same
		/// columns.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			return new StringCollection
			{
				MEMBER_ID,
				MEMBER_IDROLE,
				MEMBER_IDAUTHORIZATIONOBJECT
			};
		}

		protected internal ProjectRoleAuthorizationObject(DataCollectionBase Parent, Boolean ReadOnly)
			: base(Parent,ReadOnly)
		{}

		#endregion

		#region ProjectRoleAuthorizationObject Control
		public override Guid Identification()
		{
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
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// No name column appears in DataMembers, so the name is always the empty string.
		/// </summary>
		public override String IdentificationName()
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
			if (!(ID == Guid.Empty))
			{	
				
				
			}
		}

		protected override Boolean MakeNameUnique()
		{
            return false;
		}

		/// <summary>
		/// Only the two foreign keys are reset; m_ID survives, and both object-typed getters throw
		/// until new keys are assigned.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();

			m_IDRole= Guid.Empty;
			m_IDAuthorizationObject= Guid.Empty;
		}
		#endregion

		#region Refresh methods	
		internal override Boolean SupportLazyLoading()
		{
			return false;
		}
		
		/// <summary>
		/// Values are converted from their text form with DWConvertion.ToGuid, so the columns must
		/// hold values that convert to a GUID.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			// Refresh all normal data values
			m_ID= DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRole= DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
			m_IDAuthorizationObject= DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
		}

		/// <summary>
		/// Array positions come from dt's column indexes, so a column absent from dt gives -1 and
		/// the write throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)]= m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)]= m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)]= m_IDAuthorizationObject;
		}

		protected override void UpdateMemberFinished()
		{
		}

		#endregion
		
		#region Lazy관련 집합객체들의 Refresh 메서드드

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid)
			{
			}
		}
		
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		#endregion
		
		/// <summary>
		/// Calls Update only for a valid object that is checked out or new; false comes back only
		/// when that Update fails, so skipped objects count as success.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (! Update(throwException))
						return false;
				}
			}
			return true;
		}
	
		#region Parent

		#region ProjectRoleAuthorizationObject Property
		/// <summary>
		/// Runs OnAccess, then casts the stored base parent to ProjectRoleAuthorizationObjects.
		/// </summary>
		public ProjectRoleAuthorizationObjects Parent
		{
			get
			{
				OnAccess();

				return (ProjectRoleAuthorizationObjects)m_Parent;
			}
		}
		#endregion
		#endregion
	
		#region ProjectRoleAuthorizationObject Property
	
		/// <summary>
		/// Each read asks the root's factory for a fresh history collection bound to this object.
		/// </summary>
		public ProjectRoleAuthorizationObjectHistories History
		{
			get
            {
                return Root().Factory.CreateProjectRoleAuthorizationObjectHistories(Root(), this);
			}
		}
	
		#endregion
		
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}
	
		/// <summary>
		/// Direct key access; the internal setter neither checks CanChange nor calls SetChanged.
		/// </summary>
		public Guid ProjectRoleID
		{
			get
			{
				return m_IDRole;
			}
			internal set
			{
			    m_IDRole = value;
			}
		}
	
		#region IDRole member
		/// <summary>
		/// Empty key throws EmptyMemberPropertyException. A cached ProjectRole is returned as is;
		/// otherwise a parentless ProjectRoles collection is filtered on the upper-cased GUID text
		/// and its entry for the key is returned.
		/// </summary>
		public ProjectRole ProjectRole
		{
			get
			{
				if (!(m_IDRole == Guid.Empty))
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDRole);
					if (obj is ProjectRole)
					{
						return (ProjectRole)obj;
					}
					else
					{
						ProjectRoles coll = Root().Factory.CreateProjectRoles(null, IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
						return coll[m_IDRole];
					}
				}
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ProjectRole");
			}
			set
			{
				// OnAccess is called here only if the root's AllowSetterToRefreshMember flag is
				// set.
				if (Root().AllowSetterToRefreshMember)
					OnAccess();

				// Nothing happens when CanChange is false; null throws
				// DWCoreEmptyArgumentException, a foreign root throws
				// InconsistentMemberPropertyException with both CosID values, and SetChanged
				// follows only a stored key.
				if (CanChange())
				{
					if (!(value == null))
					{
						if (Root().Equals(value.Root()))
						{
							m_IDRole = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
								ObjectType(),Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ProjectRole");
					}
					
					SetChanged();
				}
			}
		}
		#endregion
	
		/// <summary>
		/// Raw authorization-object key; the internal setter changes it without change tracking.
		/// </summary>
		public Guid AuthorizationObjectID
		{
			get
			{
				return m_IDAuthorizationObject;
			}
			internal set
			{
                m_IDAuthorizationObject = value;
			}
		}
	
		#region IDAuthorizationObject member
		/// <summary>
		/// Resolves and assigns m_IDAuthorizationObject the same way ProjectRole handles m_IDRole.
		/// </summary>
		public AuthorizationObject AuthorizationObject
		{
			get
			{
				if (!(m_IDAuthorizationObject == Guid.Empty))
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDAuthorizationObject);
					if (obj is AuthorizationObject)
					{
						return (AuthorizationObject)obj;
					}
					else
					{
						AuthorizationObjects coll = Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
						return coll[m_IDAuthorizationObject];
					}
				}
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AuthorizationObject");
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();

				if (CanChange())
				{
					if (!(value == null))
					{
						if (Root().Equals(value.Root()))
						{
							m_IDAuthorizationObject = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
								ObjectType(),Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("AuthorizationObject");
					}
					
					SetChanged();
				}
			}
		}
		#endregion
	}
}
