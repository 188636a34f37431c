/*
 * Keeps one historical state of a reporting layout: id, name, optional description, reporting id
 * and a binary stream. RefreshMember fills the fields from a data row. Every property getter first
 * calls GetMembers while HistoryBase's Loaded flag is false, so the fields are populated on first
 * read.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.Tools;
    using System;
    using System.Data;

    public class ReportingPOVLayoutHistory : HistoryBase
    {
        private Guid m_ID;
        private string m_Name;
        private string m_Description;
        private Guid m_IDReporting;
        private byte[] m_Stream;

        internal ReportingPOVLayoutHistory(DataObjectBase Parent) : base(Parent)
        {
        }

        /// <summary>
        /// Name and Stream are cast directly, so the row must hold non-null values for them, while
        /// a DBNull Description becomes null.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = DWConvertion.ToGuid(dr["ID"]);
            this.m_Name = (string) dr["Name"];
            if (!(dr["Description"] is DBNull))
            {
                this.m_Description = (string) dr["Description"];
            }
            else
            {
                this.m_Description = null;
            }
            this.m_IDReporting = DWConvertion.ToGuid(dr["IDReporting"]);
            this.m_Stream = (byte[]) dr["Stream"];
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

        public string Name
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_Name;
            }
        }

        public string Description
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_Description;
            }
        }

        public Guid IDReporting
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDReporting;
            }
        }

        /// <summary>
        /// Callers receive the byte array that was read from the row.
        /// </summary>
        public byte[] Stream
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_Stream;
            }
        }
    }
}
