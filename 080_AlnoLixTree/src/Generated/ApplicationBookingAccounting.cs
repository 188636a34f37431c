// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ApplicationBookingAccounting</c> represents a ApplicationBookingAccounting.
	/// </summary>
	public partial class ApplicationBookingAccounting : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text; ObjectName returns the first and
		/// ObjectType the second.
		/// </summary>
		internal const string CLASSNAME = "ApplicationBookingAccounting";
		internal const string OBJECT_TYPE = "ApplicationBookingAccounting";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// The 22 column names used by DataMembers and UpdateMember; RefreshMember reads the same
		/// names as literal strings, so a column rename must be made in both.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDAPPLICATIONBOOKINGDATA = "IDApplicationBookingData";
		internal const string MEMBER_RECORDNUMBER = "RecordNumber";
		internal const string MEMBER_COMPANY = "Company";
		internal const string MEMBER_INTERCOMPANY = "InterCompany";
		internal const string MEMBER_ACCOUNT = "Account";
		internal const string MEMBER_DEBIT = "Debit";
		internal const string MEMBER_CREDIT = "Credit";
		internal const string MEMBER_IDAPPLICATIONACCOUNTPROPERTY = "IDApplicationAccountProperty";
		internal const string MEMBER_INNER = "Inner";
		internal const string MEMBER_SCHEDULE = "Schedule";
		internal const string MEMBER_DETAIL = "Detail";
		internal const string MEMBER_SEGMENT1 = "Segment1";
		internal const string MEMBER_PARTNERSEGMENT1 = "PartnerSegment1";
		internal const string MEMBER_SEGMENT2 = "Segment2";
		internal const string MEMBER_PARTNERSEGMENT2 = "PartnerSegment2";
		internal const string MEMBER_SEGMENT3 = "Segment3";
		internal const string MEMBER_PARTNERSEGMENT3 = "PartnerSegment3";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ASSIGNMENT = "Assignment";
		internal const string MEMBER_CURRENCYCODE = "CurrencyCode";
		internal const string MEMBER_DETAIL1 = "Detail1";

		/// <summary>
		/// One field per column; the field type decides the default RefreshMember stores when a
		/// column holds DBNull.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDApplicationBookingData;
		private int m_RecordNumber;
		private string m_Company;
		private string m_InterCompany;
		private string m_Account;
		private double m_Debit;
		private double m_Credit;
		private Guid m_IDApplicationAccountProperty;
		private bool m_Inner;
		private string m_Schedule;
		private string m_Detail;
		private string m_Segment1;
		private string m_PartnerSegment1;
		private string m_Segment2;
		private string m_PartnerSegment2;
		private string m_Segment3;
		private string m_PartnerSegment3;
		private string m_Description;
		private string m_Assignment;
		private string m_CurrencyCode;
		private string m_Detail1;

		/// <summary>
		/// The Property_ getters expose the internal column names to callers outside the assembly,
		/// for example to name a column in a filter or a grid.
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDApplicationBookingData
		{
			get { return MEMBER_IDAPPLICATIONBOOKINGDATA; }
		}

		public static string Property_RecordNumber
		{
			get { return MEMBER_RECORDNUMBER; }
		}

		public static string Property_Company
		{
			get { return MEMBER_COMPANY; }
		}

		public static string Property_InterCompany
		{
			get { return MEMBER_INTERCOMPANY; }
		}

		public static string Property_Account
		{
			get { return MEMBER_ACCOUNT; }
		}

		public static string Property_Debit
		{
			get { return MEMBER_DEBIT; }
		}

		public static string Property_Credit
		{
			get { return MEMBER_CREDIT; }
		}

		public static string Property_IDApplicationAccountProperty
		{
			get { return MEMBER_IDAPPLICATIONACCOUNTPROPERTY; }
		}

		public static string Property_Inner
		{
			get { return MEMBER_INNER; }
		}

		public static string Property_Schedule
		{
			get { return MEMBER_SCHEDULE; }
		}

		public static string Property_Detail
		{
			get { return MEMBER_DETAIL; }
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

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_Assignment
		{
			get { return MEMBER_ASSIGNMENT; }
		}

		public static string Property_CurrencyCode
		{
			get { return MEMBER_CURRENCYCODE; }
		}

		public static string Property_Detail1
		{
			get { return MEMBER_DETAIL1; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Lists all 22 columns, ID included, in declaration order.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDAPPLICATIONBOOKINGDATA, MEMBER_RECORDNUMBER, MEMBER_COMPANY, MEMBER_INTERCOMPANY, MEMBER_ACCOUNT, MEMBER_DEBIT, MEMBER_CREDIT, MEMBER_IDAPPLICATIONACCOUNTPROPERTY, MEMBER_INNER, MEMBER_SCHEDULE, MEMBER_DETAIL, MEMBER_SEGMENT1, MEMBER_PARTNERSEGMENT1, MEMBER_SEGMENT2, MEMBER_PARTNERSEGMENT2, MEMBER_SEGMENT3, MEMBER_PARTNERSEGMENT3, MEMBER_DESCRIPTION, MEMBER_ASSIGNMENT, MEMBER_CURRENCYCODE, MEMBER_DETAIL1};
		}

		/// <summary>
		/// Passes the owning collection and the read-only flag straight to DataObjectBase; no field
		/// is set here.
		/// </summary>
		protected internal ApplicationBookingAccounting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// OnAccess runs before the ID is formatted, unlike Identification and the ID property,
		/// which read m_ID directly.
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

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Resets every field except m_ID: Guids to Guid.Empty, RecordNumber to 0, Debit and Credit
		/// to 0.0, Inner to false and all strings to null.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDApplicationBookingData = default(Guid);
			m_RecordNumber = default(int);
			m_Company = default(string);
			m_InterCompany = default(string);
			m_Account = default(string);
			m_Debit = default(double);
			m_Credit = default(double);
			m_IDApplicationAccountProperty = default(Guid);
			m_Inner = default(bool);
			m_Schedule = default(string);
			m_Detail = default(string);
			m_Segment1 = default(string);
			m_PartnerSegment1 = default(string);
			m_Segment2 = default(string);
			m_PartnerSegment2 = default(string);
			m_Segment3 = default(string);
			m_PartnerSegment3 = default(string);
			m_Description = default(string);
			m_Assignment = default(string);
			m_CurrencyCode = default(string);
			m_Detail1 = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDApplicationBookingData = DWConvertion.ToGuid(dr["IDApplicationBookingData"]);
			// DBNull columns get defaults: RecordNumber 0, Debit and Credit 0.0, Inner false,
			// strings null. A row with Debit DBNull and Credit 12.5 gives m_Debit 0.0 and m_Credit
			// 12.5. Convert.ToInt32 throws OverflowException for a value such as 3000000000 and
			// rounds a fractional 2.5 to 2.
			this.m_RecordNumber = dr["RecordNumber"] is DBNull ? 0 : Convert.ToInt32(dr["RecordNumber"]);
			this.m_Company = dr["Company"] is DBNull ? null : dr["Company"].ToString();
			this.m_InterCompany = dr["InterCompany"] is DBNull ? null : dr["InterCompany"].ToString();
			this.m_Account = dr["Account"] is DBNull ? null : dr["Account"].ToString();
			this.m_Debit = dr["Debit"] is DBNull ? 0.0 : Convert.ToDouble(dr["Debit"]);
			this.m_Credit = dr["Credit"] is DBNull ? 0.0 : Convert.ToDouble(dr["Credit"]);
			this.m_IDApplicationAccountProperty = DWConvertion.ToGuid(dr["IDApplicationAccountProperty"]);
			// Inner goes through DWConvertion.ToBoolean, not Convert.ToBoolean, once DBNull has
			// been ruled out.
			this.m_Inner = dr["Inner"] is DBNull ? false : DWConvertion.ToBoolean(dr["Inner"]);
			this.m_Schedule = dr["Schedule"] is DBNull ? null : dr["Schedule"].ToString();
			this.m_Detail = dr["Detail"] is DBNull ? null : dr["Detail"].ToString();
			this.m_Segment1 = dr["Segment1"] is DBNull ? null : dr["Segment1"].ToString();
			this.m_PartnerSegment1 = dr["PartnerSegment1"] is DBNull ? null : dr["PartnerSegment1"].ToString();
			this.m_Segment2 = dr["Segment2"] is DBNull ? null : dr["Segment2"].ToString();
			this.m_PartnerSegment2 = dr["PartnerSegment2"] is DBNull ? null : dr["PartnerSegment2"].ToString();
			this.m_Segment3 = dr["Segment3"] is DBNull ? null : dr["Segment3"].ToString();
			this.m_PartnerSegment3 = dr["PartnerSegment3"] is DBNull ? null : dr["PartnerSegment3"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_Assignment = dr["Assignment"] is DBNull ? null : dr["Assignment"].ToString();
			this.m_CurrencyCode = dr["CurrencyCode"] is DBNull ? null : dr["CurrencyCode"].ToString();
			this.m_Detail1 = dr["Detail1"] is DBNull ? null : dr["Detail1"].ToString();
		}

		/// <summary>
		/// Fills arr by each column's index in dt, not by the order of DataMembers, so dt may list
		/// its columns in any order; a column missing from dt gives index -1 and the write throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONBOOKINGDATA)] = m_IDApplicationBookingData;
			arr[dt.Columns.IndexOf(MEMBER_RECORDNUMBER)] = m_RecordNumber;
			arr[dt.Columns.IndexOf(MEMBER_COMPANY)] = m_Company;
			arr[dt.Columns.IndexOf(MEMBER_INTERCOMPANY)] = m_InterCompany;
			arr[dt.Columns.IndexOf(MEMBER_ACCOUNT)] = m_Account;
			arr[dt.Columns.IndexOf(MEMBER_DEBIT)] = m_Debit;
			arr[dt.Columns.IndexOf(MEMBER_CREDIT)] = m_Credit;
			arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONACCOUNTPROPERTY)] = m_IDApplicationAccountProperty;
			arr[dt.Columns.IndexOf(MEMBER_INNER)] = m_Inner;
			arr[dt.Columns.IndexOf(MEMBER_SCHEDULE)] = m_Schedule;
			arr[dt.Columns.IndexOf(MEMBER_DETAIL)] = m_Detail;
			arr[dt.Columns.IndexOf(MEMBER_SEGMENT1)] = m_Segment1;
			arr[dt.Columns.IndexOf(MEMBER_PARTNERSEGMENT1)] = m_PartnerSegment1;
			arr[dt.Columns.IndexOf(MEMBER_SEGMENT2)] = m_Segment2;
			arr[dt.Columns.IndexOf(MEMBER_PARTNERSEGMENT2)] = m_PartnerSegment2;
			arr[dt.Columns.IndexOf(MEMBER_SEGMENT3)] = m_Segment3;
			arr[dt.Columns.IndexOf(MEMBER_PARTNERSEGMENT3)] = m_PartnerSegment3;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ASSIGNMENT)] = m_Assignment;
			arr[dt.Columns.IndexOf(MEMBER_CURRENCYCODE)] = m_CurrencyCode;
			arr[dt.Columns.IndexOf(MEMBER_DETAIL1)] = m_Detail1;
		}

		/// <summary>
		/// Saves only when valid and either checked out or new; otherwise returns true without
		/// saving. recursive is not read and no child collection is visited.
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

		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ApplicationBookingAccountings Parent
		{
			get
			{
				OnAccess();
				return (ApplicationBookingAccountings)(m_Parent);
			}
		}

		/// <summary>
		/// Every read calls the factory with the root and this object; nothing is cached in this
		/// class, so callers that read History repeatedly should hold on to the result.
		/// </summary>
		public ApplicationBookingAccountingHistories History
		{
			get
			{
				return this.Root().Factory.CreateApplicationBookingAccountingHistories(this.Root(), this);
			}
		}

		public Guid IDApplicationBookingData
		{
			get
			{
				OnAccess();
				return m_IDApplicationBookingData;
			}
			// The setter refreshes the object first only when the root allows it; if
			// CanChange(true) is false the value is dropped and SetChanged is not called. The
			// other setters below follow the same steps.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDApplicationBookingData = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolves from the root cache first and otherwise loads an ApplicationBookingDatas
		/// collection filtered on the upper-cased ID; an empty ID returns null without any lookup.
		/// </summary>
		public ApplicationBookingData ApplicationBookingData
		{
			get
			{
				if (m_IDApplicationBookingData != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDApplicationBookingData);
					if (ic is ApplicationBookingData)
					{
						return (ApplicationBookingData)ic;
					}
					// The temporary collection has no parent and takes this object's read-only
					// flag; the filter is WC_PREFIX followed by ID='<upper-case GUID>'.
					ApplicationBookingDatas parent = this.Root().Factory.CreateApplicationBookingDatas(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDApplicationBookingData.ToString().ToUpper() + @"'");
					return parent[m_IDApplicationBookingData];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// Assigning null stores Guid.Empty; an object from another root throws
					// InconsistentMemberPropertyException before its ID is stored.
					if (value == null)
					{
						this.m_IDApplicationBookingData = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDApplicationBookingData = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public int RecordNumber
		{
			get
			{
				OnAccess();
				return m_RecordNumber;
			}
			// Any int is accepted; there is no range or uniqueness check on the record number
			// here.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_RecordNumber = value;
					SetChanged();
				}
			}
		}

		public string Company
		{
			get
			{
				OnAccess();
				return m_Company;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Company = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// InterCompany is stored independently of Company; nothing here relates the two values.
		/// </summary>
		public string InterCompany
		{
			get
			{
				OnAccess();
				return m_InterCompany;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_InterCompany = value;
					SetChanged();
				}
			}
		}

		public string Account
		{
			get
			{
				OnAccess();
				return m_Account;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Account = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Debit and Credit are separate fields; nothing in this class checks that only one is set
		/// or that they balance.
		/// </summary>
		public double Debit
		{
			get
			{
				OnAccess();
				return m_Debit;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Debit = value;
					SetChanged();
				}
			}
		}

		public double Credit
		{
			get
			{
				OnAccess();
				return m_Credit;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Credit = value;
					SetChanged();
				}
			}
		}

		public Guid IDApplicationAccountProperty
		{
			get
			{
				OnAccess();
				return m_IDApplicationAccountProperty;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDApplicationAccountProperty = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolved like ApplicationBookingData, but through an ApplicationAccountPropertys
		/// collection when the cache has no matching object.
		/// </summary>
		public ApplicationAccountProperty ApplicationAccountProperty
		{
			get
			{
				if (m_IDApplicationAccountProperty != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDApplicationAccountProperty);
					if (ic is ApplicationAccountProperty)
					{
						return (ApplicationAccountProperty)ic;
					}
					ApplicationAccountPropertys parent = this.Root().Factory.CreateApplicationAccountPropertys(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDApplicationAccountProperty.ToString().ToUpper() + @"'");
					return parent[m_IDApplicationAccountProperty];
				}
				return null;
			}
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
						// Assigning null clears the link to Guid.Empty; a value from another root
						// throws before its ID is stored.
						this.m_IDApplicationAccountProperty = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDApplicationAccountProperty = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Read from the Inner column through DWConvertion.ToBoolean; false is also the value
		/// stored when that column is DBNull.
		/// </summary>
		public bool Inner
		{
			get
			{
				OnAccess();
				return m_Inner;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Inner = value;
					SetChanged();
				}
			}
		}

		public string Schedule
		{
			get
			{
				OnAccess();
				return m_Schedule;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Schedule = value;
					SetChanged();
				}
			}
		}

		public string Detail
		{
			get
			{
				OnAccess();
				return m_Detail;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Detail = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Each Segment and PartnerSegment pair is stored as two unrelated strings; setting one
		/// never changes the other.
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

		/// <summary>
		/// Free text with no length check here; null is allowed and is written back by
		/// UpdateMember.
		/// </summary>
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

		public string Assignment
		{
			get
			{
				OnAccess();
				return m_Assignment;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Assignment = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Stored as given; no format or length check is made on the currency code.
		/// </summary>
		public string CurrencyCode
		{
			get
			{
				OnAccess();
				return m_CurrencyCode;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_CurrencyCode = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Detail1 has its own column and field, separate from Detail.
		/// </summary>
		public string Detail1
		{
			get
			{
				OnAccess();
				return m_Detail1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Detail1 = value;
					SetChanged();
				}
			}
		}
	}
}
