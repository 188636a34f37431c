using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// History of AlnoLix.Tree.ApplicationBookingAccounting
	/// </summary>
    public class ApplicationBookingAccountingHistory : HistoryBase
	{
		#region Properties

		private System.Guid m_ID;
		private System.Guid m_IDApplicationBookingData;
		private int m_RecordNumber;
		private string m_Company;
		private string m_InterCompany;
		private string m_Account;
		/// <summary>
		/// Nullable columns use value wrappers created as not-null with the default value until a
		/// row sets them or marks them null.
		/// </summary>
		private AlnoLix.Tree.DoubleValue m_TaxIndex = new AlnoLix.Tree.DoubleValue(AlnoLix.Tree.DoubleValue.DefaultValue, false);
		private AlnoLix.Tree.DoubleValue m_TaxRate = new AlnoLix.Tree.DoubleValue(AlnoLix.Tree.DoubleValue.DefaultValue, false);
		private double m_Debit;
		private double m_Credit;
		private System.Guid m_IDApplicationAccountProperty;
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
		private AlnoLix.Tree.IntValue m_RecType = new AlnoLix.Tree.IntValue(AlnoLix.Tree.IntValue.DefaultValue, false);
		private AlnoLix.Tree.IntValue m_SystemIndex = new AlnoLix.Tree.IntValue(AlnoLix.Tree.IntValue.DefaultValue, false);
		private AlnoLix.Tree.DoubleValue m_TranslatedValue = new AlnoLix.Tree.DoubleValue(AlnoLix.Tree.DoubleValue.DefaultValue, false);
		private AlnoLix.Tree.DoubleValue m_CurrencyRate = new AlnoLix.Tree.DoubleValue(AlnoLix.Tree.DoubleValue.DefaultValue, false);
		private string m_CurrencyCode;
		private string m_Detail1;


		#endregion

		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="Parent">The parent DataObjectBase of this object</param>
        internal ApplicationBookingAccountingHistory(DataObjectBase Parent)
			: base(Parent)
		{
		}
		#endregion

		#region Special parent object


        /// <summary>
        ///	Gets the properties of the object
        /// </summary>
		/// <returns>An instance of PropertiesHistory</returns>
        public PropertiesHistory Properties
        {
            get
            {
                // A new properties history is built on every read, positioned at this snapshot's
                // parent and stamp version.
                PropertiesHistory member = new PropertiesHistory(this.Root());
                member.Init(Parent(), StampVersion);
                return member;
            }
        }

		#endregion

		#region Property access

        /// <summary>
		/// This method has to be redefined by all the historic Object.
		/// It is used to refresh the Object member variable with the database information stored into
		/// a row.
		/// </summary>
		/// <param name="dr">Row use to refresh the object</param>
        internal override void RefreshMember(DataRow dr)
		{
			m_ID =  DWConvertion.ToGuid(dr["ID"]);
			m_IDApplicationBookingData =  DWConvertion.ToGuid(dr["IDApplicationBookingData"]);
			// RecordNumber, Debit, Credit, Inner and Account are read without a null check, so a
			// DBNull in these columns throws instead of loading.
			m_RecordNumber =  System.Convert.ToInt32(dr["RecordNumber"]);
			// Nullable text columns map DBNull to null; every branch assigns, so values from an
			// earlier row never survive a refresh.
			if (!(dr["Company"] is System.DBNull))
			{
				m_Company = (string)dr["Company"];
			}
			else
			{
				m_Company=null; 
			}
			if (!(dr["InterCompany"] is System.DBNull))
			{
				m_InterCompany = (string)dr["InterCompany"];
			}
			else
			{
				m_InterCompany=null; 
			}
			// The direct cast throws on DBNull, so Account must always be present in the row.
			m_Account = (string)dr["Account"];
			m_Debit =  System.Convert.ToDouble(dr["Debit"]);
			m_Credit =  System.Convert.ToDouble(dr["Credit"]);
			m_IDApplicationAccountProperty =  DWConvertion.ToGuid(dr["IDApplicationAccountProperty"]);
			m_Inner =  DWConvertion.ToBoolean(dr["Inner"]);
			if (!(dr["Schedule"] is System.DBNull))
			{
				m_Schedule = (string)dr["Schedule"];
			}
			else
			{
				m_Schedule=null; 
			}
			if (!(dr["Detail"] is System.DBNull))
			{
				m_Detail = (string)dr["Detail"];
			}
			else
			{
				m_Detail=null; 
			}
			if (!(dr["Segment1"] is System.DBNull))
			{
				m_Segment1 = (string)dr["Segment1"];
			}
			else
			{
				m_Segment1=null; 
			}
			if (!(dr["PartnerSegment1"] is System.DBNull))
			{
				m_PartnerSegment1 = (string)dr["PartnerSegment1"];
			}
			else
			{
				m_PartnerSegment1=null; 
			}
			if (!(dr["Segment2"] is System.DBNull))
			{
				m_Segment2 = (string)dr["Segment2"];
			}
			else
			{
				m_Segment2=null; 
			}
			if (!(dr["PartnerSegment2"] is System.DBNull))
			{
				m_PartnerSegment2 = (string)dr["PartnerSegment2"];
			}
			else
			{
				m_PartnerSegment2=null; 
			}
			if (!(dr["Segment3"] is System.DBNull))
			{
				m_Segment3 = (string)dr["Segment3"];
			}
			else
			{
				m_Segment3=null; 
			}
			if (!(dr["PartnerSegment3"] is System.DBNull))
			{
				m_PartnerSegment3 = (string)dr["PartnerSegment3"];
			}
			else
			{
				m_PartnerSegment3=null; 
			}
			if (!(dr["Description"] is System.DBNull))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description=null; 
			}
			// Nullable numeric columns are marked null on the wrapper rather than replaced, so
			// references handed out earlier see the new state.
			if (!(dr["TaxIndex"] is System.DBNull))
			{
				m_TaxIndex.Value =  System.Convert.ToDouble(dr["TaxIndex"]);
			}
			else
			{
				m_TaxIndex.SetNull();
			}
			if (!(dr["TaxRate"] is System.DBNull))
			{
				m_TaxRate.Value =  System.Convert.ToDouble(dr["TaxRate"]);
			}
			else
			{
				m_TaxRate.SetNull();
			}
			if (!(dr["Assignment"] is System.DBNull))
			{
				m_Assignment = (string)dr["Assignment"];
			}
			else
			{
				m_Assignment=null; 
			}
			if (!(dr["RecType"] is System.DBNull))
			{
				m_RecType.Value =  System.Convert.ToInt32(dr["RecType"]);
			}
			else
			{
				m_RecType.SetNull();
			}
			if (!(dr["SystemIndex"] is System.DBNull))
			{
				m_SystemIndex.Value =  System.Convert.ToInt32(dr["SystemIndex"]);
			}
			else
			{
				m_SystemIndex.SetNull();
			}
			if (!(dr["TranslatedValue"] is System.DBNull))
			{
				m_TranslatedValue.Value =  System.Convert.ToDouble(dr["TranslatedValue"]);
			}
			else
			{
				m_TranslatedValue.SetNull();
			}
			if (!(dr["CurrencyRate"] is System.DBNull))
			{
				m_CurrencyRate.Value =  System.Convert.ToDouble(dr["CurrencyRate"]);
			}
			else
			{
				m_CurrencyRate.SetNull();
			}
			if (!(dr["CurrencyCode"] is System.DBNull))
			{
				m_CurrencyCode = (string)dr["CurrencyCode"];
			}
			else
			{
				m_CurrencyCode=null; 
			}
			if (!(dr["Detail1"] is System.DBNull))
			{
				m_Detail1 = (string)dr["Detail1"];
			}
			else
			{
				m_Detail1=null; 
			}
		}

		#region Public Properties


		/// <summary>
		/// Gets a System.Guid encapsulating the column ID in the databse
		/// </summary>
		public System.Guid ID
		{
			get
			{
				// Every property loads the whole row on first read, so any getter may trigger a
				// database read.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}

		/// <summary>
		/// Gets a System.Guid encapsulating the column IDApplicationBookingData in the databse
		/// </summary>
		public System.Guid IDApplicationBookingData
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDApplicationBookingData;
			}
		}

		/// <summary>
		/// Gets a int encapsulating the column RecordNumber in the databse
		/// </summary>
		public int RecordNumber
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_RecordNumber;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Company in the databse
		/// </summary>
		public string Company
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Company;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column InterCompany in the databse
		/// </summary>
		public string InterCompany
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_InterCompany;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Account in the databse
		/// </summary>
		public string Account
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Account;
			}
		}

		/// <summary>
		/// Gets a DoubleValue encapsulating the column TaxIndex in the databse
		/// </summary>
		public AlnoLix.Tree.DoubleValue TaxIndex
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				// The wrapper itself is returned, so a caller changing it changes this snapshot's
				// stored value.
				return m_TaxIndex;
			}
		}

		/// <summary>
		/// Gets a DoubleValue encapsulating the column TaxRate in the databse
		/// </summary>
		public AlnoLix.Tree.DoubleValue TaxRate
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_TaxRate;
			}
		}

		/// <summary>
		/// Gets a double encapsulating the column Debit in the databse
		/// </summary>
		public double Debit
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Debit;
			}
		}

		/// <summary>
		/// Gets a double encapsulating the column Credit in the databse
		/// </summary>
		public double Credit
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Credit;
			}
		}

		/// <summary>
		/// Gets a System.Guid encapsulating the column IDApplicationAccountProperty in the databse
		/// </summary>
		public System.Guid IDApplicationAccountProperty
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDApplicationAccountProperty;
			}
		}

		/// <summary>
		/// Gets a bool encapsulating the column Inner in the databse
		/// </summary>
		public bool Inner
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Inner;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Schedule in the databse
		/// </summary>
		public string Schedule
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Schedule;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Detail in the databse
		/// </summary>
		public string Detail
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Detail;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Segment1 in the databse
		/// </summary>
		public string Segment1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Segment1;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column PartnerSegment1 in the databse
		/// </summary>
		public string PartnerSegment1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_PartnerSegment1;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Segment2 in the databse
		/// </summary>
		public string Segment2
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Segment2;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column PartnerSegment2 in the databse
		/// </summary>
		public string PartnerSegment2
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_PartnerSegment2;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Segment3 in the databse
		/// </summary>
		public string Segment3
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Segment3;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column PartnerSegment3 in the databse
		/// </summary>
		public string PartnerSegment3
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_PartnerSegment3;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Description in the databse
		/// </summary>
		public string Description
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Description;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Assignment in the databse
		/// </summary>
		public string Assignment
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Assignment;
			}
		}

		/// <summary>
		/// Gets a IntValue encapsulating the column RecType in the databse
		/// </summary>
		public AlnoLix.Tree.IntValue RecType
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_RecType;
			}
		}

		/// <summary>
		/// Gets a IntValue encapsulating the column SystemIndex in the databse
		/// </summary>
		public AlnoLix.Tree.IntValue SystemIndex
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_SystemIndex;
			}
		}

		/// <summary>
		/// Gets a DoubleValue encapsulating the column TranslatedValue in the databse
		/// </summary>
		public AlnoLix.Tree.DoubleValue TranslatedValue
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_TranslatedValue;
			}
		}

		/// <summary>
		/// Gets a DoubleValue encapsulating the column CurrencyRate in the databse
		/// </summary>
		public AlnoLix.Tree.DoubleValue CurrencyRate
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_CurrencyRate;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column CurrencyCode in the databse
		/// </summary>
		public string CurrencyCode
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_CurrencyCode;
			}
		}

		/// <summary>
		/// Gets a string encapsulating the column Detail1 in the databse
		/// </summary>
		public string Detail1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Detail1;
			}
		}
		#endregion     

		#endregion
	}
}
