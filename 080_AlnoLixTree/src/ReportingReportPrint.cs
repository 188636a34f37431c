/*
 * Represents one print assignment of a report: a record holding its own Guid, a required reference
 * to a ReportingReport, optional references to a ReportingFolderPrint and an XML content
 * definition, and a lazily loaded XML text. RefreshMember copies the Guid columns from a data row,
 * and LoadLazy fills the XML text separately. UpdateMember writes all five fields back into a row
 * array and turns an empty optional Guid into DBNull. The reference properties resolve ids through
 * the root's cache and fall back to a one-row collection query. The flags m_Lazy_XMLContent and
 * m_Changed_XMLContent coordinate loading, freeing and saving of the text.
 */
using System;

using System.Data;
using System.Xml;
using SysXml=System.Xml;
using System.Collections.Specialized;

using SAPAPI=AlnoLix.ServerAPI;

using AlnoLix.Tools;
using AlnoLix.ServerLibrary;
using AlnoLix.ServerConnect;

namespace AlnoLix.Tree
{
    public class ReportingReportPrint : DataObjectBase
    {
        #region Constants
        /// <summary>
        /// CLASSNAME and OBJECT_TYPE hold the same string; OBJECT_TYPE is what ObjectType and
        /// ObjectName return. OBJECTGROUP_SSO is the value IsSsoMember reports.
        /// </summary>
        internal const string CLASSNAME                 = "ReportingReportPrint";
        internal const string OBJECT_TYPE               = "ReportingReportPrint";
        internal const bool OBJECTGROUP_SSO             = false;

        #region Properties in MetaObject
        /// <summary>
        /// These are the column names used to read and write DataRow and DataTable fields. The
        /// Property_ accessors below expose the same strings publicly.
        /// </summary>
        internal const string MEMBER_ID                 = "ID";
        internal const string MEMBER_IDREPORTINGFOLDERPRINT = "IDReportingFolderPrint";
        internal const string MEMBER_IDREPORTINGREPORT  = "IDReportingReport";
        internal const string MEMBER_XMLCONTENT         = "XMLContent";
        internal const string MEMBER_IDXMLCONTENTDEFINITION = "IDXMLContentDefinition";
        #endregion Properties in MetaObject

        #region Properties static
        public static string Property_ID{
            get{return MEMBER_ID;}
        }
        public static string Property_IDReportingFolderPrint{
            get{return MEMBER_IDREPORTINGFOLDERPRINT;}
        }
        public static string Property_IDReportingReport{
            get{return MEMBER_IDREPORTINGREPORT;}
        }
        public static string Property_XMLContent{
            get{return MEMBER_XMLCONTENT;}
        }
        public static string Property_IDXMLContentDefinition
        {
            get { return MEMBER_IDXMLCONTENTDEFINITION; }
        }
        #endregion Properties static
        #endregion Constants
        
        #region private fields
        private Guid m_ID;
        private Guid m_IDReportingFolderPrint;
        private Guid m_IDReportingReport;
        private string m_XMLContent;
        /// <summary>
        /// m_Lazy_XMLContent is true once m_XMLContent holds a loaded or assigned value.
        /// m_Changed_XMLContent is true when that value was set through XMLContent and has not been
        /// committed yet.
        /// </summary>
        private Boolean m_Lazy_XMLContent;
        private Boolean m_Changed_XMLContent;
        private Guid m_IDXMLContentDefinition;
        #endregion Felder

        #region Data functions
                    
        /// <summary>
        /// Collects all the member of each property into a collection.
        /// Necessary for the presentation in the listview.
        /// </summary>
        internal override System.Collections.Specialized.StringCollection DataMembers()
        {
            // Lists the same five column names that RefreshMember, LoadLazy and UpdateMember work
            // with.
            return new StringCollection(){MEMBER_ID, MEMBER_IDREPORTINGFOLDERPRINT, MEMBER_IDREPORTINGREPORT, MEMBER_XMLCONTENT, MEMBER_IDXMLCONTENTDEFINITION};
        }

        protected internal ReportingReportPrint(DataCollectionBase Parent, bool ReadOnly) : base(Parent,ReadOnly)
        {
        }

        /// <summary>
        /// Get the globally unique identification.
        /// </summary>
        public override Guid Identification()
        {
            return m_ID;
        }
        /// <summary>
        /// Set the globally unique identification.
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
            return OBJECTGROUP_SSO;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// Identifies the content of the class
        /// </summary>
        public override string IdentificationName()
        {
            return string.Empty;
        }
        
        /// <summary>
        /// Returns the object type.
        /// </summary>
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }

        /// <summary>
        /// Return the object name
        /// </summary>
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }

        /// <summary>
        /// This object has no child collections to refresh.
        /// </summary>
        protected override void RefreshCollections()
        {
            if (ID == Guid.Empty)
            {
                return;
            }
        }

        /// <summary>
        /// returns true if the object name should be unique, otherwise false.
        /// </summary>
        protected override bool MakeNameUnique()
        {
            return false;
        }

        protected internal override void Clear()
        {
            // The base state is cleared first. The identification m_ID is left as it is, and the
            // references become Guid.Empty, the same state RefreshMember produces for DBNull.
            base.Clear();
            m_IDReportingFolderPrint = Guid.Empty;
            m_IDReportingReport = Guid.Empty;
            m_XMLContent = null;
            m_IDXMLContentDefinition = Guid.Empty;
        }

        /// <summary>
        /// Returns true if the object has lazy member variables.
        /// </summary>
        internal override  bool SupportLazyLoading()
        {
            return true;
        }

        #region Refresh

        internal override void RefreshMember(DataRow dr)
        {
            // Only the Guid columns are read here; LoadLazy reads the XML text. ID and
            // IDReportingReport are converted without a DBNull check, while the two optional
            // reference columns map DBNull to Guid.Empty.
            m_ID=  AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            if (!(dr[MEMBER_IDREPORTINGFOLDERPRINT] is System.DBNull))
            {
                m_IDReportingFolderPrint = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDREPORTINGFOLDERPRINT].ToString());
            }
            else
            {
                m_IDReportingFolderPrint = System.Guid.Empty;
            }
            m_IDReportingReport = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDREPORTINGREPORT].ToString());
            if (!(dr[MEMBER_IDXMLCONTENTDEFINITION] is System.DBNull))
            {
                m_IDXMLContentDefinition = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDXMLCONTENTDEFINITION].ToString());
            }
            else
            {
                m_IDXMLContentDefinition = System.Guid.Empty;
            }
        }
        #endregion Refresh

        #region Update
        protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
        {
            // When LazyLoaded reports false, the lazy properties are loaded first, so the text
            // copied into arr below comes from the loaded state rather than from an unloaded
            // field.
            if (!LazyLoaded())
            {
                LoadLazyProperties(true);
            }
            // Each value goes to the index of its column in dt. A column missing from dt makes
            // IndexOf return -1, and the assignment then throws.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            // Guid.Empty stands for no folder print and is stored as DBNull, which mirrors the
            // mapping in RefreshMember.
            if (m_IDReportingFolderPrint == System.Guid.Empty)
            {
                arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGFOLDERPRINT)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGFOLDERPRINT)] = m_IDReportingFolderPrint;
            }
            arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGREPORT)] = m_IDReportingReport;
            arr[dt.Columns.IndexOf(MEMBER_XMLCONTENT)] = m_XMLContent;
            if (m_IDXMLContentDefinition == System.Guid.Empty)
            {
                arr[dt.Columns.IndexOf(MEMBER_IDXMLCONTENTDEFINITION)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_IDXMLCONTENTDEFINITION)] = m_IDXMLContentDefinition;
            }
        }

        /// <summary>
        /// This function is called when the data is commited to the database. The
        /// actual version is now the same version as the one in the database.
        /// </summary>
        protected override void UpdateMemberFinished()
        {
            // After a commit the text counts as unchanged again, so FreeUnchangedLazyProperties
            // may release it.
            m_Changed_XMLContent = false;
        }
        #endregion Update

        #region LazyLoading

        protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
        {
            if (IsValid)
            {
                // The condition reduces to !m_Lazy_XMLContent || refresh: unloaded text is always
                // read, and loaded text only when refresh is true. A refresh overwrites a value
                // set through XMLContent and clears its changed flag. Nothing happens while
                // IsValid is false.
                if (!m_Lazy_XMLContent || (m_Lazy_XMLContent && refresh != false))
                {
                    if (!(dr[MEMBER_XMLCONTENT] is System.DBNull))
                    {
                        m_XMLContent = (string)dr[MEMBER_XMLCONTENT];
                    }
                    else
                    {
                        m_XMLContent = null;
                    }
                    m_Lazy_XMLContent = true;
                    m_Changed_XMLContent = false;
                }
            }
        }

        /// <summary>
        /// helper for Lazy Loading
        /// </summary>
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            // Only text that was loaded and left unchanged is released. A pending edit stays in
            // memory until UpdateMemberFinished clears m_Changed_XMLContent.
            if (m_Lazy_XMLContent && (!m_Changed_XMLContent))
            {
                m_Lazy_XMLContent = false;
                m_XMLContent = null;
            }
        }

        #endregion LazyLoading
        
        /// <summary>
        /// Speichert die Daten in der Datenbank, falls erforderlich. Eventuell noetig
        /// Falls mehr als eine Tabelle zum Speichern der Daten verwendet wird
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // Nothing is written unless the object is valid and either checked out or new; in
            // every other case the method reports success. False is returned only when Update
            // returns false.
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
        #endregion Data functions

        #region Navigation functions

        /// <summary>
        /// public access to ID
        /// </summary>
        public System.Guid ID
        {
            get{return m_ID;}
        }

        /// <summary>
        /// Public Access to Parent 
        /// </summary>
        public ReportingReportPrints Parent
        {
            get 
            {
                // OnAccess runs before m_Parent is cast. A parent of another type would make the
                // cast throw an InvalidCastException.
                OnAccess();
                return (ReportingReportPrints)m_Parent;
            }
        }

        /// <summary>
        /// History functionality
        /// </summary>
        public AlnoLix.Tree.ReportingReportPrintHistories History
        {
            get 
            {
                // No history collection is stored on this object. Each read asks the factory for
                // one, passing the root and this object as parent.
                return this.Root().Factory.CreateReportingReportPrintHistories(this.Root(),this);
            }
        }

        /// <summary>
        /// Return the ID of the referenced object ReportingFolderPrint
        /// </summary>
        public System.Guid ReportingFolderPrintID
        {
            get{return m_IDReportingFolderPrint;}
            // The internal setter assigns the id directly, without CanChange or SetChanged.
            internal set{m_IDReportingFolderPrint = value;}
        }
        /// <summary>
        /// Provides the reference to the object ReportingFolderPrint, which is a simple reference in this direction
        /// </summary>
        public ReportingFolderPrint ReportingFolderPrint
        {
            get 
            {
                // An empty id means no folder print and gives null. Otherwise the root cache is
                // tried first. On a miss, a new ReportingFolderPrints is initialised with a where
                // clause on the upper-case id, and the member is taken from it by Guid; that
                // lookup throws when the root's IndexerThrowsException is set and nothing is
                // found.
                if (m_IDReportingFolderPrint != Guid.Empty)
                {
                    ITreeBase m = Root().Cache.GetObject(m_IDReportingFolderPrint);
                    if (m is ReportingFolderPrint)
                    {
                        return (ReportingFolderPrint)m;
                    }
                    else
                    {
                        ReportingFolderPrints col = Root().Factory.CreateReportingFolderPrints(null, IsReadOnly);
                        col.Init(WC_PREFIX+"ID='"+m_IDReportingFolderPrint.ToString().ToUpper()+"'");
                        return col[m_IDReportingFolderPrint];
                    }
                }
                return null;
            }
            set 
            {
                // OnAccess runs only when the root allows setters to refresh the member. The
                // assignment itself happens only if CanChange(true) allows it.
                if (Root().AllowSetterToRefreshMember){
                    OnAccess();
				}
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        // A folder print from a different root is treated like null: the reference
                        // is cleared instead of storing a foreign id, and SetChanged runs in both
                        // cases.
                        if (Root()==value.Root())
                        {
                            m_IDReportingFolderPrint = value.Identification();
                        }
                        else
                        {
                            m_IDReportingFolderPrint = Guid.Empty;
                        }
                    }
                    else
                    {
                        m_IDReportingFolderPrint = Guid.Empty;
                    }
                    SetChanged();	
				}	
            }
        }

        /// <summary>
        /// Return the ID of the referenced object ReportingReport
        /// </summary>
        public System.Guid ReportingReportID
        {
            get{return m_IDReportingReport;}
            internal set{m_IDReportingReport = value;}
        }
        /// <summary>
        /// Provides the reference to the object ReportingReport, which is a simple reference in this direction
        /// </summary>
        public ReportingReport ReportingReport
        {
            get 
            {
                if (m_IDReportingReport != Guid.Empty)
                {
                    ITreeBase m = Root().Cache.GetObject(m_IDReportingReport);
                    if (m is ReportingReport)
                    {
                        return (ReportingReport)m;
                    }
                    else
                    {
                        ReportingReports col = Root().Factory.CreateReportingReports(null, IsReadOnly);
                        col.Init(WC_PREFIX+"ID='"+m_IDReportingReport.ToString().ToUpper()+"'");
                        return col[m_IDReportingReport];
                    }
                }
                // Unlike the optional references, an empty report id throws
                // EmptyMemberPropertyException instead of returning null.
                throw new AlnoLix.Tree.EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ReportingReport");
            }
            set 
            {
                if (Root().AllowSetterToRefreshMember){
                    OnAccess();
				}
                if (CanChange(true))
                {
                    // Null and a report from another root are both rejected with exceptions, which
                    // leaves the stored id unchanged. SetChanged is reached only after a
                    // successful assignment.
                    if (value != null)
                    {
                        if (Root()==value.Root())
                        {
                            m_IDReportingReport = value.Identification();
                        }
                        else
                        {
                            throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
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

        #region XMLContent
        /// <summary>
        /// Get actual XMLContent or set a new XMLContent
        /// </summary>
        public string XMLContent
        {
            get
            {
                OnAccess();
                // The text is loaded on first read unless a value is already held or LazyLoaded
                // reports that the lazy properties are loaded. A null result can also mean the
                // column was DBNull.
                if (!m_Lazy_XMLContent && !LazyLoaded())
                {
                    LoadLazyProperties(true);
                }
				
                return m_XMLContent;
                
            }
            set
            {
                if (Root().AllowSetterToRefreshMember){
                    OnAccess();
				}
                if (CanChange(true))
                {
                    // Setting the text marks it both loaded and changed. As a result, LoadLazy
                    // without refresh does not overwrite it, and FreeUnchangedLazyProperties does
                    // not release it before the next commit.
                    m_XMLContent = value;
                    m_Lazy_XMLContent = true;
                    m_Changed_XMLContent = true;
                    SetChanged();	
				}	
            }
        }
        #endregion XMLContent

        #region XMLType
        /// <summary>
        /// XMLTypeID and XMLType work on the IDXMLContentDefinition column. The internal setter
        /// bypasses CanChange and SetChanged.
        /// </summary>
        public System.Guid XMLTypeID
        {
            get { return m_IDXMLContentDefinition; }
            internal set { m_IDXMLContentDefinition = value; }
        }
        
        public XMLType XMLType
        {
            get
            {
                // Resolved the same way as ReportingFolderPrint: an empty id gives null, then the
                // cache is tried, then a one-row query by upper-case id.
                if (m_IDXMLContentDefinition != Guid.Empty)
                {
                    ITreeBase m = Root().Cache.GetObject(m_IDXMLContentDefinition);
                    if (m is XMLType)
                    {
                        return (XMLType)m;
                    }
                    else
                    {
                        XMLTypes col = Root().Factory.CreateXMLTypes(null, IsReadOnly);
                        col.Init(WC_PREFIX + "ID='" + m_IDXMLContentDefinition.ToString().ToUpper() + "'");
                        return col[m_IDXMLContentDefinition];
                    }
                }
                return null;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    if (value != null)
                    {
                        // A type from another root, or null, stores Guid.Empty, so the row
                        // receives DBNull on the next update.
                        if (Root() == value.Root())
                        {
                            m_IDXMLContentDefinition = value.Identification();
                        }
                        else
                        {
                            m_IDXMLContentDefinition = Guid.Empty;
                        }
                    }
                    else
                    {
                        m_IDXMLContentDefinition = Guid.Empty;
                    }
                    SetChanged();
                }
            }
        }
        #endregion
        #endregion Navigation functions

    }
}
