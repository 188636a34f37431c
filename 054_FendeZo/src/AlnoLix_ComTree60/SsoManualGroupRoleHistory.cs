/*
 * Holds one stored earlier version of an SsoManualGroupRole record and shows its three Guid
 * columns to COM as read-only strings. RefreshMember fills the fields from a DataRow. Each getter
 * calls GetMembers first whenever Loaded is false, so the row is fetched on the first read rather
 * than at construction. Failures during that load are rethrown wrapped in COMTreeException.
 */
using System;
using System.Data;
using System.DirectoryServices;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO.Compression;
using System.Xml.Schema;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Connect;
using AlnoLix.ServerAPI.Security;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools;
using AlnoLix.SSOAuthentication;
using AlnoLix.Resource;
using AlnoLix.Replication;

namespace AlnoLix_ComTree60
{
    [ClassInterface(ClassInterfaceType.AutoDual), ComVisible(true),
    Guid("9c9b2e3e-c673-4b09-8332-3463ef52739d"),
    DescriptionAttribute("SsoManualGroupRoleHistory containing an old version of SsoManualGroupRole ")
    ]
    public class SsoManualGroupRoleHistory : HistoryBase
    {
        // member variables

        #region member variables

        private Guid m_ID = new Guid();
        /// <summary>
        /// Like m_ID, these stay at their default value until RefreshMember has run.
        /// </summary>
        private Guid m_IDCombAuthObj = new Guid();
        private Guid m_IDRole = new Guid();
        #endregion

        #region OTHER IMPLEMENTATION

        internal SsoManualGroupRoleHistory(Root root, DataObjectBase Parent) : base(root, Parent)
        {
        }

        internal override void RefreshMember(DataRow dr)
        {
            // All three columns go through DWConvertion.ToGuid, and no DBNull check is made here.
            this.m_ID = DWConvertion.ToGuid(dr["ID"]);
            this.m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]);
            this.m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
        }
        #endregion

        #region PROPERTIES

        [DispId(100),
        Description("ID of the object")
        ]
        public string ID
        {
            get
            {
                try
                {
                    // The first read of any property triggers the load, and later reads use the
                    // cached fields.
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // Guid.ToString() without arguments produces 32 hex digits in 8-4-4-4-12
                    // groups.
                    return this.m_ID.ToString();
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(110),
        Description("Referenced ID of the authentication objects")
        ]
        public string IDCombAuthObj
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    return this.m_IDCombAuthObj.ToString();
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(120),
        Description("Referenced ID of the role")
        ]
        public string IDRole
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    return this.m_IDRole.ToString();
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }

        #endregion
    }
}
