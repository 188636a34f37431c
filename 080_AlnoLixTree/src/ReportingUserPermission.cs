/*
 * Represents one permission granted on a reporting object: a row holding its own ID plus the IDs
 * of a permission, an authorization object and a reporting entry, the last stored in the
 * IDProjectOrModel column. RefreshMember copies a row into these Guid fields, and UpdateMember
 * copies them back into a column-ordered array; both are keyed by the names DataMembers lists.
 * Each reference has a raw ID property with an internal setter and an object property. The object
 * property resolves the ID through the root's cache or a filtered collection load, and its setter
 * stores the other object's ID after checks. Changes made through the public setters are marked
 * with SetChanged and written by UpdateWithChildCollections.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using System.ComponentModel;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

using AlnoLix.Tools.Log;
using AlnoLix.Resource;
using AlnoLix.ServerAPI;

using AlnoLix.ServerLibrary;


namespace AlnoLix.Tree
{
	public class ReportingUserPermission : AlnoLix.Tree.DataObjectBase
	{


		internal const string CLASSNAME = "ReportingUserPermission";
		
		internal const string OBJECT_TYPE = "ProjectOrModelUserPermission";
		internal const bool OBJECTGROUP_SSO =  false ;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPERMISSION = "IDPermission";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		/// <summary>
		/// The reporting reference lives under this column name, which the Reporting and
		/// ReportingID properties read and write.
		/// </summary>
		internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";


		
		private System.Guid m_ID;
		private System.Guid m_IDPermission = System.Guid.Empty;
        private System.Guid m_IDAuthorizationObject = System.Guid.Empty;
        private System.Guid m_IDProjectOrModel = System.Guid.Empty;



		static public string Property_ID{
            get {
                return MEMBER_ID;
            }
        }
		static public string Property_IDPermission{
            get {
                return MEMBER_IDPERMISSION;
            }
        }
		static public string Property_IDAuthorizationObject{
            get {
                return MEMBER_IDAUTHORIZATIONOBJECT;
            }
        }
		static public string Property_IDProjectOrModel{
            get {
                return MEMBER_IDPROJECTORMODEL;
            }
        }


		internal override StringCollection DataMembers() 
		{
			// These names must match the columns used in RefreshMember and UpdateMember, or reads
			// and writes go to the wrong place.
			return new StringCollection() {MEMBER_ID, MEMBER_IDPERMISSION, MEMBER_IDAUTHORIZATIONOBJECT, MEMBER_IDPROJECTORMODEL};

		}


		#region Constructor/Destructor/Lock

		protected internal ReportingUserPermission(DataCollectionBase Parent, bool ReadOnly) 
			: base(Parent, ReadOnly) 
		{
		}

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
			return ReportingUserPermission.MEMBER_ID;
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
			return String.Empty;
		}

		public override string ObjectType() 
		{
			return ReportingUserPermission.OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return ReportingUserPermission.OBJECT_TYPE;
		}




		#endregion	// Constructor/Destructor/Lock


		protected override void RefreshCollections() {
			
			
		}



		protected override bool MakeNameUnique() 
		{
			return false;
		}

		/// <summary>
		/// Resets the three reference IDs but not m_ID, so the object keeps its identity after
		/// clearing.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
		
			m_IDPermission = System.Guid.Empty;
			m_IDAuthorizationObject = System.Guid.Empty;
			m_IDProjectOrModel = System.Guid.Empty;
		}





		#region LazyProperties
		
		//LazyProperties
	
		internal override bool SupportLazyLoading() {
			return false;
		}
		
		#endregion LazyProperties




		#region Datenbankzugriff

		
		internal override void RefreshMember(DataRow dr) 
		{
			
			// Every column is read through its string form and converted by DWConvertion.ToGuid. A
			// missing column name makes the row indexer throw.
			m_ID = DWConvertion.ToGuid(dr[ReportingUserPermission.MEMBER_ID].ToString());
			m_IDPermission = DWConvertion.ToGuid(dr[ReportingUserPermission.MEMBER_IDPERMISSION].ToString());
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr[ReportingUserPermission.MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			m_IDProjectOrModel = DWConvertion.ToGuid(dr[ReportingUserPermission.MEMBER_IDPROJECTORMODEL].ToString());
		}
		/// <summary>
		/// Each field is placed at its column's index in dt, so dt must contain all four columns.
		/// IndexOf returns -1 for an absent name, and the write would then throw.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			
		    arr[dt.Columns.IndexOf(ReportingUserPermission.MEMBER_ID)] = m_ID; 
		    arr[dt.Columns.IndexOf(ReportingUserPermission.MEMBER_IDPERMISSION)] = m_IDPermission; 
		    arr[dt.Columns.IndexOf(ReportingUserPermission.MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject; 
		    arr[dt.Columns.IndexOf(ReportingUserPermission.MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel; 
		}


		protected override void UpdateMemberFinished()
		{

		}



		protected override void LoadLazy(DataRow dr,bool refresh ) {

			

			if(IsValid){
				



				






			}						

		}

		protected override void FreeUnchangedLazyProperties(bool recursive) {
				
			


		}


		
		/// <summary>
		/// Writes only a valid object that is checked out or new, and returns false only when
		/// Update fails. An invalid or unchanged object returns true with no write, and recursive
		/// has no effect because there are no child collections.
		/// </summary>
		internal override bool UpdateWithChildCollections(
			bool recursive,
			bool throwException)
		{
			if (IsValid) {
				if (IsCheckedout || IsNew) {
					if (!Update(throwException)) {
						return false;
					}
				}
			}

			return true;
		}

		

		#endregion




		#region Properties

		
		
		public System.Guid ID
        {
            get
            {
            	return m_ID;
			}
		}

		

		


		/// <summary>
		/// The cast throws if the stored parent is not a ReportingUserPermissions collection.
		/// </summary>
		new public ReportingUserPermissions Parent {
			get {
				OnAccess();
    			return (ReportingUserPermissions)m_Parent;
			}
		}

		/// <summary>
		/// A new history collection is built through the factory on every access, with this object
		/// as its parent.
		/// </summary>
		public ReportingUserPermissionHistories History {
			get {
				return this.Root().Factory.CreateReportingUserPermissionHistories(this.Root(), this);
			}
		}

	


		
		public System.Guid PermissionID{
			get{
				
				
				return m_IDPermission;
				
				
			}
			// Assigns directly, skipping the CanChange check and SetChanged that the Permission
			// setter applies.
			internal set{
				m_IDPermission = value;

				
			}
		}
		public Permission Permission{
			get{
				
				// This getter does not call OnAccess. An empty ID throws
				// EmptyMemberPropertyException rather than returning null.
				if(m_IDPermission!=System.Guid.Empty){
					ITreeBase theObj = this.Root().Cache.GetObject(m_IDPermission);
					if(theObj is Permission)
						return ( theObj as Permission);

					// On a cache miss, a parentless Permissions collection with this object's
					// read-only flag is loaded, filtered on the upper-case ID, and then indexed by
					// the Guid.
					Permissions permissions = this.Root().Factory.CreatePermissions(null, IsReadOnly);
					permissions.Init(DataObjectBase.WC_PREFIX + "ID='"+ m_IDPermission.ToString().ToUpper() +"'");
					return permissions[m_IDPermission];
				}
				else{
                    throw new EmptyMemberPropertyException(ObjectType(),Identification(),"Permission");
                }
			}set{
				
				// OnAccess runs first only when the root allows setters to refresh the member.
				// When CanChange(true) refuses, the call does nothing and throws nothing.
				if(this.Root().AllowSetterToRefreshMember){
					OnAccess();
				}
				
				if(CanChange(true)){


					// Null is rejected, and an object from another root is rejected with both
					// roots' CosID values. Both checks run only after CanChange has allowed the
					// change.
					if (value != null) {
						if(this.Root() == value.Root()){
							m_IDPermission = value.Identification();
						}
						else{
							throw new InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID, value.Root().CosID);
						}
					}
					else{
						throw new DWCoreEmptyArgumentException("Permission");
					}


					
					SetChanged();
				}
				
				
			}


		}

		
		public System.Guid AuthorizationObjectID{
			get{
				
				
				return m_IDAuthorizationObject;
				
				
			}
			internal set{
				m_IDAuthorizationObject = value;

				
			}
		}
		public AuthorizationObject AuthorizationObject{
			get{
				
				// Resolves in the same order as Permission: cache first, then a filtered
				// AuthorizationObjects load. An empty ID throws.
				if(m_IDAuthorizationObject!=System.Guid.Empty){
					ITreeBase theObj = this.Root().Cache.GetObject(m_IDAuthorizationObject);
					if(theObj is AuthorizationObject)
						return ( theObj as AuthorizationObject);

					AuthorizationObjects authorizationObjects = this.Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
					authorizationObjects.Init(DataObjectBase.WC_PREFIX + "ID='"+ m_IDAuthorizationObject.ToString().ToUpper() +"'");
					return authorizationObjects[m_IDAuthorizationObject];
				}
				else{
                    throw new EmptyMemberPropertyException(ObjectType(),Identification(),"AuthorizationObject");
                }
			}set{
				
				if(this.Root().AllowSetterToRefreshMember){
					OnAccess();
				}
				
				if(CanChange(true)){


					// Same checks as the Permission setter. Only an object from the same root is
					// accepted, and SetChanged follows a successful assignment.
					if (value != null) {
						if(this.Root() == value.Root()){
							m_IDAuthorizationObject = value.Identification();
						}
						else{
							throw new InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID, value.Root().CosID);
						}
					}
					else{
						throw new DWCoreEmptyArgumentException("AuthorizationObject");
					}


					
					SetChanged();
				}
				
				
			}


		}

		
		/// <summary>
		/// Exposes the IDProjectOrModel column under a Reporting name. The internal setter bypasses
		/// CanChange and SetChanged.
		/// </summary>
		public System.Guid ReportingID{
			get{
				
				
				return m_IDProjectOrModel;
				
				
			}
			internal set{
				m_IDProjectOrModel = value;

				
			}
		}
		public Reporting Reporting{
			get{
				
				// Cache first, then a Reportings collection filtered on the upper-case ID. An
				// empty ID throws EmptyMemberPropertyException.
				if(m_IDProjectOrModel!=System.Guid.Empty){
					ITreeBase theObj = this.Root().Cache.GetObject(m_IDProjectOrModel);
					if(theObj is Reporting)
						return ( theObj as Reporting);

					Reportings reportings = this.Root().Factory.CreateReportings(null, IsReadOnly);
					reportings.Init(DataObjectBase.WC_PREFIX + "ID='"+ m_IDProjectOrModel.ToString().ToUpper() +"'");
					return reportings[m_IDProjectOrModel];
				}
				else{
                    throw new EmptyMemberPropertyException(ObjectType(),Identification(),"Reporting");
                }
			}set{
				
				if(this.Root().AllowSetterToRefreshMember){
					OnAccess();
				}
				
				if(CanChange(true)){


					// A null value or a Reporting from another root is rejected inside the
					// CanChange branch; otherwise its ID is stored and the object is marked
					// changed.
					if (value != null) {
						if(this.Root() == value.Root()){
							m_IDProjectOrModel = value.Identification();
						}
						else{
							throw new InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID, value.Root().CosID);
						}
					}
					else{
						throw new DWCoreEmptyArgumentException("Reporting");
					}


					
					SetChanged();
				}
				
				
			}


		}




		#endregion





	}

}
