// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ApplicationBookingStoreUserPermission</c> represents a ApplicationBookingStoreUserPermission.
	/// </summary>
	public partial class ApplicationBookingStoreUserPermission : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE are equal here; the ObjectType text also names the type in the
		/// InconsistentMemberPropertyException thrown by the reference setters.
		/// </summary>
		internal const string CLASSNAME = "ApplicationBookingStoreUserPermission";
		internal const string OBJECT_TYPE = "ApplicationBookingStoreUserPermission";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Column names used by DataMembers, UpdateMember and the Property_ accessors;
		/// RefreshMember repeats them as literals.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPERMISSION = "IDPermission";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		internal const string MEMBER_IDAPPLICATIONBOOKINGSTORE = "IDApplicationBookingStore";

		private Guid m_ID;
		private Guid m_IDPermission;
		private Guid m_IDAuthorizationObject;
		private Guid m_IDProjectOrModel;
		private Guid m_IDApplicationBookingStore;

		/// <summary>
		/// Each Property_ accessor returns its MEMBER_ constant, the same text used as the
		/// DataTable column name.
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDPermission
		{
			get { return MEMBER_IDPERMISSION; }
		}

		public static string Property_IDAuthorizationObject
		{
			get { return MEMBER_IDAUTHORIZATIONOBJECT; }
		}

		public static string Property_IDProjectOrModel
		{
			get { return MEMBER_IDPROJECTORMODEL; }
		}

		public static string Property_IDApplicationBookingStore
		{
			get { return MEMBER_IDAPPLICATIONBOOKINGSTORE; }
		}

		/// <summary>
		/// New collection per call, five columns in declaration order.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPERMISSION, MEMBER_IDAUTHORIZATIONOBJECT, MEMBER_IDPROJECTORMODEL, MEMBER_IDAPPLICATIONBOOKINGSTORE};
		}

		protected internal ApplicationBookingStoreUserPermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		/// <summary>
		/// Returns m_ID directly, with no OnAccess call.
		/// </summary>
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

		/// <summary>
		/// Reports OBJECTGROUP_SSO, which is false.
		/// </summary>
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// This type has no name column, so the display name is the ID in the default Guid.ToString
		/// form of 32 hyphen-separated hex digits, obtained after OnAccess.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_ID.ToString();
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return CLASSNAME;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Every Guid member except m_ID returns to Guid.Empty, keeping the identity across a
		/// clear.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDPermission = default(Guid);
			m_IDAuthorizationObject = default(Guid);
			m_IDProjectOrModel = default(Guid);
			m_IDApplicationBookingStore = default(Guid);
		}

		/// <summary>
		/// All five columns are Guids converted by DWConvertion.ToGuid, including the key, so a
		/// refresh can replace m_ID.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
			this.m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			this.m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			this.m_IDApplicationBookingStore = DWConvertion.ToGuid(dr["IDApplicationBookingStore"]);
		}

		/// <summary>
		/// Fills arr by column index looked up by name; a missing column yields -1 from IndexOf and
		/// the write throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONBOOKINGSTORE)] = m_IDApplicationBookingStore;
		}

		/// <summary>
		/// Saves only this record when it is valid and either checked out or new; recursive is not
		/// used, and false is returned only when Update fails.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					if (!(Update(throwException)))
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Returns m_ID without OnAccess, unlike the other getters.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// Casts m_Parent to the collection type after OnAccess; a null parent yields null.
		/// </summary>
		public ApplicationBookingStoreUserPermissions Parent
		{
			get
			{
				OnAccess();
				return (ApplicationBookingStoreUserPermissions)(m_Parent);
			}
		}

		/// <summary>
		/// Each access asks the factory for a new history collection, passing the root and this
		/// record.
		/// </summary>
		public ApplicationBookingStoreUserPermissionHistories History
		{
			get
			{
				return this.Root().Factory.CreateApplicationBookingStoreUserPermissionHistories(this.Root(), this);
			}
		}

		public Guid IDPermission
		{
			get
			{
				OnAccess();
				return m_IDPermission;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// The write and SetChanged happen only when CanChange(true) allows; the OnAccess
				// before it runs only if the root's AllowSetterToRefreshMember is set. The other
				// setters here use the same steps.
				if ((CanChange(true)))
				{
					this.m_IDPermission = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Looks up the Permission for IDPermission: null for Guid.Empty, the cache entry when it
		/// is a Permission, otherwise a parentless Permissions collection filtered on ID equal to
		/// the upper-cased Guid text and indexed by that Guid.
		/// </summary>
		public Permission Permission
		{
			get
			{
				if (m_IDPermission != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDPermission);
					if (ic is Permission)
					{
						return (Permission)ic;
					}
					Permissions parent = this.Root().Factory.CreatePermissions(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDPermission.ToString().ToUpper() + @"'");
					return parent[m_IDPermission];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// Null stores Guid.Empty; an object whose root differs from this one throws
					// before anything changes, and otherwise only its Identification is copied.
					if (value == null)
					{
						this.m_IDPermission = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDPermission = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDAuthorizationObject
		{
			get
			{
				OnAccess();
				return m_IDAuthorizationObject;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDAuthorizationObject = value;
					SetChanged();
				}
			}
		}

		public AuthorizationObject AuthorizationObject
		{
			get
			{
				// Same cache-then-query resolution for AuthorizationObject; the getter reads the
				// field without OnAccess.
				if (m_IDAuthorizationObject != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDAuthorizationObject);
					if (ic is AuthorizationObject)
					{
						return (AuthorizationObject)ic;
					}
					AuthorizationObjects parent = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDAuthorizationObject.ToString().ToUpper() + @"'");
					return parent[m_IDAuthorizationObject];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDAuthorizationObject = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDAuthorizationObject = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Exposed only as a raw Guid; no object is resolved for it here.
		/// </summary>
		public Guid IDProjectOrModel
		{
			get
			{
				OnAccess();
				return m_IDProjectOrModel;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectOrModel = value;
					SetChanged();
				}
			}
		}

		public Guid IDApplicationBookingStore
		{
			get
			{
				OnAccess();
				return m_IDApplicationBookingStore;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDApplicationBookingStore = value;
					SetChanged();
				}
			}
		}

		public ApplicationBookingStore ApplicationBookingStore
		{
			get
			{
				// Resolves the store from IDApplicationBookingStore, not from Parent; the two are
				// separate, since Parent is the owning ApplicationBookingStoreUserPermissions
				// collection.
				if (m_IDApplicationBookingStore != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDApplicationBookingStore);
					if (ic is ApplicationBookingStore)
					{
						return (ApplicationBookingStore)ic;
					}
					ApplicationBookingStores parent = this.Root().Factory.CreateApplicationBookingStores(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDApplicationBookingStore.ToString().ToUpper() + @"'");
					return parent[m_IDApplicationBookingStore];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// Clearing with null sets Guid.Empty, after which the getter above returns
					// null.
					if (value == null)
					{
						this.m_IDApplicationBookingStore = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDApplicationBookingStore = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
