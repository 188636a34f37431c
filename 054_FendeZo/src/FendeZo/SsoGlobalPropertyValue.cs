/*
 * Defines COM-visible data and history objects for SSO settings and repository roles, built on the
 * shared DataObjectBase and HistoryBase machinery. SsoGlobalPropertyValue and
 * SsoCustomGroupManualGroup are editable rows: RefreshMember fills their fields from a DataRow,
 * UpdateMember writes them back into a column-indexed array, and reference properties turn a
 * stored GUID into an object by initialising a new collection filtered on that ID.
 * SsoGlobalPropertyValue keeps XmlValue and BinaryValue out of RefreshMember and loads them on
 * first read through LoadLazy, tracking each with its own flag. The history classes are read-only
 * snapshots whose getters check Loaded before returning a field. SsoCustomUserRoleHistories fills
 * itself on Init from SelectHistoryIDs and keys each history by its StampVersion.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using System.Collections;
using AlnoLix.APIServer;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace FendeZo
{
	#region SsoGlobalPropertyValue
	/// <summary>
	/// This is the data source class for COM type SsoGlobalPropertyValue
	/// </summary>
	[ComVisible(true)]
	[Description("A single global property value ")]
	[ClassInterface(ClassInterfaceType.AutoDual),Guid("3a50198d-8ccd-44a5-9365-bfd08ef11841")]
	public class SsoGlobalPropertyValue : DataObjectBase
    {
		/// <summary>
		/// OBJECT_TYPE is what ObjectType and ObjectName return. The MEMBER_ constants are the
		/// column names read in RefreshMember and LoadLazy and located in UpdateMember, so renaming
		/// a column means changing it here only.
		/// </summary>
		internal const string OBJECT_TYPE= "SsoGlobalPropertyValue";
		/// <summary>
		/// Returned by IsSsoMember.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = true;
		internal const string MEMBER_ID="ID";
		internal const string MEMBER_IDSSOPROPERTYDEFINITION="IDSsoPropertyDefinition";
		internal const string MEMBER_STRINGVALUE="StringValue";
		internal const string MEMBER_XMLVALUE="XmlValue";
		internal const string MEMBER_BINARYVALUE="BinaryValue";
		
		#region ' Constructors and Invariances'

		/// <summary>
		/// Passes the parent collection and read-only flag to the base; the fields keep their
		/// defaults (Guid.Empty, null, lazy flags false) until RefreshMember or a setter fills
		/// them.
		/// </summary>
		protected internal SsoGlobalPropertyValue(DataCollectionBase Parent, bool ReadOnly):base(Parent, ReadOnly) {
		}

		/// <summary>read-only ID of the data object</summary>
		[Description("read-only ID of the data object")]
		[DispId(50000)]
		public string ID{
			// Unlike Parent, this getter does not call OnAccess. It returns m_ID through
			// Guid.ToString, which gives the lowercase, hyphenated form.
			get{
				return m_ID.ToString();
			}
		}

        /// <summary>Returns the parent object.</summary>
        [Description("Returns the parent object.")] 
        [DispId(50001)]
        public SsoGlobalPropertyValues Parent{
			get{
				// OnAccess runs before the stored parent is read. The cast is a direct cast, so a
				// parent of another collection type throws InvalidCastException, while a null
				// parent is returned as null.
				OnAccess();
				return (SsoGlobalPropertyValues)m_Parent;
			}
		}
		
		/// <summary>return the SsoGlobalPropertyValueHistories collection</summary>
		[Description("return the SsoGlobalPropertyValueHistories collection")]
		[DispId(50002)]
		public SsoGlobalPropertyValueHistories History{
			get{
				try{
					// Each read of History builds and initialises a new collection for this
					// object, so a caller that iterates it should keep the returned instance
					// rather than reading History again for each step.
					SsoGlobalPropertyValueHistories h = new SsoGlobalPropertyValueHistories(this.Root);
					h.Init(this);
					return h;
				}catch(Exception ex){
					// Any failure, including one from Init, reaches the COM caller wrapped in
					// COMTreeException.
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion

		#region ' Members '
		/// <summary>
		/// Identity of the row; returned by Identification, set by Identification(Guid) and by
		/// RefreshMember.
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// Stored reference; Guid.Empty means none is set, and the SsoPropertyDefinition getter
		/// then throws EmptyMemberPropertyException.
		/// </summary>
		private Guid m_IDSsoPropertyDefinition;
		private string m_StringValue;
		private string m_XmlValue;
		/// <summary>
		/// True once m_XmlValue holds either a value read by LoadLazy or one given to the setter;
		/// while false, the XmlValue getter may trigger a lazy load first.
		/// </summary>
		private bool m_Lazy_XmlValue;
		private byte[] m_BinaryValue;
		/// <summary>
		/// Same role as m_Lazy_XmlValue, for m_BinaryValue.
		/// </summary>
		private bool m_Lazy_BinaryValue;
		#endregion

		#region MemberProperties

		#region SsoPropertyDefinition

		/// <summary>Referenced ID of the user property definition</summary>
		[DispId(110)]
		[Description("Referenced ID of the user property definition")]
		public SsoPropertyDefinition SsoPropertyDefinition{
			get{
				try{
					// Guid.Empty stands for "no reference".
					if(m_IDSsoPropertyDefinition != System.Guid.Empty){
						// The collection is created through the root's factory with no parent and
						// with this object's read-only flag.
						SsoPropertyDefinitions col = this.Root.Factory.CreateSsoPropertyDefinitions(null, this.IsReadOnly);
						// Builds the condition from WC_PREFIX and the referenced GUID in upper
						// case inside single quotes, on the ID column.
						col.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDSsoPropertyDefinition.ToString().ToUpper() + "'");
						// Only the GUID is stored, so every read runs this query again and returns
						// a new lookup result rather than a cached object.
						return col.ItemByGuid(m_IDSsoPropertyDefinition);
					}else{
						// Thrown inside the try, so the caller receives it wrapped in
						// COMTreeException by the catch below.
						throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "SsoPropertyDefinition");
					}
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
			set{
				try{
					// When CanChange returns false, the setter leaves the field and the changed
					// state as they were.
					if(this.CanChange(true)){
						if(value != null){
							// A reference must come from the same Root as this object; otherwise
							// the exception carries the CosID of both roots.
							if(this.Root == value.Root){
								// Only the GUID of the assigned object is kept.
								m_IDSsoPropertyDefinition = value.Identification();
							}else{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root.CosID, value.Root.CosID);
							}
						}else{
							// Null is rejected, so this setter cannot clear the reference back to
							// Guid.Empty.
							throw new AlnoLix.Tools.DWCoreEmptyArgumentException("SsoPropertyDefinition");
						}
						// Reached only after a successful assignment, since both throws above skip
						// it.
						this.SetChanged();
					}
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region StringValue

		/// <summary>String value if property definition is set to string data type, can be null</summary>
		[DispId(120)]
		[Description("String value if property definition is set to string data type, can be null")]
		public string StringValue{
			get{
				// StringValue is filled by RefreshMember, so unlike XmlValue it needs no lazy
				// load, only OnAccess.
				OnAccess();
				return m_StringValue;
			}
			set{
				// This setter has no try/catch, so exceptions from CanChange or SetChanged reach
				// the caller unwrapped, unlike the reference setters.
				if(this.CanChange(true)){
					// Null is accepted and is later placed into the update array as null.
					m_StringValue = value;
					this.SetChanged();
				}
			}
		}
		#endregion	

		#region XmlValue

		/// <summary>Xml if property definition is set to be of xml data type, can be null</summary>
		[DispId(130)]
		[Description("Xml if property definition is set to be of xml data type, can be null")]
		public string XmlValue{
			get{
				try{
					OnAccess();
					// Loads only when this column has been neither loaded nor set and the base
					// reports the lazy columns as not loaded. LoadLazy below shows what the
					// refresh flag means: with false, a column whose flag is already true keeps
					// its value.
					if(!m_Lazy_XmlValue && !this.LazyLoaded()){
						LoadLazyProperties(false);
					}
					return m_XmlValue;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
			set{
				if(this.CanChange(true)){
					m_XmlValue = value;
					// Raising the flag means a later lazy load with refresh false keeps the value
					// just set.
					m_Lazy_XmlValue = true;
					this.SetChanged();
				}
			}
		}
		#endregion
	
		#region BinaryValue

		/// <summary>Binary value, if property definition set to data type binary, can be null</summary>
		[DispId(140)]
		[Description("Binary value, if property definition set to data type binary, can be null")]
		public byte[] BinaryValue{
			get{
				try{
					OnAccess();
					// Same condition as in XmlValue, using the binary column's own flag.
					if(!m_Lazy_BinaryValue && !this.LazyLoaded()){
						LoadLazyProperties(false);
					}
					return m_BinaryValue;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
			set{
				if(this.CanChange(true)){
					m_BinaryValue = value;
					// Marks the value as present so a non-refreshing lazy load leaves it in place.
					m_Lazy_BinaryValue = true;
					this.SetChanged();
				}
			}
		}
		#endregion
	
		#endregion

		#region ' Methods '
		#region BaseClass related

		/// <summary>
		/// The raw GUID is hidden from COM; COM clients see the string ID property instead.
		/// </summary>
		[ComVisible(false)]
		public override Guid Identification() {
			return m_ID;
		}
		[ComVisible(false)]
		internal override void Identification(Guid ID) {
			m_ID = ID;
		}
		#endregion

		#region BaseClass related
		/// <summary>
		/// Tells the base which column holds the identity.
		/// </summary>
		internal override string IdentificationColumn() {
			return MEMBER_ID;
		}

		internal override bool IsSsoMember() {
			return OBJECTGROUP_SSO;
		}

		/// <summary>
		/// Reports true for this type.
		/// </summary>
		internal override bool MultipleParentType() {
			return true;
		}
		[ComVisible(false)]
		public override string IdentificationName() {
			// No name is provided for this type, and MakeNameUnique returns false to match.
			return "";
		}
		[ComVisible(false)]
		public override string ObjectType() {
			return SsoGlobalPropertyValue.OBJECT_TYPE;
		}
		[ComVisible(false)]
		public static string ObjectName(){
			return SsoGlobalPropertyValue.OBJECT_TYPE;
		}
		protected override void RefreshCollections() {
			// The early return for an unsaved ID compares string forms; the object has no child
			// collections, so there is nothing to refresh in either case.
			if (this.ID == System.Guid.Empty.ToString()){return;}
			
		}
		protected override bool MakeNameUnique() {
			return false;
		}
		#endregion

		#region Method Clear
		protected internal override void Clear() {
			base.Clear();
			// The ID is left to base.Clear; the lazy flags are reset so the values load again.
			m_IDSsoPropertyDefinition = System.Guid.Empty;
			m_StringValue = null;
			m_XmlValue = null;
			m_BinaryValue = null;
			m_Lazy_XmlValue = false;
			m_Lazy_BinaryValue = false;
		}

		#endregion

		#region RefreshMember
		internal override void RefreshMember(System.Data.DataRow dr) {
			// ID and reference are converted from the cell's string form. Only the ID, reference
			// and string columns are read here; XmlValue and BinaryValue are read only in
			// LoadLazy.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDSsoPropertyDefinition = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDSSOPROPERTYDEFINITION].ToString());
			// DBNull becomes null, since casting DBNull to string would throw
			// InvalidCastException.
			if(!(dr[MEMBER_STRINGVALUE] is System.DBNull)){
				m_StringValue = (string)dr[MEMBER_STRINGVALUE];
			}else{
				m_StringValue = null;
			}
		}

		#endregion

		#region UpdateMember

		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr) {	
			// Makes sure the lazy columns have been loaded before the array is filled, passing
			// refresh true.
			if(!this.LazyLoaded()){
				LoadLazyProperties(true);
			}	
			// Each value goes to the index of its column name, so the order of columns in dt does
			// not matter. IndexOf returns -1 for a missing column, and the assignment would then
			// throw IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDSSOPROPERTYDEFINITION)] = m_IDSsoPropertyDefinition;
			// Null fields are written into the array as null, not as DBNull.
			arr[dt.Columns.IndexOf(MEMBER_STRINGVALUE)] = m_StringValue;
			arr[dt.Columns.IndexOf(MEMBER_XMLVALUE)] = m_XmlValue;
			arr[dt.Columns.IndexOf(MEMBER_BINARYVALUE)] = m_BinaryValue;
		}
		#endregion

		#region LoadLazy
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh) {
			// Nothing is read while IsValid is false.
			if(this.IsValid){
				// The condition reduces to: load when the flag is false, or when refresh is true.
				// Example: after the setter stored a value (flag true), refresh false keeps it,
				// while refresh true replaces it with the column's value.
				if(!m_Lazy_XmlValue || (m_Lazy_XmlValue && refresh != false)){
					if(!(dr[MEMBER_XMLVALUE] is System.DBNull)){
						m_XmlValue = (string)dr[MEMBER_XMLVALUE];
					}else{
						m_XmlValue = null;
					}
					// The flag is raised even when the column was DBNull, so a null value does not
					// cause repeated loads.
					m_Lazy_XmlValue = true;
				}
				if(!m_Lazy_BinaryValue || (m_Lazy_BinaryValue && refresh != false)){
					if(!(dr[MEMBER_BINARYVALUE] is System.DBNull)){
						// The direct cast requires the column to hold binary data.
						m_BinaryValue = (byte[])dr[MEMBER_BINARYVALUE];
					}else{
						m_BinaryValue = null;
					}
					m_Lazy_BinaryValue = true;
				}
			}
		}
		#endregion

		#region UpdateWithChildCollections
		/// <summary>
		/// Saves only a valid object that is new or checked out. It returns false only when Update
		/// reports failure and true otherwise, including when nothing needed saving.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException) {
			if (this.IsValid){
				if(this.IsCheckedout || this.IsNew){
					if (!this.Update(throwException)) {
						return false;
					}
				}
			}
			return true;
		}
		#endregion

		#endregion
	}
	#endregion

	#region SsoCustomUserRoleHistories
	/// <summary>
	/// The history collection object for data type SsoCustomUserRole
	/// </summary>
	[ComVisible(true)]
	[Description("The history collection object for data type SsoCustomUserRole")]
	[ClassInterface(ClassInterfaceType.AutoDual),Guid("3f65c939-e4f4-4dd3-a6af-fd6c693be0ba")]
	public class SsoCustomUserRoleHistories : DictionaryBase
	{
		#region Members

		/// <summary>
		/// Points to this same object as IDictionary, because DictionaryBase implements the
		/// IDictionary members such as Add and Contains explicitly.
		/// </summary>
		private IDictionary m_diction;
 		/// <summary>
 		/// Provides Data for SelectHistoryIDs and is handed to every history created.
 		/// </summary>
 		private Root m_Root;
		/// <summary>
		/// The object whose history is listed; set by Init and dereferenced in GetMembers.
		/// </summary>
		private DataObjectBase m_Parent;
		#endregion

		#region Constructors
		/// <summary>
		/// Nothing is loaded here; Init must be called before the collection is used.
		/// </summary>
		internal SsoCustomUserRoleHistories(Root root) {
			m_diction = this;
			m_Root = root;
		}
		#endregion

		/// <summary>Tests if the member with the long/Key key is contained in this collection.</summary>
		/// <param name="key">input value (long) key</param>
		[Description("Tests if the member with the long/Key key is contained in this collection.")]
		[DispId(50000)]
		public bool Contains(long key){
			// Keys are int stamp versions, so a long key is looked up as the matching int key.
			return (key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key));
		}

		#region Method Clear
		/// <summary>This method is empty and does nothing. It prevents from being executed.</summary>
		[DispId(50001)]
		[Description("This method is empty and does nothing. It prevents from being executed.")]
		public void Clear(){
			//Do not remove this method. It prevents the inherited clear method
			//being used which is not allowed because the members are created at runtime
		}
		#endregion

		#region Method Load
		/// <summary>Init the collection with the object related to the parent only</summary>
		[DispId(50002)]
		[Description("Init the collection with the object related to the parent only")]
		public void Init(DataObjectBase Parent) {
			// A null Parent keeps the earlier m_Parent. On a fresh collection that leaves it null,
			// and GetMembers then throws NullReferenceException, which arrives wrapped in
			// COMTreeException.
			try{
				//first we get the parent
				if(Parent != null){
					m_Parent = Parent;
				}
				// Members are loaded only when the collection is empty, so a second Init on a
				// filled collection neither reloads nor adds duplicates.
				InitializeCollection();
			}
			catch(Exception ex){
				throw new COMTreeException(ex);
			}
		}

		/// <summary>Has to be overridden by each inheritor in the correct desired way</summary>
		protected virtual bool InitializeCollection() {
			// Returns true when it loaded and false when members were already present. A history
			// with no rows also counts 0, so a repeated Init on it queries the database again.
			if (this.Count == 0){
				GetMembers();
				return true;
			}else{
				return false;
			}
		}

		#endregion

		#region Method GetMembers

		/// <summary>Do the opening of the collection by database access, select of the IDs and so on</summary>
		private void GetMembers() {
			try{
				//this gets the latest table from database
				DataTable dt = this.m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows){
					SsoCustomUserRoleHistory tmp = CreateMember(dr);
					if (tmp != null) {
						AddMemberToCollection(tmp);
					}
				}
			}catch(Exception ex){
				throw ex;
			}
		}
		#endregion

		#region Method AddMemberToCollection
		internal void AddMemberToCollection(SsoCustomUserRoleHistory Obj) {
			// Keys are StampVersion values. Adding a key that is already present throws
			// ArgumentException, so two rows with the same version stop the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion

		#region Method Item(index)
		/// <summary>Returns a SsoCustomUserRoleHistory by index. Returns null if no SsoCustomUserRoleHistory with the given index was found.</summary>
		[DispId(50010)]
		[Description("Returns a SsoCustomUserRoleHistory by index. Returns null if no SsoCustomUserRoleHistory with the given index was found.")]
		public SsoCustomUserRoleHistory Item(int index){
			// Counts positions while walking the enumerator, so Item(2) returns the third entry
			// enumerated and an index below 0 or past the end returns null. Positions follow the
			// hash table's enumeration order, which the hash table does not tie to version or
			// time.
			int i = -1;
            SsoCustomUserRoleHistory HistoryTmp = null;
			SsoCustomUserRoleHistoriesEnumerator e = this.GetEnumerator();
			while (e.MoveNext()) {
				i++;
                HistoryTmp = e.Current;
				if (i == index) {
                    return HistoryTmp;
				}
			}
			return null;
		}

		#endregion

        private SsoCustomUserRoleHistories.SsoCustomUserRoleHistoriesEnumerator GetEnumerator()
        {
            // Wraps DictionaryBase's enumerator, which yields DictionaryEntry values, so callers
            // get typed histories.
            return new SsoCustomUserRoleHistories.SsoCustomUserRoleHistoriesEnumerator(base.GetEnumerator());
        }

		#region Method ItemByTime(Date):SsoCustomUserRoleHistory
		/// <summary>Returns a SsoCustomUserRoleHistory by time stamp.Returns null if no SsoCustomUserRoleHistory with the correct timestamp was found.</summary>
		[DispId(50011)]
		[Description("Returns a SsoCustomUserRoleHistory by time stamp.Returns null if no SsoCustomUserRoleHistory with the correct timestamp was found.")]
		public SsoCustomUserRoleHistory ItemByTime(System.DateTime Index) {
			// Delegates to TimeStamp.
			return TimeStamp(Index);
		}

		private SsoCustomUserRoleHistory TimeStamp(System.DateTime TimeStamp) {
			SsoCustomUserRoleHistory HistoryTmp = null;
			SsoCustomUserRoleHistoriesEnumerator e = this.GetEnumerator();
			while (e.MoveNext()) {
                HistoryTmp = e.Current;
				if (HistoryTmp != null) {
					// DateTime.Equals compares ticks, so only an exact match is found; the first
					// match in enumeration order is returned, or null if none matches.
					if (HistoryTmp.StampTime.Equals(TimeStamp)) {
						return HistoryTmp;
					}
				}
			}
			return null;
		}
		#endregion

		#region GetHistoryByVersion
		/// <summary>Returns a SsoCustomUserRoleHistory by version. Returns null if no SsoCustomUserRoleHistory with the given version was found.</summary>
		[Description("Returns a SsoCustomUserRoleHistory by version. Returns null if no SsoCustomUserRoleHistory with the given version was found.")]
		[DispId(50012)]
		public SsoCustomUserRoleHistory GetHistoryByVersion(int Version) {
            SsoCustomUserRoleHistory HistoryTmp = null;
			SsoCustomUserRoleHistoriesEnumerator e = this.GetEnumerator();
			while (e.MoveNext()) {
                HistoryTmp = e.Current;
				// A linear scan over the entries; the first history whose StampVersion equals
				// Version is returned.
				if (HistoryTmp.StampVersion == Version) {
					return HistoryTmp;
				}
			}
			return null;
		}
		#endregion
		
		#region Method CreateMember
		/// <summary>Creates New SsoCustomUserRoleHistory for input DataRow</summary>
		/// <param name="dr">input value DataRow dr</param>
		protected internal SsoCustomUserRoleHistory CreateMember(DataRow dr) {
			// Each history shares the collection's root and parent. RefreshStamp runs before the
			// object is returned because AddMemberToCollection keys it by StampVersion.
			SsoCustomUserRoleHistory Obj = new SsoCustomUserRoleHistory(m_Root, m_Parent);
			if (Obj != null) {
				Obj.RefreshStamp(dr);
			}
			return Obj;
		}
		#endregion
      
        /// <summary>
        /// Typed wrapper whose Current casts each DictionaryEntry's Value to
        /// SsoCustomUserRoleHistory.
        /// </summary>
        public class SsoCustomUserRoleHistoriesEnumerator
        {
            // Fields
            private IEnumerator baseEnumerator;

            // Methods
            public SsoCustomUserRoleHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            // Properties
            public SsoCustomUserRoleHistory Current
            {
                get
                {
                    object current = this.baseEnumerator.Current;
                    // The unboxing cast expects DictionaryEntry items; reading Current before the
                    // first MoveNext or after the end throws InvalidOperationException from the
                    // underlying enumerator.
                    return (SsoCustomUserRoleHistory)((DictionaryEntry)current).Value;
                }
            }

            public void Reset()
            {
                // Moves back to before the first entry.
                this.baseEnumerator.Reset();
            }
        }

	}
	#endregion

	#region SsoCustomUserPropertyValueHistory
    /// <summary>
    /// Read-only snapshot of an SSO custom user property value at one stamp. RefreshMember reads
    /// every column at once, and each getter checks Loaded and calls GetMembers before returning
    /// its field.
    /// </summary>
    [ComVisible(true)]
	[Description("SsoCustomUserPropertyValueHistory containing an old version of SsoCustomUserPropertyValue ")]
	[ClassInterface(ClassInterfaceType.AutoDual),Guid("17954c8b-8689-4b39-8904-9e8b340599b2")]
	public class SsoCustomUserPropertyValueHistory: HistoryBase
	{
		
		#region Constructors
		/// <summary>
		/// Root and parent go to HistoryBase; the fields stay at their defaults until RefreshMember
		/// runs.
		/// </summary>
		internal SsoCustomUserPropertyValueHistory(Root root, DataObjectBase Parent):base(root, Parent) {
		}
		#endregion

		#region Members
		private Guid m_ID;
		private Guid m_IDSsoPropertyDefinition;
		private Guid m_IDCombAuthObj;
		private string m_StringValue;
		private string m_XmlValue;
		private byte[] m_BinaryValue;
		#endregion

		internal override void RefreshMember(System.Data.DataRow dr) {
			// Unlike the data objects, the cell object is passed to ToGuid directly instead of its
			// string form.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDSsoPropertyDefinition = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSsoPropertyDefinition"]);
			m_IDCombAuthObj = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDCombAuthObj"]);
			// The nullable columns map DBNull to null; the three GUID columns are converted
			// without a DBNull check.
			if(!(dr["StringValue"] is System.DBNull)){
				m_StringValue = (string)dr["StringValue"];
			}else{
				m_StringValue = null;
			}
			if(!(dr["XmlValue"] is System.DBNull)){
				m_XmlValue = (string)dr["XmlValue"];
			}else{
				m_XmlValue = null;
			}
			if(!(dr["BinaryValue"] is System.DBNull)){
				m_BinaryValue = (byte[])dr["BinaryValue"];
			}else{
				m_BinaryValue = null;
			}

		}
		
		#region ID

		/// <summary>ID of the object</summary>
		[DispId(100)]
		[Description("ID of the object")]
		public string ID{
			get{
				try{
                    // Every getter makes the same Loaded check, so whichever property is read
                    // first triggers GetMembers.
                    if (!this.Loaded)
					{
						GetMembers();
					}
					return m_ID.ToString();
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region IDSsoPropertyDefinition

		/// <summary>Referenced ID of the user property definition</summary>
		[DispId(110)]
		[Description("Referenced ID of the user property definition")]
		public string IDSsoPropertyDefinition{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					// Returned in Guid.ToString form rather than as a GUID.
					return m_IDSsoPropertyDefinition.ToString();
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region IDCombAuthObj

		/// <summary>Referenced ID of Sso authentication object</summary>
		[DispId(120)]
		[Description("Referenced ID of Sso authentication object")]
		public string IDCombAuthObj{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					return m_IDCombAuthObj.ToString();
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region StringValue

		/// <summary>String value if property definition is set to string data type, can be null</summary>
		[DispId(130)]
		[Description("String value if property definition is set to string data type, can be null")]
		public string StringValue{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					return m_StringValue;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region XmlValue

		/// <summary>Xml if property definition is set to be of xml data type, can be null</summary>
		[DispId(140)]
		[Description("Xml if property definition is set to be of xml data type, can be null")]
		public string XmlValue{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					return m_XmlValue;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion
	
		#region BinaryValue

		/// <summary>Binary value, if property definition set to data type binary, can be null</summary>
		[DispId(150)]
		[Description("Binary value, if property definition set to data type binary, can be null")]
		public byte[] BinaryValue{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					// The array held by the field is returned as is.
					return m_BinaryValue;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion
	
	}
	#endregion

	#region SsoCustomGroupManualGroup
	/// <summary>
	/// Map of custom group to manual group
	/// </summary>
	[ComVisible(true)]
	[Description("Map of custom group to manual group")]
	[ClassInterface(ClassInterfaceType.AutoDual),Guid("e97b8546-8659-4ba3-ba84-2f4dec91b158")]
	public class SsoCustomGroupManualGroup : DataObjectBase
    {
		/// <summary>
		/// Column names used by RefreshMember and UpdateMember; OBJECT_TYPE is returned by
		/// ObjectType and ObjectName.
		/// </summary>
		internal const string OBJECT_TYPE= "SsoCustomGroupManualGroup";
		internal const bool OBJECTGROUP_SSO = true;
		internal const string MEMBER_ID="ID";
		internal const string MEMBER_IDCUSTOMGROUP="IDCustomGroup";
		internal const string MEMBER_IDMANUALGROUP="IDManualGroup";
		
		#region ' Constructors and Invariances'

		protected internal SsoCustomGroupManualGroup(DataCollectionBase Parent, bool ReadOnly):base(Parent, ReadOnly) {
		}

		/// <summary>read-only ID of the data object</summary>
		[Description("read-only ID of the data object")]
		[DispId(50000)]
		public string ID{
			get{
				return m_ID.ToString();
			}
		}

        /// <summary>Returns the parent object.</summary>
        [Description("Returns the parent object.")] 
        [DispId(50001)]
        public SsoCustomGroupManualGroups Parent{
			get{
				OnAccess();
				return (SsoCustomGroupManualGroups)m_Parent;
			}
		}
		
		/// <summary>return the SsoCustomGroupManualGroupHistories collection</summary>
		[Description("return the SsoCustomGroupManualGroupHistories collection")]
		[DispId(50002)]
		public SsoCustomGroupManualGroupHistories History{
			get{
				try{
					// As in SsoGlobalPropertyValue.History, a new collection is built and
					// initialised on every read.
					SsoCustomGroupManualGroupHistories h = new SsoCustomGroupManualGroupHistories(this.Root);
					h.Init(this);
					return h;
				}catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion

		#region ' Members '
		private Guid m_ID;
		private Guid m_IDCustomGroup;
		private Guid m_IDManualGroup;
		#endregion

		#region MemberProperties

		#region SsoCustomGroup

		/// <summary>Referenced ID of the custom group</summary>
		[DispId(110)]
		[Description("Referenced ID of the custom group")]
		public SsoCustomGroup SsoCustomGroup{
			get{
				try{
					// Guid.Empty means no custom group is set, and the getter then throws
					// EmptyMemberPropertyException.
					if(m_IDCustomGroup != System.Guid.Empty){
						SsoCustomGroups col = this.Root.Factory.CreateSsoCustomGroups(null, this.IsReadOnly);
						// Filters the new collection on the ID column with the upper-case GUID.
						col.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDCustomGroup.ToString().ToUpper() + "'");
						return col.ItemByGuid(m_IDCustomGroup);
					}else{
						throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "SsoCustomGroup");
					}
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
			set{
				try{
					if(this.CanChange(true)){
						if(value != null){
							// Both ends of the map must belong to the same Root as this object.
							if(this.Root == value.Root){
								m_IDCustomGroup = value.Identification();
							}else{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root.CosID, value.Root.CosID);
							}
						}else{
							// Null is rejected, so neither reference can be cleared through its
							// setter.
							throw new AlnoLix.Tools.DWCoreEmptyArgumentException("SsoCustomGroup");
						}
						this.SetChanged();
					}
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region SsoManualGroup

		/// <summary>Referenced ID of the manual group</summary>
		[DispId(120)]
		[Description("Referenced ID of the manual group")]
		public SsoManualGroup SsoManualGroup{
			get{
				try{
					// Same lookup pattern as SsoCustomGroup, for the manual group reference.
					if(m_IDManualGroup != System.Guid.Empty){
						SsoManualGroups col = this.Root.Factory.CreateSsoManualGroups(null, this.IsReadOnly);
						col.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDManualGroup.ToString().ToUpper() + "'");
						return col.ItemByGuid(m_IDManualGroup);
					}else{
						throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "SsoManualGroup");
					}
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
			set{
				try{
					if(this.CanChange(true)){
						if(value != null){
							if(this.Root == value.Root){
								m_IDManualGroup = value.Identification();
							}else{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root.CosID, value.Root.CosID);
							}
						}else{
							throw new AlnoLix.Tools.DWCoreEmptyArgumentException("SsoManualGroup");
						}
						// Marked changed only after the reference was stored.
						this.SetChanged();
					}
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion
	
		#endregion

		#region ' Methods '
		#region BaseClass related

		[ComVisible(false)]
		public override Guid Identification() {
			return m_ID;
		}
		[ComVisible(false)]
		internal override void Identification(Guid ID) {
			m_ID = ID;
		}
		#endregion

		#region BaseClass related
		internal override string IdentificationColumn() {
			return MEMBER_ID;
		}

		internal override bool IsSsoMember() {
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType() {
			return true;
		}
		[ComVisible(false)]
		public override string IdentificationName() {
			return "";
		}
		[ComVisible(false)]
		public override string ObjectType() {
			return SsoCustomGroupManualGroup.OBJECT_TYPE;
		}
		[ComVisible(false)]
		public static string ObjectName(){
			return SsoCustomGroupManualGroup.OBJECT_TYPE;
		}
		protected override void RefreshCollections() {
			if (this.ID == System.Guid.Empty.ToString()){return;}
			
		}
		protected override bool MakeNameUnique() {
			return false;
		}
		#endregion

		#region Method Clear
		protected internal override void Clear() {
			base.Clear();
			// After Clear, both getters throw EmptyMemberPropertyException until the references
			// are set again.
			m_IDCustomGroup = System.Guid.Empty;
			m_IDManualGroup = System.Guid.Empty;
		}

		#endregion

		#region RefreshMember
		internal override void RefreshMember(System.Data.DataRow dr) {
			// All three columns are read here; this type has no lazily loaded columns.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDCustomGroup = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDCUSTOMGROUP].ToString());
			m_IDManualGroup = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDMANUALGROUP].ToString());
		}

		#endregion

		#region UpdateMember

		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr) {	
			if(!this.LazyLoaded()){
				LoadLazyProperties(true);
			}	
			// Values are placed by column name, as in SsoGlobalPropertyValue.UpdateMember.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDCUSTOMGROUP)] = m_IDCustomGroup;
			arr[dt.Columns.IndexOf(MEMBER_IDMANUALGROUP)] = m_IDManualGroup;
		}
		#endregion

		#region LoadLazy
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh) {
			// This type has no lazy columns, so nothing is read even for a valid object.
			if(this.IsValid){
			}
		}
		#endregion

		#region UpdateWithChildCollections
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException) {
			if (this.IsValid){
				// Saves only a valid object that is new or checked out; returns false only when
				// Update fails.
				if(this.IsCheckedout || this.IsNew){
					if (!this.Update(throwException)) {
						return false;
					}
				}
			}
			return true;
		}
		#endregion

		#endregion
	}
	#endregion

	#region SsoCustomGroupHistory
    /// <summary>
    /// Read-only snapshot of an SSO custom group at one stamp, filled by RefreshMember and read
    /// through getters that check Loaded first.
    /// </summary>
    [ComVisible(true)]
	[Description("SsoCustomGroupHistory containing an old version of SsoCustomGroup ")]
	[ClassInterface(ClassInterfaceType.AutoDual),Guid("e18ee24c-befe-4c1b-934f-fab636893dd0")]
	public class SsoCustomGroupHistory: HistoryBase
	{
		
		#region Constructors
		internal SsoCustomGroupHistory(Root root, DataObjectBase Parent):base(root, Parent) {
		}
		#endregion

		#region Members
		private Guid m_ID;
		private Guid m_SSOType;
		private string m_Name;
		private string m_Description;
		private string m_Original;
		private string m_Identifier;
		private bool m_AccountDisabled;
		private string m_Validity;
		#endregion

		internal override void RefreshMember(System.Data.DataRow dr) {
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_SSOType = AlnoLix.Tools.DWConvertion.ToGuid(dr["SSOType"]);
			// Name and Identifier are cast without a DBNull check, so a null in either column
			// throws InvalidCastException; Description, Original and Validity may be null.
			m_Name = (string)dr["Name"];
            if (!(dr["Description"] is System.DBNull))
            {
				m_Description = (string)dr["Description"];
			}else{
				m_Description = null;
			}
            if (!(dr["Original"] is System.DBNull))
            {
				m_Original = (string)dr["Original"];
			}else{
				m_Original = null;
			}
			m_Identifier = (string)dr["Identifier"];
			// Converted through DWConvertion.ToBoolean rather than cast.
			m_AccountDisabled = AlnoLix.Tools.DWConvertion.ToBoolean(dr["AccountDisabled"]);
            if (!(dr["Validity"] is System.DBNull))
            {
				m_Validity = (string)dr["Validity"];
			}else{
				m_Validity = null;
			}

		}
		
		#region ID

		/// <summary>ID of the object</summary>
		[DispId(100)]
		[Description("ID of the object")]
		public string ID{
			get{
				try{
                    // COM clients bind by DispId, so these ids stay fixed whatever the order in
                    // which the properties are declared.
                    if (!this.Loaded)
					{
						GetMembers();
					}
					return m_ID.ToString();
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region SSOType

		/// <summary>type of the custom SSO provider</summary>
		[DispId(150)]
		[Description("type of the custom SSO provider")]
		public string SSOType{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					// The GUID is returned as a string, as for ID.
					return m_SSOType.ToString();
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region Name

		/// <summary>unique user name of sso custom goup</summary>
		[DispId(110)]
		[Description("unique user name of sso custom goup")]
		public string Name{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					return m_Name;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region Description

		/// <summary>Description of the registered windows Group </summary>
		[DispId(120)]
		[Description("Description of the registered windows Group ")]
		public string Description{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					return m_Description;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion

		#region Original

		/// <summary>Original name of the custom group, delivered by the operating system</summary>
		[DispId(130)]
		[Description("Original name of the custom group, delivered by the operating system")]
		public string Original{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					return m_Original;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion
	
		#region Identifier

		/// <summary>String identifier delivered by the sso provider</summary>
		[DispId(140)]
		[Description("String identifier delivered by the sso provider")]
		public string Identifier{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					return m_Identifier;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region AccountDisabled

		/// <summary>If set to true, the account is disabled.</summary>
		[DispId(160)]
		[Description("If set to true, the account is disabled.")]
		public bool AccountDisabled{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					// Read like the other fields, after the same Loaded check.
					return m_AccountDisabled;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region Validity

		/// <summary>Contains Xml structure defining the validity of the object, otherwise null.</summary>
		[DispId(170)]
		[Description("Contains Xml structure defining the validity of the object, otherwise null.")]
		public string Validity{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					return m_Validity;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion
	
	}
	#endregion

	#region RepositoryRoleHistory
    /// <summary>
    /// Read-only snapshot of a repository role at one stamp, with the same Loaded check in each
    /// getter.
    /// </summary>
    [ComVisible(true)]
	[Description("RepositoryRoleHistory containing an old version of RepositoryRole ")]
	[ClassInterface(ClassInterfaceType.AutoDual),Guid("ad19c13f-835f-44db-8f8a-a8bb61497d7b")]
	public class RepositoryRoleHistory: HistoryBase
	{
		
		#region Constructors
		internal RepositoryRoleHistory(Root root, DataObjectBase Parent):base(root, Parent) {
		}
		#endregion

		#region Members
		private Guid m_ID;
		private string m_Name;
		private string m_Description;
		#endregion

		internal override void RefreshMember(System.Data.DataRow dr) {
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			// Name is cast directly and must not be DBNull; Description may be null.
			m_Name = (string)dr["Name"];
            if (!(dr["Description"] is System.DBNull))
            {
				m_Description = (string)dr["Description"];
			}else{
				m_Description = null;
			}

		}
		
		#region ID

		/// <summary>ID of the object</summary>
		[DispId(120)]
		[Description("ID of the object")]
		public string ID{
			get{
				try{
                    // Any property read first triggers GetMembers while Loaded is false.
                    if (!this.Loaded)
					{
						GetMembers();
					}
					return m_ID.ToString();
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region Name

		/// <summary>unique name of the role</summary>
		[DispId(100)]
		[Description("unique name of the role")]
		public string Name{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					return m_Name;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion	

		#region Description

		/// <summary>Description of the role</summary>
		[DispId(110)]
		[Description("Description of the role")]
		public string Description{
			get{
				try{
					if(!this.Loaded){
						GetMembers();
					}
					return m_Description;
				}
				catch(Exception ex){
					throw new COMTreeException(ex);
				}
			}
		}
		#endregion
	
	}
	#endregion
	/// <summary>
	/// Holds no state; its only constructor is parameterless and protected internal.
	/// </summary>
	internal class ClassFactoryDatabaseSource
	{
		#region Constructor
		protected internal ClassFactoryDatabaseSource(){
		}
		#endregion
	}
}
