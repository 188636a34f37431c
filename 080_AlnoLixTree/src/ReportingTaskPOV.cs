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
/// <created>Monday, January 02, 2008</created>
/// <group>Epm Admin Manager</group>

public class ReportingTaskPOV : DataObjectBase

{


	////////////////////////////
    internal const string CLASSNAME = "ReportingTaskPOV";
    /// <summary>
    /// OBJECT_TYPE is the name used by ObjectType(), ObjectName() and the collection's
    /// ObjectType().
    /// </summary>
    internal const string OBJECT_TYPE = "ReportingTaskPOV";
    internal const bool OBJECTGROUP_SSO =  false;
    
	internal const string MEMBER_ID                          = "ID";
	internal const string MEMBER_IDREPORTINGTASKREPORT       = "IDReportingTaskReport";
	internal const string MEMBER_IDREPORTINGPOV              = "IDReportingPov";
	internal const string MEMBER_STARTUNIQUEMEMBERNAME       = "StartUniqueMemberName";
	internal const string MEMBER_STOPUNIQUEMEMBERNAME        = "StopUniqueMemberName";
	
	private System.Guid m_ID;
	private System.Guid m_IDReportingTaskReport;
	private System.Guid m_IDReportingPov;
	/// <summary>
	/// Start starts as an empty string and Stop as null, and Clear restores the same pair.
	/// </summary>
	private string m_StartUniqueMemberName = string.Empty;
	private string m_StopUniqueMemberName;

/// public property for the members

	static public string Property_ID {
		get {
			return ReportingTaskPOV.MEMBER_ID;
		}
	}

	static public string Property_IDReportingTaskReport {
		get {
			return ReportingTaskPOV.MEMBER_IDREPORTINGTASKREPORT;
		}
	}

	static public string Property_IDReportingPov {
		get {
			return ReportingTaskPOV.MEMBER_IDREPORTINGPOV;
		}
	}

	static public string Property_StartUniqueMemberName {
		get {
			return ReportingTaskPOV.MEMBER_STARTUNIQUEMEMBERNAME;
		}
	}

	static public string Property_StopUniqueMemberName {
		get {
			return ReportingTaskPOV.MEMBER_STOPUNIQUEMEMBERNAME;
		}
	}

    //////////////////////
    internal override System.Collections.Specialized.StringCollection DataMembers() {
        System.Collections.Specialized.StringCollection dm = new System.Collections.Specialized.StringCollection(); 
        dm.Add(ReportingTaskPOV.MEMBER_ID);
        dm.Add(ReportingTaskPOV.MEMBER_IDREPORTINGTASKREPORT);
        dm.Add(ReportingTaskPOV.MEMBER_IDREPORTINGPOV);
        dm.Add(ReportingTaskPOV.MEMBER_STARTUNIQUEMEMBERNAME);
        dm.Add(ReportingTaskPOV.MEMBER_STOPUNIQUEMEMBERNAME);
        return dm;
    }// DataMembers

	/// Original ctor. Do not use directly! internal and protected only for being called from 
	/// the appropriate child factory if the collection class.
	protected internal ReportingTaskPOV(DataCollectionBase Parent, bool ReadOnly) : 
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
		return ReportingTaskPOV.MEMBER_ID;
	}// IdentificationColumn

	/// Overriden in the derived classes
	internal override bool IsSsoMember() {
		return ReportingTaskPOV.OBJECTGROUP_SSO;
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
		return ReportingTaskPOV.OBJECT_TYPE;
	} // ObjectType

	/// static method
	static public string ObjectName() {
		return ReportingTaskPOV.OBJECT_TYPE;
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
		m_IDReportingTaskReport = System.Guid.Empty;
		m_IDReportingPov = System.Guid.Empty;
		m_StartUniqueMemberName = string.Empty;
		m_StopUniqueMemberName = null;	
	} // Clear

	/// Returns whether the object supports lazy loading of the properties.		
	internal override bool SupportLazyLoading() {
		return false;
	}// SupportLazyLoading

	/// Initialize the member from a data row
	internal override void RefreshMember(DataRow dr) {
		m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
		m_IDReportingTaskReport = DWConvertion.ToGuid(dr[MEMBER_IDREPORTINGTASKREPORT].ToString());
		m_IDReportingPov = DWConvertion.ToGuid(dr[MEMBER_IDREPORTINGPOV].ToString());
		// The start column is cast without a DBNull check, so a null in the row throws
		// InvalidCastException; the stop column may be null.
		m_StartUniqueMemberName = ((string)dr[MEMBER_STARTUNIQUEMEMBERNAME]);
		if (dr[MEMBER_STOPUNIQUEMEMBERNAME] is System.DBNull){
			m_StopUniqueMemberName = null;
		} else {
			m_StopUniqueMemberName = ((string)dr[MEMBER_STOPUNIQUEMEMBERNAME]);
		} // if
	} // RefreshMember
    //////////////////////

	/// Update all member data to the array that should be inserted into/updated a table. 
	/// The developer should fill all not defaulted and not identity members.
	/// This method is used both in insert and update.
	protected override void UpdateMember(DataTable dt, ref object [] arr)	 {
		arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID ;
		arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGTASKREPORT)] = m_IDReportingTaskReport ;
		arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGPOV)] = m_IDReportingPov ;
		arr[dt.Columns.IndexOf(MEMBER_STARTUNIQUEMEMBERNAME)] = m_StartUniqueMemberName ;
		// A null stop name is written as a plain null rather than DBNull.Value.
		arr[dt.Columns.IndexOf(MEMBER_STOPUNIQUEMEMBERNAME)] = m_StopUniqueMemberName;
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
			// Only checked-out or new objects are saved; otherwise the method returns true without
			// work.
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
	public ReportingTaskPOVs Parent {
		get {			
			this.OnAccess();
			return (ReportingTaskPOVs)this.m_Parent;
		}
	}// Parent

	/// get History collection
	public ReportingTaskPOVHistories History {
		get {
			return this.Root().Factory.CreateReportingTaskPOVHistories(this.Root(), this);
		}
	}// History

	/// IDReportingTaskReport
	public System.Guid IDReportingTaskReport {
		get {
			this.OnAccess();
			return this.m_IDReportingTaskReport;
		}
		set {
			if (this.Root().AllowSetterToRefreshMember) {this.OnAccess(); }
			if (this.CanChange(true)) {
				this.m_IDReportingTaskReport = value;
				this.SetChanged();
			}// if
		}
	}// IDReportingTaskReport

	/// ReportingTaskReport
	public ReportingTaskReport ReportingTaskReport {
		get {
			// The cache is tried first, then a collection filtered on this ID. There is no
			// OnAccess call before the read.
			if (m_IDReportingTaskReport != System.Guid.Empty) {
				ITreeBase obj = Root().Cache.GetObject(m_IDReportingTaskReport);
				if (obj is ReportingTaskReport)  { // already loaded into the cache ?
					return (ReportingTaskReport)obj; 
				}else { // if not found in the cache -> create or get the collection where this object could belong
					string strWhere = DataObjectBase.WC_PREFIX + "ID='" + m_IDReportingTaskReport.ToString().ToUpper() + "'";
					ReportingTaskReports Collection = this.Root().Factory.CreateReportingTaskReports(null, this.IsReadOnly);
					Collection.Init(strWhere);
					return Collection[m_IDReportingTaskReport];
				} // if 
			} else { 
				return null;
			} // if
		}
	}// ReportingTaskReport

	#region ReportingPov

	/// Getter for dereferenciate reference - by value only!
	public System.Guid ReportingPovID {
		get {
			return m_IDReportingPov;
		}
		internal set {
			{
				m_IDReportingPov = value;
			}
		}
	}// ReportingPovID

	/// Fast access method for getting the ReportingPOV by his GUID	
	public ReportingPOV ReportingPov {
		get {
			this.OnAccess();
			if (m_IDReportingPov != System.Guid.Empty) {
				ITreeBase obj = Root().Cache.GetObject(m_IDReportingPov);
				if (obj is ReportingPOV)  { // already loaded into the cache ?
					return (ReportingPOV)obj; 
				}else { // if not found in the cache -> create or get the collection where this object could belong
					string strWhere = DataObjectBase.WC_PREFIX + "ID='" + m_IDReportingPov.ToString().ToUpper() + "'";
					ReportingPOVs Collection = this.Root().Factory.CreateReportingPOVs(null, this.IsReadOnly);
					Collection.Init(strWhere);
					return Collection[m_IDReportingPov];
				} // if 
			} else { 
				// The POV reference is required, so an empty ID throws instead of returning null.
				throw new AlnoLix.Tree.EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ReportingPov");
			} // if
		}
		set {
			if (this.Root().AllowSetterToRefreshMember) {this.OnAccess(); }
			if (this.CanChange(true)) {
				if(value != null) {
					// Only objects from the same tree (same Root instance) are accepted; any other
					// tree throws with both CosIDs.
					if (System.Object.ReferenceEquals(this.Root(), value.Root())) {
						this.m_IDReportingPov = value.Identification();
					}  else {
							throw new AlnoLix.Tree.InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root, 
                                    this.ObjectType(), 
                                    this.Root().CosID, 
                                    value.Root().CosID);
					} // if -same tree
				} else {
					// Null is refused, so the POV link cannot be cleared through this setter.
					throw new AlnoLix.Tools.DWCoreEmptyArgumentException("ReportingPov");
				} // if
				this.SetChanged();
			} // if
		}
	}// ReportingPov
    #endregion ReportingPov

	/// StartUniqueMemberName
	public string StartUniqueMemberName {
		get {
			this.OnAccess();
			return this.m_StartUniqueMemberName;
		}
		set {
			if (this.Root().AllowSetterToRefreshMember) {this.OnAccess(); }
			if (this.CanChange(true)) {
				this.m_StartUniqueMemberName = value;
				this.SetChanged();
			}// if
		}
	}// StartUniqueMemberName

	/// StopUniqueMemberName
	public string StopUniqueMemberName {
		get {
			this.OnAccess();
			return this.m_StopUniqueMemberName;
		}
		set {
			if (this.Root().AllowSetterToRefreshMember) {this.OnAccess(); }
			if (this.CanChange(true)) {
				this.m_StopUniqueMemberName = value;
				this.SetChanged();
			}// if
		}
	}// StopUniqueMemberName
}// class ReportingTaskPOV :

/// collection class. 
/// <summary>
/// </summary>
/// <created>Monday, January 02, 2008</created>

public class ReportingTaskPOVs : DataCollectionBase {
	protected internal ReportingTaskPOVs(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {
	} // ctor

	////////////////////////////
	/// child object by GUID
	public ReportingTaskPOV this[System.Guid key] {
		get {
			this.CheckTimeStamp();
			OnAccess();
			object obj = this.m_diction[key];
			// A missing key gives null unless the root is set to throw, so callers must handle
			// both.
			if ((obj == null) && this.Root().IndexerThrowsException ) {
				throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key );
			} // if
			return (ReportingTaskPOV)obj;
		}
	} // by identification

	/// <summary>/// child object by index in the INTERNAL COLLECTION! not in the view/// </summary>
	public ReportingTaskPOV this[int Index] {
		get {
			int i=-1;
			ReportingTaskPOV obj = null;
			// Without an order list the index follows the dictionary's enumeration order, so it is
			// O(n) and may not match any view.
			if (this.m_orderlist == null ) {
				ReportingTaskPOVsEnumerator en = this.GetEnumerator();
				while (en.MoveNext()){
					i++;
					obj = en.Current;
					if (i == Index){
						return obj;
					} // if
				}
			} else {
				// An index past the end of the order list first appends every dictionary ID not
				// yet listed, each at the next position; with 3 listed and 5 held, IDs go to slots
				// 3 and 4.
				if (Index >= this.m_orderlist.Count) {
					foreach (System.Collections.DictionaryEntry de in m_diction) {
						DataObjectBase member = (DataObjectBase)de.Value ;
						System.Guid id = member.Identification();
						if (!this.m_orderlist.ContainsValue(id)) {
							this.m_orderlist.Add(this.m_orderlist.Count, member.Identification());
						} // if
					}
					} // if
				// An index still out of range after the append, or negative, gives null rather
				// than an exception.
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
	public ReportingTaskPOVsEnumerator GetEnumerator() {
		this.CheckTimeStamp();
		OnAccess();
		return new ReportingTaskPOVsEnumerator(base.GetEnumerator());
	} // GetEnumerator

	/// Returns the collection of the deleted members. The original query provider and the
	/// filter expression the the current collection are used to build the dumpster.
	/// It's the developer's responsibility to Refresh() is 
	/// needed before rummaging the trashcan.
	/// In any case (dumpster empty or not) the membars will be added to the dumpster.
	public ReportingTaskPOVs RummageTrashcan() {
		CheckTimeStamp();
		OnAccess();
		// tresh view - separate cloned instance - new query 
		ReportingTaskPOVs reportingtaskpovs = new ReportingTaskPOVs(null, true);
		reportingtaskpovs.m_isTrash = true;
		reportingtaskpovs.Root(this.Root());
		reportingtaskpovs.m_WhereClause = this.m_WhereClause;
		// Copy matches to auxilary collection
		foreach (object obj in this.m_trashcan)	{
			ReportingTaskPOV member = (ReportingTaskPOV)((System.Collections.DictionaryEntry)obj).Value;
			if (member != null) {
				// Adding to the dictionary throws on a duplicate ID, so the trashcan must not hold
				// two entries with the same identification.
				reportingtaskpovs.m_diction.Add(member.Identification(), member);
			} // if
		} // foreach
		// are there any matches allready in the trash ?
		if (reportingtaskpovs.Count == 0) { 
			try {
				reportingtaskpovs.Refresh(true);	// load data recursively this object
				// add the new objects to the trashcan
				foreach (DataObjectBase obj in reportingtaskpovs) {
					this.m_trashcan[obj.Identification()] = obj;
				} // foreach
			} // try
			catch (Exception e) {
                AlnoLix.Tools.Log.LOG.WriteError(e); 
			}// catch
		}// if - dumpster
		if (reportingtaskpovs.Count == 0) { // still no luck - return nothing
			// An empty result gives null, never an empty collection.
			return null;
		} else {
			return reportingtaskpovs;
		} // if
	} // RummageTrashcan
	
	#region Misc

	/// Get the type of the objects stored in the collection.
	public override string ObjectType() {
		return ReportingTaskPOV.OBJECT_TYPE;
	} // ObjectType

	/// Note this is an abstract method
	internal override string IdentificationColumn() {
		return ReportingTaskPOV.MEMBER_ID;
	} // IdentificationColumn

	/// Overriden - SSO sp are taken/are not from the child object.
	internal override bool IsSsoMember() {
		return ReportingTaskPOV.OBJECTGROUP_SSO ;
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
	internal ReportingTaskReport Parent {
		get {
			return (ReportingTaskReport)this.m_Parent;
		}
	} // Parent
    
	#endregion Misc

/// Create class-type instance from the datarow and returns it

	/// fill a object from a DB data row
	protected internal override DataObjectBase CreateMember(DataRow dr) {
        // The ID must parse as a GUID; a malformed or null ID throws here, outside the try block.
        System.Guid id = new System.Guid(dr[this.IdentificationColumn()].ToString());
		ReportingTaskPOV child = this.Root().Factory.CreateReportingTaskPOV(id, this, this.IsReadOnly);
		// A child that is already valid or checked out is not overwritten from the row, so local
		// edits survive a reload.
		if ((child != null) && (!child.IsValid) && (!child.IsCheckedout)) {
			child.Refresh(dr);
		} // if
		try // only if it is available		
		{
			// A row without StampStatus is passed over without error, leaving the status and
			// PostInitialize untouched.
			AlnoLix.ServerAPI.Database.EObjectStatus child_status = (AlnoLix.ServerAPI.Database.EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
			child.InitStatus(child_status, false);// status
			child.PostInitialize();
		} // try
		catch (Exception) {} // catch
		return child;
	} // CreateMember

	/// Add a new member with new guid.
	public ReportingTaskPOV Add() {
		return Add(System.Guid.NewGuid());
	} // Add

	/// Add a member with guid specified as 2nd parameter.
	/// Use this method ONLY if id-s are provided and not the Db generi ones.
	public ReportingTaskPOV Add(System.Guid id) {
		OnAccess();
		ReportingTaskPOV child = null;
        if (!this.IsReadOnly) {
			ReportingTaskPOV newchild = this.Root().Factory.CreateReportingTaskPOV(id, this, this.IsReadOnly);
			if (newchild != null) {
				newchild.InitStatus(EObjectStatus.New, true);
                    // The new POV is tied to the owning task report by taking the parent's ID, so
                    // the collection must have a parent; one built with a null parent, like the
                    // trash view, would fail here.
                    newchild.IDReportingTaskReport = this.m_Parent.Identification();
				// InitStatus comes before setting the parent ID and PostInitialize after it, so
				// this assignment happens while the status is ignored.
				newchild.PostInitialize(); // Ignore Status till next Call
				this.AddMemberToCollection(newchild); 
				child = newchild;
			} // if
        } else {
            // A read-only collection throws instead of returning null.
            throw new CollectionIsReadOnlyException(this.ObjectType());
        }// if

		return child;
	} // Add

	//////////////////////////////////
	/// derived enumerator. Contains the current
	/// implementation of the enumerator - 
	/// it's always CURRENT - not affected by transactions.

	public class ReportingTaskPOVsEnumerator {

		private System.Collections.IEnumerator baseEnumerator;

		/// ctor
		public ReportingTaskPOVsEnumerator(System.Collections.IEnumerator baseEnum){
			baseEnumerator = baseEnum;
		} // ctor

		/// return false on EOF.
		public bool MoveNext() {
			return baseEnumerator.MoveNext();
		} // MoveNext

		/// get the current member typed reference.
		public ReportingTaskPOV Current {
			get {
				object obj = baseEnumerator.Current;
				// The base enumerator yields DictionaryEntry values; the typed object is the
				// entry's Value.
				return (ReportingTaskPOV)((System.Collections.DictionaryEntry)obj).Value ;
			}
		} // Current

		/// Standard implementation of the .Reset() call. Be default the enumerator is
		/// CURRENT.
		public void Reset() {
			baseEnumerator.Reset();
		} // Reset

	} // ReportingTaskPOVsEnumerator
}// ReportingTaskPOVs :

} // namespace
