/*
 * A COM-visible data object that links an SSO role to an SSO permission by storing two Guids next
 * to its own ID. RefreshMember reads the three Guids from a DataRow, and UpdateMember writes them
 * into a row array in the table's column layout. The SsoPermission and SsoRole getters resolve a
 * stored Guid by loading a new collection filtered on that ID. Their setters take only objects
 * from the same Root and then mark this object changed. UpdateWithChildCollections saves only a
 * valid object that is checked out or new, and there are no lazily loaded columns.
 */
using System;
using System.Data;
using System.DirectoryServices;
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
    Guid("aa54c203-4810-4dcf-a767-d31297a5c0bc"),
    DescriptionAttribute("Map of sso role to sso permission")
    ]
    public class SsoRolePermission : DataObjectBase
    {

        // member variables

        #region Constants

        internal const string OBJECT_TYPE = "SsoRolePermission";
        /// <summary>
        /// Marks the type as belonging to the SSO object group, matching IsSsoMember below.
        /// </summary>
        internal const bool OBJECTGROUP_SSO = true;
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDPERM = "IDPerm";
        internal const string MEMBER_IDROLE = "IDRole";
        #endregion

        private Guid m_ID = new Guid();
        private Guid m_IDPerm = new Guid();
        private Guid m_IDRole = new Guid();


        #region OTHER IMPLEMENTATION

        protected internal SsoRolePermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        [ComVisible(false)]
        public override System.Guid Identification()
        {
            return this.m_ID;
        }

        /// <summary>
        /// Used when an identity is assigned, for example from a row or a new Guid. The getter
        /// above simply returns it.
        /// </summary>
        internal override void Identification(Guid ID)
        {
            this.m_ID = ID;
        }

        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }

        internal override bool IsSsoMember()
        {
            return true;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// The object has no name of its own, so an empty string is returned. That is why
        /// MakeNameUnique has nothing to do and returns false.
        /// </summary>
        [ComVisible(false)]
        public override string IdentificationName()
        {
            return string.Empty;
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }

        [ComVisible(false)]
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }

        protected override void RefreshCollections()
        {
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// Resets both references to Guid.Empty and keeps m_ID, so the object keeps its identity
        /// after clearing.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            this.m_IDPerm = Guid.Empty;
            this.m_IDRole = Guid.Empty;
        }

        internal override void RefreshMember(DataRow dr)
        {
            // Each column is turned into text before DWConvertion.ToGuid parses it.
            this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            this.m_IDPerm = DWConvertion.ToGuid(dr[MEMBER_IDPERM].ToString());
            this.m_IDRole = DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
        }

        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Loads lazy properties before a save so that the array holds complete values.
            if (!this.LazyLoaded())
            {
                LoadLazyProperties(true);
            }
            // Slots are found by column name. A column missing from dt gives IndexOf -1, and the
            // assignment then throws IndexOutOfRangeException.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDPERM)] = this.m_IDPerm;
            arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = this.m_IDRole;
        }


        /// <summary>
        /// This type has no lazy columns, so loading them does nothing.
        /// </summary>
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (this.IsValid)
            {
            }
        }


        /// <summary>
        /// Returns false only when Update fails. An invalid object, or one that is neither checked
        /// out nor new, is skipped and counts as success.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (this.IsValid)
            {
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!this.Update(throwException))
                        return false;
                }
            }

            return true;
        }
        #endregion

        #region PROPERTYS

        [DispId(50000),
        Description("read-only ID of the data object")
        ]
        public string ID
        {
            get
            {

                // Unlike the other properties, ID does not call OnAccess.
                return this.m_ID.ToString();
            }
        }

        [DispId(50001),
        Description("Returns the parent object.")
        ]
        public SsoRolePermissions Parent
        {
            get
            {
                // OnAccess runs before the stored parent is returned. The cast throws if the
                // parent is not a SsoRolePermissions collection.
                this.OnAccess();

                return ((SsoRolePermissions)this.m_Parent);
            }
        }



        [DispId(50002),
        Description("return the SsoRolePermissionHistories collection")
        ]
        public SsoRolePermissionHistories History
        {
            get
            {
                try
                {
                    // Every read builds and initialises a new history collection for this object;
                    // nothing is cached.
                    SsoRolePermissionHistories c = new SsoRolePermissionHistories(this.Root);

                    c.Init(this);
                    return c;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }

        }


        [DispId(110),
        Description("Referenced ID of the permission")
        ]
        public SsoPermission SsoPermission
        {
            get
            {
                try
                {
                    // An unset reference throws EmptyMemberPropertyException rather than returning
                    // null.
                    if (m_IDPerm != Guid.Empty)
                    {
                        SsoPermissions objPerms = this.Root.Factory.CreateSsoPermissions(null, this.IsReadOnly);
                        // The filter is WC_PREFIX followed by ID='<Guid in upper case>'. Each read
                        // runs this query again, and the lookup uses the same Guid.
                        objPerms.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDPerm.ToString().ToUpper() + "'");
                        return objPerms.ItemByGuid(m_IDPerm);
                    }
                    else
                    {
                        throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "SsoPermission");
                    }
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
            set
            {
                try
                {
                    // Nothing is assigned or marked changed unless CanChange(true) returns true.
                    if (this.CanChange(true))
                    {
                        if (value != null)
                        {
                            // The Roots are compared by reference. A permission from another Root
                            // is rejected, and both CosIDs are reported.
                            if (Root == value.Root)
                            {
                                this.m_IDPerm = value.Identification();
                            }
                            else
                            {
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
                            }
                        }
                        else
                        {
                            throw new DWCoreEmptyArgumentException("SsoPermission");
                        }

                        // SetChanged runs only after a valid assignment, because a null or foreign
                        // value throws first.
                        SetChanged();
                    }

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
        public SsoRole SsoRole
        {
            get
            {
                try
                {
                    // Same pattern as SsoPermission: an empty Guid throws, and any other Guid
                    // loads a filtered SsoRoles collection.
                    if (m_IDRole != Guid.Empty)
                    {
                        SsoRoles objRoles = this.Root.Factory.CreateSsoRoles(null, this.IsReadOnly);
                        objRoles.Init(DataObjectBase.WC_PREFIX + "ID='" + this.m_IDRole.ToString().ToUpper() + "'");
                        return objRoles.ItemByGuid(m_IDRole);
                    }
                    else
                    {
                        throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "SsoRole");
                    }
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
            set
            {
                try
                {
                    if (this.CanChange(true))
                    {
                        if (value != null)
                        {
                            // Only roles from the same Root are accepted, compared by reference.
                            if (Root == value.Root)
                            {
                                this.m_IDRole = value.Identification();
                            }
                            else
                            {
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
                            }
                        }
                        else
                        {
                            throw new DWCoreEmptyArgumentException("SsoRole");
                        }

                        SetChanged();
                    }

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
