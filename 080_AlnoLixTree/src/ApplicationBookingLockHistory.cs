/*
 * Holds a read-only history snapshot of a lock record. RefreshMember copies seven columns from a
 * DataRow into fields, and each property calls GetMembers while the inherited Loaded flag is false
 * before returning its field.
 */
using System;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
   public class ApplicationBookingLockHistory : HistoryBase
   {
      #region Variables

      private Guid m_ID;

      private Guid m_IDApplicationBookingStore;

      private int m_Year;

      private string m_Period;

      private string m_Scenario;

      private string m_Company;

      private string m_Consolidation;
      #endregion

      #region Constructor
      /// <summary>
      /// Internal constructor. The parent object is passed unchanged to HistoryBase.
      /// </summary>
      internal ApplicationBookingLockHistory(DataObjectBase Parent) : base(Parent) { }
      #endregion

      #region Internal Update ()
      /// <summary>
      /// Nothing here tests for DBNull. Convert.ToInt32 and the direct string casts throw
      /// InvalidCastException on DBNull, and any fields after the failing column keep their earlier
      /// values.
      /// </summary>
      internal override void RefreshMember(DataRow dr)
      {
         m_ID = DWConvertion.ToGuid(dr["ID"]);
         m_IDApplicationBookingStore = DWConvertion.ToGuid(dr["IDApplicationBookingStore"]);
         m_Year = Convert.ToInt32(dr["Year"]);
         m_Period = (string)dr["Period"];
         m_Scenario = (string)dr["Scenario"];
         m_Company = (string)dr["Company"];
         m_Consolidation = (string)dr["Consolidation"];
      }
      #endregion

      #region Properties

      #region Property: ID
      /// <summary>
      /// Like every getter in this class, this calls GetMembers first when Loaded is false.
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

      #region Property: Year
      /// <summary>
      /// Holds whatever Convert.ToInt32 produced. A number outside the int range throws
      /// OverflowException during RefreshMember.
      /// </summary>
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

      #region Property: Company
      public string Company
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Company;
         }
      }
      #endregion

      #region Property: Consolidation
      public string Consolidation
      {
         get
         {
            if (!Loaded) GetMembers();
            return m_Consolidation;
         }
      }
      #endregion

      #endregion
   }
}
