/*
 * Represents one SSO role as a data object read from a row with ID, Name and Description columns.
 * Name and Description setters go through CanChange and SetChanged, and UpdateMember writes the
 * three fields back into a row array. Five child collections are created on first access and
 * filtered by this role's upper-cased ID. RefreshCollections and UpdateWithChildCollections act
 * only on the child collections that already exist. Clear drops those collections so they are
 * rebuilt on next access.
 */
using System;
using AlnoLix.ServerAPI.Database;
using System.Data;
namespace FendeZo
{
	[System.Runtime.InteropServices.ComVisible(true)]
	[System.Runtime.InteropServices.Guid("a1dce247-6d30-49d4-a69c-c989a1aabd24")]
	[System.ComponentModel.Description("Role in SSO")]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
	public class SsoRole : DataObjectBase
	{
		internal const string OBJECT_TYPE				=		"SsoRole";
		internal const bool   OBJECTGROUP_SSO				=		true;
		/// <summary>
		/// Column names shared by RefreshMember when reading a row and UpdateMember when writing
		/// one.
		/// </summary>
		internal const string MEMBER_ID					=		"ID";
		internal const string MEMBER_NAME				=		"Name";
		internal const string MEMBER_DESCRIPTION				=		"Description";
		private Guid				m_ID;
		private string			m_Name						= string.Empty;
		/// <summary>
		/// Null stands for a DBNull Description column, both when read and when written back.
		/// </summary>
		private string			m_Description				=		null;
		/// <summary>
		/// These five stay null until their property is first read, and stay null while the ID is
		/// Guid.Empty.
		/// </summary>
		private SsoRolePermissions	m_SsoRolePermissions		=		null;
		private SsoManualGroupRoles	m_SsoManualGroupRoles		=		null;
		private SsoCustomGroupRoles	m_SsoCustomGroupRoles		=		null;
		private SsoManualUserRoles	m_SsoManualUserRoles		=		null;
		private SsoCustomUserRoles	m_SsoCustomUserRoles		=		null;
		
		
		protected internal SsoRole(DataCollectionBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public override System.Guid Identification()
		{
			return	m_ID;
		}
		
		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}
		
		internal override string IdentificationColumn()
		{
			return	MEMBER_ID;
		}
		
		internal override bool IsSsoMember()
		{
			return true;
		}
		
		internal override bool MultipleParentType()
		{
			return true;
		}

		[System.Runtime.InteropServices.DispId(50000)]
		[System.ComponentModel.Description("read-only ID of the data object")	]
		public string ID
		{
			get
			{
				// Uses Guid.ToString's default lower-case form, unlike the upper-cased form in the
				// child where clauses.
				return	m_ID.ToString();
			}
		}
		
		[System.Runtime.InteropServices.DispId(50001)]
		[System.ComponentModel.Description("Returns the parent object.")	]
		public SsoRoles Parent 
		{
			get
			{
				OnAccess();
				// The base constructor takes any DataCollectionBase, so this cast throws
				// InvalidCastException when the owner is not an SsoRoles.
				return (SsoRoles)m_Parent;
			}
		}
		
		[System.Runtime.InteropServices.DispId(50002)]
		[System.ComponentModel.Description("return the SsoRoleHistories collection")	]
		public SsoRoleHistories History
		{
			get
			{
				try
				{
					SsoRoleHistories sub;
					// Nothing is cached: every read builds and initialises a new history
					// collection.
					sub = new SsoRoleHistories(this.Root);
					sub.Init(this);
					return sub;
				} 
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}
		
		[System.ComponentModel.Description("Name of the SSO role")	]
		[System.Runtime.InteropServices.DispId(110)]
		public string Name
		{
			get
			{
				OnAccess();
				return	m_Name;
			}
			set
			{
				// The value is stored and SetChanged called only when CanChange(true) returns
				// true; otherwise the assignment has no effect here.
				if ( CanChange(true) )
				{
					m_Name = value;
					SetChanged();
				}
			}
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public override string IdentificationName()
		{
			OnAccess();

			return	m_Name;
		}
		
		internal override void RefreshMember(DataRow dr)
		{
			// The ID column goes through ToString before conversion, so the column may hold either
			// a Guid or its text.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			
			// Name is cast directly, so a DBNull Name throws InvalidCastException; only
			// Description is mapped from DBNull to null.
			m_Name = (string)dr[MEMBER_NAME];
			
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Lazy properties are loaded first so the values written below are complete.
			if (!LazyLoaded())
				LoadLazyProperties(true);

			// Each value is placed at its column's position in dt. A column missing from dt gives
			// IndexOf -1, and writing at -1 throws IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public override string ObjectType()
		{
			return	OBJECT_TYPE;
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public static string ObjectName()
		{
			return	OBJECT_TYPE;
		}
		
		protected override void RefreshCollections()
		{
			// An object without an identity has no stored children to reload, so nothing is
			// refreshed.
			if ( ID == Guid.Empty.ToString() )
				return;

			// Only collections already created are refreshed; unread ones load fresh on first
			// access anyway.
			if (m_SsoRolePermissions != null)
			{
				m_SsoRolePermissions.ForceRefresh();
			}

			if (m_SsoManualGroupRoles != null)
			{
				m_SsoManualGroupRoles.ForceRefresh();
			}

			if (m_SsoCustomGroupRoles != null)
			{
				m_SsoCustomGroupRoles.ForceRefresh();
			}

			if (m_SsoManualUserRoles != null)
			{
				m_SsoManualUserRoles.ForceRefresh();
			}

			if (m_SsoCustomUserRoles != null)
			{
				m_SsoCustomUserRoles.ForceRefresh();
			}

		}
		
		protected override void	LoadLazy (DataRow dr, bool refresh)
		{
			if (IsValid)
			{
			}
		}

		protected override bool MakeNameUnique()
		{
			return	false;
		}
		
		/// <summary>
		/// Returns true without doing anything for an invalid object. Otherwise the role saves
		/// itself first, and only when it is checked out or new. Then, only when recursive, it
		/// updates the existing child collections in this order: permissions, custom groups, custom
		/// users, manual groups, manual users. It stops and returns false at the first failure, so
		/// later collections are left unsaved.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if  (IsCheckedout || IsNew)
				{
					if (!Update(throwException)) return false;
				}
					
				if ( recursive == true )
				{
					if (this.m_SsoRolePermissions != null)
					{
						if (!this.m_SsoRolePermissions.UpdateChilds(recursive, throwException)) return false;
					}
				}
	
				if ( recursive == true )
				{
					if (this.m_SsoCustomGroupRoles != null)
					{
						if (!this.m_SsoCustomGroupRoles.UpdateChilds(recursive, throwException)) return false;
					}
				}
	
				if ( recursive == true )
				{
					if (this.m_SsoCustomUserRoles != null)
					{
						if (!this.m_SsoCustomUserRoles.UpdateChilds(recursive, throwException)) return false;
					}
				}
	
				if ( recursive == true )
				{
					if (this.m_SsoManualGroupRoles != null)
					{
						if (!this.m_SsoManualGroupRoles.UpdateChilds(recursive, throwException)) return false;
					}
				}
	
				if ( recursive == true )
				{
					if (this.m_SsoManualUserRoles != null)
					{
						if (!this.m_SsoManualUserRoles.UpdateChilds(recursive, throwException)) return false;
					}
				}
				
			}
			return true;
		}
		
		[System.ComponentModel.Description("Returns the main SsoRolePermissions collection.")	]
		[System.Runtime.InteropServices.DispId(114400)]
		public SsoRolePermissions SsoRolePermissions
		{
			get
			{
				try
				{
					if (m_SsoRolePermissions == null)
					{
						if (Identification() != Guid.Empty)
						{
							m_SsoRolePermissions = this.Root.Factory.CreateSsoRolePermissions(this, IsReadOnly);

							// For a role whose ID is a1b2… the clause gets IDRole='A1B2…' appended
							// to WC_PREFIX.
							string whereClause = (string.Concat(WC_PREFIX , "IDRole='" , this.Identification().ToString().ToUpper() , "'" ));
							m_SsoRolePermissions.Init(whereClause);
						}
					}
					return	m_SsoRolePermissions;
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}

		[System.Runtime.InteropServices.DispId(114304)]
		[System.ComponentModel.Description("Returns the main SsoManualGroupRoles collection.")	]
		public SsoManualGroupRoles SsoManualGroupRoles
		{
			get
			{
				try
				{
					if (m_SsoManualGroupRoles == null)
					{
						if (Identification() != Guid.Empty)
						{
							m_SsoManualGroupRoles = this.Root.Factory.CreateSsoManualGroupRoles(this, IsReadOnly);

							// All four role-assignment collections filter on the same IDRole. They
							// differ only in which table IDCombAuthObj must appear in; this one
							// uses oManualGroup.
							string whereClause = (string.Concat(WC_PREFIX , "IDRole='" , this.Identification().ToString().ToUpper() , "'" )) + " and (IDCombAuthObj in (select IDManualGroup from oManualGroup))";
							m_SsoManualGroupRoles.Init(whereClause);
						}
					}
					return	m_SsoManualGroupRoles;
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}

		[System.Runtime.InteropServices.DispId(114302)]
		[System.ComponentModel.Description("Returns the main SsoCustomGroupRoles collection.")	]
		public SsoCustomGroupRoles SsoCustomGroupRoles
		{
			get
			{
				try
				{
					if (m_SsoCustomGroupRoles == null)
					{
						if (Identification() != Guid.Empty)
						{
							m_SsoCustomGroupRoles = this.Root.Factory.CreateSsoCustomGroupRoles(this, IsReadOnly);

							// Keeps only assignments whose IDCombAuthObj is listed in oNTGroup.
							string whereClause = (string.Concat(WC_PREFIX , "IDRole='" , this.Identification().ToString().ToUpper() , "'" )) + " and (IDCombAuthObj in (select IDNTGroup from oNTGroup))";
							m_SsoCustomGroupRoles.Init(whereClause);
						}
					}
					return	m_SsoCustomGroupRoles;
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}

		[System.Runtime.InteropServices.DispId(114303)]
		[System.ComponentModel.Description("Returns the main SsoManualUserRoles collection.")	]
		public SsoManualUserRoles SsoManualUserRoles
		{
			get
			{
				try
				{
					if (m_SsoManualUserRoles == null)
					{
						if (Identification() != Guid.Empty)
						{
							m_SsoManualUserRoles = this.Root.Factory.CreateSsoManualUserRoles(this, IsReadOnly);

							// Keeps only assignments whose IDCombAuthObj is listed in oManualUser.
							string whereClause = (string.Concat(WC_PREFIX , "IDRole='" , this.Identification().ToString().ToUpper() , "'" )) + " and (IDCombAuthObj in (select IDManualUser from oManualUser))";
							m_SsoManualUserRoles.Init(whereClause);
						}
					}
					return	m_SsoManualUserRoles;
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}

		[System.ComponentModel.Description("Returns the main SsoCustomUserRoles collection.")	]
		[System.Runtime.InteropServices.DispId(114301)]
		public SsoCustomUserRoles SsoCustomUserRoles
		{
			get
			{
				try
				{
					if (m_SsoCustomUserRoles == null)
					{
						if (Identification() != Guid.Empty)
						{
							m_SsoCustomUserRoles = this.Root.Factory.CreateSsoCustomUserRoles(this, IsReadOnly);

							// Keeps only assignments whose IDCombAuthObj is listed in oNTUser.
							string whereClause = (string.Concat(WC_PREFIX , "IDRole='" , this.Identification().ToString().ToUpper() , "'" )) + " and (IDCombAuthObj in (select IDNTUser from oNTUser))";
							m_SsoCustomUserRoles.Init(whereClause);
						}
					}
					return	m_SsoCustomUserRoles;
				}
				catch (Exception e)
				{
					throw new COMTreeException(e);
				}
			}
		}
		[System.ComponentModel.Description("Description of the SSO role")	]
		[System.Runtime.InteropServices.DispId(120)]
		public string Description
		{
			get
			{
				OnAccess();
				return	m_Description;
			}
			set
			{
				if ( CanChange(true) )
				{
					m_Description = value;
					SetChanged();
				}
			}
		}
		
		protected internal override void Clear()
		{
			// The child collections are set to null so the next property read builds them again
			// with a fresh where clause.
			base.Clear();
			m_Name			= string.Empty;
			m_Description	=		null;
			
			m_SsoRolePermissions		=		null;
			m_SsoManualGroupRoles		=		null;
			m_SsoCustomGroupRoles		=		null;
			m_SsoManualUserRoles		=		null;
			m_SsoCustomUserRoles		=		null;
		}
	}
}
