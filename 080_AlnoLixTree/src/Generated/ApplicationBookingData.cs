// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ApplicationBookingData</c> represents a ApplicationBookingData.
	/// </summary>
	public partial class ApplicationBookingData : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text but are separate constants. ObjectName
		/// returns CLASSNAME and ObjectType returns OBJECT_TYPE, so editing one of them leaves the
		/// other unchanged.
		/// </summary>
		internal const string CLASSNAME = "ApplicationBookingData";
		internal const string OBJECT_TYPE = "ApplicationBookingData";
		/// <summary>
		/// IsSsoMember returns this constant, so that override answers false for every
		/// ApplicationBookingData.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These MEMBER_ names are the column names used by DataMembers, IdentificationColumn,
		/// UpdateMember (through dt.Columns.IndexOf) and the Property_ accessors. RefreshMember
		/// repeats the same names as string literals, so a column rename must change both the
		/// constant and the matching literal there.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDAPPLICATIONBOOKINGSTORE = "IDApplicationBookingStore";
		internal const string MEMBER_IDBOOKINGTYPE = "IDBookingType";
		internal const string MEMBER_IDAPPLICATIONBOOKINGMODULE = "IDApplicationBookingModule";
		internal const string MEMBER_BOOKINGNUMBER = "BookingNumber";
		internal const string MEMBER_YEAR = "Year";
		internal const string MEMBER_PERIOD = "Period";
		internal const string MEMBER_SCENARIO = "Scenario";
		internal const string MEMBER_CURRENCY = "Currency";
		internal const string MEMBER_LEVELINFO = "LevelInfo";
		internal const string MEMBER_GROUPINFO = "GroupInfo";
		internal const string MEMBER_CATEGORY = "Category";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_BOOKINGDATE = "BookingDate";
		internal const string MEMBER_BOOKINGUSER = "BookingUser";
		internal const string MEMBER_CANCELUSER = "CancelUser";
		internal const string MEMBER_CANCELLED = "Cancelled";
		internal const string MEMBER_AUTOBOOKING = "AutoBooking";
		internal const string MEMBER_TEMPLATENAME = "TemplateName";
		internal const string MEMBER_STAGE = "Stage";
		internal const string MEMBER_REFERENCEBOOKING = "ReferenceBooking";
		internal const string MEMBER_REFERENCEOPERATIONJOURNAL = "ReferenceOperationJournal";
		internal const string MEMBER_OPERATIONCODE = "OperationCode";
		internal const string MEMBER_SIMULATION = "Simulation";
		internal const string MEMBER_ORIGINALCATEGORY = "OriginalCategory";
		internal const string MEMBER_STARTPERIOD = "StartPeriod";
		internal const string MEMBER_ENDPERIOD = "EndPeriod";
		internal const string MEMBER_CANCELPERIOD = "CancelPeriod";
		internal const string MEMBER_RECURRINGREFERENCE = "RecurringReference";
		internal const string MEMBER_PARTICIPATIONREFERENCE = "ParticipationReference";
		internal const string MEMBER_AUDITCHECKSUM = "AuditChecksum";

		/// <summary>
		/// There is one backing field per MEMBER_ constant, 31 of each, in the same order. Guid
		/// fields that were never set hold Guid.Empty. The ApplicationBookingStore and
		/// ApplicationBookingModule getters read Guid.Empty as "no linked object" and return null.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDApplicationBookingStore;
		private Guid m_IDBookingType;
		private Guid m_IDApplicationBookingModule;
		private int m_BookingNumber;
		private int m_Year;
		private string m_Period;
		private string m_Scenario;
		private string m_Currency;
		private string m_LevelInfo;
		private string m_GroupInfo;
		private string m_Category;
		private string m_Description;
		private DateTime m_BookingDate;
		private string m_BookingUser;
		private string m_CancelUser;
		private bool m_Cancelled;
		private bool m_AutoBooking;
		private string m_TemplateName;
		private string m_Stage;
		private Guid m_ReferenceBooking;
		private Guid m_ReferenceOperationJournal;
		private string m_OperationCode;
		private bool m_Simulation;
		private string m_OriginalCategory;
		private string m_StartPeriod;
		private string m_EndPeriod;
		private string m_CancelPeriod;
		private Guid m_RecurringReference;
		private Guid m_ParticipationReference;
		private string m_AuditChecksum;

		/// <summary>
		/// The MEMBER_ constants are internal, so these public static accessors are how code
		/// outside the assembly gets the exact column names, for example to build filters. Each one
		/// returns its constant unchanged.
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDApplicationBookingStore
		{
			get { return MEMBER_IDAPPLICATIONBOOKINGSTORE; }
		}

		public static string Property_IDBookingType
		{
			get { return MEMBER_IDBOOKINGTYPE; }
		}

		public static string Property_IDApplicationBookingModule
		{
			get { return MEMBER_IDAPPLICATIONBOOKINGMODULE; }
		}

		public static string Property_BookingNumber
		{
			get { return MEMBER_BOOKINGNUMBER; }
		}

		public static string Property_Year
		{
			get { return MEMBER_YEAR; }
		}

		public static string Property_Period
		{
			get { return MEMBER_PERIOD; }
		}

		public static string Property_Scenario
		{
			get { return MEMBER_SCENARIO; }
		}

		public static string Property_Currency
		{
			get { return MEMBER_CURRENCY; }
		}

		public static string Property_LevelInfo
		{
			get { return MEMBER_LEVELINFO; }
		}

		public static string Property_GroupInfo
		{
			get { return MEMBER_GROUPINFO; }
		}

		public static string Property_Category
		{
			get { return MEMBER_CATEGORY; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_BookingDate
		{
			get { return MEMBER_BOOKINGDATE; }
		}

		public static string Property_BookingUser
		{
			get { return MEMBER_BOOKINGUSER; }
		}

		public static string Property_CancelUser
		{
			get { return MEMBER_CANCELUSER; }
		}

		public static string Property_Cancelled
		{
			get { return MEMBER_CANCELLED; }
		}

		public static string Property_AutoBooking
		{
			get { return MEMBER_AUTOBOOKING; }
		}

		public static string Property_TemplateName
		{
			get { return MEMBER_TEMPLATENAME; }
		}

		public static string Property_Stage
		{
			get { return MEMBER_STAGE; }
		}

		public static string Property_ReferenceBooking
		{
			get { return MEMBER_REFERENCEBOOKING; }
		}

		public static string Property_ReferenceOperationJournal
		{
			get { return MEMBER_REFERENCEOPERATIONJOURNAL; }
		}

		public static string Property_OperationCode
		{
			get { return MEMBER_OPERATIONCODE; }
		}

		public static string Property_Simulation
		{
			get { return MEMBER_SIMULATION; }
		}

		public static string Property_OriginalCategory
		{
			get { return MEMBER_ORIGINALCATEGORY; }
		}

		public static string Property_StartPeriod
		{
			get { return MEMBER_STARTPERIOD; }
		}

		public static string Property_EndPeriod
		{
			get { return MEMBER_ENDPERIOD; }
		}

		public static string Property_CancelPeriod
		{
			get { return MEMBER_CANCELPERIOD; }
		}

		public static string Property_RecurringReference
		{
			get { return MEMBER_RECURRINGREFERENCE; }
		}

		public static string Property_ParticipationReference
		{
			get { return MEMBER_PARTICIPATIONREFERENCE; }
		}

		public static string Property_AuditChecksum
		{
			get { return MEMBER_AUDITCHECKSUM; }
		}

		/// <summary>
		/// Each call builds a new StringCollection with all 31 column names in declaration order. A
		/// caller can add to or remove from the result without changing what the next call returns.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDAPPLICATIONBOOKINGSTORE, MEMBER_IDBOOKINGTYPE, MEMBER_IDAPPLICATIONBOOKINGMODULE, MEMBER_BOOKINGNUMBER, MEMBER_YEAR, MEMBER_PERIOD, MEMBER_SCENARIO, MEMBER_CURRENCY, MEMBER_LEVELINFO, MEMBER_GROUPINFO, MEMBER_CATEGORY, MEMBER_DESCRIPTION, MEMBER_BOOKINGDATE, MEMBER_BOOKINGUSER, MEMBER_CANCELUSER, MEMBER_CANCELLED, MEMBER_AUTOBOOKING, MEMBER_TEMPLATENAME, MEMBER_STAGE, MEMBER_REFERENCEBOOKING, MEMBER_REFERENCEOPERATIONJOURNAL, MEMBER_OPERATIONCODE, MEMBER_SIMULATION, MEMBER_ORIGINALCATEGORY, MEMBER_STARTPERIOD, MEMBER_ENDPERIOD, MEMBER_CANCELPERIOD, MEMBER_RECURRINGREFERENCE, MEMBER_PARTICIPATIONREFERENCE, MEMBER_AUDITCHECKSUM};
		}

		/// <summary>
		/// The constructor only passes Parent and ReadOnly to the base class. Every field keeps its
		/// language default until RefreshMember or a setter fills it.
		/// </summary>
		protected internal ApplicationBookingData(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		/// <summary>
		/// This returns m_ID directly and does not call OnAccess first, unlike IdentificationName
		/// and the other getters.
		/// </summary>
		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// This internal overload writes m_ID without calling CanChange or SetChanged. It is the
		/// only place outside RefreshMember that assigns the key, because the public ID property
		/// has no setter.
		/// </summary>
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		/// <summary>
		/// The key column is "ID", the same name RefreshMember reads into m_ID and UpdateMember
		/// writes m_ID to.
		/// </summary>
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		/// <summary>
		/// The result is the constant true for every instance.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// The type has no name column, so the identifying text is the ID Guid in its default
		/// string form. OnAccess runs before the read here, which Identification() does not do.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_ID.ToString();
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return CLASSNAME;
		}

		/// <summary>
		/// The result is the constant false, so nothing in this type asks for the name to be made
		/// unique.
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// This runs base.Clear first and then resets every field except m_ID. Afterwards strings
		/// are null, Guids are Guid.Empty, ints are 0, bools are false and BookingDate is
		/// DateTime.MinValue. These are the same values RefreshMember assigns when a column holds
		/// DBNull, so a cleared object and one loaded from an all-null row look the same.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDApplicationBookingStore = default(Guid);
			m_IDBookingType = default(Guid);
			m_IDApplicationBookingModule = default(Guid);
			m_BookingNumber = default(int);
			m_Year = default(int);
			m_Period = default(string);
			m_Scenario = default(string);
			m_Currency = default(string);
			m_LevelInfo = default(string);
			m_GroupInfo = default(string);
			m_Category = default(string);
			m_Description = default(string);
			m_BookingDate = default(DateTime);
			m_BookingUser = default(string);
			m_CancelUser = default(string);
			m_Cancelled = default(bool);
			m_AutoBooking = default(bool);
			m_TemplateName = default(string);
			m_Stage = default(string);
			m_ReferenceBooking = default(Guid);
			m_ReferenceOperationJournal = default(Guid);
			m_OperationCode = default(string);
			m_Simulation = default(bool);
			m_OriginalCategory = default(string);
			m_StartPeriod = default(string);
			m_EndPeriod = default(string);
			m_CancelPeriod = default(string);
			m_RecurringReference = default(Guid);
			m_ParticipationReference = default(Guid);
			m_AuditChecksum = default(string);
		}

		/// <summary>
		/// This copies one DataRow into the fields, looking up columns by literal name. If a column
		/// is missing from the row's table, the DataRow indexer throws an ArgumentException. Guid
		/// columns go straight to DWConvertion.ToGuid with no DBNull test. Every other column is
		/// tested for DBNull first and falls back to null, 0, false or DateTime.MinValue. For
		/// example, a row with BookingNumber 42 and Year set to DBNull gives m_BookingNumber 42 and
		/// m_Year 0.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDApplicationBookingStore = DWConvertion.ToGuid(dr["IDApplicationBookingStore"]);
			this.m_IDBookingType = DWConvertion.ToGuid(dr["IDBookingType"]);
			this.m_IDApplicationBookingModule = DWConvertion.ToGuid(dr["IDApplicationBookingModule"]);
			// Convert.ToInt32 accepts any IConvertible value. A value outside the int range throws
			// OverflowException, and non-numeric text throws FormatException.
			this.m_BookingNumber = dr["BookingNumber"] is DBNull ? 0 : Convert.ToInt32(dr["BookingNumber"]);
			this.m_Year = dr["Year"] is DBNull ? 0 : Convert.ToInt32(dr["Year"]);
			this.m_Period = dr["Period"] is DBNull ? null : dr["Period"].ToString();
			this.m_Scenario = dr["Scenario"] is DBNull ? null : dr["Scenario"].ToString();
			this.m_Currency = dr["Currency"] is DBNull ? null : dr["Currency"].ToString();
			this.m_LevelInfo = dr["LevelInfo"] is DBNull ? null : dr["LevelInfo"].ToString();
			this.m_GroupInfo = dr["GroupInfo"] is DBNull ? null : dr["GroupInfo"].ToString();
			this.m_Category = dr["Category"] is DBNull ? null : dr["Category"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			// DBNull becomes DateTime.MinValue, the same value as default(DateTime), so a missing
			// booking date cannot be told apart from one that was cleared.
			this.m_BookingDate = dr["BookingDate"] is DBNull ? DateTime.MinValue : Convert.ToDateTime(dr["BookingDate"]);
			this.m_BookingUser = dr["BookingUser"] is DBNull ? null : dr["BookingUser"].ToString();
			this.m_CancelUser = dr["CancelUser"] is DBNull ? null : dr["CancelUser"].ToString();
			// Boolean columns go through DWConvertion.ToBoolean only after the DBNull test, so a
			// DBNull flag always reads as false.
			this.m_Cancelled = dr["Cancelled"] is DBNull ? false : DWConvertion.ToBoolean(dr["Cancelled"]);
			this.m_AutoBooking = dr["AutoBooking"] is DBNull ? false : DWConvertion.ToBoolean(dr["AutoBooking"]);
			this.m_TemplateName = dr["TemplateName"] is DBNull ? null : dr["TemplateName"].ToString();
			this.m_Stage = dr["Stage"] is DBNull ? null : dr["Stage"].ToString();
			// This reference column is read with the same unguarded ToGuid call as the ID columns
			// above.
			this.m_ReferenceBooking = DWConvertion.ToGuid(dr["ReferenceBooking"]);
			this.m_ReferenceOperationJournal = DWConvertion.ToGuid(dr["ReferenceOperationJournal"]);
			this.m_OperationCode = dr["OperationCode"] is DBNull ? null : dr["OperationCode"].ToString();
			this.m_Simulation = dr["Simulation"] is DBNull ? false : DWConvertion.ToBoolean(dr["Simulation"]);
			this.m_OriginalCategory = dr["OriginalCategory"] is DBNull ? null : dr["OriginalCategory"].ToString();
			this.m_StartPeriod = dr["StartPeriod"] is DBNull ? null : dr["StartPeriod"].ToString();
			this.m_EndPeriod = dr["EndPeriod"] is DBNull ? null : dr["EndPeriod"].ToString();
			this.m_CancelPeriod = dr["CancelPeriod"] is DBNull ? null : dr["CancelPeriod"].ToString();
			this.m_RecurringReference = DWConvertion.ToGuid(dr["RecurringReference"]);
			this.m_ParticipationReference = DWConvertion.ToGuid(dr["ParticipationReference"]);
			this.m_AuditChecksum = dr["AuditChecksum"] is DBNull ? null : dr["AuditChecksum"].ToString();
		}

		/// <summary>
		/// Each field is written into arr at the index that dt.Columns.IndexOf returns for its
		/// MEMBER_ name. arr must therefore be laid out to match dt's columns. IndexOf returns -1
		/// for a missing column, and writing to arr[-1] throws IndexOutOfRangeException. Null
		/// strings go into arr as null rather than DBNull.Value.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONBOOKINGSTORE)] = m_IDApplicationBookingStore;
			arr[dt.Columns.IndexOf(MEMBER_IDBOOKINGTYPE)] = m_IDBookingType;
			arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONBOOKINGMODULE)] = m_IDApplicationBookingModule;
			arr[dt.Columns.IndexOf(MEMBER_BOOKINGNUMBER)] = m_BookingNumber;
			arr[dt.Columns.IndexOf(MEMBER_YEAR)] = m_Year;
			arr[dt.Columns.IndexOf(MEMBER_PERIOD)] = m_Period;
			arr[dt.Columns.IndexOf(MEMBER_SCENARIO)] = m_Scenario;
			arr[dt.Columns.IndexOf(MEMBER_CURRENCY)] = m_Currency;
			arr[dt.Columns.IndexOf(MEMBER_LEVELINFO)] = m_LevelInfo;
			arr[dt.Columns.IndexOf(MEMBER_GROUPINFO)] = m_GroupInfo;
			arr[dt.Columns.IndexOf(MEMBER_CATEGORY)] = m_Category;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			// DateTime.MinValue is written as an ordinary date value, so an unset booking date
			// reaches the table as that value and not as DBNull.
			arr[dt.Columns.IndexOf(MEMBER_BOOKINGDATE)] = m_BookingDate;
			arr[dt.Columns.IndexOf(MEMBER_BOOKINGUSER)] = m_BookingUser;
			arr[dt.Columns.IndexOf(MEMBER_CANCELUSER)] = m_CancelUser;
			arr[dt.Columns.IndexOf(MEMBER_CANCELLED)] = m_Cancelled;
			arr[dt.Columns.IndexOf(MEMBER_AUTOBOOKING)] = m_AutoBooking;
			arr[dt.Columns.IndexOf(MEMBER_TEMPLATENAME)] = m_TemplateName;
			arr[dt.Columns.IndexOf(MEMBER_STAGE)] = m_Stage;
			// A reference Guid that was never set is written as Guid.Empty, not as DBNull.
			arr[dt.Columns.IndexOf(MEMBER_REFERENCEBOOKING)] = m_ReferenceBooking;
			arr[dt.Columns.IndexOf(MEMBER_REFERENCEOPERATIONJOURNAL)] = m_ReferenceOperationJournal;
			arr[dt.Columns.IndexOf(MEMBER_OPERATIONCODE)] = m_OperationCode;
			arr[dt.Columns.IndexOf(MEMBER_SIMULATION)] = m_Simulation;
			arr[dt.Columns.IndexOf(MEMBER_ORIGINALCATEGORY)] = m_OriginalCategory;
			arr[dt.Columns.IndexOf(MEMBER_STARTPERIOD)] = m_StartPeriod;
			arr[dt.Columns.IndexOf(MEMBER_ENDPERIOD)] = m_EndPeriod;
			arr[dt.Columns.IndexOf(MEMBER_CANCELPERIOD)] = m_CancelPeriod;
			arr[dt.Columns.IndexOf(MEMBER_RECURRINGREFERENCE)] = m_RecurringReference;
			arr[dt.Columns.IndexOf(MEMBER_PARTICIPATIONREFERENCE)] = m_ParticipationReference;
			arr[dt.Columns.IndexOf(MEMBER_AUDITCHECKSUM)] = m_AuditChecksum;
		}

		/// <summary>
		/// Update is called only when the object is valid and is either checked out or new. In
		/// every other case the method returns true without saving anything. It returns false only
		/// when Update itself returns false. The ApplicationBookingAccountings children are not
		/// visited by this method.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					if (!(Update(throwException)))
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// The ID getter does not call OnAccess, so it returns whatever key the object already
		/// holds.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// OnAccess runs first, then m_Parent is cast directly to ApplicationBookingDatas. A parent
		/// of any other collection type throws InvalidCastException, and a null parent gives null.
		/// </summary>
		public ApplicationBookingDatas Parent
		{
			get
			{
				OnAccess();
				return (ApplicationBookingDatas)(m_Parent);
			}
		}

		/// <summary>
		/// This shows the pattern every value property here follows. The getter calls OnAccess
		/// before reading. The setter calls OnAccess only when the root's
		/// AllowSetterToRefreshMember is true. It then stores the value and calls SetChanged only
		/// if CanChange(true) returns true; otherwise the assignment is dropped without an error.
		/// Setting the raw Guid does not check that the target exists or shares this root.
		/// </summary>
		public Guid IDApplicationBookingStore
		{
			get
			{
				OnAccess();
				return m_IDApplicationBookingStore;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDApplicationBookingStore = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The getter reads m_IDApplicationBookingStore without OnAccess. Guid.Empty gives null.
		/// Otherwise the root's cache is asked first, and an ApplicationBookingStore found there is
		/// returned as is. If the cache has no such store, a new collection with a null parent and
		/// this object's read-only flag is loaded with a filter of WC_PREFIX plus ID='&lt;guid in
		/// upper case&gt;', and the item indexed by that Guid is returned.
		/// </summary>
		public ApplicationBookingStore ApplicationBookingStore
		{
			get
			{
				if (m_IDApplicationBookingStore != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDApplicationBookingStore);
					if (ic is ApplicationBookingStore)
					{
						return (ApplicationBookingStore)ic;
					}
					// The collection is created on every cache miss, so repeated reads of an
					// uncached store query again each time.
					ApplicationBookingStores parent = this.Root().Factory.CreateApplicationBookingStores(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDApplicationBookingStore.ToString().ToUpper() + @"'");
					return parent[m_IDApplicationBookingStore];
				}
				return null;
			}
			// Assigning null sets the link to Guid.Empty. A non-null store from a different root
			// throws InconsistentMemberPropertyException carrying both roots' CosID. Otherwise the
			// store's Identification() is stored. All of this runs only inside the CanChange(true)
			// branch, so when changes are refused even a store from another root is ignored
			// without an exception.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDApplicationBookingStore = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDApplicationBookingStore = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// IDBookingType has only this raw Guid accessor. No linked object is resolved for it here.
		/// </summary>
		public Guid IDBookingType
		{
			get
			{
				OnAccess();
				return m_IDBookingType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDBookingType = value;
					SetChanged();
				}
			}
		}

		public Guid IDApplicationBookingModule
		{
			get
			{
				OnAccess();
				return m_IDApplicationBookingModule;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDApplicationBookingModule = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The lookup works the same way as ApplicationBookingStore: Guid.Empty gives null, then
		/// the root cache is tried, then a read-only-matched ApplicationBookingModules collection
		/// is filtered by the upper-case ID.
		/// </summary>
		public ApplicationBookingModule ApplicationBookingModule
		{
			get
			{
				if (m_IDApplicationBookingModule != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDApplicationBookingModule);
					if (ic is ApplicationBookingModule)
					{
						return (ApplicationBookingModule)ic;
					}
					ApplicationBookingModules parent = this.Root().Factory.CreateApplicationBookingModules(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDApplicationBookingModule.ToString().ToUpper() + @"'");
					return parent[m_IDApplicationBookingModule];
				}
				return null;
			}
			// The setter follows the same order as the store setter: the optional OnAccess, then
			// CanChange, then a null-to-Empty mapping or a root check, then SetChanged.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDApplicationBookingModule = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDApplicationBookingModule = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The setter accepts any int with no range or uniqueness check. Numbering, if any, is
		/// decided by the caller.
		/// </summary>
		public int BookingNumber
		{
			get
			{
				OnAccess();
				return m_BookingNumber;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_BookingNumber = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Year is stored as given, and a value read from DBNull is 0.
		/// </summary>
		public int Year
		{
			get
			{
				OnAccess();
				return m_Year;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Year = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Period, StartPeriod, EndPeriod and CancelPeriod are free strings. No code here parses
		/// them or checks how they relate to each other or to Year.
		/// </summary>
		public string Period
		{
			get
			{
				OnAccess();
				return m_Period;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Period = value;
					SetChanged();
				}
			}
		}

		public string Scenario
		{
			get
			{
				OnAccess();
				return m_Scenario;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Scenario = value;
					SetChanged();
				}
			}
		}

		public string Currency
		{
			get
			{
				OnAccess();
				return m_Currency;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Currency = value;
					SetChanged();
				}
			}
		}

		public string LevelInfo
		{
			get
			{
				OnAccess();
				return m_LevelInfo;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_LevelInfo = value;
					SetChanged();
				}
			}
		}

		public string GroupInfo
		{
			get
			{
				OnAccess();
				return m_GroupInfo;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_GroupInfo = value;
					SetChanged();
				}
			}
		}

		public string Category
		{
			get
			{
				OnAccess();
				return m_Category;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Category = value;
					SetChanged();
				}
			}
		}

		public string Description
		{
			get
			{
				OnAccess();
				return m_Description;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Description = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// DateTime.MinValue marks a date that was missing in the source row or never set. A real
		/// date compared against it will always be later.
		/// </summary>
		public DateTime BookingDate
		{
			get
			{
				OnAccess();
				return m_BookingDate;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_BookingDate = value;
					SetChanged();
				}
			}
		}

		public string BookingUser
		{
			get
			{
				OnAccess();
				return m_BookingUser;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_BookingUser = value;
					SetChanged();
				}
			}
		}

		public string CancelUser
		{
			get
			{
				OnAccess();
				return m_CancelUser;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_CancelUser = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Setting Cancelled does not fill CancelUser or CancelPeriod. Those are separate
		/// properties, each with its own SetChanged call.
		/// </summary>
		public bool Cancelled
		{
			get
			{
				OnAccess();
				return m_Cancelled;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Cancelled = value;
					SetChanged();
				}
			}
		}

		public bool AutoBooking
		{
			get
			{
				OnAccess();
				return m_AutoBooking;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_AutoBooking = value;
					SetChanged();
				}
			}
		}

		public string TemplateName
		{
			get
			{
				OnAccess();
				return m_TemplateName;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_TemplateName = value;
					SetChanged();
				}
			}
		}

		public string Stage
		{
			get
			{
				OnAccess();
				return m_Stage;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Stage = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// ReferenceBooking is a plain Guid. Unlike the store and module links, it has no resolving
		/// property and no same-root check.
		/// </summary>
		public Guid ReferenceBooking
		{
			get
			{
				OnAccess();
				return m_ReferenceBooking;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ReferenceBooking = value;
					SetChanged();
				}
			}
		}

		public Guid ReferenceOperationJournal
		{
			get
			{
				OnAccess();
				return m_ReferenceOperationJournal;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ReferenceOperationJournal = value;
					SetChanged();
				}
			}
		}

		public string OperationCode
		{
			get
			{
				OnAccess();
				return m_OperationCode;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_OperationCode = value;
					SetChanged();
				}
			}
		}

		public bool Simulation
		{
			get
			{
				OnAccess();
				return m_Simulation;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Simulation = value;
					SetChanged();
				}
			}
		}

		public string OriginalCategory
		{
			get
			{
				OnAccess();
				return m_OriginalCategory;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_OriginalCategory = value;
					SetChanged();
				}
			}
		}

		public string StartPeriod
		{
			get
			{
				OnAccess();
				return m_StartPeriod;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_StartPeriod = value;
					SetChanged();
				}
			}
		}

		public string EndPeriod
		{
			get
			{
				OnAccess();
				return m_EndPeriod;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_EndPeriod = value;
					SetChanged();
				}
			}
		}

		public string CancelPeriod
		{
			get
			{
				OnAccess();
				return m_CancelPeriod;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_CancelPeriod = value;
					SetChanged();
				}
			}
		}

		public Guid RecurringReference
		{
			get
			{
				OnAccess();
				return m_RecurringReference;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_RecurringReference = value;
					SetChanged();
				}
			}
		}

		public Guid ParticipationReference
		{
			get
			{
				OnAccess();
				return m_ParticipationReference;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ParticipationReference = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The checksum is stored and returned exactly as assigned. Nothing in this class computes
		/// it or compares it with the other fields.
		/// </summary>
		public string AuditChecksum
		{
			get
			{
				OnAccess();
				return m_AuditChecksum;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_AuditChecksum = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Each read builds and loads a new ApplicationBookingAccountings collection with this
		/// object as parent, filtered by IDApplicationBookingData equal to this ID in upper case.
		/// The second Init argument is !IsNew, so it is false for an object not yet saved. When the
		/// ID is Guid.Empty, null is returned instead. Keep the result in a local rather than
		/// reading the property repeatedly.
		/// </summary>
		public ApplicationBookingAccountings ApplicationBookingAccountings
		{
			get
			{
				ApplicationBookingAccountings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationBookingAccountings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDApplicationBookingData='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
