/*
 * Models one permission record that links a report (stored in the IDFolderReport column), an
 * authorization object and a permission, each held as a Guid. RefreshMember and UpdateMember move
 * the four values between a data row and the object. UpdateWithChildCollections saves the record
 * when it is new or checked out. Each link is exposed two ways. A Guid property has an internal
 * setter that writes the field directly. An object property's getter resolves the Guid through the
 * root's cache or a filtered collection, and its setter checks the value and marks the object
 * changed. History builds a fresh history collection on each read.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tree;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    public class ReportingReportUserPermission:DataObjectBase
    {
        internal const String CLASSNAME = "ReportingReportUserPermission";
        /// <summary>
        /// Unlike CLASSNAME, this is the string that ObjectType and ObjectName report.
        /// </summary>
        internal const String OBJECT_TYPE = "ReportingObjectUserPermission";
        internal const Boolean OBJECTGROUP_SSO = false;
        internal const String MEMBER_ID = "ID";
        internal const String MEMBER_IDFOLDERREPORT = "IDFolderReport";
        internal const String MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
        internal const String MEMBER_IDPERMISSION = "IDPermission";

        public static String Property_ID { get { return MEMBER_ID; } }
        public static String Property_IDFolderReport { get { return MEMBER_IDFOLDERREPORT; } }
        public static String Property_IDAuthorizationObject { get { return MEMBER_IDAUTHORIZATIONOBJECT; } }
        public static String Property_IDPermission { get { return MEMBER_IDPERMISSION; } }

        /// <summary>
        /// Lists the four mapped columns; ReportingReportID reads and writes the IDFolderReport
        /// one.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            return new StringCollection{
                    MEMBER_ID, 
                    MEMBER_IDFOLDERREPORT, 
                    MEMBER_IDAUTHORIZATIONOBJECT, 
                    MEMBER_IDPERMISSION
                };
        }

        #region Atributos

        Guid m_ID;
        Guid m_IDFolderReport;
        Guid m_IDAuthorizationObject;
        Guid m_IDPermission;
        #endregion

        protected internal ReportingReportUserPermission(DataCollectionBase Parent, Boolean ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        #region Fill
        public override Guid Identification()
        {
            return m_ID;
        }

        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }

        internal override String IdentificationColumn()
        {
            return MEMBER_ID;
        }

        internal override Boolean IsSsoMember()
        {
            return OBJECTGROUP_SSO;
        }

        internal override Boolean MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// Returns an empty string, since this record has no name field.
        /// </summary>
        public override String IdentificationName()
        {
            return String.Empty;
        }

        public override String ObjectType()
        {
            return OBJECT_TYPE;
        }

        public static String ObjectName()
        {
            return OBJECT_TYPE;
        }
        #endregion

        #region metodos
        protected override void RefreshCollections()
        {
            if (ID == Guid.Empty)
            {
            
            }
        }

        protected override Boolean MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// Only the three link Guids are reset; this method leaves m_ID unchanged.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_IDFolderReport = Guid.Empty;
            m_IDAuthorizationObject = Guid.Empty;
            m_IDPermission = Guid.Empty;

        }

        #endregion

        #region métodos SQL

        internal override Boolean SupportLazyLoading()
        {
            return false;
        }

        /// <summary>
        /// Each column goes through its string form into DWConvertion.ToGuid.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDFolderReport = DWConvertion.ToGuid(dr[MEMBER_IDFOLDERREPORT].ToString());
            m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
            m_IDPermission = DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
        }

        /// <summary>
        /// The table must contain all four columns, because each value is placed at its column's
        /// index.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref Object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDFOLDERREPORT)] = m_IDFolderReport;
            arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
            arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;
        }

        protected override void UpdateMemberFinished()
        {
        }

        protected override void LoadLazy(DataRow dr, Boolean refresh)
        {
            if (!IsValid)
            {
            
            }
        }

        protected override void FreeUnchangedLazyProperties(Boolean recursive)
        {
        }

        /// <summary>
        /// Saves only a valid record that is checked out or new; false means Update failed. There
        /// are no child collections.
        /// </summary>
        internal override Boolean UpdateWithChildCollections(Boolean recursive, Boolean throwException)
        {
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
            }

            return true;
        }
        #endregion 

        #region members

        /// <summary>
        /// Read straight from the field without OnAccess, unlike Parent.
        /// </summary>
        public Guid ID
        {
            get { return m_ID; }
        }

        /// <summary>
        /// Calls OnAccess, then casts the owning collection.
        /// </summary>
        public ReportingReportUserPermissions Parent
        {
            get
            {
                OnAccess();
                return (ReportingReportUserPermissions)m_Parent;
            }
        }

        /// <summary>
        /// Nothing is cached: each read asks the factory for a new collection with this record as
        /// parent.
        /// </summary>
        public ReportingReportUserPermissionHistories History { get { return Root().Factory.CreateReportingReportUserPermissionHistories(Root(), this); } } 

        public Guid ReportingReportID
        {
            get { return m_IDFolderReport; }

            // This internal setter writes the field directly, without CanChange or SetChanged.
            internal set { m_IDFolderReport = value; }
        }

        public ReportingReport ReportingReport
        {
            get
            {
                // An empty Guid means no report is linked, and the getter throws
                // EmptyMemberPropertyException.
                if (m_IDFolderReport != Guid.Empty)
                {
                    // A cached object is used only if it is a ReportingReport; otherwise a new
                    // collection filtered to this ID is built.
                    ITreeBase treeObj = Root().Cache.GetObject(m_IDFolderReport);

                    if (treeObj is ReportingReport)
                    {
                        return (ReportingReport)treeObj;
                    }

                    ReportingReports objs = Root().Factory.CreateReportingReports(null, IsReadOnly);
                    // The where clause compares ID with the upper-cased Guid after WC_PREFIX. The
                    // collection is then indexed by Guid, so a missing record yields null or an
                    // exception, depending on the root's IndexerThrowsException.
                    objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDFolderReport.ToString().ToUpper() + "'");
                    return objs[m_IDFolderReport];
                }
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ReportingReport");
            }

            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }

                // When CanChange refuses, the setter returns without storing or flagging anything.
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        // The report must belong to the same root as this record. A foreign root
                        // or a null value throws before SetChanged runs.
                        if (Root() == value.Root())
                        {
                            m_IDFolderReport = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID,
                                                                          value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("ReportingReport");
                    }
                    SetChanged();
                }
            }
        }

        public Guid AuthorizationObjectID
        {
            get { return m_IDAuthorizationObject; }

            // Same direct write as ReportingReportID, bypassing change tracking.
            internal set { m_IDAuthorizationObject = value; }
        }
        public AuthorizationObject AuthorizationObject
        {
            get
            {
                // Resolved like ReportingReport: an empty Guid throws, a cached
                // AuthorizationObject is returned, and otherwise a where-clause lookup by
                // upper-cased ID is used.
                if (m_IDAuthorizationObject != Guid.Empty)
                {
                    ITreeBase treeObj = Root().Cache.GetObject(m_IDAuthorizationObject);

                    if (treeObj is AuthorizationObject)
                    {
                        return (AuthorizationObject)treeObj;
                    }

                    AuthorizationObjects objs = Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
                    objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
                    return objs[m_IDAuthorizationObject];
                }
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AuthorizationObject");
            }

            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }

                // Same rules as the ReportingReport setter: a null value or a different root
                // throws; otherwise the Guid is stored and the object is marked changed.
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (Root() == value.Root())
                        {
                            m_IDAuthorizationObject = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID,
                                                                          value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("AuthorizationObject");
                    }
                    SetChanged();
                }
            }
        }

        public Guid PermissionID
        {
            get { return m_IDPermission; }

            // Direct internal write without change tracking.
            internal set { m_IDPermission = value; }
        }
        public Permission Permission
        {
            get
            {
                // An empty Guid throws; a cached Permission is used before a where-clause lookup.
                if (m_IDPermission != Guid.Empty)
                {
                    ITreeBase treeObj = Root().Cache.GetObject(m_IDPermission);

                    if (treeObj is Permission)
                    {
                        return (Permission)treeObj;
                    }

                    Permissions objs = Root().Factory.CreatePermissions(null, IsReadOnly);
                    objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper() + "'");
                    return objs[m_IDPermission];
                }
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Permission");
            }

            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }

                // A null value and a foreign root both throw; when CanChange refuses, the
                // assignment is dropped without notice.
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        if (Root() == value.Root())
                        {
                            m_IDPermission = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID,
                                                                          value.Root().CosID);
                        }
                    }
                    else
                    {
                        throw new DWCoreEmptyArgumentException("Permission");
                    }
                    SetChanged();
                }
            }
        }

        #endregion

    }
}
