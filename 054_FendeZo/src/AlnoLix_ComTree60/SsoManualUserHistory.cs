/*
 * Holds one stored earlier version of an SsoManualUser account and exposes its columns to COM as
 * read-only properties. RefreshMember copies a DataRow into the private fields. Each getter calls
 * GetMembers first whenever Loaded is false, so the row is fetched on the first property read.
 * Failures during that load are rethrown wrapped in COMTreeException. Nothing can be written back
 * through this class.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO.Compression;
using System.Xml;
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
    Guid("fd1a6be4-867c-4a45-8613-3b2703acd10a"),
    DescriptionAttribute("SsoManualUserHistory containing an old version of SsoManualUser ")
    ]
    public class SsoManualUserHistory : HistoryBase
    {
        // member variables

        #region member variables

        private Guid m_ID = new Guid();
        /// <summary>
        /// Name, PasswordDate, the three flags and BadLoginCount are required in the row. The
        /// string columns other than Name may be DBNull and are held as null.
        /// </summary>
        private string m_Name;
        private string m_Description;
        private string m_Password;
        private DateTime m_PasswordDate = new DateTime();
        private bool m_ForcePasswordChange = false;
        private bool m_PasswordLifetimeCheckDisabled = false;
        private bool m_AccountDisabled = false;
        private int m_BadLoginCount = 0;
        private string m_PasswordHistory;
        private string m_Culture;
        private string m_UserSecurity;
        private string m_Validity;
        #endregion

        #region OTHER IMPLEMENTATION

        internal SsoManualUserHistory(Root root, DataObjectBase Parent) : base(root, Parent)
        {
        }

        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = DWConvertion.ToGuid(dr["ID"]);
            // Name is cast directly, so a DBNull value throws InvalidCastException and aborts the
            // refresh part-way.
            this.m_Name = (string)dr["Name"];
            if (!(dr["Description"] is System.DBNull))
            {
                this.m_Description = (string)dr["Description"];
            }
            else
            {
                this.m_Description = null;
            }
            // The Password column text is kept exactly as stored; nothing in this class decodes or
            // checks it.
            if (!(dr["Password"] is System.DBNull))
            {
                this.m_Password = (string)dr["Password"];
            }
            else
            {
                this.m_Password = null;
            }
            // Direct cast: the column must hold a DateTime value, and DBNull throws.
            this.m_PasswordDate = (System.DateTime)dr["PasswordDate"];
            // The three flags use DWConvertion.ToBoolean rather than a cast, so the stored column
            // need not be a .NET bool.
            this.m_ForcePasswordChange = DWConvertion.ToBoolean(dr["ForcePasswordChange"]);
            this.m_PasswordLifetimeCheckDisabled = DWConvertion.ToBoolean(dr["PasswordLifetimeCheckDisabled"]);
            this.m_AccountDisabled = DWConvertion.ToBoolean(dr["AccountDisabled"]);
            // Convert.ToInt32 accepts any numeric column type, for example a short or a decimal 3
            // becomes 3. DBNull throws InvalidCastException.
            this.m_BadLoginCount = Convert.ToInt32(dr["BadLoginCount"]);
            // The remaining optional text columns follow the same rule: DBNull becomes null, and
            // any other value is cast to string.
            if (!(dr["PasswordHistory"] is System.DBNull))
            {
                this.m_PasswordHistory = (string)dr["PasswordHistory"];
            }
            else
            {
                this.m_PasswordHistory = null;
            }
            if (!(dr["Culture"] is System.DBNull))
            {
                this.m_Culture = (string)dr["Culture"];
            }
            else
            {
                this.m_Culture = null;
            }
            if (!(dr["UserSecurity"] is System.DBNull))
            {
                this.m_UserSecurity = (string)dr["UserSecurity"];
            }
            else
            {
                this.m_UserSecurity = null;
            }
            if (!(dr["Validity"] is System.DBNull))
            {
                this.m_Validity = (string)dr["Validity"];
            }
            else
            {
                this.m_Validity = null;
            }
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
                    // Same lazy-load step as every other getter here: the first access loads the
                    // whole row, and later accesses return the cached fields.
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // The Guid is returned as text, unlike the other properties, which return
                    // their stored type.
                    return this.m_ID.ToString();
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(110),
        Description("Name of the manual user")
        ]
        public string Name
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // Can only be null if the row was never loaded, because RefreshMember casts
                    // Name without a DBNull check.
                    return this.m_Name;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(120),
        Description("Description of the manual user")
        ]
        public string Description
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // Returns null when the stored column was DBNull.
                    return this.m_Description;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(130),
        Description("Password of the manual user. It can be up to 100 characters.")
        ]
        public string Password
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // Returns the stored text as is, or null for a DBNull column.
                    return this.m_Password;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(140),
        Description("Date of changed password")
        ]
        public DateTime PasswordDate
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // After a load this is the stored value. A default DateTime would show only if
                    // GetMembers left the fields unset.
                    return this.m_PasswordDate;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(150),
        Description("If set to true, the password has to be changed during next logon")
        ]
        public bool ForcePasswordChange
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    return this.m_ForcePasswordChange;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(160),
        Description("If set to true, the check of the password lifetime is disabled")
        ]
        public bool PasswordLifetimeCheckDisabled
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    return this.m_PasswordLifetimeCheckDisabled;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(170),
        Description("If set to true, the account is disabled.")
        ]
        public bool AccountDisabled
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    return this.m_AccountDisabled;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(180),
        Description("Number of bad login attempts, set to 0 on valid logon")
        ]
        public int BadLoginCount
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // The count exactly as stored in this history row.
                    return this.m_BadLoginCount;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(190),
        Description("List of n prior used passwords coded")
        ]
        public string PasswordHistory
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // Returned as stored text; this class does not parse it.
                    return this.m_PasswordHistory;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(200),
        Description("Culture used for storing name and password")
        ]
        public string Culture
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // Returns null when the stored column was DBNull.
                    return this.m_Culture;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        /// <summary>
        /// COM clients bind by these DispId numbers, not by declaration order. Here 220 comes
        /// before 210, and changing either value would break late-bound callers.
        /// </summary>
        [DispId(220),
        Description("Contains Xml structure defining the user security of the object, otherwise null.")
        ]
        public string UserSecurity
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // Returns the XML as raw text, or null. It is not parsed here.
                    return this.m_UserSecurity;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }


        [DispId(210),
        Description("Contains Xml structure defining the validity of the object, otherwise null.")
        ]
        public string Validity
        {
            get
            {
                try
                {
                    if (!Loaded)
                    {
                        this.GetMembers();
                    }
                    // Returns the XML as raw text, or null. It is not parsed here.
                    return this.m_Validity;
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
