/*
 * Holds a read-only snapshot of one booking record taken from a history row. RefreshMember copies
 * each column of a DataRow into a private field, and each public property returns its field after
 * first calling GetMembers while the inherited Loaded flag is false. After construction, only
 * RefreshMember assigns the fields, so the properties show whatever row was last applied. Columns
 * that may be DBNull become Guid.Empty, a null string, or a wrapper put into its null state
 * through SetNull. The other columns are read without a check and must hold a value.
 */
using System;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
   /// <summary>
   /// This object represents the history version of a ApplicationBookingData.
   /// </summary>
   public class ApplicationBookingDataHistory : HistoryBase
   {
      #region Variables

      /// <summary>
      /// Read from the ID column with no DBNull test, so the column is treated as required.
      /// </summary>
      private Guid m_ID;

      private Guid m_IDApplicationBookingStore;

      private Guid m_IDBookingType;

      /// <summary>
      /// Guid.Empty here also stands for a DBNull module column, so a stored empty Guid and a
      /// missing one look the same to callers.
      /// </summary>
      private Guid m_IDApplicationBookingModule;

      /// <summary>
      /// Filled through Convert.ToInt32, so any numeric cell type that fits in an int is accepted.
      /// A value outside the int range throws OverflowException.
      /// </summary>
      private int m_BookingNumber;

      private int m_Year;

      private string m_Period;

      private string m_Scenario;

      private string m_Currency;

      private string m_LevelInfo;

      /// <summary>
      /// Null when the GroupInfo column is DBNull. Category, Description and the other optional
      /// strings follow the same rule.
      /// </summary>
      private string m_GroupInfo;

      private string m_Category;

      private string m_Description;

      private System.DateTime m_BookingDate;

      /// <summary>
      /// Holds DateTimeValue.DefaultValue until the first RefreshMember either sets its Value or
      /// calls SetNull for a DBNull CancelDate.
      /// </summary>
      private DateTimeValue m_CancelDate = new DateTimeValue(DateTimeValue.DefaultValue, false);

      private System.String m_BookingUser;

      /// <summary>
      /// Null both before the first refresh and whenever the CancelUser column is DBNull.
      /// </summary>
      private System.String m_CancelUser = null;

      private System.Boolean m_Cancelled;

      private System.Boolean m_AutoBooking;

      private System.String m_TemplateName;

      /// <summary>
      /// PublicTemplate and CarryForward use BoolValue, so a DBNull column is recorded through
      /// SetNull and kept apart from false.
      /// </summary>
      private BoolValue m_PublicTemplate = new BoolValue(BoolValue.DefaultValue, false);

      private string m_Stage;

      private Guid m_ReferenceBooking;

      private Guid m_ReferenceOperationJournal;

      private string m_OperationCode;

      private bool m_Simulation;

      private string m_OriginalCategory;

      /// <summary>
      /// StartYear, EndYear and CancelYear use IntValue, so a DBNull column is kept apart from
      /// zero. A present value goes through Convert.ToInt32.
      /// </summary>
      private IntValue m_StartYear = new IntValue(IntValue.DefaultValue, false);

      private string m_StartPeriod;

      private IntValue m_EndYear = new IntValue(IntValue.DefaultValue, false);

      private string m_EndPeriod;

      private IntValue m_CancelYear = new IntValue(IntValue.DefaultValue, false);

      private string m_CancelPeriod;

      private BoolValue m_CarryForward = new BoolValue(BoolValue.DefaultValue, false);

      private Guid m_RecurringReference;

      private Guid m_ParticipationReference;

      /// <summary>
      /// Copied as a plain string. Nothing in this class computes or checks it.
      /// </summary>
      private string m_AuditChecksum;
      #endregion

      #region Constructor
      /// <summary>
      /// Only code in this assembly can create a history item. The parent object is passed straight
      /// to HistoryBase.
      /// </summary>
      internal ApplicationBookingDataHistory(DataObjectBase Parent) : base(Parent) { }
      #endregion

      #region Internal Update ()
      /// <summary>
      /// Overwrites every field from dr. Columns are looked up by name, so a column missing from
      /// the row's table makes the DataRow indexer throw ArgumentException.
      /// </summary>
      internal override void RefreshMember(DataRow dr)
      {
         // ID, IDApplicationBookingStore and IDBookingType go through DWConvertion.ToGuid without
         // a DBNull test, unlike the optional Guid columns further down.
         m_ID = DWConvertion.ToGuid(dr["ID"]);
         m_IDApplicationBookingStore = DWConvertion.ToGuid(dr["IDApplicationBookingStore"]);
         m_IDBookingType = DWConvertion.ToGuid(dr["IDBookingType"]);
         // Every optional Guid column follows this pattern: it is converted when present, and
         // Guid.Empty is stored otherwise.
         if (!(dr["IDApplicationBookingModule"] is System.DBNull))
         {
            m_IDApplicationBookingModule = DWConvertion.ToGuid(dr["IDApplicationBookingModule"]);
         }
         else
         {
            m_IDApplicationBookingModule = Guid.Empty;
         }
         // Convert.ToInt32 throws InvalidCastException on DBNull, so BookingNumber and Year must
         // be filled in the row.
         m_BookingNumber = Convert.ToInt32(dr["BookingNumber"]);
         m_Year = Convert.ToInt32(dr["Year"]);
         // Period, Scenario, Currency and LevelInfo are cast to string directly, and DBNull there
         // throws InvalidCastException. The fields assigned above keep the new row's values, while
         // those below keep the previous ones.
         m_Period = (string)dr["Period"];
         m_Scenario = (string)dr["Scenario"];
         m_Currency = (string)dr["Currency"];
         m_LevelInfo = (string)dr["LevelInfo"];
         if (!(dr["GroupInfo"] is System.DBNull))
         {
            m_GroupInfo = (string)dr["GroupInfo"];
         }
         else
         {
            m_GroupInfo = null;
         }
         if (!(dr["Category"] is System.DBNull))
         {
            m_Category = (string)dr["Category"];
         }
         else
         {
            m_Category = null;
         }
         if (!(dr["Description"] is System.DBNull))
         {
            m_Description = (string)dr["Description"];
         }
         else
         {
            m_Description = null;
         }
         // BookingDate must be present, and the unboxing cast also requires the cell to hold a
         // DateTime rather than, for example, a string.
         m_BookingDate = (System.DateTime)dr["BookingDate"];
         if (!(dr["CancelDate"] is System.DBNull))
         {
            // The existing wrapper field is updated in place through Value here or SetNull below.
            // No new wrapper is assigned.
            m_CancelDate.Value = (DateTime)dr["CancelDate"];
         }
         else
         {
            m_CancelDate.SetNull();
         }
         m_BookingUser = (string)dr["BookingUser"];
         if (!(dr["CancelUser"] is System.DBNull))
         {
            m_CancelUser = (string)dr["CancelUser"];
         }
         else
         {
            m_CancelUser = null;
         }
         // The Boolean columns Cancelled, AutoBooking and Simulation are converted with no DBNull
         // test, unlike PublicTemplate and CarryForward.
         m_Cancelled = DWConvertion.ToBoolean(dr["Cancelled"]);
         m_AutoBooking = DWConvertion.ToBoolean(dr["AutoBooking"]);
         if (!(dr["TemplateName"] is System.DBNull))
         {
            m_TemplateName = (string)dr["TemplateName"];
         }
         else
         {
            m_TemplateName = null;
         }
         // A present PublicTemplate goes through DWConvertion.ToBoolean. DBNull leaves the wrapper
         // null rather than false.
         if (!(dr["PublicTemplate"] is System.DBNull))
         {
            m_PublicTemplate.Value = DWConvertion.ToBoolean(dr["PublicTemplate"]);
         }
         else
         {
            m_PublicTemplate.SetNull();
         }
         if (!(dr["Stage"] is System.DBNull))
         {
            m_Stage = (string)dr["Stage"];
         }
         else
         {
            m_Stage = null;
         }
         // ReferenceBooking and ReferenceOperationJournal become Guid.Empty when DBNull, like the
         // module reference.
         if (!(dr["ReferenceBooking"] is System.DBNull))
         {
            m_ReferenceBooking = DWConvertion.ToGuid(dr["ReferenceBooking"]);
         }
         else
         {
            m_ReferenceBooking = Guid.Empty;
         }
         if (!(dr["ReferenceOperationJournal"] is System.DBNull))
         {
            m_ReferenceOperationJournal = DWConvertion.ToGuid(dr["ReferenceOperationJournal"]);
         }
         else
         {
            m_ReferenceOperationJournal = Guid.Empty;
         }
         if (!(dr["OperationCode"] is System.DBNull))
         {
            m_OperationCode = (string)dr["OperationCode"];
         }
         else
         {
            m_OperationCode = null;
         }
         m_Simulation = DWConvertion.ToBoolean(dr["Simulation"]);
         if (!(dr["OriginalCategory"] is System.DBNull))
         {
            m_OriginalCategory = (string)dr["OriginalCategory"];
         }
         else
         {
            m_OriginalCategory = null;
         }
         // For example, a StartYear cell holding the decimal 12 gives the wrapper the Value 12,
         // while DBNull calls SetNull instead.
         if (!(dr["StartYear"] is System.DBNull))
         {
            m_StartYear.Value = Convert.ToInt32(dr["StartYear"]);
         }
         else
         {
            m_StartYear.SetNull();
         }
         if (!(dr["StartPeriod"] is System.DBNull))
         {
            m_StartPeriod = (string)dr["StartPeriod"];
         }
         else
         {
            m_StartPeriod = null;
         }
         if (!(dr["EndYear"] is System.DBNull))
         {
            m_EndYear.Value = Convert.ToInt32(dr["EndYear"]);
         }
         else
         {
            m_EndYear.SetNull();
         }
         if (!(dr["EndPeriod"] is System.DBNull))
         {
            m_EndPeriod = (string)dr["EndPeriod"];
         }
         else
         {
            m_EndPeriod = null;
         }
         if (!(dr["CancelYear"] is System.DBNull))
         {
            m_CancelYear.Value = Convert.ToInt32(dr["CancelYear"]);
         }
         else
         {
            m_CancelYear.SetNull();
         }
         if (!(dr["CancelPeriod"] is System.DBNull))
         {
            m_CancelPeriod = (string)dr["CancelPeriod"];
         }
         else
         {
            m_CancelPeriod = null;
         }
         if (!(dr["CarryForward"] is System.DBNull))
         {
            m_CarryForward.Value = DWConvertion.ToBoolean(dr["CarryForward"]);
         }
         else
         {
            m_CarryForward.SetNull();
         }
         // RecurringReference and ParticipationReference use the same DBNull-to-Guid.Empty rule as
         // the other optional references.
         if (!(dr["RecurringReference"] is System.DBNull))
         {
            m_RecurringReference = DWConvertion.ToGuid(dr["RecurringReference"]);
         }
         else
         {
            m_RecurringReference = Guid.Empty;
         }
         if (!(dr["ParticipationReference"] is System.DBNull))
         {
            m_ParticipationReference = DWConvertion.ToGuid(dr["ParticipationReference"]);
         }
         else
         {
            m_ParticipationReference = Guid.Empty;
         }
         // AuditChecksum is the last column read. A DBNull cell gives null.
         if (!(dr["AuditChecksum"] is System.DBNull))
         {
            m_AuditChecksum = (string)dr["AuditChecksum"];
         }
         else
         {
            m_AuditChecksum = null;
         }
      }
      #endregion

      #region Properties

      #region Property: ID
      /// <summary>
      /// Every getter in this class has this shape. It calls GetMembers first while Loaded is false
      /// and only then reads the field.
      /// </summary>
      public Guid ID
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_ID;
         }
      }
      #endregion

      #region Property: IDApplicationBookingStore
      public Guid IDApplicationBookingStore
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_IDApplicationBookingStore;
         }
      }
      #endregion

      #region Property: IDBookingType
      public Guid IDBookingType
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_IDBookingType;
         }
      }
      #endregion

      #region Property: IDApplicationBookingModule
      public Guid IDApplicationBookingModule
      {
         get
         {
            if (!Loaded) GetMembers();
            // Returns Guid.Empty when the stored module column was DBNull.
            return m_IDApplicationBookingModule;
         }
      }
      #endregion

      #region Property: BookingNumber
      public int BookingNumber
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_BookingNumber;
         }
      }
      #endregion

      #region Property: Year
      public int Year
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Year;
         }
      }
      #endregion

      #region Property: Period
      public string Period
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Period;
         }
      }
      #endregion

      #region Property: Scenario
      public string Scenario
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Scenario;
         }
      }
      #endregion

      #region Property: Currency
      public string Currency
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Currency;
         }
      }
      #endregion

      #region Property: LevelInfo
      public string LevelInfo
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_LevelInfo;
         }
      }
      #endregion

      #region Property: GroupInfo
      public string GroupInfo
      {
         get
         {
            if (!Loaded) GetMembers();
            // May return null when GroupInfo was DBNull.
            return m_GroupInfo;
         }
      }
      #endregion

      #region Property: Category
      public string Category
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Category;
         }
      }
      #endregion

      #region Property: Description
      public string Description
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Description;
         }
      }
      #endregion

      #region Property: BookingDate
      public DateTime BookingDate
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_BookingDate;
         }
      }
      #endregion

      #region Property: CancelDate
      public DateTimeValue CancelDate
      {
         get
         {
            if (!Loaded) GetMembers();
            // Callers receive the DateTimeValue wrapper, not a DateTime. A DBNull CancelDate is
            // recorded in it through SetNull.
            return m_CancelDate;
         }
      }
      #endregion

      #region Property: BookingUser
      public string BookingUser
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_BookingUser;
         }
      }
      #endregion

      #region Property: CancelUser
      public string CancelUser
      {
         get
         {
            if (!Loaded) GetMembers();
            // Null unless the CancelUser column held a value.
            return m_CancelUser;
         }
      }
      #endregion

      #region Property: Cancelled
      public bool Cancelled
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Cancelled;
         }
      }
      #endregion

      #region Property: AutoBooking
      public bool AutoBooking
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_AutoBooking;
         }
      }
      #endregion

      #region Property: TemplateName
      public string TemplateName
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_TemplateName;
         }
      }
      #endregion

      #region Property: PublicTemplate
      public BoolValue PublicTemplate
      {
         get
         {
            if (!Loaded) GetMembers();
            // Returns the BoolValue wrapper. A DBNull PublicTemplate is recorded in it through
            // SetNull rather than as false.
            return m_PublicTemplate;
         }
      }
      #endregion

      #region Property: Stage
      public string Stage
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Stage;
         }
      }
      #endregion

      #region Property: ReferenceBooking
      public Guid ReferenceBooking
      {
         get
         {
            // Guid.Empty means the ReferenceBooking column was DBNull.
            if (!Loaded) GetMembers();
            return m_ReferenceBooking;
         }
      }
      #endregion

      #region Property: ReferenceOperationJournal
      public Guid ReferenceOperationJournal
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_ReferenceOperationJournal;
         }
      }
      #endregion

      #region Property: OperationCode
      public string OperationCode
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_OperationCode;
         }
      }
      #endregion

      #region Property: Simulation
      public bool Simulation
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Simulation;
         }
      }
      #endregion

      #region Property: OriginalCategory
      public string OriginalCategory
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_OriginalCategory;
         }
      }
      #endregion

      #region Property: StartYear
      public IntValue StartYear
      {
         get
         {
            if (!Loaded) GetMembers();
            // Returns the IntValue wrapper. StartYear, EndYear and CancelYear read DBNull as a
            // null state rather than zero.
            return m_StartYear;
         }
      }
      #endregion

      #region Property: StartPeriod
      public string StartPeriod
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_StartPeriod;
         }
      }
      #endregion

      #region Property: EndYear
      public IntValue EndYear
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_EndYear;
         }
      }
      #endregion

      #region Property: EndPeriod
      public string EndPeriod
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_EndPeriod;
         }
      }
      #endregion

      #region Property: CancelYear
      public IntValue CancelYear
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_CancelYear;
         }
      }
      #endregion

      #region Property: CancelPeriod
      public string CancelPeriod
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_CancelPeriod;
         }
      }
      #endregion

      #region Property: CarryForward
      public BoolValue CarryForward
      {
         get
         {
            if (!Loaded) GetMembers();
            // Returns the BoolValue wrapper, which is in its null state when CarryForward was
            // DBNull.
            return m_CarryForward;
         }
      }
      #endregion

      #region Property: RecurringReference
      public Guid RecurringReference
      {
         get
         {
            if (!Loaded) GetMembers();
            // Guid.Empty when RecurringReference was DBNull.
            return m_RecurringReference;
         }
      }
      #endregion

      #region Property: ParticipationReference
      public Guid ParticipationReference
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_ParticipationReference;
         }
      }
      #endregion

      #region Property: AuditChecksum
      public string AuditChecksum
      {
         get
         {
            if (!Loaded) GetMembers();
            // Null when AuditChecksum was DBNull.
            return m_AuditChecksum;
         }
      }
      #endregion

      #endregion
   }
}
