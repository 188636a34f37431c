/*
 * Maps one row that links a reporting folder, a role and a permission by their three ID columns to
 * a tree data object. RefreshMember reads the row into Guid fields, and UpdateMember writes them
 * back by column name. The three object properties resolve their ID, first through the root's
 * cache and then through a collection query filtered on that ID. Their setters store only the
 * target's identifier and mark the object changed. The object has no child collections and no lazy
 * members, so saving reaches only this row.
 */
#pragma warning disable 1591

using System;
using System.Collections.Specialized;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;
using AlnoLix.ServerAPI.Database.Basic;
using AlnoLix.ServerAPI.Database.Query;
using AlnoLix.ServerAPI.PropertyModel;
using AlnoLix.Tools.ErrorManagement;
using AlnoLix.ServerAPI.ConnectionState;
using AlnoLix.ServerAPI.Cache;



namespace AlnoLix.Tree
{
	public class ReportingBookFolderRolePermission: DataObjectBase
	{
		//DataObject members
		internal const string CLASSNAME = "ReportingBookFolderRolePermission";
		/// <summary>
		/// ObjectType and ObjectName return this value rather than CLASSNAME, so anything keyed on
		/// the object type treats this object as "ReportingObjectRolePermission".
		/// </summary>
		internal const string OBJECT_TYPE = "ReportingObjectRolePermission";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDFOLDERREPORT = "IDFolderReport";
		internal const string MEMBER_IDMODELROLE = "IDModelRole";
		internal const string MEMBER_IDPERMISSION = "IDPermission";

		/// <summary>
		/// These static accessors expose the database column names, so callers can build filters
		/// without hard-coding strings.
		/// </summary>
		public static string Property_ID{ get { return MEMBER_ID; } }
		public static string Property_IDFolderReport{ get { return MEMBER_IDFOLDERREPORT; } }
		public static string Property_IDModelRole{ get { return MEMBER_IDMODELROLE; } }
		public static string Property_IDPermission{ get { return MEMBER_IDPERMISSION; } }

		private System.Guid m_ID;
		private System.Guid m_IDFolderReport;
		private System.Guid m_IDModelRole;
		private System.Guid m_IDPermission;

		/// <summary>
		/// A fresh collection is returned on each call, so a caller that changes it does not affect
		/// later calls.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new StringCollection(){
				MEMBER_ID,
				MEMBER_IDFOLDERREPORT,
				MEMBER_IDMODELROLE,
				MEMBER_IDPERMISSION
			};
		}

		/// <summary>
		/// Only the collection classes and the factory can construct this object, because the
		/// constructor is protected internal.
		/// </summary>
		protected internal ReportingBookFolderRolePermission( DataCollectionBase Parent, bool ReadOnly ) : 
				base( Parent, ReadOnly )
		{
		}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification( System.Guid ID )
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
		/// No name column exists, so the identification name is always empty, and MakeNameUnique
		/// has nothing to adjust.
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
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// The base is cleared first. The three foreign IDs are then reset, but m_ID is left as it
		/// is, so a cleared object keeps its identity.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDFolderReport = System.Guid.Empty;
			m_IDModelRole = System.Guid.Empty;
			m_IDPermission = System.Guid.Empty;
			
		}
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		/// <summary>
		/// Each column goes through its string form before conversion, so the row must hold all
		/// four columns.
		/// </summary>
		internal override void RefreshMember( DataRow dr )
		{
			m_ID = DWConvertion.ToGuid( dr[MEMBER_ID].ToString() );
			m_IDFolderReport = DWConvertion.ToGuid( dr[MEMBER_IDFOLDERREPORT].ToString() );
			m_IDModelRole = DWConvertion.ToGuid( dr[MEMBER_IDMODELROLE].ToString() );
			m_IDPermission = DWConvertion.ToGuid( dr[MEMBER_IDPERMISSION].ToString() );
		}
		/// <summary>
		/// Values are placed at the index of the column with the same name, so the array has to be
		/// laid out to match dt; the order of columns in dt does not matter.
		/// </summary>
		protected override void UpdateMember( DataTable dt, ref object [] arr )
		{
			arr[dt.Columns.IndexOf( MEMBER_ID )] = m_ID;
			arr[dt.Columns.IndexOf( MEMBER_IDFOLDERREPORT )] = m_IDFolderReport;
			arr[dt.Columns.IndexOf( MEMBER_IDMODELROLE )] = m_IDModelRole;
			arr[dt.Columns.IndexOf( MEMBER_IDPERMISSION )] = m_IDPermission;
		}
		protected override void UpdateMemberFinished()
		{
			
		}
		protected override void LoadLazy( DataRow dr, bool refresh )
		{
			if( IsValid == false )
			{
				
			}
		}
		protected override void FreeUnchangedLazyProperties( bool recursive )
		{
			
		}
		/// <summary>
		/// There are no child collections, so recursive is never used. The object writes itself
		/// only when it is valid and either checked out or new. False comes back only when that
		/// Update fails, and an invalid or unchanged object reports true.
		/// </summary>
		internal override bool UpdateWithChildCollections( bool recursive, bool throwException )
		{
			if( IsValid )
			{
				if( IsCheckedout || IsNew )
				{
					if( Update( throwException ) == false )
					{
						return false;
					}
				}
			}
			return true;
		}
		public System.Guid ID 
		{ 
			get
			{
				return m_ID; 
			}
		}
		/// <summary>
		/// OnAccess runs before the cast, so the parent link is brought current first.
		/// </summary>
		public ReportingBookFolderRolePermissions Parent 
		{ 
			get
			{
				OnAccess();
				return (ReportingBookFolderRolePermissions)m_Parent; 
			}
		}
		/// <summary> 
		/// Retrieve a collection with all history for ReportingBookFolderRolePermission 
		/// </summary> 
		public ReportingBookFolderRolePermissionHistories History
		{
			// Each access builds a new history collection through the root's factory rather than
			// caching one.
			get
			{
				return this.Root().Factory.CreateReportingBookFolderRolePermissionHistories( this.Root(), this );
			}
		}
		public  System.Guid ReportingBookFolderID
		{
			get
			{
				return m_IDFolderReport;
			}
			internal set
			{
				m_IDFolderReport = value;
			}
		}
		/// <summary>
		/// Resolution order is the cache, then a query; the cache hit is used only if it really is
		/// a folder. For example, with m_IDFolderReport set to 6f1c... and no cached folder, the
		/// code builds a parentless collection filtered on ID='6F1C...' and indexes it by that
		/// Guid. An empty ID throws instead of returning null.
		/// </summary>
		public ReportingBookFolder ReportingBookFolder
		{
			get
			{
				if( m_IDFolderReport != System.Guid.Empty )
				{
					ITreeBase baseObject = this.Root().Cache.GetObject( m_IDFolderReport );
					if( baseObject is ReportingBookFolder ) return (ReportingBookFolder)baseObject;
					
					
					ReportingBookFolders coll = this.Root().Factory.CreateReportingBookFolders( null, IsReadOnly );
					// The Guid is upper-cased before it goes into the where clause, so the filter
					// text is always in the same case.
					coll.Init( WC_PREFIX + "ID='" + m_IDFolderReport.ToString().ToUpper() + "'" ); 
					return coll[m_IDFolderReport];
	
				}
				throw new EmptyMemberPropertyException( ObjectType(), Identification(), "ReportingBookFolder" );
			}
			set
			{
				// When the root allows it, OnAccess reloads this object before the change, so the
				// new value is applied on top of current data.
				if( Root().AllowSetterToRefreshMember )
				{
					OnAccess();
				}

				// If CanChange refuses, the setter returns silently and nothing is stored or
				// marked changed.
				if( CanChange( true ) )
				{
					if( value != null )
					{
						// Only objects under the same root can be linked, because only the
						// identifier is kept and it is resolved through this root's cache and
						// factory.
						if( this.Root() == value.Root() )
						{
							m_IDFolderReport = value.Identification(); 
						}
						else
						{
							throw new InconsistentMemberPropertyException( InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID );
						}
					}
					else
					{
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException( "ReportingBookFolder" );
					}
					// SetChanged comes after the ID is stored, so the change is recorded only once
					// a valid value has been accepted.
					SetChanged();
				}
				
			}
		}
		/// <summary>
		/// The internal setters on the ID properties assign directly, with no CanChange check, root
		/// comparison or SetChanged; they are meant for code that fills in links without recording
		/// an edit.
		/// </summary>
		public System.Guid ReportingRoleID
		{
			get
			{
				return m_IDModelRole;
			}
			internal set
			{
				m_IDModelRole = value;
			}
		}
		/// <summary>
		/// Resolves and assigns the role the same way as ReportingBookFolder, with the same
		/// cache-first lookup, empty-ID exception and setter checks.
		/// </summary>
		public ReportingRole ReportingRole
		{
			get
			{
				if( m_IDModelRole != System.Guid.Empty )
				{
					ITreeBase baseObject = this.Root().Cache.GetObject( m_IDModelRole );
					if( baseObject is ReportingRole ) return (ReportingRole)baseObject;
					
					
					ReportingRoles coll = this.Root().Factory.CreateReportingRoles( null, IsReadOnly );
					coll.Init( WC_PREFIX + "ID='" + m_IDModelRole.ToString().ToUpper() + "'" ); 
					return coll[m_IDModelRole];
	
				}
				throw new EmptyMemberPropertyException( ObjectType(), Identification(), "ReportingRole" );
			}
			set
			{
				if( Root().AllowSetterToRefreshMember )
				{
					OnAccess();
				}

				if( CanChange( true ) )
				{
					if( value != null )
					{
						if( this.Root() == value.Root() )
						{
							m_IDModelRole = value.Identification(); 
						}
						else
						{
							throw new InconsistentMemberPropertyException( InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID );
						}
					}
					else
					{
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException( "ReportingRole" );
					}
					SetChanged();
				}
				
			}
		}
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
		/// <summary>
		/// Resolves and assigns the permission the same way, and also throws when the ID is
		/// Guid.Empty.
		/// </summary>
		public Permission Permission
		{
			get
			{
				if( m_IDPermission != System.Guid.Empty )
				{
					ITreeBase baseObject = this.Root().Cache.GetObject( m_IDPermission );
					if( baseObject is Permission ) return (Permission)baseObject;
					
					
					Permissions coll = this.Root().Factory.CreatePermissions( null, IsReadOnly );
					coll.Init( WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper() + "'" ); 
					return coll[m_IDPermission];
	
				}
				throw new EmptyMemberPropertyException( ObjectType(), Identification(), "Permission" );
			}
			set
			{
				if( Root().AllowSetterToRefreshMember )
				{
					OnAccess();
				}

				if( CanChange( true ) )
				{
					if( value != null )
					{
						if( this.Root() == value.Root() )
						{
							m_IDPermission = value.Identification(); 
						}
						else
						{
							throw new InconsistentMemberPropertyException( InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID );
						}
					}
					else
					{
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException( "Permission" );
					}
					SetChanged();
				}
				
			}
		}
	#region custom code
	#endregion
	} // End DataObject ReportingBookFolderRolePermission

} // End namespace AlnoLix.Tree
