// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ApplicationParticipationChange</c> represents a ApplicationParticipationChange.
	/// </summary>
	public partial class ApplicationParticipationChange : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text: ObjectName returns the first and
		/// ObjectType returns the second. Changing only one of them makes the two names disagree.
		/// </summary>
		internal const string CLASSNAME = "ApplicationParticipationChange";
		internal const string OBJECT_TYPE = "ApplicationParticipationChange";
		/// <summary>
		/// IsSsoMember returns this constant, so every ApplicationParticipationChange reports false
		/// no matter what it holds.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These constants are the DataTable column names. DataMembers, UpdateMember and the
		/// Property_ accessors use them, but RefreshMember reads the same columns through string
		/// literals, so renaming a column means editing both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPARTICIPATION = "IDParticipation";
		internal const string MEMBER_CHANGENUMBER = "ChangeNumber";
		internal const string MEMBER_HOLDING = "Holding";
		internal const string MEMBER_PURCHASED = "Purchased";
		internal const string MEMBER_PARTICIPATIONVALUE = "ParticipationValue";
		internal const string MEMBER_CONTROL = "Control";
		internal const string MEMBER_INVESTMENTBOOKVALUE = "InvestmentBookValue";
		internal const string MEMBER_YEAR = "Year";
		internal const string MEMBER_PERIOD = "Period";
		internal const string MEMBER_SCENARIO = "Scenario";
		internal const string MEMBER_CHANGECOMMENT = "ChangeComment";
		internal const string MEMBER_INITIALCONSOLIDATE = "InitialConsolidate";
		internal const string MEMBER_CHANGETYPE = "ChangeType";
		internal const string MEMBER_DEPRECIATE = "Depreciate";
		internal const string MEMBER_GOODWILL = "Goodwill";
		internal const string MEMBER_AMORTIZATIONTYPE = "AmortizationType";
		internal const string MEMBER_AMORTIZATIONSTARTPERIOD = "AmortizationStartPeriod";
		internal const string MEMBER_AMORTIZATIONENDPERIOD = "AmortizationEndPeriod";
		internal const string MEMBER_DETAILACCOUNT = "DetailAccount";
		internal const string MEMBER_DETAILCONTRAACCOUNT = "DetailContraAccount";
		internal const string MEMBER_SEGMENT1 = "Segment1";
		internal const string MEMBER_PARTNERSEGMENT1 = "PartnerSegment1";
		internal const string MEMBER_SEGMENT2 = "Segment2";
		internal const string MEMBER_PARTNERSEGMENT2 = "PartnerSegment2";
		internal const string MEMBER_SEGMENT3 = "Segment3";
		internal const string MEMBER_PARTNERSEGMENT3 = "PartnerSegment3";
		internal const string MEMBER_AMORTIZATIONLEVEL = "AmortizationLevel";
		internal const string MEMBER_INVESTMENTBOOKVALUETRANSLATED = "InvestmentBookValueTranslated";

		/// <summary>
		/// m_ID is the key column. It is filled only by RefreshMember or Identification(Guid), and
		/// Clear leaves it alone, so a cleared object keeps its key.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDParticipation;
		/// <summary>
		/// The value-type fields cannot hold null. A DBNull column therefore loads as 0, 0.0, false
		/// or DateTime.MinValue, and after a refresh it cannot be told apart from a stored zero,
		/// false or minimum date.
		/// </summary>
		private int m_ChangeNumber;
		/// <summary>
		/// String fields are null both after Clear and when their column is DBNull, so null is the
		/// one "no value" state for text members.
		/// </summary>
		private string m_Holding;
		/// <summary>
		/// m_Purchased starts at DateTime.MinValue (the default of DateTime) and also takes that
		/// value when the Purchased column is DBNull.
		/// </summary>
		private DateTime m_Purchased;
		private double m_ParticipationValue;
		private double m_Control;
		private double m_InvestmentBookValue;
		private int m_Year;
		private string m_Period;
		private string m_Scenario;
		private string m_ChangeComment;
		private bool m_InitialConsolidate;
		private int m_ChangeType;
		private bool m_Depreciate;
		private double m_Goodwill;
		private int m_AmortizationType;
		private string m_AmortizationStartPeriod;
		private string m_AmortizationEndPeriod;
		private string m_DetailAccount;
		private string m_DetailContraAccount;
		private string m_Segment1;
		private string m_PartnerSegment1;
		private string m_Segment2;
		private string m_PartnerSegment2;
		private string m_Segment3;
		private string m_PartnerSegment3;
		private string m_AmortizationLevel;
		private double m_InvestmentBookValueTranslated;

		/// <summary>
		/// The Property_ accessors return the internal column-name constants, so code outside the
		/// assembly can name columns without copying the string literals.
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDParticipation
		{
			get { return MEMBER_IDPARTICIPATION; }
		}

		public static string Property_ChangeNumber
		{
			get { return MEMBER_CHANGENUMBER; }
		}

		public static string Property_Holding
		{
			get { return MEMBER_HOLDING; }
		}

		public static string Property_Purchased
		{
			get { return MEMBER_PURCHASED; }
		}

		public static string Property_ParticipationValue
		{
			get { return MEMBER_PARTICIPATIONVALUE; }
		}

		public static string Property_Control
		{
			get { return MEMBER_CONTROL; }
		}

		public static string Property_InvestmentBookValue
		{
			get { return MEMBER_INVESTMENTBOOKVALUE; }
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

		public static string Property_ChangeComment
		{
			get { return MEMBER_CHANGECOMMENT; }
		}

		public static string Property_InitialConsolidate
		{
			get { return MEMBER_INITIALCONSOLIDATE; }
		}

		public static string Property_ChangeType
		{
			get { return MEMBER_CHANGETYPE; }
		}

		public static string Property_Depreciate
		{
			get { return MEMBER_DEPRECIATE; }
		}

		public static string Property_Goodwill
		{
			get { return MEMBER_GOODWILL; }
		}

		public static string Property_AmortizationType
		{
			get { return MEMBER_AMORTIZATIONTYPE; }
		}

		public static string Property_AmortizationStartPeriod
		{
			get { return MEMBER_AMORTIZATIONSTARTPERIOD; }
		}

		public static string Property_AmortizationEndPeriod
		{
			get { return MEMBER_AMORTIZATIONENDPERIOD; }
		}

		public static string Property_DetailAccount
		{
			get { return MEMBER_DETAILACCOUNT; }
		}

		public static string Property_DetailContraAccount
		{
			get { return MEMBER_DETAILCONTRAACCOUNT; }
		}

		public static string Property_Segment1
		{
			get { return MEMBER_SEGMENT1; }
		}

		public static string Property_PartnerSegment1
		{
			get { return MEMBER_PARTNERSEGMENT1; }
		}

		public static string Property_Segment2
		{
			get { return MEMBER_SEGMENT2; }
		}

		public static string Property_PartnerSegment2
		{
			get { return MEMBER_PARTNERSEGMENT2; }
		}

		public static string Property_Segment3
		{
			get { return MEMBER_SEGMENT3; }
		}

		public static string Property_PartnerSegment3
		{
			get { return MEMBER_PARTNERSEGMENT3; }
		}

		public static string Property_AmortizationLevel
		{
			get { return MEMBER_AMORTIZATIONLEVEL; }
		}

		public static string Property_InvestmentBookValueTranslated
		{
			get { return MEMBER_INVESTMENTBOOKVALUETRANSLATED; }
		}

		/// <summary>
		/// Builds a new StringCollection on every call, listing the 29 column names in the same
		/// order as the fields. Adding a member means extending this list, Clear, RefreshMember,
		/// UpdateMember and the property set together.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPARTICIPATION, MEMBER_CHANGENUMBER, MEMBER_HOLDING, MEMBER_PURCHASED, MEMBER_PARTICIPATIONVALUE, MEMBER_CONTROL, MEMBER_INVESTMENTBOOKVALUE, MEMBER_YEAR, MEMBER_PERIOD, MEMBER_SCENARIO, MEMBER_CHANGECOMMENT, MEMBER_INITIALCONSOLIDATE, MEMBER_CHANGETYPE, MEMBER_DEPRECIATE, MEMBER_GOODWILL, MEMBER_AMORTIZATIONTYPE, MEMBER_AMORTIZATIONSTARTPERIOD, MEMBER_AMORTIZATIONENDPERIOD, MEMBER_DETAILACCOUNT, MEMBER_DETAILCONTRAACCOUNT, MEMBER_SEGMENT1, MEMBER_PARTNERSEGMENT1, MEMBER_SEGMENT2, MEMBER_PARTNERSEGMENT2, MEMBER_SEGMENT3, MEMBER_PARTNERSEGMENT3, MEMBER_AMORTIZATIONLEVEL, MEMBER_INVESTMENTBOOKVALUETRANSLATED};
		}

		/// <summary>
		/// The constructor is protected internal, so instances come from inside the assembly or
		/// from subclasses. Parent and ReadOnly are passed to DataObjectBase unchanged.
		/// </summary>
		protected internal ApplicationParticipationChange(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		/// <summary>
		/// Returns m_ID directly, without calling OnAccess as IdentificationName does.
		/// </summary>
		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Writes the key straight into m_ID. It skips CanChange and SetChanged, unlike the public
		/// property setters.
		/// </summary>
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		/// <summary>
		/// Names the column that holds the key. It must stay equal to the column UpdateMember fills
		/// from m_ID.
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
		/// Returns the constant true. The Parent property below still casts to
		/// ApplicationParticipationChanges, so a parent of any other type makes that getter throw
		/// InvalidCastException.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// Calls OnAccess before reading m_ID, unlike Identification(). It returns the Guid in its
		/// default hyphenated text form, for example eight, four, four, four and twelve hex digits.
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

		/// <summary>
		/// Static counterpart of ObjectType. It returns CLASSNAME and needs no instance.
		/// </summary>
		public static string ObjectName()
		{
			return CLASSNAME;
		}

		/// <summary>
		/// Always false. IdentificationName is built from the Guid key, not from a user-chosen
		/// name.
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Runs base.Clear first and then puts every non-key field back to its type default. The
		/// defaults equal what RefreshMember produces for an all-DBNull row, apart from the Guid
		/// columns, which go through DWConvertion.ToGuid.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDParticipation = default(Guid);
			m_ChangeNumber = default(int);
			m_Holding = default(string);
			m_Purchased = default(DateTime);
			m_ParticipationValue = default(double);
			m_Control = default(double);
			m_InvestmentBookValue = default(double);
			m_Year = default(int);
			m_Period = default(string);
			m_Scenario = default(string);
			m_ChangeComment = default(string);
			m_InitialConsolidate = default(bool);
			m_ChangeType = default(int);
			m_Depreciate = default(bool);
			m_Goodwill = default(double);
			m_AmortizationType = default(int);
			m_AmortizationStartPeriod = default(string);
			m_AmortizationEndPeriod = default(string);
			m_DetailAccount = default(string);
			m_DetailContraAccount = default(string);
			m_Segment1 = default(string);
			m_PartnerSegment1 = default(string);
			m_Segment2 = default(string);
			m_PartnerSegment2 = default(string);
			m_Segment3 = default(string);
			m_PartnerSegment3 = default(string);
			m_AmortizationLevel = default(string);
			m_InvestmentBookValueTranslated = default(double);
		}

		/// <summary>
		/// Copies one DataRow into the fields. Every column named below must exist in dr, or the
		/// indexer throws ArgumentException. Only the non-Guid columns are checked for DBNull here.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			// The two Guid columns have no DBNull check here. How a null or odd value is handled
			// is left to DWConvertion.ToGuid.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDParticipation = DWConvertion.ToGuid(dr["IDParticipation"]);
			// Int columns map DBNull to 0 and otherwise go through Convert.ToInt32. A stored
			// numeric value outside the int range throws OverflowException.
			this.m_ChangeNumber = dr["ChangeNumber"] is DBNull ? 0 : Convert.ToInt32(dr["ChangeNumber"]);
			this.m_Holding = dr["Holding"] is DBNull ? null : dr["Holding"].ToString();
			// DBNull becomes DateTime.MinValue, which matches the value Clear sets, so both paths
			// give the same "no date" state.
			this.m_Purchased = dr["Purchased"] is DBNull ? DateTime.MinValue : Convert.ToDateTime(dr["Purchased"]);
			this.m_ParticipationValue = dr["ParticipationValue"] is DBNull ? 0.0 : Convert.ToDouble(dr["ParticipationValue"]);
			this.m_Control = dr["Control"] is DBNull ? 0.0 : Convert.ToDouble(dr["Control"]);
			this.m_InvestmentBookValue = dr["InvestmentBookValue"] is DBNull ? 0.0 : Convert.ToDouble(dr["InvestmentBookValue"]);
			this.m_Year = dr["Year"] is DBNull ? 0 : Convert.ToInt32(dr["Year"]);
			this.m_Period = dr["Period"] is DBNull ? null : dr["Period"].ToString();
			this.m_Scenario = dr["Scenario"] is DBNull ? null : dr["Scenario"].ToString();
			this.m_ChangeComment = dr["ChangeComment"] is DBNull ? null : dr["ChangeComment"].ToString();
			// Bool columns use DWConvertion.ToBoolean rather than Convert, so what counts as true
			// is decided there. DBNull gives false.
			this.m_InitialConsolidate = dr["InitialConsolidate"] is DBNull ? false : DWConvertion.ToBoolean(dr["InitialConsolidate"]);
			this.m_ChangeType = dr["ChangeType"] is DBNull ? 0 : Convert.ToInt32(dr["ChangeType"]);
			this.m_Depreciate = dr["Depreciate"] is DBNull ? false : DWConvertion.ToBoolean(dr["Depreciate"]);
			this.m_Goodwill = dr["Goodwill"] is DBNull ? 0.0 : Convert.ToDouble(dr["Goodwill"]);
			this.m_AmortizationType = dr["AmortizationType"] is DBNull ? 0 : Convert.ToInt32(dr["AmortizationType"]);
			this.m_AmortizationStartPeriod = dr["AmortizationStartPeriod"] is DBNull ? null : dr["AmortizationStartPeriod"].ToString();
			this.m_AmortizationEndPeriod = dr["AmortizationEndPeriod"] is DBNull ? null : dr["AmortizationEndPeriod"].ToString();
			this.m_DetailAccount = dr["DetailAccount"] is DBNull ? null : dr["DetailAccount"].ToString();
			this.m_DetailContraAccount = dr["DetailContraAccount"] is DBNull ? null : dr["DetailContraAccount"].ToString();
			this.m_Segment1 = dr["Segment1"] is DBNull ? null : dr["Segment1"].ToString();
			this.m_PartnerSegment1 = dr["PartnerSegment1"] is DBNull ? null : dr["PartnerSegment1"].ToString();
			this.m_Segment2 = dr["Segment2"] is DBNull ? null : dr["Segment2"].ToString();
			this.m_PartnerSegment2 = dr["PartnerSegment2"] is DBNull ? null : dr["PartnerSegment2"].ToString();
			this.m_Segment3 = dr["Segment3"] is DBNull ? null : dr["Segment3"].ToString();
			this.m_PartnerSegment3 = dr["PartnerSegment3"] is DBNull ? null : dr["PartnerSegment3"].ToString();
			this.m_AmortizationLevel = dr["AmortizationLevel"] is DBNull ? null : dr["AmortizationLevel"].ToString();
			this.m_InvestmentBookValueTranslated = dr["InvestmentBookValueTranslated"] is DBNull ? 0.0 : Convert.ToDouble(dr["InvestmentBookValueTranslated"]);
		}

		/// <summary>
		/// Writes each field into arr at the column's position in dt. DataColumnCollection.IndexOf
		/// returns -1 for a missing column, and writing arr[-1] throws IndexOutOfRangeException.
		/// Columns of dt with no matching member are left as they were in arr.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// The key is written like any other column, so the row always carries the current
			// m_ID.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPARTICIPATION)] = m_IDParticipation;
			arr[dt.Columns.IndexOf(MEMBER_CHANGENUMBER)] = m_ChangeNumber;
			// Null strings are stored into arr as null.
			arr[dt.Columns.IndexOf(MEMBER_HOLDING)] = m_Holding;
			// DateTime.MinValue is written as-is, so a date that loaded from DBNull goes back as
			// the minimum date.
			arr[dt.Columns.IndexOf(MEMBER_PURCHASED)] = m_Purchased;
			arr[dt.Columns.IndexOf(MEMBER_PARTICIPATIONVALUE)] = m_ParticipationValue;
			arr[dt.Columns.IndexOf(MEMBER_CONTROL)] = m_Control;
			arr[dt.Columns.IndexOf(MEMBER_INVESTMENTBOOKVALUE)] = m_InvestmentBookValue;
			arr[dt.Columns.IndexOf(MEMBER_YEAR)] = m_Year;
			arr[dt.Columns.IndexOf(MEMBER_PERIOD)] = m_Period;
			arr[dt.Columns.IndexOf(MEMBER_SCENARIO)] = m_Scenario;
			arr[dt.Columns.IndexOf(MEMBER_CHANGECOMMENT)] = m_ChangeComment;
			arr[dt.Columns.IndexOf(MEMBER_INITIALCONSOLIDATE)] = m_InitialConsolidate;
			arr[dt.Columns.IndexOf(MEMBER_CHANGETYPE)] = m_ChangeType;
			arr[dt.Columns.IndexOf(MEMBER_DEPRECIATE)] = m_Depreciate;
			arr[dt.Columns.IndexOf(MEMBER_GOODWILL)] = m_Goodwill;
			arr[dt.Columns.IndexOf(MEMBER_AMORTIZATIONTYPE)] = m_AmortizationType;
			arr[dt.Columns.IndexOf(MEMBER_AMORTIZATIONSTARTPERIOD)] = m_AmortizationStartPeriod;
			arr[dt.Columns.IndexOf(MEMBER_AMORTIZATIONENDPERIOD)] = m_AmortizationEndPeriod;
			arr[dt.Columns.IndexOf(MEMBER_DETAILACCOUNT)] = m_DetailAccount;
			arr[dt.Columns.IndexOf(MEMBER_DETAILCONTRAACCOUNT)] = m_DetailContraAccount;
			arr[dt.Columns.IndexOf(MEMBER_SEGMENT1)] = m_Segment1;
			arr[dt.Columns.IndexOf(MEMBER_PARTNERSEGMENT1)] = m_PartnerSegment1;
			arr[dt.Columns.IndexOf(MEMBER_SEGMENT2)] = m_Segment2;
			arr[dt.Columns.IndexOf(MEMBER_PARTNERSEGMENT2)] = m_PartnerSegment2;
			arr[dt.Columns.IndexOf(MEMBER_SEGMENT3)] = m_Segment3;
			arr[dt.Columns.IndexOf(MEMBER_PARTNERSEGMENT3)] = m_PartnerSegment3;
			arr[dt.Columns.IndexOf(MEMBER_AMORTIZATIONLEVEL)] = m_AmortizationLevel;
			arr[dt.Columns.IndexOf(MEMBER_INVESTMENTBOOKVALUETRANSLATED)] = m_InvestmentBookValueTranslated;
		}

		/// <summary>
		/// Saves this object only when IsValid holds and it is checked out or new. In every other
		/// case nothing is written and the result is true. It returns false only when
		/// Update(throwException) itself returns false.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					// throwException is passed through, so whether a failed save throws or just
					// returns false is decided inside Update.
					if (!(Update(throwException)))
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Read-only and without OnAccess. Callers change the key only through
		/// Identification(Guid).
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// OnAccess runs before m_Parent is cast. The explicit cast throws InvalidCastException if
		/// the parent collection is of another type.
		/// </summary>
		public ApplicationParticipationChanges Parent
		{
			get
			{
				OnAccess();
				return (ApplicationParticipationChanges)(m_Parent);
			}
		}

		/// <summary>
		/// Each property below follows one pattern. The getter calls OnAccess and then returns the
		/// field. The setter calls OnAccess only when Root().AllowSetterToRefreshMember is true,
		/// then assigns and calls SetChanged only if CanChange(true) agrees.
		/// </summary>
		public Guid IDParticipation
		{
			get
			{
				OnAccess();
				return m_IDParticipation;
			}
			set
			{
				// With the root flag off, the setter does not call OnAccess before it writes the
				// field.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// When CanChange(true) returns false, the new value is dropped with no exception,
				// and the property keeps its old value.
				if ((CanChange(true)))
				{
					this.m_IDParticipation = value;
					// SetChanged comes after the assignment, so anything it triggers already sees
					// the new value.
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Loads as 0 when the ChangeNumber column is DBNull.
		/// </summary>
		public int ChangeNumber
		{
			get
			{
				OnAccess();
				return m_ChangeNumber;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ChangeNumber = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Null when the Holding column is DBNull, and also after Clear.
		/// </summary>
		public string Holding
		{
			get
			{
				OnAccess();
				return m_Holding;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Holding = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Reads DateTime.MinValue when no date was stored.
		/// </summary>
		public DateTime Purchased
		{
			get
			{
				OnAccess();
				return m_Purchased;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Purchased = value;
					SetChanged();
				}
			}
		}

		public double ParticipationValue
		{
			get
			{
				OnAccess();
				return m_ParticipationValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ParticipationValue = value;
					SetChanged();
				}
			}
		}

		public double Control
		{
			get
			{
				OnAccess();
				return m_Control;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Control = value;
					SetChanged();
				}
			}
		}

		public double InvestmentBookValue
		{
			get
			{
				OnAccess();
				return m_InvestmentBookValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_InvestmentBookValue = value;
					SetChanged();
				}
			}
		}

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

		public string ChangeComment
		{
			get
			{
				OnAccess();
				return m_ChangeComment;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ChangeComment = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Loaded through DWConvertion.ToBoolean. DBNull reads as false.
		/// </summary>
		public bool InitialConsolidate
		{
			get
			{
				OnAccess();
				return m_InitialConsolidate;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_InitialConsolidate = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Stored as a plain int. This class checks no range, so any int value is saved as given.
		/// </summary>
		public int ChangeType
		{
			get
			{
				OnAccess();
				return m_ChangeType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ChangeType = value;
					SetChanged();
				}
			}
		}

		public bool Depreciate
		{
			get
			{
				OnAccess();
				return m_Depreciate;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Depreciate = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Loads as 0.0 when the Goodwill column is DBNull.
		/// </summary>
		public double Goodwill
		{
			get
			{
				OnAccess();
				return m_Goodwill;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Goodwill = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Stored as a plain int, and DBNull loads as 0.
		/// </summary>
		public int AmortizationType
		{
			get
			{
				OnAccess();
				return m_AmortizationType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_AmortizationType = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Start and end periods are independent strings. This class does not compare them or check
		/// their order.
		/// </summary>
		public string AmortizationStartPeriod
		{
			get
			{
				OnAccess();
				return m_AmortizationStartPeriod;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_AmortizationStartPeriod = value;
					SetChanged();
				}
			}
		}

		public string AmortizationEndPeriod
		{
			get
			{
				OnAccess();
				return m_AmortizationEndPeriod;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_AmortizationEndPeriod = value;
					SetChanged();
				}
			}
		}

		public string DetailAccount
		{
			get
			{
				OnAccess();
				return m_DetailAccount;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DetailAccount = value;
					SetChanged();
				}
			}
		}

		public string DetailContraAccount
		{
			get
			{
				OnAccess();
				return m_DetailContraAccount;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DetailContraAccount = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The three Segment and PartnerSegment pairs are separate string columns, each null when
		/// DBNull.
		/// </summary>
		public string Segment1
		{
			get
			{
				OnAccess();
				return m_Segment1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Segment1 = value;
					SetChanged();
				}
			}
		}

		public string PartnerSegment1
		{
			get
			{
				OnAccess();
				return m_PartnerSegment1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PartnerSegment1 = value;
					SetChanged();
				}
			}
		}

		public string Segment2
		{
			get
			{
				OnAccess();
				return m_Segment2;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Segment2 = value;
					SetChanged();
				}
			}
		}

		public string PartnerSegment2
		{
			get
			{
				OnAccess();
				return m_PartnerSegment2;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PartnerSegment2 = value;
					SetChanged();
				}
			}
		}

		public string Segment3
		{
			get
			{
				OnAccess();
				return m_Segment3;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Segment3 = value;
					SetChanged();
				}
			}
		}

		public string PartnerSegment3
		{
			get
			{
				OnAccess();
				return m_PartnerSegment3;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PartnerSegment3 = value;
					SetChanged();
				}
			}
		}

		public string AmortizationLevel
		{
			get
			{
				OnAccess();
				return m_AmortizationLevel;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_AmortizationLevel = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Loads as 0.0 from DBNull, and it is held separately from InvestmentBookValue.
		/// </summary>
		public double InvestmentBookValueTranslated
		{
			get
			{
				OnAccess();
				return m_InvestmentBookValueTranslated;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_InvestmentBookValueTranslated = value;
					SetChanged();
				}
			}
		}
	}
}
