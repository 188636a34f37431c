/*
 * Represents one stored row that links a reporting book, an authorization object and a permission,
 * each held only as a Guid and resolved to its object on demand. RefreshMember fills the four Guid
 * fields from a DataRow, and UpdateMember writes them back into a row array by column name, using
 * the constants that DataMembers also lists. The object-typed properties look first in the root's
 * cache and then load a one-item collection filtered by ID. Their setters check change rights and
 * the root before storing the new ID and marking the object changed.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.ComponentModel;
	using System.Security;

	using System.Collections.Specialized;

	using AlnoLix.ServerAPI.Security;
	using AlnoLix.ServerAPI.Database;

	using AlnoLix.Tools;
	using AlnoLix.Tools.Security;

	using AlnoLix.Tree.Security;

	using Torvodex.Common.Tools.Xml;

	public class ReportingBookUserPermission : DataObjectBase
	{
		#region Constants
		internal new const string CLASSNAME = "ReportingBookUserPermission";
		internal new const string OBJECT_TYPE = "ReportingObjectUserPermission";
		internal new const bool OBJECTGROUP_SSO = false;
		/// <summary>
		/// Column names in the backing table; DataMembers, RefreshMember and UpdateMember all
		/// address rows by these strings, so they must match the table.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDFOLDERREPORT = "IDFolderReport";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		internal const string MEMBER_IDPERMISSION = "IDPermission";
		#endregion

		#region members
		/// <summary>
		/// Guid.Empty in any of these fields means unset, and the matching object-typed getter
		/// throws EmptyMemberPropertyException for it.
		/// </summary>
		private System.Guid m_ID = System.Guid.Empty;


		private System.Guid m_IDFolderReport = System.Guid.Empty;


		private System.Guid m_IDAuthorizationObject = System.Guid.Empty;


		private System.Guid m_IDPermission = System.Guid.Empty;

		public static System.String Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static System.String Property_IDFolderReport
		{
			get { return MEMBER_IDFOLDERREPORT; }
		}

		public static System.String Property_IDAuthorizationObject
		{
			get { return MEMBER_IDAUTHORIZATIONOBJECT; }
		}

		public static System.String Property_IDPermission
		{
			get { return MEMBER_IDPERMISSION; }
		}

		#endregion


		/// <summary>
		/// return all data members contained in this object
		/// </summary>
		/// <returns></returns>
		internal override StringCollection DataMembers()
		{
			return new StringCollection {MEMBER_ID, MEMBER_IDFOLDERREPORT, MEMBER_IDAUTHORIZATIONOBJECT, MEMBER_IDPERMISSION};
		}




		#region Constructors / init / clear
		protected internal ReportingBookUserPermission(DataCollectionBase Parent, System.Boolean ReadOnly)
			: base(Parent, ReadOnly)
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
			if (ID == System.Guid.Empty)
				return;
		}


		protected override System.Boolean MakeNameUnique()
		{
			return false;
		}


		protected internal override void Clear()
		{
			// After base.Clear the three reference IDs go back to Guid.Empty, so the object-typed
			// getters throw until RefreshMember or a setter fills them again.
			base.Clear();

			m_IDFolderReport = System.Guid.Empty;
			m_IDAuthorizationObject = System.Guid.Empty;
			m_IDPermission = System.Guid.Empty;
		}

		internal override System.Boolean SupportLazyLoading()
		{
			return false;
		}
		#endregion

		#region Management of member
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// Each column is read through ToString and DWConvertion.ToGuid rather than cast, and
			// m_ID is overwritten as well, so the row replaces the object's identity along with
			// its references.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDFolderReport = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDFOLDERREPORT].ToString());
			m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			m_IDPermission = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// The slot for each member is found by column name, so every one of the four columns
			// must exist in dt; IndexOf returns -1 for a missing name and indexing arr with -1
			// throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDFOLDERREPORT)] = m_IDFolderReport;
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
			arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;
		}





		protected override void UpdateMemberFinished()
		{
		}



		protected override void LoadLazy(System.Data.DataRow dr, System.Boolean refresh)
		{
			if (!IsValid)
				return;

		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		internal override bool UpdateWithChildCollections(System.Boolean recursive, System.Boolean throwException)
		{
			// Writes this object only when it is valid and either checked out or new; false comes
			// back only when Update fails, and an object with nothing to write still reports true.
			if (IsValid && (IsCheckedout || IsNew))
				if (!Update(throwException))
					return false;

			return true;
		}
		#endregion

		#region Public Properties


		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ReportingBookUserPermissions Parent
		{
			get
			{
				OnAccess();
				return (ReportingBookUserPermissions) m_Parent;
			}
		}

		/// <summary>
		/// The collection to access set and get historical member values of the object. Important: In this collection all items are read only and cannot be changed or removed because there are main collections values of these members.
		/// </summary>
		public ReportingBookUserPermissionHistories History
		{
			get
			{
				// Each read asks the root's factory for a histories collection bound to this
				// object.
				return Root().Factory.CreateReportingBookUserPermissionHistories(Root(), this);
			}
		}



		#region IDFolderReport (System.Guid)
		public System.Guid ReportingBookID
		{
			get
			{
				return m_IDFolderReport;
			}
			// The internal setters store the ID directly, skipping the CanChange call, the root
			// check and SetChanged that the object-typed setter performs.
			internal set
			{
				m_IDFolderReport = value;
			}
		}



		public ReportingBook ReportingBook
		{
			get
			{
				// Resolution order: an empty ID throws; an object cached under this ID is returned
				// if it is a ReportingBook; otherwise a new parentless ReportingBooks collection
				// with this object's read-only flag is loaded with a filter on the ID, and its
				// indexer's result is returned.
				if (m_IDFolderReport != System.Guid.Empty)
				{
					ITreeBase treeObject = Root().Cache.GetObject(m_IDFolderReport);
					if (treeObject is ReportingBook)
					{
						return (ReportingBook) treeObject;
					}
					ReportingBooks coll = Root().Factory.CreateReportingBooks(null, IsReadOnly);
					// Guid.ToString gives lower-case hex, so the ID is upper-cased before it goes
					// into the ID='...' filter appended to WC_PREFIX.
					coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDFolderReport.ToString().ToUpper() + "'");
					return coll[m_IDFolderReport];
				}
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ReportingBook");
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
				{
					OnAccess(); //pro aktualizaci z databaze
				}
				// Nothing is stored unless CanChange(true) returns true; inside, a null value
				// throws DWCoreEmptyArgumentException, a book under another root throws
				// InconsistentMemberPropertyException carrying both CosID values, and SetChanged
				// runs only after the ID is stored.
				if (CanChange(true))
				{
					if (value != null)
					{
						if (Root() == value.Root())
						{
							m_IDFolderReport = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(),
								Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ReportingBook");
					}
					SetChanged();
				}
			}
		}
		#endregion

		#region IDAuthorizationObject (System.Guid)
		public System.Guid AuthorizationObjectID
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


		public AuthorizationObject AuthorizationObject
		{
			get
			{
				// Same cache-then-query lookup as ReportingBook; a cached object of another type
				// under this ID is passed over and the filtered AuthorizationObjects collection is
				// used.
				if (m_IDAuthorizationObject != System.Guid.Empty)
				{
					ITreeBase treeObject = Root().Cache.GetObject(m_IDAuthorizationObject);
					if (treeObject is AuthorizationObject)
					{
						return (AuthorizationObject) treeObject;
					}
					AuthorizationObjects coll = Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
					coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
					return coll[m_IDAuthorizationObject];
				}

				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AuthorizationObject");
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
				{
					OnAccess(); //pro aktualizaci z databaze
				}
				// Only value.Identification() is kept; a null value or one under a different root
				// is rejected by an exception before any change is marked.
				if (CanChange(true))
				{
					if (value != null)
					{
						if (Root() == value.Root())
						{
							m_IDAuthorizationObject = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(),
								Root().CosID, value.Root().CosID);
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

		#region IDPermission (System.Guid)
		public System.Guid PermissionID
		{
			get
			{
				return m_IDPermission;
			}
			internal set
			{
				m_IDPermission = value;
			}
		}


		public Permission Permission
		{
			get
			{
				// Permission is resolved like the other references; when the cache has no
				// Permission, the result is whatever the filtered Permissions collection's indexer
				// returns for the ID.
				if (m_IDPermission != System.Guid.Empty)
				{
					ITreeBase treeObject = Root().Cache.GetObject(m_IDPermission);
					if (treeObject is Permission)
					{
						return (Permission) treeObject;
					}
					Permissions coll = Root().Factory.CreatePermissions(null, IsReadOnly);
					coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper() + "'");
					return coll[m_IDPermission];
				}

				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Permission");
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
				{
					OnAccess(); //pro aktualizaci z databaze
				}
				if (CanChange(true))
				{
					if (value != null)
					{
						if (Root() == value.Root())
						{
							m_IDPermission = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(),
								Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Permission");
					}
					SetChanged();
				}
			}
		}
		#endregion

		#endregion
	}
}
