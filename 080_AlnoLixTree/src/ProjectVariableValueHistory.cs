/*
 * Holds one historical row of a project variable's value. RefreshMember copies the ID, variable,
 * user and content columns of a DataRow into private fields. Each public getter calls GetMembers
 * first whenever base.Loaded is false, then returns its field. Until then the fields keep their
 * defaults: Guid.Empty for the IDs and null for Content.
 */
namespace AlnoLix.Tree
{
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;
    using System;
    using System.Data;

    public class ProjectVariableValueHistory : HistoryBase
    {
        private Guid m_ID;
        private Guid m_IDProjectVariable;
        private Guid m_IDUser;
        private string m_Content;

        internal ProjectVariableValueHistory(DataObjectBase Parent) : base(Parent)
        {
        }

        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = dr["ID"].ToGuid();
            this.m_IDProjectVariable = dr["IDProjectVariable"].ToGuid();
            this.m_IDUser = dr["IDUser"].ToGuid();
            // Only Content is checked for DBNull, and a null column becomes a null string. The
            // three ID columns above go through ToGuid without such a check. The cast requires the
            // column to hold a string and otherwise throws InvalidCastException.
            if (!(dr["Content"] is DBNull))
            {
                this.m_Content = (string) dr["Content"];
            }
            else
            {
                this.m_Content = null;
            }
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

        public Guid IDProjectVariable
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDProjectVariable;
            }
        }

        public Guid IDUser
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_IDUser;
            }
        }

        public string Content
        {
            get
            {
                if (!base.Loaded)
                {
                    this.GetMembers();
                }
                return this.m_Content;
            }
        }
    }
}
