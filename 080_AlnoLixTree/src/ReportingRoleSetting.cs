/*
 * Represents one stored setting value attached to a role: a row with its own ID, a role ID, a
 * setting ID and a nullable string value. RefreshMember copies a data row into the fields, and
 * UpdateMember copies them back into an array ordered like a DataTable's columns, so both depend
 * on the column names listed in DataMembers. Public setters share one pattern: optionally call
 * OnAccess, change the field only when CanChange(true) allows it, then mark the object changed.
 * Role and Setting turn the stored IDs into objects, first from the root's cache and then by
 * loading a filtered collection.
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
	public class ReportingRoleSetting : AlnoLix.Tree.DataObjectBase
	{


		internal const string CLASSNAME = "ReportingRoleSetting";
		
		internal const string OBJECT_TYPE = "ProjectOrModelRoleSetting";
		internal const bool OBJECTGROUP_SSO =  false ;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDSETTING = "IDSetting";
		internal const string MEMBER_VALUE = "Value";


		
		private System.Guid m_ID;
		private System.Guid m_IDRole = System.Guid.Empty;
        private System.Guid m_IDSetting = System.Guid.Empty;
        private System.String m_Value;



		static public string Property_ID{
            get {
                return MEMBER_ID;
            }
        }
		static public string Property_IDRole{
            get {
                return MEMBER_IDROLE;
            }
        }
		static public string Property_IDSetting{
            get {
                return MEMBER_IDSETTING;
            }
        }
		static public string Property_Value{
            get {
                return MEMBER_VALUE;
            }
        }


		internal override StringCollection DataMembers() 
		{
			// Lists the columns this object reads and writes. They must match the names used in
			// RefreshMember and UpdateMember.
			return new StringCollection() {MEMBER_ID, MEMBER_IDROLE, MEMBER_IDSETTING, MEMBER_VALUE};

		}


		#region Constructor/Destructor/Lock

		protected internal ReportingRoleSetting(DataCollectionBase Parent, bool ReadOnly) 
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
			return ReportingRoleSetting.MEMBER_ID;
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
			return ReportingRoleSetting.OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return ReportingRoleSetting.OBJECT_TYPE;
		}




		#endregion	// Constructor/Destructor/Lock


		protected override void RefreshCollections() {
			
			
		}



		protected override bool MakeNameUnique() 
		{
			return false;
		}

		/// <summary>
		/// Resets the reference IDs and the value but not m_ID, so the object keeps its identity
		/// after clearing.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
		
			m_IDRole = System.Guid.Empty;
			m_IDSetting = System.Guid.Empty;
			m_Value = null;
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
			
			m_ID = DWConvertion.ToGuid(dr[ReportingRoleSetting.MEMBER_ID].ToString());
			m_IDRole = DWConvertion.ToGuid(dr[ReportingRoleSetting.MEMBER_IDROLE].ToString());
			m_IDSetting = DWConvertion.ToGuid(dr[ReportingRoleSetting.MEMBER_IDSETTING].ToString());
			// A database null becomes a null string. The three ID columns go through the string
			// form of the cell into DWConvertion.ToGuid.
			if(!(dr[ReportingRoleSetting.MEMBER_VALUE] is System.DBNull)){
				m_Value = (string)dr[ReportingRoleSetting.MEMBER_VALUE];
			}else{
				m_Value = null;
			}
		}
		/// <summary>
		/// Each field is written at the index of its column in dt, so dt must carry all four
		/// columns. DataColumnCollection.IndexOf returns -1 for a missing name, and the array write
		/// would then throw.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			
		    arr[dt.Columns.IndexOf(ReportingRoleSetting.MEMBER_ID)] = m_ID; 
		    arr[dt.Columns.IndexOf(ReportingRoleSetting.MEMBER_IDROLE)] = m_IDRole; 
		    arr[dt.Columns.IndexOf(ReportingRoleSetting.MEMBER_IDSETTING)] = m_IDSetting; 
		    arr[dt.Columns.IndexOf(ReportingRoleSetting.MEMBER_VALUE)] = m_Value; 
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
		/// Writes this object only when it is valid and either checked out or new. It has no child
		/// collections, so recursive is not used. It returns false only when Update fails; an
		/// invalid or unchanged object returns true without writing.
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
		/// The cast throws if the stored parent is not a ReportingRoleSettings collection.
		/// </summary>
		new public ReportingRoleSettings Parent {
			get {
				OnAccess();
    			return (ReportingRoleSettings)m_Parent;
			}
		}

		/// <summary>
		/// Builds a new history collection through the factory on every access.
		/// </summary>
		public ReportingRoleSettingHistories History {
			get {
				return this.Root().Factory.CreateReportingRoleSettingHistories(this.Root(), this);
			}
		}

	


		
		public System.Guid IDRole{
			get {
				OnAccess();
				return m_IDRole;
			}
			set {
				// OnAccess runs first only when the root allows setters to refresh the member. If
				// CanChange(true) refuses, the new value is dropped without an error.
				if(this.Root().AllowSetterToRefreshMember){
					OnAccess();
				}
				
				if(CanChange(true)){
					m_IDRole = value;
					
					SetChanged();
				}
			}
		}

		public ReportingRole Role{
			get{
				
				// An empty role ID yields null here, whereas the Setting getter throws in the same
				// case.
				if(m_IDRole!=System.Guid.Empty){
					ITreeBase theObj = this.Root().Cache.GetObject(m_IDRole);
					if(theObj is ReportingRole)
						return ( theObj as ReportingRole);

					// On a cache miss, a parentless collection with this object's read-only flag
					// is loaded with a filter on the upper-case ID and then indexed by the Guid.
					// Whether a missing role gives null or an exception depends on that indexer.
					ReportingRoles roles = this.Root().Factory.CreateReportingRoles(null, IsReadOnly);
					roles.Init(DataObjectBase.WC_PREFIX + "ID='"+ m_IDRole.ToString().ToUpper() +"'");
					return roles[m_IDRole];
				}
				else
					return null;
			}
		}
		

		
		public System.Guid SettingID{
			get{
				
				
				return m_IDSetting;
				
				
			}
			// Assigns directly, without the CanChange check or the SetChanged call that the public
			// setters use.
			internal set{
				m_IDSetting = value;

				
			}
		}
		public Setting Setting{
			get{
				OnAccess();

				
				// An empty setting ID throws EmptyMemberPropertyException instead of returning
				// null.
				if(m_IDSetting!=System.Guid.Empty){
					ITreeBase theObj = this.Root().Cache.GetObject(m_IDSetting);
					if(theObj is Setting)
						return ( theObj as Setting);

					Settings settings = this.Root().Factory.CreateSettings(null, IsReadOnly);
					settings.Init(DataObjectBase.WC_PREFIX + "ID='"+ m_IDSetting.ToString().ToUpper() +"'");
					return settings[m_IDSetting];
				}
				else{
                    throw new EmptyMemberPropertyException(ObjectType(),Identification(),"Setting");
                }
			}set{
				
				if(this.Root().AllowSetterToRefreshMember){
					OnAccess();
				}
				
				// Null and a setting from another root are rejected only inside this branch. When
				// CanChange refuses, neither check runs and nothing happens.
				if(CanChange(true)){


					if (value != null) {
						if(this.Root() == value.Root()){
							m_IDSetting = value.Identification();
						}
						else{
							throw new InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID, value.Root().CosID);
						}
					}
					else{
						throw new DWCoreEmptyArgumentException("Setting");
					}


					
					SetChanged();
				}
				
				
			}


		}

		
		
		public string Value{
			get {
				OnAccess();
				return m_Value;
			}
			set {
				if(this.Root().AllowSetterToRefreshMember){
					OnAccess();
				}
				
				if(CanChange(true)){
					m_Value = value;
					
					SetChanged();
				}
			}

		}




		#endregion





	}

}
