/*
 * Holds a historical snapshot of a reporting POV row. RefreshMember copies the DataRow's columns
 * into fields, and each getter calls GetMembers whenever base.Loaded is false, then returns its
 * field. Only Name and Description are treated as optional, and DBNull in either becomes null.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;
    using System;
    using System.Data;

    public class ReportingPOVHistory : HistoryBase
    {
        private Guid m_ID;
        private string m_Name;
        private string m_Description;
        private Guid m_IDProjectSharedString;
        private Guid m_IDReportingFolder;
        private double m_ChildOrder;

        internal ReportingPOVHistory(DataObjectBase Parent) : base(Parent)
        {
        }

        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = dr["ID"].ToGuid();
            if (!(dr["Name"] is DBNull))
            {
                this.m_Name = (string) dr["Name"];
            }
            else
            {
                this.m_Name = null;
            }
            if (!(dr["Description"] is DBNull))
            {
                this.m_Description = (string) dr["Description"];
            }
            else
            {
                this.m_Description = null;
            }
            this.m_IDProjectSharedString = dr["IDProjectSharedString"].ToGuid();
            this.m_IDReportingFolder = dr["IDReportingFolder"].ToGuid();
            this.m_ChildOrder = Convert.ToDouble(dr["ChildOrder"]);
        }

        /// <summary>
        /// All getters share one lazy-load pattern: a read while base.Loaded is false triggers
        /// GetMembers first. Otherwise the stored field is returned directly.
        /// </summary>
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

        public Guid IDProjectSharedString
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDProjectSharedString;
            }
        }

        public Guid IDReportingFolder
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDReportingFolder;
            }
        }

        public double ChildOrder
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_ChildOrder;
            }
        }
    }
}
