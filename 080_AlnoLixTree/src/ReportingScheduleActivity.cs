/*
 * Holds one recorded run of a reporting schedule (execution time, duration, result type, message,
 * XML result) as a data object, plus two collections of per-user and per-role settings for a
 * reporting book. RefreshMember copies the eager columns from a DataRow, and XMLResult is filled
 * separately by LoadLazy on first read, so the flags m_Lazy_XMLResult and m_Changed_XMLResult
 * track whether that text is in memory and whether it was edited. UpdateMember writes every field
 * back into a row array, pulling the lazy text in first, and UpdateMemberFinished then clears the
 * edit flag. Each collection keeps its members in m_diction by Guid, with an optional m_orderlist
 * for positional access. New members come from Add, rows become members through CreateMember, and
 * RummageTrashcan returns deleted members as a separate read-only collection.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Collections.Generic;
using System.Reflection;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree {
    #region Data Classes

    /// <summary>
    /// Auto generated
    /// </summary> 
    public class ReportingScheduleActivity : DataObjectBase
    {
        #region ### OBJECT CONSTANTS ###

        internal const string CLASSNAME = "ReportingScheduleActivity";
        internal const string OBJECT_TYPE = "ReportingScheduleActivity";
        /// <summary>
        /// Returned by IsSsoMember.
        /// </summary>
        internal const bool OBJECTGROUP_SSO = false;

        /// <summary>
        /// Column names used as keys into DataRow and DataTable in RefreshMember, UpdateMember and
        /// LoadLazy; a rename here must match the table schema.
        /// </summary>
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDREPORTINGSCHEDULE = "IDReportingSchedule";
        internal const string MEMBER_EXECUTIONTIME = "ExecutionTime";
        internal const string MEMBER_DURATION = "Duration";
        internal const string MEMBER_IDSCHEDULERESULTTYPE = "IDScheduleResultType";
        internal const string MEMBER_MESSAGE = "Message";
        internal const string MEMBER_XMLRESULT = "XMLResult";
        internal const string MEMBER_IDXMLRESULTDEFINITION = "IDXMLResultDefinition";

        /// <summary>
        /// Public read-only access to the same column names, one getter per MEMBER_ constant.
        /// </summary>
        public static string Property_ID { get { return ReportingScheduleActivity.MEMBER_ID; } }

        public static string Property_IDReportingSchedule { get { return ReportingScheduleActivity.MEMBER_IDREPORTINGSCHEDULE; } }

        public static string Property_ExecutionTime { get { return ReportingScheduleActivity.MEMBER_EXECUTIONTIME; } }

        public static string Property_Duration { get { return ReportingScheduleActivity.MEMBER_DURATION; } }

        public static string Property_IDScheduleResultType { get { return ReportingScheduleActivity.MEMBER_IDSCHEDULERESULTTYPE; } }

        public static string Property_Message { get { return ReportingScheduleActivity.MEMBER_MESSAGE; } }

        public static string Property_XMLResult { get { return ReportingScheduleActivity.MEMBER_XMLRESULT; } }

        public static string Property_IDXMLResultDefinition { get { return ReportingScheduleActivity.MEMBER_IDXMLRESULTDEFINITION; } }
        #endregion

        #region ### PROPERTY COLLECTION ###
        /// <summary>
        /// Builds a new collection on every call listing all eight columns, XMLResult included even
        /// though RefreshMember skips it and LoadLazy reads it instead.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            return new StringCollection {MEMBER_ID,MEMBER_IDREPORTINGSCHEDULE,MEMBER_EXECUTIONTIME,MEMBER_DURATION,MEMBER_IDSCHEDULERESULTTYPE,MEMBER_MESSAGE,MEMBER_XMLRESULT,MEMBER_IDXMLRESULTDEFINITION };
        }
        #endregion

        #region ### CLASS MEMBERS ###

    
        private Guid m_ID;
        private Guid m_IDReportingSchedule;
        /// <summary>
        /// Starts as the construction time until RefreshMember or the setter replaces it; Clear
        /// resets neither this nor m_Duration.
        /// </summary>
        private DateTime m_ExecutionTime = DateTime.Now;
        private double m_Duration;
        private Guid m_IDScheduleResultType;
        private string m_Message;
        
        
        /// <summary>
        /// m_Lazy_XMLResult is true once the text is in memory, whether loaded or set;
        /// m_Changed_XMLResult is true from the setter until UpdateMemberFinished, and keeps
        /// FreeUnchangedLazyProperties from dropping an unsaved edit.
        /// </summary>
        private string m_XMLResult;
        private bool m_Lazy_XMLResult = false;
        private bool m_Changed_XMLResult = false;
        
        /// <summary>
        /// Guid.Empty means no definition; UpdateMember stores that case as DBNull and
        /// RefreshMember maps DBNull back to Guid.Empty.
        /// </summary>
        private Guid m_IDXMLResultDefinition;
        
        #endregion

        #region ### CLASS FUNCTIONS ###
        protected internal ReportingScheduleActivity(DataCollectionBase Parent, bool ReadOnly)
            :
            base(Parent, ReadOnly)
        {
        }

        public override Guid Identification() { return m_ID; }
        internal override void Identification(Guid ID) { this.m_ID = ID; }
        internal override string IdentificationColumn() { return MEMBER_ID; }
        internal override bool IsSsoMember() { return OBJECTGROUP_SSO; }
        internal override bool MultipleParentType() { return true; }

        public override string IdentificationName() { return string.Empty; }

        public override string ObjectType() { return "ReportingScheduleActivity";}

        public static string ObjectName() { return "ReportingScheduleActivity"; }


        protected override void RefreshCollections() {
            if (ID != Guid.Empty) {
            }
        }

        protected override bool MakeNameUnique() { return false; }

        /// <summary>
        /// Runs the base reset first, then clears the reference IDs, message and lazy XML state, so
        /// a cleared object will reload XMLResult on next access.
        /// </summary>
        protected internal override void Clear() {
            base.Clear();
            m_IDReportingSchedule = Guid.Empty;
            m_IDScheduleResultType = Guid.Empty;
            m_Message = null;
            m_XMLResult = null;
            m_Lazy_XMLResult = false;
            m_Changed_XMLResult = false;
            m_IDXMLResultDefinition = Guid.Empty;
        }


        /// <summary>
        /// XMLResult is the one member handled lazily; see LoadLazy and
        /// FreeUnchangedLazyProperties.
        /// </summary>
        internal override bool SupportLazyLoading() { return true; }
        internal override void RefreshMember(DataRow dr) {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDReportingSchedule = DWConvertion.ToGuid(dr[MEMBER_IDREPORTINGSCHEDULE].ToString());
            m_ExecutionTime = (DateTime)dr[MEMBER_EXECUTIONTIME];
            m_Duration = Convert.ToDouble(dr[MEMBER_DURATION]);
            m_IDScheduleResultType = DWConvertion.ToGuid(dr[MEMBER_IDSCHEDULERESULTTYPE].ToString());
            if (!(dr[MEMBER_MESSAGE] is DBNull)) m_Message = (string)dr[MEMBER_MESSAGE];
            else m_Message = null;
            if (!(dr[MEMBER_IDXMLRESULTDEFINITION] is DBNull)) m_IDXMLResultDefinition = DWConvertion.ToGuid(dr[MEMBER_IDXMLRESULTDEFINITION].ToString());
            else m_IDXMLResultDefinition = Guid.Empty;
        }

        /// <summary>
        /// Loads the lazy text before filling the array when it is not in memory and LazyLoaded()
        /// is false; otherwise m_XMLResult would still be null and that null would go into the
        /// XMLResult slot.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr) {
            if(!m_Lazy_XMLResult && !LazyLoaded()) LoadLazyProperties(true);
            // Each value lands at the index of its column name in dt; IndexOf returns -1 for a
            // missing column, which makes the array store throw IndexOutOfRangeException.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGSCHEDULE)] = this.m_IDReportingSchedule;
            arr[dt.Columns.IndexOf(MEMBER_EXECUTIONTIME)] = this.m_ExecutionTime;
            arr[dt.Columns.IndexOf(MEMBER_DURATION)] = this.m_Duration;
            arr[dt.Columns.IndexOf(MEMBER_IDSCHEDULERESULTTYPE)] = this.m_IDScheduleResultType;
            arr[dt.Columns.IndexOf(MEMBER_MESSAGE)] = this.m_Message;
            arr[dt.Columns.IndexOf(MEMBER_XMLRESULT)] = this.m_XMLResult;
            // Mirrors RefreshMember: an empty definition ID is written as DBNull rather than as a
            // zero Guid.
            if (m_IDXMLResultDefinition == System.Guid.Empty) arr[dt.Columns.IndexOf(MEMBER_IDXMLRESULTDEFINITION)] = System.DBNull.Value;
            else arr[dt.Columns.IndexOf(MEMBER_IDXMLRESULTDEFINITION)] = this.m_IDXMLResultDefinition;
        }

        /// <summary>
        /// Clears the XMLResult edit flag once the update has run, so the text becomes eligible for
        /// release again.
        /// </summary>
        protected override void UpdateMemberFinished() {
            
            m_Changed_XMLResult = false;
            
        }

        /// <summary>
        /// Does nothing unless IsValid. The condition reduces to "not yet loaded, or refresh
        /// requested": already loaded with refresh false keeps the in-memory value, while refresh
        /// true rereads it and clears the edit flag, dropping any unsaved edit.
        /// </summary>
        protected override void LoadLazy(DataRow dr, bool refresh) {
            if (IsValid)
            {
                if (!m_Lazy_XMLResult || (m_Lazy_XMLResult && refresh != false))
                {
                    if (!(dr[MEMBER_XMLRESULT] is DBNull)) m_XMLResult =(string)dr[MEMBER_XMLRESULT];
                    else m_XMLResult = null;
                    m_Lazy_XMLResult = true;
                    m_Changed_XMLResult = false;
                }
            }
        }

        /// <summary>
        /// Releases the XML text only when it is loaded and unedited; an edited value stays until
        /// UpdateMemberFinished clears its flag.
        /// </summary>
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            if (m_Lazy_XMLResult && !m_Changed_XMLResult)
            {
                m_Lazy_XMLResult=false;
                m_XMLResult=null;
            }
        }
        /// <summary>
        /// Has no child collections, so it only calls Update when the object is valid and either
        /// checked out or new; it returns false only when that Update returns false, and true in
        /// every other case.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException) {
            if (IsValid){
                if (IsCheckedout||IsNew){
                    if (!this.Update(throwException)){
                        return false;}}}
            return true;
        }
        #endregion

        #region ### INTERFACE MEMBERS ###

        #region ### DATA MEMBERS ###
        /// <summary>
        /// Read-only and, unlike the other getters, does not call OnAccess.
        /// </summary>
        public Guid ID
        {
            get{
                return this.m_ID;
            }
            
        }

        /// <summary>
        /// Casts m_Parent, so a parent of another collection type throws InvalidCastException.
        /// </summary>
        public ReportingScheduleActivitys Parent { get { OnAccess(); return (ReportingScheduleActivitys)m_Parent; } }
        /// <summary>
        /// Builds a new history collection through the factory on every access; callers that need
        /// it twice should keep the result.
        /// </summary>
        public ReportingScheduleActivityHistories History { get { return this.Root().Factory.CreateReportingScheduleActivityHistories(this.Root(), this); } }

        /// <summary>
        /// Setters share one pattern: OnAccess runs only when Root().AllowSetterToRefreshMember is
        /// set, and the field and SetChanged are touched only when CanChange(true) returns true.
        /// </summary>
        public Guid IDReportingSchedule
        {
            get {
                OnAccess();
                return this.m_IDReportingSchedule;
            }
            set {
                if (Root().AllowSetterToRefreshMember) OnAccess();
                if (CanChange(true)) {
                    this.m_IDReportingSchedule=value;
                    this.SetChanged();}
            }
        }

        /// <summary>
        /// Returns null for an empty ID; otherwise it tries the root cache first and, on a miss,
        /// loads a temporary collection filtered on the ID in upper-case Guid text and returns its
        /// entry.
        /// </summary>
        public ReportingSchedule ReportingSchedule
        {
            get {
                this.OnAccess();
                if (this.m_IDReportingSchedule != Guid.Empty) {
                    ITreeBase it = this.Root().Cache.GetObject(this.m_IDReportingSchedule);
                    if (it is ReportingSchedule) {
                        return (ReportingSchedule)it;
                    }
                    else {
                        ReportingSchedules tmp = this.Root().Factory.CreateReportingSchedules(null, IsReadOnly);
                        tmp.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDReportingSchedule.ToString().ToUpper() + "'");
                        return tmp[this.m_IDReportingSchedule];
                    }
                }
                return null;
            }
        }

        public DateTime ExecutionTime
        {
            get{
                OnAccess();
                return this.m_ExecutionTime;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember) OnAccess();
                if (CanChange(true)) {
                    this.m_ExecutionTime=value;
                    this.SetChanged();}
            }
            
        }

        public double Duration
        {
            get{
                OnAccess();
                return this.m_Duration;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember) OnAccess();
                if (CanChange(true)) {
                    this.m_Duration=value;
                    this.SetChanged();}
            }
            
        }
        /// <summary>
        /// Maps the stored Guid to an enum value by reflection: it scans every public static field
        /// of EReportingScheduleResultType for an EnumMetaIdentificationAttribute whose ID equals
        /// the Guid's upper-case "D" text. The comparison is ordinal, so an attribute ID in lower
        /// case never matches. The first match wins; with no match the result is Unknown.
        /// </summary>
        public EReportingScheduleResultType ScheduleResultTypeEnum{
		   get{
				OnAccess();
				System.Type t = typeof(EReportingScheduleResultType);
				FieldInfo[] fis = t.GetFields(BindingFlags.Public|BindingFlags.Static);
				object[] attributesv;
				for (int i = 0; i< fis.Length; i++){
					attributesv = fis[i].GetCustomAttributes(false);
					for (int y = 0; y< attributesv.Length; y++){
						// Exact type comparison, so attributes derived from
						// EnumMetaIdentificationAttribute are not recognized.
						if (attributesv[y].GetType() == typeof(EnumMetaIdentificationAttribute)) {
							if (this.m_IDScheduleResultType.ToString().ToUpper() == ((EnumMetaIdentificationAttribute)attributesv[y]).ID) return  (EReportingScheduleResultType)fis[i].GetValue(fis[i]);}}}
				return EReportingScheduleResultType.Unknown;
			}
			// Looks up the enum field named by value.ToString(); a value that is no named member
			// formats as a number, GetField returns null and nothing changes. This setter does not
			// call CanChange. A non-Guid attribute ID makes new Guid throw FormatException, and
			// SetChanged runs once per matching attribute.
			set{
				if (Root().AllowSetterToRefreshMember) OnAccess();
				System.Type t = (value.GetType());
				FieldInfo fi = t.GetField(value.ToString(),BindingFlags.Public|BindingFlags.Static);
				if (fi != null){
					object[] attributes = fi.GetCustomAttributes(false);
        		   for (int i = 0; i< attributes.Length; i++){
						if (attributes[i].GetType() == typeof(EnumMetaIdentificationAttribute)) {
							this.m_IDScheduleResultType=new Guid(((EnumMetaIdentificationAttribute)attributes[i]).ID);
							this.SetChanged();}}}
			}
		}

        /// <summary>
        /// Raw access to the result type ID without OnAccess; the internal setter also skips
        /// CanChange and SetChanged.
        /// </summary>
        public Guid ScheduleResultTypeID
        {
            get
            {
                return this.m_IDScheduleResultType;
            }
            internal set
            {
                this.m_IDScheduleResultType = value;
            }
        }


        /// <summary>
        /// Unlike ReportingSchedule, an empty ID throws EmptyMemberPropertyException instead of
        /// returning null; the lookup is the same, cache first and then a filtered load.
        /// </summary>
        public ReportingScheduleResultType ScheduleResultType
        {
            get {
                OnAccess();
                if (this.m_IDScheduleResultType != Guid.Empty) {
                    ITreeBase it = this.Root().Cache.GetObject(this.m_IDScheduleResultType);
                    if (it is ReportingScheduleResultType) {
                        return (ReportingScheduleResultType)it;
                    }
                    else {
                        ReportingScheduleResultTypes tmp = this.Root().Factory.CreateReportingScheduleResultTypes(null, IsReadOnly);
                        tmp.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDScheduleResultType.ToString().ToUpper() + "'");
                        return tmp[this.m_IDScheduleResultType];
                    }

                } else throw new AlnoLix.Tree.EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ScheduleResultType");
            }
            // A null value throws DWCoreEmptyArgumentException, and a value from another root
            // throws InconsistentMemberPropertyException; SetChanged is reached only after a
            // successful assignment inside the CanChange branch.
            set
            {
                if (Root().AllowSetterToRefreshMember) OnAccess();
                if (CanChange(true)) {
                    if (value != null) {
                        if (this.Root() == value.Root()) this.m_IDScheduleResultType = value.Identification();
                        else throw new AlnoLix.Tree.InconsistentMemberPropertyException(AlnoLix.Tree.InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
                    } else throw new  AlnoLix.Tools.DWCoreEmptyArgumentException("ScheduleResultType"); this.SetChanged();}
            }
        }

        public string Message
        {
            get{
                OnAccess();
                return this.m_Message;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember) OnAccess();
                if (CanChange(true)) {
                    this.m_Message=value;
                    this.SetChanged();}
            }
            
        }

        /// <summary>
        /// The first read loads the text through LoadLazyProperties when neither the member flag
        /// nor LazyLoaded() shows it is present.
        /// </summary>
        public string XMLResult
        {
            get{
                OnAccess();
                if(!m_Lazy_XMLResult && !LazyLoaded()) LoadLazyProperties(true);
                return this.m_XMLResult;
            }
            // Marking the text both loaded and changed keeps LoadLazy without refresh from
            // overwriting it and keeps FreeUnchangedLazyProperties from discarding it before it is
            // saved.
            set
            {
                if (Root().AllowSetterToRefreshMember) OnAccess();
                if (CanChange(true)) {
                    this.m_XMLResult=value;
                    this.m_Lazy_XMLResult=true;
                    this.m_Changed_XMLResult = true;
                    this.SetChanged();}
            }
        }

        /// <summary>
        /// Same raw-access rules as ScheduleResultTypeID.
        /// </summary>
        public Guid XMLResultDefinitionID
        {
            get
            {
                return this.m_IDXMLResultDefinition;
            }
            internal set
            {
                this.m_IDXMLResultDefinition = value;
            }
        }

        /// <summary>
        /// Returns null when no definition is set; otherwise cache first, then a filtered load of
        /// XMLTypes.
        /// </summary>
        public XMLType XMLResultDefinition
        {
            get
            {
                OnAccess();
                if (this.m_IDXMLResultDefinition != Guid.Empty)
                {
                    ITreeBase it = this.Root().Cache.GetObject(this.m_IDXMLResultDefinition);
                    if (it is XMLType)
                    {
                        return (XMLType)it;
                    }
                    else
                    {
                        XMLTypes tmp = this.Root().Factory.CreateXMLTypes(null, IsReadOnly);
                        tmp.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDXMLResultDefinition.ToString().ToUpper() + "'");
                        return tmp[this.m_IDXMLResultDefinition];
                    }

                }
                return null;
            }
            // Unlike ScheduleResultType, a null value or one from another root does not throw but
            // clears the ID to Guid.Empty; SetChanged runs in all three cases when CanChange(true)
            // is true.
            set
            {
                if (Root().AllowSetterToRefreshMember) OnAccess();
                if (CanChange(true)) {
                    if (value != null) {
                        if (this.Root() == value.Root()) this.m_IDXMLResultDefinition = value.Identification();
                        else this.m_IDXMLResultDefinition = System.Guid.Empty;
                    } else this.m_IDXMLResultDefinition = System.Guid.Empty; this.SetChanged();}
            }
        }
        
        #endregion

        #endregion
    }
    #endregion

    #region Collection Classes

    /// <summary> 
    /// Auto generated 
    /// </summary> 
    public class ReportingBookUserSettings : DataCollectionBase
    {
        protected internal ReportingBookUserSettings( DataObjectBase Parent, bool ReadOnly)
            : 
            base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Checks the timestamp and access first; a key that yields null returns null, or throws
        /// MemberDoesNotExistOrIsNotAccessibleException when Root().IndexerThrowsException is true.
        /// </summary>
        public ReportingBookUserSetting this[ Guid key ]
		{
            get
            {
                this.CheckTimeStamp();
                OnAccess();
                object i = m_diction[key];
                if ((i == null) && (Root().IndexerThrowsException == true )) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                return (ReportingBookUserSetting)i;
            }
        }

        /// <summary>
        /// Without m_orderlist it walks the enumerator and returns the Index-th member, so each
        /// call costs up to Index steps and a negative or too large Index gives null.
        /// </summary>
        public ReportingBookUserSetting this[ int Index ]
		{
            get
            {
                
				int i = -1;
				ReportingBookUserSetting d = null;
				if (m_orderlist == null)
				{
					ReportingBookUserSettings.ReportingBookUserSettingsEnumerator enm = this.GetEnumerator();
					while( enm.MoveNext() )
					{
						i++;
						d = enm.Current;
						if (i == Index) return d;
				   }
				}
				else
				{
					// Members added since the order list was built are appended at the next free
					// positions. Example: three ordered entries, Index 4 and two new members give
					// them positions 3 and 4, and the second one is returned.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = (DataObjectBase)de.Value;
							Guid gid = dob.Identification();
							if (!m_orderlist.ContainsValue(gid)) m_orderlist.Add(m_orderlist.Count,dob.Identification());
                  }
					}
					if (Index < m_orderlist.Count) {
						Guid id = m_orderlist[Index];
						// Goes through the Guid indexer, so the IndexerThrowsException rule
						// applies here too.
						return this[id];
					}
				}
				return null;
            }
        }


        /// <summary>
        /// The typed enumerator lets foreach over this collection yield ReportingBookUserSetting
        /// values instead of DictionaryEntry items.
        /// </summary>
        public ReportingBookUserSettings.ReportingBookUserSettingsEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            OnAccess();
            return new ReportingBookUserSettings.ReportingBookUserSettingsEnumerator(base.GetEnumerator());
        }
        
        /// <summary>
        /// Builds a separate read-only trash collection with no parent, sharing this collection's
        /// root and where clause, filled from m_trashcan. If that yields nothing it refreshes from
        /// the store and copies the results back into m_trashcan, so later calls can use them
        /// without a refresh. Errors are logged and swallowed, and an empty result returns null
        /// rather than an empty collection.
        /// </summary>
        public ReportingBookUserSettings RummageTrashcan()
        {
            this.CheckTimeStamp();
            OnAccess();
            ReportingBookUserSettings trash = new ReportingBookUserSettings(null, true);
            trash.m_isTrash = true;
            trash.Root(this.Root());
            trash.m_WhereClause = this.m_WhereClause;
            foreach (object o in m_trashcan)
            {
                ReportingBookUserSetting d = (ReportingBookUserSetting)((System.Collections.DictionaryEntry)o).Value;
                if (d != null) trash.m_diction.Add(d.Identification(), d);
            }
            if (trash.Count == 0)
            {
                try
                {
                    trash.Refresh(true);
                    foreach (DataObjectBase member in trash)
                    {
                        this.m_trashcan[member.Identification()] = member;
                    }
                }
                catch (System.Exception e)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(e);
                }
            }
            if (trash.Count == 0) return null;
            return trash;
        }

        /// <summary>
        /// This string, not the class name, is what the exceptions above and below receive.
        /// </summary>
        public override string ObjectType() { return "ReportingObjectUserSetting"; }
        internal override string IdentificationColumn() { return "ID"; }
        internal override bool IsSsoMember() { return false; }
        internal override bool MultipleParentType() { return true; }
        internal override bool CheckoutEnabled() { return true; }
        internal ReportingBook Parent { get{return (ReportingBook)m_Parent;}}

        /// <summary>
        /// The ID column is parsed with new Guid, so a DBNull or malformed value throws
        /// FormatException. The row is copied only into a member that is not valid and not checked
        /// out, which keeps checked-out edits in place. Any failure while reading StampStatus or
        /// initializing is swallowed, and the member is then returned without status or
        /// post-initialization.
        /// </summary>
        protected internal override DataObjectBase CreateMember (System.Data.DataRow dr)
        {
            System.Guid cosID = new System.Guid (dr[IdentificationColumn()].ToString());
            ReportingBookUserSetting cosMember = Root().Factory.CreateReportingBookUserSetting(cosID, this, IsReadOnly);
            if (cosMember != null && !cosMember.IsValid && !cosMember.IsCheckedout) cosMember.Refresh(dr);
            try
            {
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                cosMember.InitStatus(status, false);
                cosMember.PostInitialize();
            }
            catch { }
            return cosMember;
        }

        /// <summary>
        /// Generates a fresh Guid and delegates to Add(Guid).
        /// </summary>
        public ReportingBookUserSetting Add()
        {
            return Add(System.Guid.NewGuid());
        }
        /// <summary>
        /// A read-only collection throws CollectionIsReadOnlyException. If the factory returns
        /// null, null is returned and nothing is added. The new member is linked to the parent's ID
        /// through IDFolderReport, so m_Parent must be set. It is then post-initialized and added.
        /// </summary>
        public ReportingBookUserSetting Add(System.Guid id)
        {
            OnAccess();
            System.Guid cosID = id;
            ReportingBookUserSetting cosMember = null;
            if (!IsReadOnly)
            {
                cosMember = Root().Factory.CreateReportingBookUserSetting(cosID, this, IsReadOnly);
                if (cosMember != null)
                {
                    cosMember.InitStatus(EObjectStatus.New, true);
                    cosMember.IDFolderReport = this.m_Parent.Identification();
                    cosMember.PostInitialize();
                    AddMemberToCollection(cosMember);
                }
            }
            else
            {
                throw new AlnoLix.Tree.CollectionIsReadOnlyException(this.ObjectType());
            }
            return cosMember;
        }

        #region Native Enumerator

        /// <summary>
        /// Wraps the base enumerator, whose items are DictionaryEntry pairs; Current returns the
        /// entry's value cast to the member type, and Reset passes straight through.
        /// </summary>
        public class ReportingBookUserSettingsEnumerator 
        {
    
            private System.Collections.IEnumerator baseEnumerator;
            
            public ReportingBookUserSettingsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public ReportingBookUserSetting Current { 
                get
                {
                    object current = baseEnumerator.Current;
                    return (ReportingBookUserSetting)((System.Collections.DictionaryEntry)current).Value;}
            }
            public void Reset()  { this.baseEnumerator.Reset(); }
        }
        #endregion
    }
    /// <summary> 
    /// Auto generated 
    /// </summary> 
    public class ReportingBookRoleSettings : DataCollectionBase
    {
        /// <summary>
        /// The members below repeat ReportingBookUserSettings for ReportingBookRoleSetting members,
        /// with the same rules.
        /// </summary>
        protected internal ReportingBookRoleSettings( DataObjectBase Parent, bool ReadOnly)
            : 
            base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Null for a missing key, or MemberDoesNotExistOrIsNotAccessibleException when
        /// Root().IndexerThrowsException is true.
        /// </summary>
        public ReportingBookRoleSetting this[ Guid key ]
		{
            get
            {
                this.CheckTimeStamp();
                OnAccess();
                object i = m_diction[key];
                if ((i == null) && (Root().IndexerThrowsException == true )) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                return (ReportingBookRoleSetting)i;
            }
        }

        /// <summary>
        /// Walks the enumerator when there is no order list, otherwise appends unlisted members and
        /// resolves the position through the Guid indexer.
        /// </summary>
        public ReportingBookRoleSetting this[ int Index ]
		{
            get
            {
                
				int i = -1;
				ReportingBookRoleSetting d = null;
				if (m_orderlist == null)
				{
					ReportingBookRoleSettings.ReportingBookRoleSettingsEnumerator enm = this.GetEnumerator();
					while( enm.MoveNext() )
					{
						i++;
						d = enm.Current;
						if (i == Index) return d;
				   }
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = (DataObjectBase)de.Value;
							Guid gid = dob.Identification();
							if (!m_orderlist.ContainsValue(gid)) m_orderlist.Add(m_orderlist.Count,dob.Identification());
                  }
					}
					if (Index < m_orderlist.Count) {
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
            }
        }


        public ReportingBookRoleSettings.ReportingBookRoleSettingsEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            OnAccess();
            return new ReportingBookRoleSettings.ReportingBookRoleSettingsEnumerator(base.GetEnumerator());
        }
        
        /// <summary>
        /// Same trash logic: existing trash first, one refresh if empty with results cached back
        /// into m_trashcan, errors logged, null when empty.
        /// </summary>
        public ReportingBookRoleSettings RummageTrashcan()
        {
            this.CheckTimeStamp();
            OnAccess();
            ReportingBookRoleSettings trash = new ReportingBookRoleSettings(null, true);
            trash.m_isTrash = true;
            trash.Root(this.Root());
            trash.m_WhereClause = this.m_WhereClause;
            foreach (object o in m_trashcan)
            {
                ReportingBookRoleSetting d = (ReportingBookRoleSetting)((System.Collections.DictionaryEntry)o).Value;
                if (d != null) trash.m_diction.Add(d.Identification(), d);
            }
            if (trash.Count == 0)
            {
                try
                {
                    trash.Refresh(true);
                    foreach (DataObjectBase member in trash)
                    {
                        this.m_trashcan[member.Identification()] = member;
                    }
                }
                catch (System.Exception e)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(e);
                }
            }
            if (trash.Count == 0) return null;
            return trash;
        }

        /// <summary>
        /// This string is what the exceptions in this collection report.
        /// </summary>
        public override string ObjectType() { return "ReportingObjectRoleSetting"; }
        internal override string IdentificationColumn() { return "ID"; }
        internal override bool IsSsoMember() { return false; }
        internal override bool MultipleParentType() { return true; }
        internal override bool CheckoutEnabled() { return true; }
        internal ReportingBook Parent { get{return (ReportingBook)m_Parent;}}

        /// <summary>
        /// Same row-to-member rules: refresh only a member that is not valid and not checked out,
        /// swallow status and initialization failures.
        /// </summary>
        protected internal override DataObjectBase CreateMember (System.Data.DataRow dr)
        {
            System.Guid cosID = new System.Guid (dr[IdentificationColumn()].ToString());
            ReportingBookRoleSetting cosMember = Root().Factory.CreateReportingBookRoleSetting(cosID, this, IsReadOnly);
            if (cosMember != null && !cosMember.IsValid && !cosMember.IsCheckedout) cosMember.Refresh(dr);
            try
            {
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                cosMember.InitStatus(status, false);
                cosMember.PostInitialize();
            }
            catch { }
            return cosMember;
        }

        public ReportingBookRoleSetting Add()
        {
            return Add(System.Guid.NewGuid());
        }
        /// <summary>
        /// Throws when read-only, returns null without adding when the factory gives null, and
        /// otherwise links the new member to the parent via IDFolderReport before adding it.
        /// </summary>
        public ReportingBookRoleSetting Add(System.Guid id)
        {
            OnAccess();
            System.Guid cosID = id;
            ReportingBookRoleSetting cosMember = null;
            if (!IsReadOnly)
            {
                cosMember = Root().Factory.CreateReportingBookRoleSetting(cosID, this, IsReadOnly);
                if (cosMember != null)
                {
                    cosMember.InitStatus(EObjectStatus.New, true);
                    cosMember.IDFolderReport = this.m_Parent.Identification();
                    cosMember.PostInitialize();
                    AddMemberToCollection(cosMember);
                }
            }
            else
            {
                throw new AlnoLix.Tree.CollectionIsReadOnlyException(this.ObjectType());
            }
            return cosMember;
        }

        #region Native Enumerator

        /// <summary>
        /// Typed wrapper over the DictionaryEntry enumerator, as in the user settings collection.
        /// </summary>
        public class ReportingBookRoleSettingsEnumerator 
        {
    
            private System.Collections.IEnumerator baseEnumerator;
            
            public ReportingBookRoleSettingsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            public bool MoveNext() { return baseEnumerator.MoveNext(); }
            public ReportingBookRoleSetting Current { 
                get
                {
                    object current = baseEnumerator.Current;
                    return (ReportingBookRoleSetting)((System.Collections.DictionaryEntry)current).Value;}
            }
            public void Reset()  { this.baseEnumerator.Reset(); }
        }
        #endregion
    }
    #endregion 
}
