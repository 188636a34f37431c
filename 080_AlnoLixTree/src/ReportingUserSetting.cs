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

public class ReportingUserSetting : DataObjectBase

{


    /// <summary>
    /// OBJECT_TYPE differs from CLASSNAME; ObjectType() and ObjectName() both return this value, so
    /// it is the name the rest of the tree sees for this type.
    /// </summary>
    internal const string CLASSNAME = "ReportingUserSetting";
    internal const string OBJECT_TYPE = "ProjectOrModelUserSetting";
    internal const bool OBJECTGROUP_SSO =  false;
    
	/// <summary>
	/// These names must match the table's column names, because RefreshMember and UpdateMember
	/// index the data row and the value array by them.
	/// </summary>
	internal const string MEMBER_ID                          = "ID";
	internal const string MEMBER_IDPROJECTORMODEL            = "IDProjectOrModel";
	internal const string MEMBER_IDAUTHORIZATIONOBJECT       = "IDAuthorizationObject";
	internal const string MEMBER_IDSETTING                   = "IDSetting";
	internal const string MEMBER_VALUE                       = "Value";
	
	private System.Guid m_ID;
	private System.Guid m_IDProjectOrModel;
	private System.Guid m_IDAuthorizationObject;
	private System.Guid m_IDSetting;
	private string m_Value;

/// public property for the members

	static public string Property_ID {
		get {
			return ReportingUserSetting.MEMBER_ID;
		}
	}

	static public string Property_IDProjectOrModel {
		get {
			return ReportingUserSetting.MEMBER_IDPROJECTORMODEL;
		}
	}

	static public string Property_IDAuthorizationObject {
		get {
			return ReportingUserSetting.MEMBER_IDAUTHORIZATIONOBJECT;
		}
	}

	static public string Property_IDSetting {
		get {
			return ReportingUserSetting.MEMBER_IDSETTING;
		}
	}

	static public string Property_Value {
		get {
			return ReportingUserSetting.MEMBER_VALUE;
		}
	}

    //////////////////////
    internal override StringCollection DataMembers() {
        // The list holds the five persisted columns; a new column needs adding here as well as in
        // RefreshMember and UpdateMember.
        StringCollection dm = new StringCollection(); 
        dm.Add(MEMBER_ID);
        dm.Add(MEMBER_IDPROJECTORMODEL);
        dm.Add(MEMBER_IDAUTHORIZATIONOBJECT);
        dm.Add(MEMBER_IDSETTING);
        dm.Add(MEMBER_VALUE);
        return dm;
    }// DataMembers

	/// Original ctor. Do not use directly! internal and protected only for being called from 
	/// the appropriate child factory if the collection class.
	protected internal ReportingUserSetting(DataCollectionBase Parent, bool ReadOnly) : 
			base(Parent, ReadOnly) {
	} // ctor

	/// Returns the identification of the object.
	public override System.Guid Identification() {
		// Identification() reads the same field as the ID property, so the two always agree.
		return this.m_ID;
	} // Identification

	/// Sets the identification of the object.
	internal override void Identification(System.Guid ID) {
		m_ID = ID;
	} // Identification

	/// returns the name of the column holding the identification of the entity in the DB TABLE
	internal override string IdentificationColumn() {
		return MEMBER_ID;
	}// IdentificationColumn

	/// Overriden in the derived classes
	internal override bool IsSsoMember() {
		return ReportingUserSetting.OBJECTGROUP_SSO;
	} // IsSsoMember.

	/// Overriden. Returns true if the object could have more than one parent type.
	internal override bool MultipleParentType() {
		// True because the object may be reached from more than one parent type, so Parent is a
		// cast that assumes the owning collection is ReportingUserSettings.
		return true;
	} // MultipleParentType

	/// Override for comletness - as we do not have any name column
	public override string IdentificationName() {
		// There is no name column, so an empty string comes back and MakeNameUnique has nothing to
		// work on.
		return string.Empty;
	} // IdentificationName

	/// Return type of raw object
	public override string ObjectType() {
		return ReportingUserSetting.OBJECT_TYPE;
	} // ObjectType

	/// static method
	static public string ObjectName() {
		return ReportingUserSetting.OBJECT_TYPE;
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
		// m_ID is left alone so a cleared object keeps its identity; only the data members go back
		// to empty or null.
		m_IDProjectOrModel = System.Guid.Empty;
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
		// ID, IDProjectOrModel and IDSetting are read without a DBNull check, so the row must
		// carry values for them.
		m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
		m_IDProjectOrModel = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
		// A null authorization column is held as Guid.Empty, and UpdateMember turns Guid.Empty
		// back into DBNull, so the round trip keeps the null.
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
        arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel ;
		// Guid.Empty means "no authorization object" and is written as a database null.
		if (m_IDAuthorizationObject == System.Guid.Empty) {
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = System.DBNull.Value;
		} else {
			arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
		} // if
        arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting ;
		// A null m_Value is written as a plain null, not DBNull.Value, unlike the matching method
		// of ReportingReportUserSetting.
		arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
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
			// Only checked-out or new objects are written; an unchanged valid object counts as
			// success without touching the database.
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
	public ReportingUserSettings Parent {
		get {
			this.OnAccess();
			return (ReportingUserSettings)this.m_Parent;
		}
	}// Parent

	/// get History collection
	public ReportingUserSettingHistories History {
		get {
			// A fresh history collection is built through the factory on each read, so callers
			// should keep the result rather than read the property again in a loop.
			return this.Root().Factory.CreateReportingUserSettingHistories(this.Root(), this);
		}
	}// History

	/// IDProjectOrModel
	public System.Guid IDProjectOrModel {
		get {
			this.OnAccess();
			return this.m_IDProjectOrModel;
		}
		set {
			if (this.Root().AllowSetterToRefreshMember) {this.OnAccess(); }
			if (this.CanChange(true)) {
				this.m_IDProjectOrModel = value;
				this.SetChanged();
			}// if
		}
	}// IDProjectOrModel

	/// ProjectOrModel
	public Reporting ProjectOrModel {
		get {
			// The cache is tried first; on a miss a new collection is filtered to this one ID and
			// the object is taken from it. The getter does not call OnAccess, unlike the other
			// reference getters.
			if (m_IDProjectOrModel != System.Guid.Empty) {
				ITreeBase obj = Root().Cache.GetObject(m_IDProjectOrModel);
				if (obj is Reporting)  { // already loaded into the cache ?
					return (Reporting)obj; 
				}else { // if not found in the cache -> create or get the collection where this object could belong
					// The GUID is upper-cased for the filter text; example: ID='0A1B…' rather than
					// '0a1b…'.
					string strWhere = DataObjectBase.WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'";
					Reportings Collection = this.Root().Factory.CreateReportings(null, this.IsReadOnly);
					Collection.Init(strWhere);
					return Collection[m_IDProjectOrModel];
				} // if 
			} else { 
				return null;
			} // if
		}
	}// ProjectOrModel

	#region AuthorizationObject

	/// Getter for dereferenciate reference - by value only!
	public System.Guid AuthorizationObjectID {
		get {
			return m_IDAuthorizationObject;
		}
		// The internal setter writes the field directly without CanChange or SetChanged, so the
		// change is not tracked for saving.
		internal set {
			{
				m_IDAuthorizationObject = value;
			}
		}
	}// AuthorizationObjectID

	/// Fast access method for getting the authorizationobject by his GUID	
	public AuthorizationObject AuthorizationObject{
		get {
			this.OnAccess();
			// An empty authorization ID is optional and gives null, while an empty Setting ID
			// throws.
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
					// An object from another tree gives Guid.Empty here without an error, while
					// the Setting setter throws in the same case.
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
	#endregion AuthorizationObject

	#region Setting

	/// Getter for dereferenciate reference - by value only!
	public System.Guid SettingID {
		get {
			return m_IDSetting;
		}
		internal set {
			{
				m_IDSetting = value;
			}
		}
	}// SettingID

	/// Fast access method for getting the Setting by his GUID	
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
				// Setting is required: an unset ID throws instead of returning null.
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
							throw new AlnoLix.Tree.InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root, 
                                    this.ObjectType(), 
                                    this.Root().CosID, 
                                    value.Root().CosID);
					} // if -same tree
				} else {
					// A null Setting is refused, so once it is set the reference cannot be cleared
					// through this property.
					throw new AlnoLix.Tools.DWCoreEmptyArgumentException("Setting");
				} // if
				this.SetChanged();
			} // if
		}
	}// Setting
    #endregion Setting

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

}// class ReportingUserSetting :

} // namespace
