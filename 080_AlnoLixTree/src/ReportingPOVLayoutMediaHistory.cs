/*
 * Keeps one historical link between a reporting layout and a shared media item as three Guids.
 * RefreshMember reads them from a row. Each getter calls GetMembers first while HistoryBase's
 * Loaded flag is false, so the values are filled on first access.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.Tools;
    using System;
    using System.Data;

    public class ReportingPOVLayoutMediaHistory : HistoryBase
    {
        private Guid m_ID;
        private Guid m_IDProjectSharedMedia;
        private Guid m_IDReportingPOVLayout;

        internal ReportingPOVLayoutMediaHistory(DataObjectBase Parent) : base(Parent)
        {
        }

        /// <summary>
        /// All three columns go through DWConvertion.ToGuid, which receives the raw column value
        /// rather than its string form.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = DWConvertion.ToGuid(dr["ID"]);
            this.m_IDProjectSharedMedia = DWConvertion.ToGuid(dr["IDProjectSharedMedia"]);
            this.m_IDReportingPOVLayout = DWConvertion.ToGuid(dr["IDReportingPOVLayout"]);
        }

        public Guid ID
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_ID;
            }
        }

        public Guid IDProjectSharedMedia
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDProjectSharedMedia;
            }
        }

        public Guid IDReportingPOVLayout
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDReportingPOVLayout;
            }
        }
    }
}
