/*
 * Represents one stored link between a report (its IDFolderReport column), a role and a
 * permission. It holds three foreign-key Guids plus its own ID. Values come in from a DataRow in
 * RefreshMember and go back out into a column-ordered object array in UpdateMember, and both steps
 * use the MEMBER_* column names that DataMembers also lists. The ReportingReport, ReportingRole
 * and Permission properties resolve their Guid first through the root's cache and then by loading
 * a one-row collection filtered on ID. Their setters only accept an object from the same root, and
 * they flag the record as changed. Lazy loading is off and there are no child collections, so
 * saving covers only this record.
 */
using System;
using System.Data;
using System.Xml.XPath;
using System.Collections.Specialized;

using AlnoLix.ServerAPI.History;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Search;
using AlnoLix.ServerAPI.Transport;
using AlnoLix.ServerAPI.Transport.Interfaces;
using AlnoLix.Tools;
using AlnoLix.Tree;

namespace AlnoLix.Tree
{
    #region Class
    public class ReportingReportRolePermission : DataObjectBase
    {
        #region Constants

        internal const string CLASSNAME = "ReportingReportRolePermission";
        /// <summary>
        /// ObjectType and ObjectName both return this string, and it is not the same text as
        /// CLASSNAME.
        /// </summary>
        internal const string OBJECT_TYPE = "ReportingObjectRolePermission";
        
        internal const bool OBJECTGROUP_SSO = false;

        /// <summary>
        /// These are the DataRow and DataTable column names read by RefreshMember and written by
        /// UpdateMember, so renaming one breaks both directions.
        /// </summary>
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDFOLDERREPORT = "IDFolderReport";
        internal const string MEMBER_IDMODELROLE = "IDModelRole";
        internal const string MEMBER_IDPERMISSION = "IDPermission";

        #endregion

        #region Variables

        private Guid m_ID;
        private Guid m_IDFolderReport;
        private Guid m_IDModelRole;
        private Guid m_IDPermission;
       
        #endregion Variables
        
        #region Datamembers

        public static string Property_ID { get { return MEMBER_ID; } }
        public static string Property_IDFolderReport { get { return MEMBER_IDFOLDERREPORT; } }
        public static string Property_IDModelRole { get { return MEMBER_IDMODELROLE; } }
        public static string Property_IDPermission { get { return MEMBER_IDPERMISSION; } }
        
        /// <summary>
        /// Builds a new collection on every call, holding the four column names in the same order
        /// as the backing fields.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            StringCollection members = new StringCollection();

            members.Add(MEMBER_ID);
            members.Add(MEMBER_IDFOLDERREPORT);
            members.Add(MEMBER_IDMODELROLE);
            members.Add(MEMBER_IDPERMISSION);
            return members;
        }

        #endregion Datamembers
    
        #region Constructors
        protected internal ReportingReportRolePermission(DataCollectionBase Parent, bool ReadOnly)
            :   base (Parent, ReadOnly) 
        {
        }
        
        #endregion Constructors

        #region Metadata


        public override System.Guid Identification()
        {
            return m_ID;
        }
        /// <summary>
        /// Assigns the key that Identification returns; RefreshMember also overwrites it from the
        /// ID column.
        /// </summary>
        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }        
        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }
        
        internal override bool IsSsoMember()
        {
            return ReportingReportRolePermission.OBJECTGROUP_SSO;
        }
        
        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// This record has no name column, so its display name is always empty, and MakeNameUnique
        /// correspondingly returns false.
        /// </summary>
        public override string IdentificationName()
        {
            return String.Empty;
        }
        
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }
        
        #endregion Metadata

        #region Database
       
        protected override void RefreshCollections()
        {
        }


        protected override bool MakeNameUnique()
        {
            return false;
        }
        
        /// <summary>
        /// After the base reset, only the three foreign keys go back to Guid.Empty; m_ID is left as
        /// is, so the record keeps its identity.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_IDFolderReport = System.Guid.Empty;
            m_IDModelRole = System.Guid.Empty;
            m_IDPermission = System.Guid.Empty;
        }

        internal override bool SupportLazyLoading()
        {
            return false;
        }



        /// <summary>
        /// Each column is turned into a string first and then converted with DWConvertion.ToGuid;
        /// the row must contain all four columns, or the DataRow indexer throws.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDFolderReport = Tools.DWConvertion.ToGuid(dr[MEMBER_IDFOLDERREPORT].ToString());
            m_IDModelRole = Tools.DWConvertion.ToGuid(dr[MEMBER_IDMODELROLE].ToString());
            m_IDPermission = Tools.DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
        }    
        /// <summary>
        /// Each value lands at the index of its named column; DataColumnCollection.IndexOf returns
        /// -1 for a missing column, and writing arr[-1] then throws IndexOutOfRangeException.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDFOLDERREPORT)] = m_IDFolderReport;
            arr[dt.Columns.IndexOf(MEMBER_IDMODELROLE)] = m_IDModelRole;
            arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;

        }
        protected override void UpdateMemberFinished()
        {
        }
        protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
        {

            if (IsValid)
            {

            }
        } 


        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }


        /// <summary>
        /// The recursive flag has no effect because there are no child collections. Only a valid
        /// record that is checked out or new gets saved, and the method returns false only when
        /// Update itself reports failure. Every other path, including skipped saves, returns true.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if ((IsCheckedout) || (IsNew))
                {
                    if (!Update(throwException))
                        return false;
                }
            }
            return true;
        }

        #endregion Database
        
        #region Public Properties
        public Guid ID 
        {
            get 
            {
                return m_ID;
            }
        }
       

        /// <summary>
        /// Calls OnAccess before handing back the owning collection, cast from the base m_Parent
        /// field.
        /// </summary>
        public ReportingReportRolePermissions Parent
        {
            get
            {
                OnAccess();
                return (ReportingReportRolePermissions)this.m_Parent;
            }
        }
    
           
        /// <summary>
        /// Asks the factory for a new histories collection on every read, so callers should hold on
        /// to the result instead of reading the property again and again.
        /// </summary>
        public ReportingReportRolePermissionHistories History
        {
            get
            {
                return this.Root().Factory.CreateReportingReportRolePermissionHistories(this.Root(),this);
            }
        }

        
        
        /// <summary>
        /// The internal setter writes the key directly, without the CanChange check or the
        /// SetChanged call that the ReportingReport setter performs.
        /// </summary>
        public Guid ReportingReportID 
        {
            get 
            {
                return m_IDFolderReport;
            }
            internal set 
            {
                m_IDFolderReport = value;
            }
        }

        /// <summary>
        /// Lookup order: a cache hit of the right type is returned at once. Otherwise a
        /// ReportingReports collection with no parent is created, initialized with a filter on the
        /// upper-case Guid text, and indexed by the same Guid. An empty key throws
        /// EmptyMemberPropertyException.
        /// </summary>
        public ReportingReport ReportingReport
        {
            get 
            {
                if(m_IDFolderReport != System.Guid.Empty)
                {
                    AlnoLix.Tree.ITreeBase test= this.Root().Cache.GetObject(m_IDFolderReport) ;
                    if(test is ReportingReport)
                        return (ReportingReport)test;
                    AlnoLix.Tree.ReportingReports coll = this.Root().Factory.CreateReportingReports(null, this.IsReadOnly);
                    // The where clause has the form WC_PREFIX + ID='<GUID IN UPPER CASE>', so at
                    // most the single matching row is loaded.
                    coll.Init(WC_PREFIX + "ID='" + m_IDFolderReport.ToString().ToUpper()+ "'");
                    return coll[m_IDFolderReport];
                }
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ReportingReport"); 
            }
            set 
            {
               

                // Steps run in this order: optional OnAccess, then CanChange(true), then the null
                // check, then the same-root check, then SetChanged. If CanChange returns false,
                // the assignment is ignored without any error.
                if(this.Root().AllowSetterToRefreshMember)
                    OnAccess();
                if(CanChange(true)) 
                {
            
                    if(value != null) 
                    {
                        // Comparing roots keeps a link from pointing at an object held in a
                        // different tree; a mismatch throws with both roots' CosID values.
                        if(this.Root() == value.Root()) 
                            m_IDFolderReport = value.Identification();
                        else
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                    }
                    else
                        throw new Tools.DWCoreEmptyArgumentException("ReportingReport");
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Like ReportingReportID, the internal setter here skips both the change check and the
        /// changed flag.
        /// </summary>
        public Guid ReportingRoleID 
        {
            get 
            {
                return m_IDModelRole;
            }
            internal set 
            {
                m_IDModelRole = value;
            }
        }

        /// <summary>
        /// Resolves the role in the same way as ReportingReport: cache first, then a collection
        /// filtered on ID. An empty m_IDModelRole throws.
        /// </summary>
        public ReportingRole ReportingRole
        {
            get 
            {
                if(m_IDModelRole != System.Guid.Empty)
                {
                    AlnoLix.Tree.ITreeBase test= this.Root().Cache.GetObject(m_IDModelRole) ;
                    if(test is ReportingRole)
                        return (ReportingRole)test;
                    AlnoLix.Tree.ReportingRoles coll = this.Root().Factory.CreateReportingRoles(null, this.IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDModelRole.ToString().ToUpper()+ "'");
                    return coll[m_IDModelRole];
                }
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ReportingRole"); 
            }
            // Follows the same order as the ReportingReport setter. A null value throws
            // DWCoreEmptyArgumentException, and a value from another root throws
            // InconsistentMemberPropertyException.
            set 
            {
               

                if(this.Root().AllowSetterToRefreshMember)
                    OnAccess();
                if(CanChange(true)) 
                {
            
                    if(value != null) 
                    {
                        if(this.Root() == value.Root()) 
                            m_IDModelRole = value.Identification();
                        else
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                    }
                    else
                        throw new Tools.DWCoreEmptyArgumentException("ReportingRole");
                    SetChanged();
                }
            }
        }

        public Guid PermissionID 
        {
            get 
            {
                return m_IDPermission;
            }
            internal set 
            {
                m_IDPermission = value;
            }
        }

        /// <summary>
        /// Resolves the permission through the cache, or otherwise through a Permissions collection
        /// filtered on ID; an empty key throws.
        /// </summary>
        public Permission Permission
        {
            get 
            {
                if(m_IDPermission != System.Guid.Empty)
                {
                    AlnoLix.Tree.ITreeBase test= this.Root().Cache.GetObject(m_IDPermission) ;
                    if(test is Permission)
                        return (Permission)test;
                    AlnoLix.Tree.Permissions coll = this.Root().Factory.CreatePermissions(null, this.IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDPermission.ToString().ToUpper()+ "'");
                    return coll[m_IDPermission];
                }
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Permission"); 
            }
            // The value must be non-null and belong to this root. If CanChange returns false, the
            // key stays as it was and the record is not marked changed.
            set 
            {
               

                if(this.Root().AllowSetterToRefreshMember)
                    OnAccess();
                if(CanChange(true)) 
                {
            
                    if(value != null) 
                    {
                        if(this.Root() == value.Root()) 
                            m_IDPermission = value.Identification();
                        else
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
                    }
                    else
                        throw new Tools.DWCoreEmptyArgumentException("Permission");
                    SetChanged();
                }
            }
        }

        
        #endregion Public Properties
    }
    #endregion Class
}
