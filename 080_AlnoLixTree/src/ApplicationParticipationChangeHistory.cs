/*
 * Read-only history record of a participation change, holding one field per column of a history
 * row: amounts, purchase date, period and scenario, amortization settings, accounts and segments.
 * RefreshMember copies a DataRow into these fields, and each public getter calls GetMembers first
 * when Loaded is false. No setters exist, so the fields change only through RefreshMember.
 * Properties builds a property history for the parent object at this record's StampVersion.
 */
using System;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Interface;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    public class ApplicationParticipationChangeHistory : HistoryBase
    {
		#region Member variables

		private Guid m_ID;
		private Guid m_IDParticipation;
		private Int32 m_ChangeNumber;
		private string m_Holding;
		private DateTime m_Purchased;
		private Double m_ParticipationValue;
		private Double m_Control;
		private Double m_InvestmentBookValue;
		private Int32 m_Year;
		private string m_Period;
		private string m_Scenario;
		private string m_ChangeComment;
		private Boolean m_InitialConsolidate;
		private Int32 m_ChangeType;
		private Boolean m_Depreciate;
		private Double m_Goodwill;
		private Int32 m_AmortizationType;
		/// <summary>
		/// Start and end years are IntValue objects so a DBNull column can be recorded with
		/// SetNull; both start from IntValue.DefaultValue until a row is read.
		/// </summary>
		private AlnoLix.Tree.IntValue m_AmortizationStartYear = new AlnoLix.Tree.IntValue(AlnoLix.Tree.IntValue.DefaultValue, false);
		private string m_AmortizationStartPeriod;
		private AlnoLix.Tree.IntValue m_AmortizationEndYear = new AlnoLix.Tree.IntValue(AlnoLix.Tree.IntValue.DefaultValue, false);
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
		private Double m_InvestmentBookValueTranslated;

        #endregion

        #region public properties
        
        /// <summary>
        /// Only the parent is passed on; the fields keep their defaults until a row is read.
        /// </summary>
        internal ApplicationParticipationChangeHistory(DataObjectBase Parent):base(Parent)

		{}
        /// <summary>
        /// Creates and initializes a new PropertiesHistory on every read, so repeated reads do not
        /// share an instance.
        /// </summary>
        public PropertiesHistory Properties 
        {
			get
			{
				PropertiesHistory History=new PropertiesHistory(Root());
				History.Init(Parent (), StampVersion );
				return History ;
			}
		}
		#endregion
		
		#region Methods

		/// <summary>
		/// Columns read with a plain cast (Holding, Purchased, Period, Scenario) or with Convert
		/// (ChangeNumber, ParticipationValue, Control, InvestmentBookValue, Year, ChangeType,
		/// Goodwill, AmortizationType, InvestmentBookValueTranslated) must hold values, because
		/// casting or converting DBNull throws InvalidCastException and stops the refresh partway.
		/// </summary>
		internal override void  RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDParticipation = DWConvertion.ToGuid(dr["IDParticipation"]);
			m_ChangeNumber = System.Convert.ToInt32(dr["ChangeNumber"]);
			m_Holding = (String)dr["Holding"];
			m_Purchased = (DateTime)dr["Purchased"];
			m_ParticipationValue = System.Convert.ToDouble(dr["ParticipationValue"]);
			m_Control = System.Convert.ToDouble(dr["Control"]);
			m_InvestmentBookValue = System.Convert.ToDouble(dr["InvestmentBookValue"]);
			m_Year = System.Convert.ToInt32(dr["Year"]);
			m_Period = (String)dr["Period"];
			m_Scenario = (String)dr["Scenario"];
			// Nullable text columns map DBNull to a null string, so these properties can return
			// null.
			if (!(dr["ChangeComment"] is DBNull))
				m_ChangeComment = (String)dr["ChangeComment"];
			else
				m_ChangeComment = null;
			m_InitialConsolidate = DWConvertion.ToBoolean(dr["InitialConsolidate"]);
			m_ChangeType = System.Convert.ToInt32(dr["ChangeType"]);
			m_Depreciate = DWConvertion.ToBoolean(dr["Depreciate"]);
			m_Goodwill = System.Convert.ToDouble(dr["Goodwill"]);
			m_AmortizationType = System.Convert.ToInt32(dr["AmortizationType"]);
			// A non-null year sets Value on the existing IntValue and a DBNull one calls SetNull
			// on it; the field itself is never replaced.
			if (!(dr["AmortizationStartYear"] is DBNull))
				m_AmortizationStartYear.Value = System.Convert.ToInt32(dr["AmortizationStartYear"]);
			else
				m_AmortizationStartYear.SetNull();
			if (!(dr["AmortizationStartPeriod"] is DBNull))
				m_AmortizationStartPeriod = (String)dr["AmortizationStartPeriod"];
			else
				m_AmortizationStartPeriod = null;
			if (!(dr["AmortizationEndYear"] is DBNull))
				m_AmortizationEndYear.Value = System.Convert.ToInt32(dr["AmortizationEndYear"]);
			else
				m_AmortizationEndYear.SetNull();
			if (!(dr["AmortizationEndPeriod"] is DBNull))
				m_AmortizationEndPeriod = (String)dr["AmortizationEndPeriod"];
			else
				m_AmortizationEndPeriod = null;
			if (!(dr["DetailAccount"] is DBNull))
				m_DetailAccount = (String)dr["DetailAccount"];
			else
				m_DetailAccount = null;
			if (!(dr["DetailContraAccount"] is DBNull))
				m_DetailContraAccount = (String)dr["DetailContraAccount"];
			else
				m_DetailContraAccount = null;
			if (!(dr["Segment1"] is DBNull))
				m_Segment1 = (String)dr["Segment1"];
			else
				m_Segment1 = null;
			if (!(dr["PartnerSegment1"] is DBNull))
				m_PartnerSegment1 = (String)dr["PartnerSegment1"];
			else
				m_PartnerSegment1 = null;
			if (!(dr["Segment2"] is DBNull))
				m_Segment2 = (String)dr["Segment2"];
			else
				m_Segment2 = null;
			if (!(dr["PartnerSegment2"] is DBNull))
				m_PartnerSegment2 = (String)dr["PartnerSegment2"];
			else
				m_PartnerSegment2 = null;
			if (!(dr["Segment3"] is DBNull))
				m_Segment3 = (String)dr["Segment3"];
			else
				m_Segment3 = null;
			if (!(dr["PartnerSegment3"] is DBNull))
				m_PartnerSegment3 = (String)dr["PartnerSegment3"];
			else
				m_PartnerSegment3 = null;
			if (!(dr["AmortizationLevel"] is DBNull))
				m_AmortizationLevel = (String)dr["AmortizationLevel"];
			else
				m_AmortizationLevel = null;
			// Read last and without a null check, like the other numeric columns.
			m_InvestmentBookValueTranslated = System.Convert.ToDouble(dr["InvestmentBookValueTranslated"]);
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Each getter in this region follows this pattern: GetMembers runs when Loaded is false,
		/// then the field is returned.
		/// </summary>
		public Guid ID
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_ID;
			}
		}

		public Guid IDParticipation
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_IDParticipation;
			}
		}

		public Int32 ChangeNumber
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_ChangeNumber;
			}
		}

		public string Holding
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Holding;
			}
		}

		public DateTime Purchased
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Purchased;
			}
		}

		public Double ParticipationValue
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_ParticipationValue;
			}
		}

		public Double Control
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Control;
			}
		}

		public Double InvestmentBookValue
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_InvestmentBookValue;
			}
		}

		public Int32 Year
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Year;
			}
		}

		public string Period
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Period;
			}
		}

		public string Scenario
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Scenario;
			}
		}

		public string ChangeComment
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_ChangeComment;
			}
		}

		public Boolean InitialConsolidate
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_InitialConsolidate;
			}
		}

		public Int32 ChangeType
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_ChangeType;
			}
		}

		public Boolean Depreciate
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Depreciate;
			}
		}

		public Double Goodwill
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Goodwill;
			}
		}

		public Int32 AmortizationType
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_AmortizationType;
			}
		}

		/// <summary>
		/// Check this IntValue's null state before using its value, since a DBNull column leaves it
		/// null.
		/// </summary>
		public AlnoLix.Tree.IntValue AmortizationStartYear
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_AmortizationStartYear;
			}
		}

		public string AmortizationStartPeriod
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_AmortizationStartPeriod;
			}
		}

		public AlnoLix.Tree.IntValue AmortizationEndYear
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_AmortizationEndYear;
			}
		}

		public string AmortizationEndPeriod
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_AmortizationEndPeriod;
			}
		}

		public string DetailAccount
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_DetailAccount;
			}
		}

		public string DetailContraAccount
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_DetailContraAccount;
			}
		}

		public string Segment1
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Segment1;
			}
		}

		public string PartnerSegment1
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_PartnerSegment1;
			}
		}

		public string Segment2
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Segment2;
			}
		}

		public string PartnerSegment2
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_PartnerSegment2;
			}
		}

		public string Segment3
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_Segment3;
			}
		}

		public string PartnerSegment3
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_PartnerSegment3;
			}
		}

		/// <summary>
		/// Adding a column here needs a field, a line in RefreshMember and a getter of this shape.
		/// </summary>
		public string AmortizationLevel
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_AmortizationLevel;
			}
		}

		public Double InvestmentBookValueTranslated
		{
			get
			{
				if (!Loaded) GetMembers();
				return m_InvestmentBookValueTranslated;
			}
		}

		#endregion
		
    }
}
