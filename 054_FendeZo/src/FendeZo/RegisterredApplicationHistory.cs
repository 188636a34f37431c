/*
 * Holds one stored version of a registered application. RefreshMember copies ID, Name, Description
 * and Key from a history row, and each property calls GetMembers while Loaded is false before it
 * returns the cached field. Any failure is wrapped in COMTreeException.
 */
using System;
using System.Data;
using System.ComponentModel;
using AlnoLix.ServerAPI;
using AlnoLix.Tools;
using System.Runtime.InteropServices;

namespace FendeZo
{

    [ComVisible(true)]
    [Guid("09977894-92db-407b-93d3-ae6f066c3714")]
    [Description("RegisterredApplicationHistory containing an old version of RegisterredApplication ")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class RegisterredApplicationHistory : HistoryBase
    {
        #region localdeclarations

        private System.Guid m_ID;
        private string m_Name;
        private string m_Description;
        private string m_Key;
        #endregion	// localdeclarations

        internal RegisterredApplicationHistory(Root root, DataObjectBase Parent)
            :
            base(root, Parent)
        {
        }

        internal override void RefreshMember(DataRow dr)
        {
            // The ID column goes through DWConvertion.ToGuid and is returned later in its string
            // form.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            // Name and Key are cast directly, so a DBNull in either column throws
            // InvalidCastException and RefreshMember stops at that column.
            m_Name = (string)dr["Name"];
            // Description is the only column checked for DBNull, which becomes null here and is
            // returned as null by the property.
            if (!(dr["Description"] is DBNull))
                m_Description = (string)dr["Description"];
            else
                m_Description = null;
            m_Key = (string)dr["Key"];
        }

        [DispId(110)]
        [Description("ID of the object")]
        public string ID
        {
            get
            {
                try
                {
                    // Each read checks Loaded and calls GetMembers while it is false, so the
                    // fields hold row data before any of them is returned.
                    if (!Loaded)
                        GetMembers();

                    // Guid.ToString gives the hyphenated 36-character form.
                    return this.m_ID.ToString();
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }

        [DispId(120)]
        [Description("Unique name of the application")]
        public string Name
        {
            get
            {
                try
                {
                    if (!Loaded)
                        GetMembers();

                    return this.m_Name;
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }

        [DispId(130)]
        [Description("Description of the registerred application")]
        public string Description
        {
            get
            {
                try
                {
                    if (!Loaded)
                        GetMembers();

                    return this.m_Description;
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }

        [DispId(140)]
        [Description("Key to verify the correct application upto 100 chars")]
        public string Key
        {
            get
            {
                try
                {
                    if (!Loaded)
                        GetMembers();

                    return this.m_Key;
                }
                catch (Exception e)
                { throw new COMTreeException(e); }
            }
        }
    }
}
