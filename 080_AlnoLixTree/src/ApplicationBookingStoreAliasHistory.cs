/*
 * Holds one history snapshot of a booking store's alias link, made of the row identification, the
 * store and the project alias as Guids. RefreshMember reads the three columns of a data row
 * through DWConvertion.ToGuid. Each getter calls the base GetMembers while Loaded is false, so the
 * fields are filled on first read rather than at construction.
 */
using System;
using System.Data;

namespace AlnoLix.Tree
{
    //
    // Element description for ApplicationBookingStoreAliasHistory
    //
    public class ApplicationBookingStoreAliasHistory : HistoryBase
    {
        // Member variables
        private System.Guid m_ID;
        private System.Guid m_IDApplicationBookingStore;
        private System.Guid m_IDProjectAlias;

        // Constructor
        internal ApplicationBookingStoreAliasHistory(DataObjectBase Parent) : base(Parent) {}

        // Get members from DataTable
        internal override void RefreshMember(DataRow dr)
        {
            // The column names must match the history table, because a missing column makes the
            // DataRow indexer throw.
            m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
            m_IDApplicationBookingStore = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDApplicationBookingStore"]);
            m_IDProjectAlias = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectAlias"]);
        }

        // Attribute access methods
        public System.Guid ID
        {
            get
            {
                if (!Loaded) GetMembers();
                return this.m_ID;
            }
        }

        public System.Guid IDApplicationBookingStore
        {
            get
            {
                if (!Loaded) GetMembers();
                return this.m_IDApplicationBookingStore;
            }
        }

        public System.Guid IDProjectAlias
        {
            get
            {
                if (!Loaded) GetMembers();
                return this.m_IDProjectAlias;
            }
        }
    }
}
