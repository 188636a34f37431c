using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Security;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerConnect;
using AlnoLix.SSOAuthentication;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Properties: ID, IDProjectOrModel, IDAuthorizationObject, ProjectOrModel, AutorizationObject, IDSetting, Setting, Value
	/// </summary>

	public class ApplicationPlanningUserSetting : DataObjectBase
	{
		#region Definitions

		/// <summary>
		/// CLASSNAME is the C# class name, while OBJECT_TYPE is the type string that ObjectType()
		/// and ObjectName() report. The two differ, so neither can stand in for the other.
		/// </summary>
		internal const String CLASSNAME = "ApplicationPlanningUserSetting";	//NOT LOCALIZABLE
		internal const String OBJECT_TYPE = "ProjectOrModelUserSetting";	//NOT LOCALIZABLE

		/// <summary>
		/// False here, so IsSsoMember() reports that this object is not an SSO group member.
		/// </summary>
		internal const Boolean OBJECTGROUP_SSO = false;			/*SSO*/	//NOT LOCALIZABLE

		/// <summary>
		/// <b>Remark:</b> the attribut is used for the table column name which represents this member.
		/// </summary>
		/// <value>data field containing the value of ID</value>
		internal const String MEMBER_ID = "ID";				//NOT LOCALIZABLE
		/// <summary>
		/// <b>Remark:</b> the attribut is used for the table column name which represents this member.
		/// </summary>
		/// <value>data field containing the value of IDProjectOrModel</value>
		internal const String MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";				//NOT LOCALIZABLE
		/// <summary>
		/// <b>Remark:</b> the attribut is used for the table column name which represents this member.
		/// </summary>
		/// <value>data field containing the value of IDAuthorizationObject</value>
		internal const String MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";				//NOT LOCALIZABLE
		/// <summary>
		/// <b>Remark:</b> the attribut is used for the table column name which represents this member.
		/// </summary>
		/// <value>data field containing the value of IDSetting</value>
		internal const String MEMBER_IDSETTING = "IDSetting";				//NOT LOCALIZABLE
		/// <summary>
		/// <b>Remark:</b> the attribut is used for the table column name which represents this member.
		/// </summary>
		/// <value>data field containing the value of Value</value>
		internal const String MEMBER_VALUE = "Value";				//NOT LOCALIZABLE

		#endregion //Definitions

		#region Members

		/// <summary>Data field representing the value of ID</summary>
		private System.Guid m_ID;
		/// <summary>Data field representing the value of IDProjectOrModel</summary>
		private System.Guid m_IDProjectOrModel;
		/// <summary>Data field representing the value of IDAuthorizationObject</summary>
		private System.Guid m_IDAuthorizationObject;
		/// <summary>Data field representing the value of IDSetting</summary>
		private System.Guid m_IDSetting;
		/// <summary>Data field representing the value of Value</summary>
		private String m_Value;

		#endregion //Members

		#region Properties

		/// <summary>Link on the "ID" data member of this ApplicationPlanningUserSetting</summary>
		public static String Property_ID { get { return ApplicationPlanningUserSetting.MEMBER_ID; } }
		/// <summary>Link on the "IDProjectOrModel" data member of this ApplicationPlanningUserSetting</summary>
		public static String Property_IDProjectOrModel { get { return ApplicationPlanningUserSetting.MEMBER_IDPROJECTORMODEL; } }
		/// <summary>Link on the "IDAuthorizationObject" data member of this ApplicationPlanningUserSetting</summary>
		public static String Property_IDAuthorizationObject { get { return ApplicationPlanningUserSetting.MEMBER_IDAUTHORIZATIONOBJECT; } }
		/// <summary>Link on the "IDSetting" data member of this ApplicationPlanningUserSetting</summary>
		public static String Property_IDSetting { get { return ApplicationPlanningUserSetting.MEMBER_IDSETTING; } }
		/// <summary>Link on the "Value" data member of this ApplicationPlanningUserSetting</summary>
		public static String Property_Value { get { return ApplicationPlanningUserSetting.MEMBER_VALUE; } }

		#endregion //Properties

		#region Methods 

		/// <summary>
		/// <para>Fills a StringCollection with all data member names</para>
		/// </summary>
		/// <returns>Collection of all data member names</returns>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{		
			// The order and spelling of these names have to match the column constants, because
			// they name the table columns that RefreshMember reads and UpdateMember writes.
			StringCollection mbrs = new StringCollection ();
			mbrs.Add(ApplicationPlanningUserSetting.MEMBER_ID);
			mbrs.Add(ApplicationPlanningUserSetting.MEMBER_IDPROJECTORMODEL);
			mbrs.Add(ApplicationPlanningUserSetting.MEMBER_IDAUTHORIZATIONOBJECT);
			mbrs.Add(ApplicationPlanningUserSetting.MEMBER_IDSETTING);
			mbrs.Add(ApplicationPlanningUserSetting.MEMBER_VALUE);
			return mbrs; 
		}

		/// <summary>
		/// <para>Constructor of class ApplicationPlanningUserSetting</para>
		/// </summary>
		/// <param name="Parent">Link to the parent object in tree hierarchy</param>
		/// <param name="ReadOnly">Defines whether the object is to be read-only or not</param>
		protected internal ApplicationPlanningUserSetting(	DataCollectionBase Parent,
										bool ReadOnly)
											: 
										base(Parent,
										ReadOnly)
		{}
		
		/// <summary>
		/// <para>Return the identificator (GUID) of the current ApplicationPlanningUserSetting object.</para>
		/// </summary>
		/// <returns>The identificator (GUID) of the current ApplicationPlanningUserSetting object.</returns>
		public override System.Guid Identification()
		{
			return m_ID;
		}
		/// <summary>
		/// Sets the system ID of the current ApplicationPlanningUserSetting, necessary due to inheritance in C#
		/// </summary>
		/// <param name="ID">the new system ID</param>
		internal override void Identification(System.Guid ID)
		{
			m_ID  = ID;
		}

		/// <summary>
		/// Gets the name of the identification column in the tables.
		/// </summary>
		/// <returns>name of the identification column</returns>
		internal override String IdentificationColumn ()
		{
			return ApplicationPlanningUserSetting.MEMBER_ID;
		}
		internal override Boolean IsSsoMember ()
		{
			return ApplicationPlanningUserSetting.OBJECTGROUP_SSO;
		}

		/// <summary>
		/// if true OR if IsSsoMember is true, a column with a 
		/// name according to "ParentTypeColum" has to be provided
		/// </summary>
		/// <returns>true if this object collection is part of multiple parents</returns>
		internal override Boolean MultipleParentType()
		{
			 // Returning true means the backing table has to provide a parent-type column, as the
			 // summary above describes.
			 return true;
		}
		
		/// <returns>Name of the object's identification member.</returns>
		public override string IdentificationName()
		{
			// This object has no name member, so an empty string is returned rather than a column
			// name.
			return String.Empty;
		}

		/// <summary>
		/// Gets the type of this object as a string value for generic usage.
		/// </summary>
		public override String ObjectType ()
		{
			 return ApplicationPlanningUserSetting.OBJECT_TYPE;
		}
		public static String ObjectName()
		{
			 return ApplicationPlanningUserSetting.OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
			// An object whose ID is still empty has no stored children to refresh. This type has
			// no child collections, so the method returns in every case.
			if(ID == Guid.Empty)
			{
				return;
			}
		}
		///<summary> Returns true if the object name (if any) is changed to be unique in its folder</summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// Clears the contents of this object so it can be filled again without any left-overs.
		/// </summary>
		protected internal override void Clear()
		{
			// The ID is not reset here, so the object keeps its identity and can be refilled from
			// a new row.
			base.Clear();
			m_IDProjectOrModel		= System.Guid.Empty;
			m_IDAuthorizationObject		= System.Guid.Empty;
			m_IDSetting		= System.Guid.Empty;
			m_Value		= null;
		}
		/// <summary>
		/// Indicates whether this object supports lazy loading of its members.
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		/// <summary>
		/// Refreshes the object data members from Server API.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			 // ID, IDProjectOrModel and IDSetting are read without a DBNull check. A NULL in any
			 // of these columns reaches ToGuid as an empty string.
			 m_ID = DWConvertion.ToGuid(dr[ApplicationPlanningUserSetting.MEMBER_ID].ToString());
			 m_IDProjectOrModel = DWConvertion.ToGuid(dr[ApplicationPlanningUserSetting.MEMBER_IDPROJECTORMODEL].ToString());
			 // IDAuthorizationObject is nullable in the table. A DBNull value maps to Guid.Empty,
			 // and UpdateMember turns Guid.Empty back into DBNull.
			 if(!(dr[ApplicationPlanningUserSetting.MEMBER_IDAUTHORIZATIONOBJECT] is DBNull))
			 {
			  m_IDAuthorizationObject = DWConvertion.ToGuid(dr[ApplicationPlanningUserSetting.MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			 }
			 else
			 {m_IDAuthorizationObject = Guid.Empty;
			 }
			 m_IDSetting = DWConvertion.ToGuid(dr[ApplicationPlanningUserSetting.MEMBER_IDSETTING].ToString());
			 // A DBNull Value becomes a null string, the same state that Clear() leaves.
			 if(!(dr[ApplicationPlanningUserSetting.MEMBER_VALUE] is DBNull))
			 {
			  m_Value = (System.String)dr[ApplicationPlanningUserSetting.MEMBER_VALUE];
			 }
			 else
			 {m_Value = null;
			 }
		}
		/// <summary>
		/// Transfers object data member values to the server.
		/// </summary>
		protected override void UpdateMember (DataTable dt, ref Object[] arr)
		{
			 // Each value is placed at the index of its named column, so the array follows the
			 // table's column order and not the order used here.
			 arr[dt.Columns.IndexOf(ApplicationPlanningUserSetting.MEMBER_ID)] = m_ID;
			 arr[dt.Columns.IndexOf(ApplicationPlanningUserSetting.MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			 // Guid.Empty is written as DBNull, so a cleared authorization link is stored as a SQL
			 // NULL and not as an all-zero GUID.
			 if(m_IDAuthorizationObject == System.Guid.Empty)
			 {
			  arr[dt.Columns.IndexOf(ApplicationPlanningUserSetting.MEMBER_IDAUTHORIZATIONOBJECT)] = DBNull.Value;
			 }
			 else
			 {
			  arr[dt.Columns.IndexOf(ApplicationPlanningUserSetting.MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
			 }
			 arr[dt.Columns.IndexOf(ApplicationPlanningUserSetting.MEMBER_IDSETTING)] = m_IDSetting;
			 // A null m_Value is assigned as a plain null and is not converted to DBNull, unlike
			 // the authorization link.
			 arr[dt.Columns.IndexOf(ApplicationPlanningUserSetting.MEMBER_VALUE)] = m_Value;
		}
		/// <summary>
		/// Postprocessing handler, is called after the object "Update()" procedure is finished without any exception.
		/// </summary>
		protected override void UpdateMemberFinished (){}

		/// <summary>
		/// We should always have a current data row
		/// </summary>
		protected override void LoadLazy(DataRow dr , bool refresh)
		{
			// The method only checks for an invalid object. This type loads no lazy members, so
			// nothing further happens.
			if (!IsValid)
			{
				return;
			}
		}

		protected override void FreeUnchangedLazyProperties(Boolean recursive)
		{
		}
		///<summary>This method traverses over all subcollections which implement lazy loading</summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{																	
				// Only a checked-out or new object is written back. Otherwise the save is skipped
				// and counts as success. The method returns false only when that write fails.
				if (!(IsCheckedout || IsNew) || Update(throwException))
				{
				}
				else
				{
					return false;
				}
			}
			return true;
		}
#endregion //Methods
#region Access methods
		/// <summary>System data field representing an identificator (GUID)</summary>
		public System.Guid ID { get { return m_ID; }}

		/// <summary>
		/// <para>Returns the linked object that represents the parent object in the tree hierarchy.</para>
		/// </summary>
		/// <value>
		/// <para>Type: ApplicationPlanningUserSettings</para>
		/// </value>
		public ApplicationPlanningUserSettings Parent
 		{
			get
			{  
				OnAccess();
				return (ApplicationPlanningUserSettings)m_Parent;
			}
		}
		
		public ApplicationPlanningUserSettingHistories History
 		{
			get
			{  
				// Every read of this property creates a new history collection. Nothing is cached
				// in this object.
				return Root().Factory.CreateApplicationPlanningUserSettingHistories(Root(),this);
			}
		}
		
		/// <summary>
		/// <para>This represents the entity associated with "IDProjectOrModel" with version "/main/"</para>
		/// <para>Relationship description: "Determines the parent project / model for the current localization." (with version "/main/")</para>
		/// </summary>
		public System.Guid IDProjectOrModel { 
			get { OnAccess(); return m_IDProjectOrModel; }
			set
			{
				// The setter only triggers OnAccess when the root allows setters to refresh the
				// member, so that a pending load does not overwrite the new value.
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				// When CanChange refuses, the assignment is dropped silently and the object is not
				// marked changed.
				if ( CanChange(true) )
				{
					m_IDProjectOrModel = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// <para>This represents the entity associated with "IDProjectOrModel" with version "/main/"</para>
		/// <para>Relationship description: "Determines the parent project / model for the current localization." (with version "/main/")</para>
		/// </summary>
		public ApplicationPlanning ProjectOrModel {
			get
			{
				// An empty project or model ID gives null here instead of an exception, unlike
				// Setting.
				if(m_IDProjectOrModel != System.Guid.Empty )
				{
					// The cache is checked first. A fresh single-row collection is filtered by ID
					// only when the cached entry is missing or has another type.
					ITreeBase Obj = Root().Cache.GetObject(m_IDProjectOrModel);
					if (Obj is ApplicationPlanning)
					{
						return (ApplicationPlanning) Obj;
					}

					ApplicationPlannings coll = Root().Factory.CreateApplicationPlannings(null,IsReadOnly);
					// The ID is upper-cased to match the form the where clause is written in
					// throughout these classes.
					coll.Init(WC_PREFIX+"ID='"+m_IDProjectOrModel.ToString().ToUpper()+"'");
					// The result can be null if no row matches, or it can throw, depending on
					// Root().IndexerThrowsException.
					return coll[m_IDProjectOrModel];
				}
				return null;
			}
		}
		
		/// <summary>
		/// <para>This represents the entity associated with "IDAuthorizationObject" with version "/main/"</para>
		/// <para>Relationship description: "Determines the parent autorization object for the current setting." (with version "/main/")</para>
		/// </summary>
		public System.Guid AuthorizationObjectID
		{
			get
			{
				return m_IDAuthorizationObject;
			}
			// This internal setter skips CanChange and SetChanged, so the change is not flagged
			// for the next update.
			internal set
			{
				m_IDAuthorizationObject = value;
			}
		}

		/// <summary>
		/// <para>This represents the entity associated with "IDAuthorizationObject" with version "/main/"</para>
		/// <para>Relationship description: "Determines the parent autorization object for the current setting." (with version "/main/")</para>
		/// </summary>
		public AuthorizationObject AuthorizationObject { 
			get
			{
                // OnAccess runs first so that the ID compared below is the loaded value.
                // ProjectOrModel does not do this.
                OnAccess();
				if(m_IDAuthorizationObject != System.Guid.Empty )
				{
					ITreeBase Obj = Root().Cache.GetObject(m_IDAuthorizationObject);
					if (Obj is AuthorizationObject)
					{
						return (AuthorizationObject) Obj;
					}

					AuthorizationObjects coll = Root().Factory.CreateAuthorizationObjects(null,IsReadOnly);
					coll.Init(WC_PREFIX+"ID='"+m_IDAuthorizationObject.ToString().ToUpper()+"'");
					return coll[m_IDAuthorizationObject];
				}
				return null;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				if ( CanChange(true) )
				{
					if (value != null)
					{
						// An object from a different root clears the link here, whereas the
						// Setting setter throws in that case.
						if(Root() == value.Root())
						{
							m_IDAuthorizationObject = value.Identification();
						}
						else
						{
							m_IDAuthorizationObject = Guid.Empty;
						}
					}
					else
					{
						m_IDAuthorizationObject = Guid.Empty;
					}
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// <para>This represents the entity associated with "IDSetting" with version "/main/"</para>
		/// <para>Relationship description: "Determines the parent setting for the current model of a user." (with version "/main/")</para>
		/// </summary>
		public System.Guid SettingID
		{
			get
			{
				return m_IDSetting;
			}
			internal set
			{
				m_IDSetting = value;
			}
		}

		/// <summary>
		/// <para>This represents the entity associated with "IDSetting" with version "/main/"</para>
		/// <para>Relationship description: "Determines the parent setting for the current model of a user." (with version "/main/")</para>
		/// </summary>
		public Setting Setting { 
			get
			{
                OnAccess();
				// IDSetting is required. An empty ID throws EmptyMemberPropertyException rather
				// than returning null.
				if(m_IDSetting != System.Guid.Empty )
				{
					ITreeBase Obj = Root().Cache.GetObject(m_IDSetting);
					if (Obj is Setting)
					{
						return (Setting) Obj;
					}

					Settings coll = Root().Factory.CreateSettings(null,IsReadOnly);
					coll.Init(WC_PREFIX+"ID='"+m_IDSetting.ToString().ToUpper()+"'");
					return coll[m_IDSetting];
				}
				throw new EmptyMemberPropertyException (ObjectType(),Identification(),"Setting");
			}
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				if ( CanChange(true) )
				{
					// A null value throws, so once a setting has been assigned the link cannot be
					// cleared through this property.
					if (value != null)
					{
						// Objects from a different root are rejected with
						// InconsistentMemberPropertyException. The IDs in two roots do not refer
						// to the same rows.
						if (Root()==value.Root())
						{
							m_IDSetting = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,ObjectType(),Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Setting");
					}
					// SetChanged is reached only after a valid assignment, because every other
					// branch throws.
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// <para>This represents the entity associated with "Value" with version "/main/"</para>
		/// </summary>
		public String Value { 
			get { OnAccess(); return m_Value; }
			set
			{
				
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
				if ( CanChange(true) )
				{
					m_Value = value;
					SetChanged();
				}
			}
		}
#endregion //Access methods
	}
}
