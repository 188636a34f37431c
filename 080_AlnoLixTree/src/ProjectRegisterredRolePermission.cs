/*
 * Represents one stored link row that joins a project role permission to a registered application,
 * holding three GUIDs: its own ID and the two foreign keys. RefreshMember copies the three columns
 * from a DataRow into the fields, and UpdateMember writes them back into an object array laid out
 * by the DataTable's column order, so DataMembers, both methods and the MEMBER_ constants must
 * name the same columns. The two object-typed properties turn a stored key into a live object,
 * first through the root's cache and then through a one-row collection query. Their setters store
 * only the key of the given object and mark this object changed.
 */
using AlnoLix.ServerAPI.Database;
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ProjectRegisterredRolePermission : DataObjectBase
	{
		#region ProjectRegisterredRolePermission const members

		internal const string CLASSNAME = "ProjectRegisterredRolePermission";
		/// <summary>
		/// ObjectType and ObjectName both report this value rather than CLASSNAME, so code that
		/// identifies the object by type sees this string.
		/// </summary>
		internal const string OBJECT_TYPE = "RegisterredModelRolePermission";
		internal const bool OBJECTGROUP_SSO = false;
	
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLEPERM = "IDRolePerm";
		internal const string MEMBER_IDREGISTERREDAPPLICATION = "IDRegisterredApplication";
		
		public static string Property_ID { get {return MEMBER_ID;  }}
		public static string Property_IDRolePerm { get {return MEMBER_IDROLEPERM;  }}
		public static string Property_IDRegisterredApplication { get {return MEMBER_IDREGISTERREDAPPLICATION;  }}
		
		#endregion

		#region ProjectRegisterredRolePermission internal variables

		private Guid m_ID;
		private Guid m_IDRolePerm;
		private Guid m_IDRegisterredApplication;
		
		#endregion
		
		#region constructor methods
		/// <summary>
		/// Lists the columns this object reads and writes; keep it in step with RefreshMember and
		/// UpdateMember, which use the same constants.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			return new StringCollection
			{
				MEMBER_ID,
				MEMBER_IDROLEPERM,
				MEMBER_IDREGISTERREDAPPLICATION
			};
		}

		protected internal ProjectRegisterredRolePermission(DataCollectionBase Parent, Boolean ReadOnly)
			: base(Parent,ReadOnly)
		{}

		#endregion

		#region ProjectRegisterredRolePermission Control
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
		/// DataMembers lists no name column, so the name is always empty, and MakeNameUnique has
		/// nothing to adjust.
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
		/// Resets the two foreign keys but leaves m_ID, so the object keeps its identity;
		/// afterwards both object-typed getters throw EmptyMemberPropertyException until a key is
		/// set again.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();

			m_IDRolePerm= Guid.Empty;
			m_IDRegisterredApplication= Guid.Empty;
		}
		#endregion

		#region Refresh methods	
		internal override Boolean SupportLazyLoading()
		{
			return false;
		}
		
		/// <summary>
		/// Each column is read as text and converted by DWConvertion.ToGuid, so the row values must
		/// convert from their string form.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			// Refresh all normal data values
			m_ID= DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRolePerm= DWConvertion.ToGuid(dr[MEMBER_IDROLEPERM].ToString());
			m_IDRegisterredApplication= DWConvertion.ToGuid(dr[MEMBER_IDREGISTERREDAPPLICATION].ToString());
		}

		/// <summary>
		/// Each field goes to its column's index in dt, so the array follows the table's column
		/// order, not DataMembers; a column missing from dt yields index -1 and the assignment
		/// throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)]= m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLEPERM)]= m_IDRolePerm;
			arr[dt.Columns.IndexOf(MEMBER_IDREGISTERREDAPPLICATION)]= m_IDRegisterredApplication;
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
		/// Writes only when the object is valid and either checked out or new; returns false only
		/// when Update reports failure, and true in every other case, including invalid or
		/// unchanged objects.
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

		#region ProjectRegisterredRolePermission Property
		/// <summary>
		/// Calls OnAccess, then returns the base parent cast to the plural collection type.
		/// </summary>
		public ProjectRegisterredRolePermissions Parent
		{
			get
			{
				OnAccess();

				return (ProjectRegisterredRolePermissions)m_Parent;
			}
		}
		#endregion
		#endregion
	
		#region ProjectRegisterredRolePermission Property
	
		/// <summary>
		/// A new history collection is built through the root's factory on every read.
		/// </summary>
		public ProjectRegisterredRolePermissionHistories History
		{
			get
            {
                return Root().Factory.CreateProjectRegisterredRolePermissionHistories(Root(), this);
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
		/// Internal setter stores the raw key directly, bypassing the CanChange check and the
		/// SetChanged call made by the object-typed setter.
		/// </summary>
		public Guid ProjectRolePermissionID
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
	
		#region IDRolePerm member
		/// <summary>
		/// An empty key throws EmptyMemberPropertyException. Otherwise a cache hit of the right
		/// type is returned directly; anything else triggers a parentless collection, initialised
		/// with a where clause on the upper-cased GUID text, whose entry under that key is
		/// returned.
		/// </summary>
		public ProjectRolePermission ProjectRolePermission
		{
			get
			{
				if (!(m_IDRolePerm == Guid.Empty))
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDRolePerm);
					if (obj is ProjectRolePermission)
					{
						return (ProjectRolePermission)obj;
					}
					else
					{
						ProjectRolePermissions coll = Root().Factory.CreateProjectRolePermissions(null, IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDRolePerm.ToString().ToUpper() + "'");
						return coll[m_IDRolePerm];
					}
				}
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ProjectRolePermission");
			}
			set
			{
				// OnAccess runs before the change only when the root allows setters to refresh the
				// member.
				if (Root().AllowSetterToRefreshMember)
					OnAccess();

				// With CanChange false the assignment is skipped silently. A null value throws
				// DWCoreEmptyArgumentException, and an object from another root throws
				// InconsistentMemberPropertyException carrying both CosID values. Only a
				// successful key copy reaches SetChanged.
				if (CanChange())
				{
					if (!(value == null))
					{
						if (Root().Equals(value.Root()))
						{
							m_IDRolePerm = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
								ObjectType(),Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ProjectRolePermission");
					}
					
					SetChanged();
				}
			}
		}
		#endregion
	
		/// <summary>
		/// Raw key of the registered application; the internal setter skips CanChange and
		/// SetChanged.
		/// </summary>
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
	
		#region IDRegisterredApplication member
		/// <summary>
		/// Resolves and assigns m_IDRegisterredApplication with the same cache-then-query lookup
		/// and the same setter rules as ProjectRolePermission.
		/// </summary>
		public RegisterredApplication RegisterredApplication
		{
			get
			{
				if (!(m_IDRegisterredApplication == Guid.Empty))
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDRegisterredApplication);
					if (obj is RegisterredApplication)
					{
						return (RegisterredApplication)obj;
					}
					else
					{
						RegisterredApplications coll = Root().Factory.CreateRegisterredApplications(null, IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDRegisterredApplication.ToString().ToUpper() + "'");
						return coll[m_IDRegisterredApplication];
					}
				}
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "RegisterredApplication");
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
							m_IDRegisterredApplication = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
								ObjectType(),Root().CosID,value.Root().CosID);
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
	}
}
