namespace AlnoLix.Tree
{
using System;
using System.Data;
using System.Collections.Specialized;

using Torvodex.Common.Tools;
using AlnoLix.Tools;
using AlnoLix.LogAPI;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;    

/// <summary>
/// The classes are the base for the data model - a part of the 
/// high-level OM. The src code is autogenderated and by hand editing is 
/// highly UNRECOMMENDED! 
/// BASE OBJECT FOR the samples - defines the configuration info for the reporting objects
/// </summary>
/// <created>Fri, Dec 21, 2007</created>
/// <group>Common Admin Manager</group>

public class ReportingReportUserSetting : DataObjectBase

{


	////////////////////////////
    internal const string CLASSNAME = "ReportingReportUserSetting";
    /// <summary>
    /// OBJECT_TYPE differs from CLASSNAME and is the name the tree and collection report.
    /// </summary>
    internal const string OBJECT_TYPE = "ReportingObjectUserSetting";
    internal const bool OBJECTGROUP_SSO =  false;
    
	internal const string MEMBER_ID                          = "ID";
	internal const string MEMBER_IDFOLDERREPORT              = "IDFolderReport";
	internal const string MEMBER_IDAUTHORIZATIONOBJECT       = "IDAuthorizationObject";
	internal const string MEMBER_IDSETTING                   = "IDSetting";
	internal const string MEMBER_VALUE                       = "Value";
	
	private System.Guid m_ID;
	private System.Guid m_IDFolderReport;
	private System.Guid m_IDAuthorizationObject;
	private System.Guid m_IDSetting;
	private string m_Value;

/// public property for the members

	static public string Property_ID {
		get {
			return ReportingReportUserSetting.MEMBER_ID;
		}
	}

	static public string Property_IDFolderReport {
		get {
			return ReportingReportUserSetting.MEMBER_IDFOLDERREPORT;
		}
	}

	static public string Property_IDAuthorizationObject {
		get {
			return ReportingReportUserSetting.MEMBER_IDAUTHORIZATIONOBJECT;
		}
	}

	static public string Property_IDSetting {
		get {
			return ReportingReportUserSetting.MEMBER_IDSETTING;
		}
	}

	static public string Property_Value {
		get {
			return ReportingReportUserSetting.MEMBER_VALUE;
		}
	}

    //////////////////////
    internal override System.Collections.Specialized.StringCollection DataMembers() {
        System.Collections.Specialized.StringCollection dm = new System.Collections.Specialized.StringCollection(); 
        dm.Add(ReportingReportUserSetting.MEMBER_ID);
        dm.Add(ReportingReportUserSetting.MEMBER_IDFOLDERREPORT);
        dm.Add(ReportingReportUserSetting.MEMBER_IDAUTHORIZATIONOBJECT);
        dm.Add(ReportingReportUserSetting.MEMBER_IDSETTING);
        dm.Add(ReportingReportUserSetting.MEMBER_VALUE);
        return dm;
    }// DataMembers

	/// Original ctor. Do not use directly! internal and protected only for being called from 
	/// the appropriate child factory if the collection class.
	protected internal ReportingReportUserSetting(DataCollectionBase Parent, bool ReadOnly) : 
			base(Parent, ReadOnly) {
	} // ctor

	/// Returns the identification of the object.
	public override System.Guid Identification() {
		return this.m_ID;
	} // Identification

	/// Sets the identification of the object.
	internal override void Identification(System.Guid ID) {
		m_ID = ID;
	} // Identification

	/// returns the name of the column holding the identification of the entity in the DB TABLE
	internal override string IdentificationColumn() {
		return ReportingReportUserSetting.MEMBER_ID;
	}// IdentificationColumn

	/// Overriden in the derived classes
	internal override bool IsSsoMember() {
		return ReportingReportUserSetting.OBJECTGROUP_SSO;
	} // IsSsoMember.

	/// Overriden. Returns true if the object could have more than one parent type.
	internal override bool MultipleParentType() {
		return true;
	} // MultipleParentType

	/// Override for comletness - as we do not have any name column
	public override string IdentificationName() {
		return string.Empty;
	} // IdentificationName

	/// Return type of raw object
	public override string ObjectType() {
		return ReportingReportUserSetting.OBJECT_TYPE;
	} // ObjectType

	/// static method
	static public string ObjectName() {
		return ReportingReportUserSetting.OBJECT_TYPE;
	} // ObjectName

	/// the descendant object always refresh the collections
	protected override void RefreshCollections() {
		if (this.ID.Equals(System.Guid.Empty)){ // new object
		} else { // SELECT
		}// if
	} // RefreshCollections

	/// Overriden. always false
	protected override bool MakeNameUnique() {
		return false;
	} // MakeNameUnique

	/// reset the members
	protected internal override void Clear() {
		//can't use in inheritence because REF, ID are readonly
		base.Clear();
		m_IDFolderReport = System.Guid.Empty;
		m_IDAuthorizationObject = System.Guid.Empty;
		m_IDSetting = System.Guid.Empty;
		m_Value = null;	
	} // Clear

	/// Returns whether the object supports lazy loading of the properties.		
	internal override bool SupportLazyLoading() {
		return false;
	}// SupportLazyLoading

	/// Initialize the member from a data row
	internal override void RefreshMember(DataRow dr) {
		m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
		// ID, IDFolderReport and IDSetting are read without a DBNull check and must be present in
		// the row.
		m_IDFolderReport = DWConvertion.ToGuid(dr[MEMBER_IDFOLDERREPORT].ToString());
		// A null authorization column becomes Guid.Empty, which UpdateMember writes back as
		// DBNull.
		if (dr[MEMBER_IDAUTHORIZATIONOBJECT] is System.DBNull){
			m_IDAuthorizationObject = System.Guid.Empty;
		} else {
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
		} // if
		m_IDSetting = DWConvertion.ToGuid(dr[MEMBER_IDSETTING].ToString());
		if (dr[MEMBER_VALUE] is System.DBNull){
			m_Value = null;
		} else {
			m_Value = ((string)dr[MEMBER_VALUE]);
		} // if
	} // RefreshMember
    //////////////////////

	/// Update all member data to the array that should be inserted into/updated a table. 
	/// The developer should fill all not defaulted and not identity members.
	/// This method is used both in insert and update.
	protected override void UpdateMember(DataTable dt, ref object [] arr)	 {
		arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID ;
		arr[dt.Columns.IndexOf(MEMBER_IDFOLDERREPORT)] = m_IDFolderReport ;
		if (m_IDAuthorizationObject == System.Guid.Empty) {
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = System.DBNull.Value;
		} else {
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
		} // if
		arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting ;
		// Unlike ReportingUserSetting, a null value is written as DBNull.Value here.
		if (m_Value == null) {
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = System.DBNull.Value;
		} else {
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
		} // if
	} // UpdateMember

	/// Overriden member, some post insert/update actions
	protected override void UpdateMemberFinished()
	{
		// nothing to do
	} // UpdateMemberFinished

	// Load property from lazy
	protected override void LoadLazy(DataRow dr, bool refresh)
	{
		if (!this.IsValid){ return; }

	} // LoadLazy

	/// Override it to unload children, refs and lazy members
	protected override void FreeUnchangedLazyProperties(bool recursive) {
	} // FreeUnchangedLazyProperties

	/// Update all changes starting from this.
	internal override bool UpdateWithChildCollections(bool recursive, bool throwException) {
		if (this.IsValid) {
			// Only checked-out or new objects are saved; others count as success.
			if (this.IsCheckedout || this.IsNew ) {
				if (!this.Update(throwException)){
					return false;
				}// if
			} // if
		} // if
		return true;
	} // UpdateWithChildCollections

	
	/// ID
	public System.Guid ID {
		get {
			return m_ID; 
		}
	}// ID

	/// Parent
	public ReportingReportUserSettings Parent {
		get {			
			this.OnAccess();
			return (ReportingReportUserSettings)this.m_Parent;
		}
	}// Parent

	/// get History collection
	public ReportingReportUserSettingHistories History {
		get {
			// A new history collection is built on each read of this property.
			return this.Root().Factory.CreateReportingReportUserSettingHistories(this.Root(), this);
		}
	}// History

	/// IDFolderReport
	public System.Guid IDFolderReport {
		get {
			this.OnAccess();
			return this.m_IDFolderReport;
		}
		set {
			if (this.Root().AllowSetterToRefreshMember) {this.OnAccess(); }
			if (this.CanChange(true)) {
				this.m_IDFolderReport = value;
				this.SetChanged();
			}// if
		}
	}// IDFolderReport

	/// IDAuthorizationObject
	public System.Guid AuthorizationObjectID {
		get {
			return m_IDAuthorizationObject;
		}
		// The internal setter skips CanChange and SetChanged, so the change is not tracked for
		// saving.
		internal set {
			{
				m_IDAuthorizationObject = value;
			}
		}
	}// AuthorizationObjectID

	/// AuthorizationObject
	public AuthorizationObject AuthorizationObject {
		get {
			this.OnAccess();
			// An empty authorization ID gives null: the link is optional.
			if (m_IDAuthorizationObject != System.Guid.Empty) {
				ITreeBase obj = Root().Cache.GetObject(m_IDAuthorizationObject);
				if (obj is AuthorizationObject)  { // already loaded into the cache ?
					return (AuthorizationObject)obj; 
				}else { // if not found in the cache -> create or get the collection where this object could belong
					string strWhere = DataObjectBase.WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'";
					AuthorizationObjects Collection = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
					Collection.Init(strWhere);
					return Collection[m_IDAuthorizationObject];
				} // if 
			} else { 
				return null;
			} // if
		}
		set {
			if (this.Root().AllowSetterToRefreshMember) {this.OnAccess(); }
			if (this.CanChange(true)) {
				if(value != null) {
					// An object from another tree clears the link quietly instead of throwing.
					if (System.Object.ReferenceEquals(this.Root(), value.Root())) {
						this.m_IDAuthorizationObject = value.Identification();
					} else {
						this.m_IDAuthorizationObject = System.Guid.Empty;
					} // if
				} else {
					this.m_IDAuthorizationObject = System.Guid.Empty;
				} // if
				this.SetChanged();
			} // if
		}
	}// AuthorizationObject

	/// IDSetting
	public System.Guid SettingID {
		get {
			return m_IDSetting;
		}
		internal set {
			{
				m_IDSetting = value;
			}
		}
	}// IDSetting

	/// Setting
	public Setting Setting {
		get {
			this.OnAccess();
			if (m_IDSetting != System.Guid.Empty) {
				ITreeBase obj = Root().Cache.GetObject(m_IDSetting);
				if (obj is Setting)  { // already loaded into the cache ?
					return (Setting)obj; 
				}else { // if not found in the cache -> create or get the collection where this object could belong
					string strWhere = DataObjectBase.WC_PREFIX + "ID='" + m_IDSetting.ToString().ToUpper() + "'";
					Settings Collection = this.Root().Factory.CreateSettings(null, this.IsReadOnly);
					Collection.Init(strWhere);
					return Collection[m_IDSetting];
				} // if 
			} else { 
				// Setting is required; an unset ID throws.
				throw new AlnoLix.Tree.EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Setting");
			} // if
		}
		set {
			if (this.Root().AllowSetterToRefreshMember) {this.OnAccess(); }
			if (this.CanChange(true)) {
				if(value != null) {
					if (System.Object.ReferenceEquals(this.Root(), value.Root())) {
						this.m_IDSetting = value.Identification();
					}  else {
							// An object from another tree throws, and unlike the authorization
							// setter nothing is changed.
							throw new AlnoLix.Tree.InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root, 
                                    this.ObjectType(), 
                                    this.Root().CosID, 
                                    value.Root().CosID);
					} // if -same tree
				} else {
					// Null is refused, so the Setting link cannot be cleared here.
					throw new AlnoLix.Tools.DWCoreEmptyArgumentException("Setting");
				} // if
				this.SetChanged();
			} // if
		}
	}// Setting

	/// Value
	public string Value {
		get {
			this.OnAccess();
			return this.m_Value;
		}
		set {
			if (this.Root().AllowSetterToRefreshMember) {this.OnAccess(); }
			if (this.CanChange(true)) {
				this.m_Value = value;
				this.SetChanged();
			}// if
		}
	}// Value
}// class ReportingReportUserSetting :

/// collection class. 
/// <summary>
/// </summary>
/// <created>Fri, Dec 21, 2007</created>

public class ReportingReportUserSettings : DataCollectionBase {
	protected internal ReportingReportUserSettings(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {
	} // ctor

	////////////////////////////
	/// child object by GUID
	public ReportingReportUserSetting this[System.Guid key] {
		get {
			this.CheckTimeStamp();
			OnAccess();
			object obj = this.m_diction[key];
			// A missing key gives null unless the root is set to throw.
			if ((obj == null) && this.Root().IndexerThrowsException ) {
				throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key );
			} // if
			return (ReportingReportUserSetting)obj;
		}
	} // by identification

	/// <summary>/// child object by index in the INTERNAL COLLECTION! not in the view/// </summary>
	public ReportingReportUserSetting this[int Index] {
		get {
			int i=-1;
			ReportingReportUserSetting obj = null;
			if (this.m_orderlist == null ) {
				ReportingReportUserSettingsEnumerator en = this.GetEnumerator();
				while (en.MoveNext()){
					i++;
					obj = en.Current;
					if (i == Index){
						return obj;
					} // if
				}
			} else {
				// Past the end of the order list, unlisted dictionary IDs are appended first; an
				// index still beyond the end, or negative, gives null.
				if (Index >= this.m_orderlist.Count) {
					foreach (System.Collections.DictionaryEntry de in m_diction) {
						DataObjectBase member = (DataObjectBase)de.Value ;
						System.Guid id = member.Identification();
						if (!this.m_orderlist.ContainsValue(id)) {
							this.m_orderlist.Add(this.m_orderlist.Count, member.Identification());
						} // if
					}
					} // if
				if (Index < this.m_orderlist.Count){
					System.Guid id = this.m_orderlist[Index];
					return this[id];
				}// if
			}// if
			return null;
		} // this
	} // by index

	/// GetEnumerator - returns OM enumerator. This enumerator is always CURRENT - 
	/// notaffected by transactions.
	public ReportingReportUserSettingsEnumerator GetEnumerator() {
		this.CheckTimeStamp();
		OnAccess();
		return new ReportingReportUserSettingsEnumerator(base.GetEnumerator());
	} // GetEnumerator

	/// Returns the collection of the deleted members. The original query provider and the
	/// filter expression the the current collection are used to build the dumpster.
	/// It's the developer's responsibility to Refresh() is 
	/// needed before rummaging the trashcan.
	/// In any case (dumpster empty or not) the membars will be added to the dumpster.
	public ReportingReportUserSettings RummageTrashcan() {
		CheckTimeStamp();
		OnAccess();
		// tresh view - separate cloned instance - new query 
		ReportingReportUserSettings reportingsettings = new ReportingReportUserSettings(null, true);
		reportingsettings.m_isTrash = true;
		reportingsettings.Root(this.Root());
		reportingsettings.m_WhereClause = this.m_WhereClause;
		// Copy matches to auxilary collection
		foreach (object obj in this.m_trashcan)	{
			ReportingReportUserSetting member = (ReportingReportUserSetting)((System.Collections.DictionaryEntry)obj).Value;
			if (member != null) {
				reportingsettings.m_diction.Add(member.Identification(), member);
			} // if
		} // foreach
		// are there any matches allready in the trash ?
		if (reportingsettings.Count == 0) { 
			try {
				reportingsettings.Refresh(true);	// load data recursively this object
				// add the new objects to the trashcan
				foreach (DataObjectBase obj in reportingsettings) {
					this.m_trashcan[obj.Identification()] = obj;
				} // foreach
			} // try
			catch (Exception e) {
                AlnoLix.Tools.Log.LOG.WriteError(e); 
			}// catch
		}// if - dumpster
		if (reportingsettings.Count == 0) { // still no luck - return nothing
			return null;
		} else {
			return reportingsettings;
		} // if
	} // RummageTrashcan
	
	#region Misc

	/// Get the type of the objects stored in the collection.
	public override string ObjectType() {
		return ReportingReportUserSetting.OBJECT_TYPE;
	} // ObjectType

	/// Note this is an abstract method
	internal override string IdentificationColumn() {
		return ReportingReportUserSetting.MEMBER_ID;
	} // IdentificationColumn

	/// Overriden - SSO sp are taken/are not from the child object.
	internal override bool IsSsoMember() {
		return ReportingReportUserSetting.OBJECTGROUP_SSO ;
	} // IsSsoMember

	/// Overriden. 
	internal override bool MultipleParentType() {
		return true;
	} // MultipleParentType

	/// Overriden. Tell the parent collections that this one can be checkout
	internal override bool CheckoutEnabled() {
		return true;
	} // CheckoutEnabled

	/// overriden parent
	internal ReportingReport Parent {
		get {
			return (ReportingReport)this.m_Parent;
		}
	} // Parent
    
	#endregion Misc

/// Create class-type instance from the datarow and returns it

	/// fill a object from a DB data row
	protected internal override DataObjectBase CreateMember(DataRow dr) {
        // A malformed ID throws here, before the guarded part.
        System.Guid id = new System.Guid(dr[this.IdentificationColumn()].ToString());
		ReportingReportUserSetting child = this.Root().Factory.CreateReportingReportUserSetting(id, this, this.IsReadOnly);
		// A valid or checked-out child keeps its state and is not refreshed from the row.
		if ((child != null) && (!child.IsValid) && (!child.IsCheckedout)) {
			child.Refresh(dr);
		} // if
		try // only if it is available		
		{
			// A missing StampStatus column is ignored and the status is left as the factory set
			// it.
			AlnoLix.ServerAPI.Database.EObjectStatus child_status = (AlnoLix.ServerAPI.Database.EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
			child.InitStatus(child_status, false);// status
			child.PostInitialize();
		} // try
		catch (Exception) {} // catch
		return child;
	} // CreateMember

	/// Add a new member with new guid.
	public ReportingReportUserSetting Add() {
		return Add(System.Guid.NewGuid());
	} // Add

	/// Add a member with guid specified as 2nd parameter.
	/// Use this method ONLY if id-s are provided and not the Db generi ones.
	public ReportingReportUserSetting Add(System.Guid id) {
		OnAccess();
		ReportingReportUserSetting child = null;
        if (!this.IsReadOnly) {
			ReportingReportUserSetting newchild = this.Root().Factory.CreateReportingReportUserSetting(id, this, this.IsReadOnly);
			if (newchild != null) {
				newchild.InitStatus(EObjectStatus.New, true);
                    // The new setting is tied to the owning report by the parent's ID; this needs
                    // a non-null parent.
                    newchild.IDFolderReport = this.m_Parent.Identification();
				newchild.PostInitialize(); // Ignore Status till next Call
				this.AddMemberToCollection(newchild); 
				child = newchild;
			} // if
        } else {
            throw new CollectionIsReadOnlyException(this.ObjectType());
        }// if

		return child;
	} // Add

	//////////////////////////////////
	/// derived enumerator. Contains the current
	/// implementation of the enumerator - 
	/// it's always CURRENT - not affected by transactions.

	public class ReportingReportUserSettingsEnumerator {

		private System.Collections.IEnumerator baseEnumerator;

		/// ctor
		public ReportingReportUserSettingsEnumerator(System.Collections.IEnumerator baseEnum){
			baseEnumerator = baseEnum;
		} // ctor

		/// return false on EOF.
		public bool MoveNext() {
			return baseEnumerator.MoveNext();
		} // MoveNext

		/// get the current member typed reference.
		public ReportingReportUserSetting Current {
			get {
				object obj = baseEnumerator.Current;
				return (ReportingReportUserSetting)((System.Collections.DictionaryEntry)obj).Value ;
			}
		} // Current

		/// Standard implementation of the .Reset() call. Be default the enumerator is
		/// CURRENT.
		public void Reset() {
			baseEnumerator.Reset();
		} // Reset

	} // ReportingReportUserSettingsEnumerator
}// ReportingReportUserSettings :

} // namespace
