/*
 * Holds one historical record of a reporting book's report entry as private fields filled from a
 * data row. RefreshMember copies the row's columns into the fields and turns database nulls into
 * plain defaults. Each public property calls GetMembers first whenever Loaded is false, then
 * returns its field. No property writes a value, so the fields change only through RefreshMember.
 */
#region

using System;
using System.Data;

using AlnoLix.ServerAPI.Database;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;

#endregion

namespace AlnoLix.Tree
{
    /// <summary/>
    public class ReportingBookReportHistory : HistoryBase
    {

        /// <summary>
        /// These fields keep their default values until a row has been copied in.
        /// </summary>
        private Guid m_ID;
        private Guid m_IDReportingBook;
        private Guid m_IDReportingReport;
        private int m_Position;
        private Guid m_IDReportingBookReportType;
        private string m_XMLSelection;
        private Guid m_IDXMLSelection;
        private bool m_IsChild;


        internal ReportingBookReportHistory(DataObjectBase Parent) : base(Parent)
        {
        }

        internal override void RefreshMember(DataRow dr)
        {
            // The column names must match the row exactly; a missing column makes the DataRow
            // indexer throw ArgumentException.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDReportingBook = DWConvertion.ToGuid(dr["IDReportingBook"]);
            m_IDReportingReport = DWConvertion.ToGuid(dr["IDReportingReport"]);
            // Position must hold a number, because Convert.ToInt32 throws InvalidCastException for
            // a DBNull value.
            m_Position = Convert.ToInt32(dr["Position"]);
            m_IDReportingBookReportType = DWConvertion.ToGuid(dr["IDReportingBookReportType"]);
            // A DBNull XMLSelection becomes null and a DBNull IDXMLSelection becomes Guid.Empty,
            // so callers test those values for absence instead of DBNull.
            if (!(dr["XMLSelection"] is System.DBNull))
            {
                m_XMLSelection = (string) dr["XMLSelection"];
            }
            else
            {
                m_XMLSelection = null;
            }
            if (!(dr["IDXMLSelection"] is System.DBNull))
            {
                m_IDXMLSelection = DWConvertion.ToGuid(dr["IDXMLSelection"]);
            }
            else
            {
                m_IDXMLSelection = Guid.Empty;
            }
            m_IsChild = DWConvertion.ToBoolean(dr["IsChild"]);
        }

        /// <summary/>
        public Guid ID
        {
            get
            {
                // Every getter checks Loaded like this, so reading any property can be the call
                // that triggers GetMembers.
                if (!Loaded)
                {
                    GetMembers();
                }

                return m_ID;
            }
        }

        /// <summary/>
        public Guid IDReportingBook
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }

                return m_IDReportingBook;
            }
        }

        /// <summary/>
        public Guid IDReportingReport
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }

                return m_IDReportingReport;
            }
        }

        /// <summary/>
        public int Position
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }

                return m_Position;
            }
        }

        /// <summary/>
        public Guid IDReportingBookReportType
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }

                return m_IDReportingBookReportType;
            }
        }

        /// <summary/>
        public string XMLSelection
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }

                return m_XMLSelection;
            }
        }

        /// <summary/>
        public Guid IDXMLSelection
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }

                return m_IDXMLSelection;
            }
        }

        /// <summary/>
        public bool IsChild
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }

                return m_IsChild;
            }
        }


    }
}
