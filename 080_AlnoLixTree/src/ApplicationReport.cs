using System;
using System.Collections.Specialized;
using System.Data;

using Torvodex.Common.Tools;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Language;

using AlnoLix.Tree;

namespace AlnoLix.Tree
{
	// ****************************************************************************
	//	Class ApplicationReport
	// ****************************************************************************
	public class ApplicationReport : DataObjectBase
	{
		internal const string CLASSNAME = "ApplicationReport";
		internal const string OBJECT_TYPE = "ApplicationReport";
		
		internal const bool OBJECTGROUP_SSO = false;
		
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDAPPLICATIONBOOKINGSTORE = "IDApplicationBookingStore";
		internal const string MEMBER_CAPTION = "Caption";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_YEAR = "Year";
		internal const string MEMBER_PERIOD = "Period";
		internal const string MEMBER_VERSION = "Version";
		internal const string MEMBER_ENTITY = "Entity";
		internal const string MEMBER_REPORTTYPE = "ReportType";
		internal const string MEMBER_XMLREPORT = "XMLReport";
		internal const string MEMBER_IDXMLREPORTDEFINITION = "IDXMLReportDefinition";
		
		private Guid m_ID;
		private Guid m_IDApplicationBookingStore;
		private String m_Caption;
		private String m_Description;
		private String m_Year;
		private String m_Period;
		private String m_Version;
		private String m_Entity;
		private int m_ReportType;
		/// <summary>
		/// Starts as an empty string, and Clear resets it to one. LoadLazy stores null for a DBNull
		/// column and FreeUnchangedLazyProperties nulls it, so readers must handle both empty and
		/// null.
		/// </summary>
		private String m_XMLReport = "";
		/// <summary>
		/// True once m_XMLReport holds either the database value or a value set through the
		/// property. While it is true, the getter skips loading.
		/// </summary>
		private bool m_Lazy_XMLReport;
		/// <summary>
		/// Set only by the XMLReport setter. It keeps an unsaved value from being released by
		/// FreeUnchangedLazyProperties, and it is cleared after a write or a reload.
		/// </summary>
		private bool m_Changed_XMLReport;
		private Guid m_IDXMLReportDefinition;
		
		public static String Property_ID { get { return MEMBER_ID; } }
		public static String Property_IDApplicationBookingStore { get { return MEMBER_IDAPPLICATIONBOOKINGSTORE; } }
		public static String Property_Caption { get { return MEMBER_CAPTION; } }
		public static String Property_Description { get { return MEMBER_DESCRIPTION; } }
		public static String Property_Year { get { return MEMBER_YEAR; } }
		public static String Property_Period { get { return MEMBER_PERIOD; } }
		public static String Property_Version { get { return MEMBER_VERSION; } }
		public static String Property_Entity { get { return MEMBER_ENTITY; } }
		public static String Property_ReportType { get { return MEMBER_REPORTTYPE; } }
		public static String Property_XMLReport { get { return MEMBER_XMLREPORT; } }
		public static String Property_IDXMLReportDefinition { get { return MEMBER_IDXMLREPORTDEFINITION; } }
		
		/// <summary>
		/// Must list every column read or written by RefreshMember, UpdateMember and LoadLazy,
		/// including XMLReport, which only LoadLazy reads.
		/// </summary>
		internal override StringCollection DataMembers () { return new StringCollection () { MEMBER_ID, MEMBER_IDAPPLICATIONBOOKINGSTORE, MEMBER_CAPTION, MEMBER_DESCRIPTION, MEMBER_YEAR, MEMBER_PERIOD, MEMBER_VERSION, MEMBER_ENTITY, MEMBER_REPORTTYPE, MEMBER_XMLREPORT, MEMBER_IDXMLREPORTDEFINITION }; }
		
		/// <summary>
		/// Constructor
		/// </summary>
		protected internal ApplicationReport(DataCollectionBase Parent, bool ReadOnly) : base (Parent, ReadOnly)	{ }
		
		/// <summary>
		/// Unique identifier of the member required by DataCollectionBase to move the member between Collections of the same type
		/// </summary>
		public override Guid Identification() { return m_ID; }
		
		/// <summary>
		///	DataCollectionBase required method to move the member between Collections of the same type
		/// </summary>
		internal override void Identification(Guid ID) { m_ID = ID; }
		
		/// <summary>
		///	DataCollectionBase required method to get identification column
		/// </summary>
		internal override string IdentificationColumn() { return MEMBER_ID; }
		
		/// <summary>
		/// DataCollectionBase required method to get SSO member
		/// </summary>
		internal override bool IsSsoMember() { return OBJECTGROUP_SSO; }
		
		/// <summary>
		/// determine if object belongs to multiple parent types
		/// </summary>
		internal override bool MultipleParentType() { return true; }
		
		/// <summary>
		/// Name of member shown in result and information messages
		/// </summary>
		public override String IdentificationName() { return ""; }

		/// <summary>
		/// Get type of the object
		/// </summary>
		public override String ObjectType() { return OBJECT_TYPE; }	
		
		/// <summary>
		/// Get type of the object
		/// </summary>
		public static String ObjectName() { return OBJECT_TYPE; }	
		
		/// <summary>
		///	Force the refresh of the members not filled in the collections when the properties
		/// are accessed if not already filled
		/// </summary>
		protected override void RefreshCollections()
		{
		}
		
		/// <summary>
		/// Check if the object name is unique
		/// </summary>
		protected override bool MakeNameUnique () { return false; }		
		
		/// <summary>
		/// Clear all properties
		/// </summary>
		protected internal override void Clear()
		{
			// m_ID and the lazy flags are not reset here. The object keeps its identity and its
			// lazy state.
			base.Clear();
			m_IDApplicationBookingStore = Guid.Empty;
			m_Caption = null;
			m_Description = null;
			m_Year = null;
			m_Period = null;
			m_Version = null;
			m_Entity = null;
			m_ReportType = 0;
			m_XMLReport = "";
			m_IDXMLReportDefinition = Guid.Empty;
		}
		
		/// <summary>
		/// Object can support lazy loading
		/// </summary>
		internal override bool SupportLazyLoading () { return true; }
		
		/// <summary>
		///	Refresh the property members of the object with the values stored in the database
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			// Read through its string form so that DWConvertion can parse whatever column type the
			// provider returns.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDApplicationBookingStore = DWConvertion.ToGuid(dr[MEMBER_IDAPPLICATIONBOOKINGSTORE].ToString());
			
			if (!(dr[MEMBER_CAPTION] is System.DBNull))
				m_Caption = (String)dr[MEMBER_CAPTION];
			else
				m_Caption = null;
			
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
				m_Description = (String)dr[MEMBER_DESCRIPTION];
			else
				m_Description = null;
			
			if (!(dr[MEMBER_YEAR] is System.DBNull))
				m_Year = (String)dr[MEMBER_YEAR];
			else
				m_Year = null;
			
			if (!(dr[MEMBER_PERIOD] is System.DBNull))
				m_Period = (String)dr[MEMBER_PERIOD];
			else
				m_Period = null;
			
			if (!(dr[MEMBER_VERSION] is System.DBNull))
				m_Version = (String)dr[MEMBER_VERSION];
			else
				m_Version = null;
			
			if (!(dr[MEMBER_ENTITY] is System.DBNull))
				m_Entity = (String)dr[MEMBER_ENTITY];
			else
				m_Entity = null;
			
			// Read without a DBNull check, so the row must carry a ReportType value.
			m_ReportType = Convert.ToInt32(dr[MEMBER_REPORTTYPE]);
			
			// Guid.Empty stands for "no definition". UpdateMember turns it back into DBNull, so a
			// null column round-trips.
			if (!(dr[MEMBER_IDXMLREPORTDEFINITION] is System.DBNull))
				m_IDXMLReportDefinition = DWConvertion.ToGuid(dr[MEMBER_IDXMLREPORTDEFINITION].ToString());
			else
				m_IDXMLReportDefinition = Guid.Empty;
		}
		
		/// <summary>
		///	Write the member properties of the values into the database
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// The XML column is loaded before writing. Otherwise the row would be saved with the
			// "" or null left by Clear or by freeing, and the stored report would be lost.
			if (!(LazyLoaded())) LoadLazyProperties();

			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONBOOKINGSTORE)] = m_IDApplicationBookingStore;
			arr[dt.Columns.IndexOf(MEMBER_CAPTION)] = m_Caption;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_YEAR)] = m_Year;
			arr[dt.Columns.IndexOf(MEMBER_PERIOD)] = m_Period;
			arr[dt.Columns.IndexOf(MEMBER_VERSION)] = m_Version;
			arr[dt.Columns.IndexOf(MEMBER_ENTITY)] = m_Entity;
			arr[dt.Columns.IndexOf(MEMBER_REPORTTYPE)] = m_ReportType;
   			arr[dt.Columns.IndexOf(MEMBER_XMLREPORT)] = m_XMLReport;

			// Mirrors RefreshMember: an empty Guid is stored as DBNull, not as an all-zero key.
			if (m_IDXMLReportDefinition == Guid.Empty)
				arr[dt.Columns.IndexOf(MEMBER_IDXMLREPORTDEFINITION)] = DBNull.Value;
			else
				arr[dt.Columns.IndexOf(MEMBER_IDXMLREPORTDEFINITION)] = m_IDXMLReportDefinition;
		}
		
		/// <summary>
		///	Method called when writing finished. Should be used to clear temporary variables
		/// </summary>
		protected override void UpdateMemberFinished ()
		{
			// After a write the XML is no longer pending, so a later FreeUnchangedLazyProperties
			// may release it.
			m_Changed_XMLReport = false;
		}
		
		/// <summary>
		///	Load all members not loaded with the fast load mechanism 
		/// </summary>
		protected override void LoadLazy (DataRow dr, bool refresh)
		{
			if (IsValid)
			{
				// Equivalent to (!m_Lazy_XMLReport || refresh). It loads when nothing is loaded
				// yet, or when a reload is forced. A forced reload replaces a value set but not
				// yet saved.
				if (!m_Lazy_XMLReport || (m_Lazy_XMLReport && refresh != false))
				{
					if (!(dr[MEMBER_XMLREPORT] is System.DBNull))
						m_XMLReport = (String)dr[MEMBER_XMLREPORT];
					else
						m_XMLReport = null;
					m_Lazy_XMLReport = true;
					m_Changed_XMLReport = false;
				}
				
			}
		}
		
		/// <summary>
		///	Only released changed properties
		/// </summary>
		protected override void FreeUnchangedLazyProperties (bool recursive)
		{
			// Only values read from the database and left unchanged are dropped. A value set
			// through the property stays until it is written.
			if ( m_Lazy_XMLReport && !m_Changed_XMLReport )
			{
				m_Lazy_XMLReport = false;
				m_XMLReport = null;
			}
		}
	
		/// <summary>
		///	Write the local collections to the database
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				// Only new or checked-out objects are written. There are no child collections
				// here, so recursive has no effect. When nothing needs writing, the method returns
				// true.
				if ( IsCheckedout || IsNew )
				{
					if (!Update(throwException))
						return false;
				}
			}
			return true;
		}
		
		/// <summary>
		/// Unique identifier
		/// </summary>
		public Guid ID { get { return m_ID; } }
		
		/// <summary>
		/// Get collection containing the member
		/// </summary>
		public new ApplicationReports Parent { get { OnAccess(); return (ApplicationReports)m_Parent; } }
		
		/// <summary>
		/// Get collection containing the history
		/// </summary>
		public ApplicationReportHistories History { get { return this.Root().Factory.CreateApplicationReportHistories(this.Root(), this); } }
		
		/// <summary>
		/// Foreign key ApplicationBookingStore
		/// </summary>
		public Guid IDApplicationBookingStore
		{
			// getter
			get
			{
				OnAccess();
				return m_IDApplicationBookingStore;
			}

			// setter
			set
			{
				// Whether a setter first refreshes the object from the database is decided per
				// Root.
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
									
				if (CanChange())
				{
					m_IDApplicationBookingStore = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Get foreign key object ApplicationBookingStore
		/// </summary>
		public ApplicationBookingStore ApplicationBookingStore
		{
			// getter
			get
			{
				// This getter does not call OnAccess. It uses the ID held in the field and tries
				// the Root cache before querying.
				if (m_IDApplicationBookingStore != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDApplicationBookingStore);
					if (obj is ApplicationBookingStore)
						return (ApplicationBookingStore)obj;
					else
					{
						ApplicationBookingStores Collection = Root().Factory.CreateApplicationBookingStores(null, IsReadOnly);
						// The ID is upper-cased in the where clause so it matches the form the
						// other lookups here use.
						Collection.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDApplicationBookingStore.ToString().ToUpper() + "'");
						return Collection[m_IDApplicationBookingStore];
					}
				}
				else
					return null;
			}
		}
		
		/// <summary>
		/// Member Caption
		/// </summary>
		public String Caption
		{
			// getter
			get
			{
				OnAccess();
				return m_Caption;
			}

			// setter
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
									
				if (CanChange())
				{
					m_Caption = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Member Description
		/// </summary>
		public String Description
		{
			// getter
			get
			{
				OnAccess();
				return m_Description;
			}

			// setter
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
									
				if (CanChange())
				{
					m_Description = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Member Year
		/// </summary>
		public String Year
		{
			// getter
			get
			{
				OnAccess();
				return m_Year;
			}

			// setter
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
									
				if (CanChange())
				{
					m_Year = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Member Period
		/// </summary>
		public String Period
		{
			// getter
			get
			{
				OnAccess();
				return m_Period;
			}

			// setter
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
									
				if (CanChange())
				{
					m_Period = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Member Version
		/// </summary>
		public String Version
		{
			// getter
			get
			{
				OnAccess();
				return m_Version;
			}

			// setter
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
									
				if (CanChange())
				{
					m_Version = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Member Entity
		/// </summary>
		public String Entity
		{
			// getter
			get
			{
				OnAccess();
				return m_Entity;
			}

			// setter
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
									
				if (CanChange())
				{
					m_Entity = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Member ReportType
		/// </summary>
		public int ReportType
		{
			// getter
			get
			{
				OnAccess();
				return m_ReportType;
			}

			// setter
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
									
				if (CanChange())
				{
					m_ReportType = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Member XMLReport
		/// </summary>
		public String XMLReport
		{
			// getter
			get
			{
				OnAccess();
				// Loads only when this property was never loaded and the object's lazy load has
				// not run either.
				if (!m_Lazy_XMLReport && !LazyLoaded()) LoadLazyProperties();
				return m_XMLReport;
			}

			// setter
			set
			{
				if (Root().AllowSetterToRefreshMember) { OnAccess(); }
									
				if (CanChange())
				{
					m_XMLReport = value;
					// Marking the value as loaded keeps a later getter call from overwriting it
					// with the database value.
					m_Lazy_XMLReport = true;
					m_Changed_XMLReport = true;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Foreign key XMLReportDefinition
		/// </summary>
		public Guid XMLReportDefinitionID
		{
			// getter
			get
			{
				// Neither accessor calls OnAccess, CanChange or SetChanged. An internal assignment
				// therefore does not mark the object as changed.
				return m_IDXMLReportDefinition;
			}
			
			// setter
			internal set
			{
				m_IDXMLReportDefinition = value;
			}
		}

		/// <summary>
		/// Get Foreign key object XMLReportDefinition
		/// </summary>
		public XMLType XMLReportDefinition
		{
			// getter
			get
			{
				OnAccess();
				
				if (m_IDXMLReportDefinition != Guid.Empty)
				{
					ITreeBase obj = Root().Cache.GetObject( m_IDXMLReportDefinition );
					if (obj is XMLType)
						return (XMLType)obj;
					else
					{
						XMLTypes Collection = Root().Factory.CreateXMLTypes(null, IsReadOnly);
						Collection.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDXMLReportDefinition.ToString().ToUpper() + "'");
						return Collection[m_IDXMLReportDefinition];
					}
				}
				else
					return null;
			}
			
			// setter
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				
				if (CanChange())
				{
					if (value != null)
					{
						// A definition from another Root is not linked. The key is cleared instead
						// of storing an ID foreign to this Root.
						if (Root() == value.Root())
							m_IDXMLReportDefinition = value.Identification();
						else
							m_IDXMLReportDefinition = Guid.Empty;
					}
					else
						m_IDXMLReportDefinition = Guid.Empty;
					
					SetChanged();
				}
			}
		}
	}
}
