using System;
using System.Data;

using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Application;
using AlnoLix.ServerAPI.Infrastructures;

namespace AlnoLix.Tree
{
#region ReportingBookReport

/// <summary>
/// Business class for <see cref="ReportingBookReport"/>
/// </summary>
public partial class ReportingBookReport : DataObjectBase
{

	#region PropertyNames

	internal const string CLASSNAME					= "ReportingBookReport" ;
	internal const string OBJECT_TYPE				= "ReportingBookReport" ;
	internal const bool OBJECTGROUP_SSO				= false ;

	internal const string MEMBER_ID					        = "ID" ;
	internal const string MEMBER_IDREPORTINGBOOK            = "IDReportingBook" ;
	internal const string MEMBER_IDREPORTINGREPORT		    = "IDReportingReport" ;
	internal const string MEMBER_POSITION                   = "Position" ;
	internal const string MEMBER_IDREPORTINGBOOKREPORTTYPE  = "IDReportingBookReportType" ;
	internal const string MEMBER_XMLSELECTION		        = "XMLSelection";
	/// <summary>
	/// The column names below must match the database columns, since rows are read and written by
	/// these names.
	/// </summary>
	internal const string MEMBER_IDXMLSELECTION		        = "IDXMLSelection";
	internal const string MEMBER_ISCHILD			        = "IsChild";

	#endregion
	#region Constructor

	#endregion
	#region MemberVariables

	private Guid m_ID;
	private Guid m_IDReportingBook;
	private Guid m_IDReportingReport;
	private int m_Position;
	private Guid m_IDReportingBookReportType;
	private string m_XMLSelection;
	/// <summary>
	/// The XML selection is loaded lazily: the Lazy flag means the field holds the database value,
	/// and the Changed flag means it was edited and must be kept until saved.
	/// </summary>
	private bool m_Lazy_XMLSelection;
	private bool m_Changed_XMLSelection;
	private Guid m_IDXMLSelection;
	private bool m_IsChild;


	#endregion MemberVariables
	#region PropertyNamesCalculated

	
	/// <summary>
	/// Static Member access to Property ID
	/// </summary>
	public static string Property_ID
	{
		get
		{
			return MEMBER_ID ;
		}
	}

	/// <summary>
	/// Static Member access to Property IDReportingBook
	/// </summary>
	public static string Property_IDReportingBook
	{
		get
		{
			return MEMBER_IDREPORTINGBOOK ;
		}
	}

	/// <summary>
	/// Static Member access to Property IDReportingReport
	/// </summary>
	public static string Property_IDReportingReport
	{
		get
		{
			return MEMBER_IDREPORTINGREPORT ;
		}
	}

	/// <summary>
	/// Static Member access to Property Position
	/// </summary>
	public static string Property_Position
	{
		get
		{
			return MEMBER_POSITION ;
		}
	}

	/// <summary>
	/// Static Member access to Property IDReportingBookReportType
	/// </summary>
	public static string Property_IDReportingBookReportType
	{
		get
		{
			return MEMBER_IDREPORTINGBOOKREPORTTYPE ;
		}
	}

	/// <summary>
	/// Static Member access to Property XMLSelection
	/// </summary>
	public static string Property_XMLSelection
	{
		get
		{
			return MEMBER_XMLSELECTION;
		}
	}

	/// <summary>
	/// Static Member access to Property IDXMLSelection
	/// </summary>
	public static string Property_IDXMLSelection
	{
		get
		{
			return MEMBER_IDXMLSELECTION;
		}
	}

	/// <summary>
	/// Static Member access to Property IsChild
	/// </summary>
	public static string Property_IsChild
	{
		get
		{
			return MEMBER_ISCHILD;
		}
	}
	
	#endregion PropertyNamesCalculated
	#region DataMembers

	internal override StringCollection DataMembers()
	{
        // The order here has no effect on writing, because UpdateMember places each value by the
        // column's index.
        return new StringCollection() 
		{
		    MEMBER_ID,
            MEMBER_IDREPORTINGBOOK,
            MEMBER_IDREPORTINGREPORT,
            MEMBER_POSITION,
            MEMBER_IDREPORTINGBOOKREPORTTYPE,
            MEMBER_XMLSELECTION,  
            MEMBER_IDXMLSELECTION,
            MEMBER_ISCHILD

        };
	}

	#endregion DataMembers
	#region Members

	/// <summary>
	/// internal. Use Factory to create a new instance 
	/// </summary>
	protected internal ReportingBookReport( DataCollectionBase Parent, bool ReadOnly ) : base( Parent, ReadOnly )
	{
	}

	/// <summary>
	/// Internal method to get the ID
	/// </summary> 
	public override Guid Identification()
	{	
		return m_ID;
	}

	/// <summary>
	/// Internal method to set the ID
	/// </summary> 
	internal override void Identification( Guid ID )
	{
		m_ID = ID;
	}

	internal override string IdentificationColumn()
	{
		return MEMBER_ID;
	}

	internal override bool IsSsoMember() { return OBJECTGROUP_SSO; } 

	internal override bool MultipleParentType()
	{
		return true;
	}

	/// <summary>
	/// Internal method for the member behind the <see cref="Name"/> property
	/// </summary>
	public override string IdentificationName()
	{
        // This object has no name of its own, so the name is always empty.
        return string.Empty;
	}

	/// <summary>
	/// Fixed to "ReportingBookReport"
	/// </summary>
	public override string ObjectType()
	{
		return OBJECT_TYPE;
	}

	/// <summary>
	/// Returns always the constant "ReportingBookReport"
	/// </summary>
	public static string ObjectName()
	{
		return OBJECT_TYPE;
	}

	protected override void RefreshCollections()
	{
        if (this.ID == Guid.Empty)
            return;
	}
    protected override bool MakeNameUnique()
    {
        return false;
    }

	/// <summary>
	/// Resets the data instance to default values (e.g. when deleting an object)
	/// </summary> 
	protected internal override void Clear()
	{		
		base.Clear();
		m_IDReportingBook = Guid.Empty;
		m_IDReportingReport = Guid.Empty;
		m_Position = 0;
		m_IDReportingBookReportType = Guid.Empty;
		m_XMLSelection = null;
		m_Lazy_XMLSelection = false;
		m_Changed_XMLSelection = false;
		m_IDXMLSelection = Guid.Empty;
		m_IsChild = false; 
	}

	internal override bool SupportLazyLoading()
	{
		return true;
	}
	/// <summary>
	/// Refreshes the instance by the specified DataRow's field values.
	/// </summary>        
	/// <seealso cref="Refresh()">Refresh()</seealso>
	/// <seealso cref="Refresh(bool)">Refresh(bool fetchByLazyLoading)</seealso>
	/// <seealso cref="Refresh(System.Data.DataRow)">Refresh(System.Data.DataRow dr)</seealso>
	internal override void RefreshMember( DataRow dr )
	{
				m_ID = DWConvertion.ToGuid(dr[ MEMBER_ID ].ToString());
				m_IDReportingBook = DWConvertion.ToGuid(dr[ MEMBER_IDREPORTINGBOOK ].ToString());
				m_IDReportingReport = DWConvertion.ToGuid(dr[ MEMBER_IDREPORTINGREPORT ].ToString());
				m_Position = Convert.ToInt32(dr[ MEMBER_POSITION ]);
				m_IDReportingBookReportType = DWConvertion.ToGuid(dr[ MEMBER_IDREPORTINGBOOKREPORTTYPE ].ToString());
				// A null IDXMLSelection maps to Guid.Empty, and UpdateMember writes Guid.Empty
				// back as DBNull, so the column round-trips.
				if ( !( dr[ MEMBER_IDXMLSELECTION ] is DBNull ) )
				{
					m_IDXMLSelection = DWConvertion.ToGuid(dr[ MEMBER_IDXMLSELECTION ].ToString());
				}
				else
				{
					m_IDXMLSelection = Guid.Empty;
				}
				// XMLSelection is not read here; it is filled only through LoadLazy.
				m_IsChild = DWConvertion.ToBoolean(dr[ MEMBER_ISCHILD ]);
 	
	}

	/// <summary>
	/// Updates the instance to the database 
	/// </summary>
	protected override void UpdateMember( DataTable dt, ref object[] arr)
	{ 
		// Lazy properties are loaded before writing so that an unloaded XMLSelection is not saved
		// as null over the stored value.
		if (!LazyLoaded()) 
		{
			LoadLazyProperties(true);
		}
				arr[dt.Columns.IndexOf(MEMBER_ID)]= m_ID;
				arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGBOOK)]= m_IDReportingBook;
				arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGREPORT)]= m_IDReportingReport;
				arr[dt.Columns.IndexOf(MEMBER_POSITION)] = m_Position;
				arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGBOOKREPORTTYPE)]= m_IDReportingBookReportType;
				arr[dt.Columns.IndexOf(MEMBER_XMLSELECTION)] = m_XMLSelection;
        if (m_IDXMLSelection == Guid.Empty)
        {
					arr[dt.Columns.IndexOf(MEMBER_IDXMLSELECTION)]= DBNull.Value;
        }
        else
        {
					arr[dt.Columns.IndexOf(MEMBER_IDXMLSELECTION)]= m_IDXMLSelection;
        }
				arr[dt.Columns.IndexOf(MEMBER_ISCHILD)] = m_IsChild;
	}

	/// <summary>
	/// Resets immediatly after the updating method the Lazy Loading properties
	/// </summary>
	protected override void UpdateMemberFinished()
	{
      			// After a save the XML value counts as unchanged, so FreeUnchangedLazyProperties
      			// may drop it again.
      			m_Changed_XMLSelection = false;
	}

	/// <summary>
	/// Called by Refresh when fetching the row from the database
	/// </summary>        
	/// <param name="dr">The DataRow containing the data.</param>
	/// <param name="refresh">true to refresh, otherwise false.</param>
	protected override void LoadLazy( DataRow dr, bool refresh )
	{
		if (IsValid)
		{
      			// The value is read when not yet loaded, or again when a refresh is asked for; a
      			// loaded value is kept otherwise.
      			if ( !m_Lazy_XMLSelection || m_Lazy_XMLSelection && refresh != false )
      			{
      				if ( !( dr[ MEMBER_XMLSELECTION ] is DBNull ) )
      				{
      					m_XMLSelection = (string)dr[ MEMBER_XMLSELECTION ];
      				}
      				else
      				{
      					m_XMLSelection = null;
      				}
      				// A freshly loaded value is marked loaded and unchanged, which discards any
      				// pending edit flag.
      				m_Lazy_XMLSelection = true;
      				m_Changed_XMLSelection = false;
      			}
        }
	}	

	/// <summary>
	/// Frees the lazy loaded properties that have not been changed.
	/// </summary>        
	/// <param name="recursive">
	/// Input value controlled by the factory method. 
	/// Set it to false if you like to refresh just this object and refresh
	/// all other elements on demand
	/// </param>
	protected override void FreeUnchangedLazyProperties( bool recursive )
	{
      			// Only an unedited value is dropped; an edited one stays in memory until it is
      			// saved.
      			if ( m_Lazy_XMLSelection && !m_Changed_XMLSelection )
      			{
      				m_Lazy_XMLSelection = false;
      				m_XMLSelection = null;
      			}
	}	

	#endregion
#region PropertyChildCollection

	/// <summary>
	/// Checks all changes in child Collections and update them if neccessary
	/// </summary>
	internal override bool UpdateWithChildCollections( bool recursive, bool throwException )
	{
		if (IsValid)
		{
			// Only checked-out or new objects are written; this object has no child collections to
			// recurse into.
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
	#region Properties
	/// <summary>
	/// Identification property
	/// This property is ReadOnly. It is assigned internally for every new instance.
	/// Note, that instances that act as delete markers in the trashcan (data removed 
	/// but still kept in memory) are defined invalid via <see cref="IsValid"/>
	/// </summary>
	public Guid ID
	{
		get
		{
			return m_ID;
		}
	}

	/// <summary>
	/// Returns the Parent <see cref="ReportingBookReports"/> object
	/// </summary>
	public new ReportingBookReports Parent
	{
		get
		{
			OnAccess();
			return (ReportingBookReports)m_Parent;
		}
	}
	
#region PropertyHistory
	public ReportingBookReportHistories History
	{
		get
		{
            return Root().Factory.CreateReportingBookReportHistories(Root(), this);
		}
	}
#endregion	
	/// <summary>
	/// Internal use (meta members)
	/// </summary>
	public Guid ReportingBookID
	{
		get
		{ 
			return m_IDReportingBook;
		}

		internal set
		{
			m_IDReportingBook = value;
		}
	}

	/// <summary>
	/// Property ReportingBook (ReportingBook), Member:
	/// </summary>
	public ReportingBook ReportingBook
	{
		get
		{				
			// The book is taken from the root cache first; otherwise it is loaded by id, and the
			// indexer may return null or throw if the book is missing.
			OnAccess();
			if (m_IDReportingBook != Guid.Empty)
			{
				ITreeBase obj = Root().Cache.GetObject(m_IDReportingBook);
				if (obj is ReportingBook)
				{
					return (ReportingBook)obj;
				}
                ReportingBooks objs = Root().Factory.CreateReportingBooks(null, IsReadOnly);
				objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDReportingBook.ToString().ToUpper() + "'"); 
				return objs[m_IDReportingBook];
			}
			// An empty book id is an error, unlike XMLType, which returns null for an empty id.
			throw new EmptyMemberPropertyException( ObjectType(), Identification(), "ReportingBook" );
		}

		set
		{
			if (Root().AllowSetterToRefreshMember)
			{
			    OnAccess();
			}
			if ( CanChange(true) )
			{
				if (value != null)
				{
					// Only objects from the same root may be linked, so ids never point across
					// roots.
					if (Root() == value.Root())
					{
						m_IDReportingBook = value.Identification();
					}
					else
					{
						throw new InconsistentMemberPropertyException( InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID );
					}
				}
				else
				{
					throw new DWCoreEmptyArgumentException("ReportingBook");
				}
				SetChanged();
			}
		}
	}

	/// <summary>
	/// Internal use (meta members)
	/// </summary>
	public Guid ReportingReportID
	{
		get
		{ 
			return m_IDReportingReport;
		}

		internal set
		{
			m_IDReportingReport = value;
		}
	}

	/// <summary>
	/// Property ReportingReport (ReportingReport), Member:
	/// </summary>
	public ReportingReport ReportingReport
	{
		get
		{				
			OnAccess();
			if (m_IDReportingReport != Guid.Empty)
			{
				ITreeBase obj = Root().Cache.GetObject(m_IDReportingReport);
				if (obj is ReportingReport)
				{
					return (ReportingReport)obj;
				}
                ReportingReports objs = Root().Factory.CreateReportingReports(null, IsReadOnly);
				objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDReportingReport.ToString().ToUpper() + "'"); 
				return objs[m_IDReportingReport];
			}
			throw new EmptyMemberPropertyException( ObjectType(), Identification(), "ReportingReport" );
		}

		set
		{
			if (Root().AllowSetterToRefreshMember)
			{
			    OnAccess();
			}
			if ( CanChange(true) )
			{
				if (value != null)
				{
					if (Root() == value.Root())
					{
						m_IDReportingReport = value.Identification();
					}
					else
					{
						throw new InconsistentMemberPropertyException( InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID );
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

	/// <summary>
	/// Member access to Position (Int32)
	/// </summary>
	public int Position
	{
		get
		{
			OnAccess();
			return m_Position;
 		}
		set
		{
			if (Root().AllowSetterToRefreshMember)
			{
			    OnAccess();
			}
			if ( CanChange(true) )
			{		
				m_Position = value;
				SetChanged();				
            }
		}
	}

	/// <summary>
	/// Property EReportingBookReportType (EReportingBookReportType), Member:
	/// </summary>
	public EReportingBookReportType ReportingBookReportTypeEnum
	{
		get
		{
			OnAccess();
			Type t = typeof( EReportingBookReportType );
			foreach( System.Reflection.FieldInfo fi in t.GetFields( System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static ))
			{
				Object [] attrs = fi.GetCustomAttributes( false );
				for ( int i = 0; i < attrs.Length; i++ )
				{
					if ( attrs[i].GetType() == typeof( EnumMetaIdentificationAttribute ) )
					{
						// The Guid is upper-cased to match the attribute ID text; a type id with
						// no matching enum field maps to Unknown.
						if ( m_IDReportingBookReportType.ToString().ToUpper() == (((EnumMetaIdentificationAttribute)attrs[i]).ID) )
						{
							return (EReportingBookReportType)fi.GetValue(fi);
						}
					}
				} 
			}
			return EReportingBookReportType.Unknown;
		}

		set
		{
			if (Root().AllowSetterToRefreshMember)
			{
			    OnAccess();
			}
			Type tEnum = value.GetType();
			// A value with no named field, such as a cast number, leaves the type id unchanged and
			// marks nothing as changed.
			System.Reflection.FieldInfo finfo = tEnum.GetField( value.ToString(), System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static );
			if ( CanChange(true) && finfo != null )
			{
				Object [] attrs = finfo.GetCustomAttributes( false );
				for ( int i = 0; i < attrs.Length; i++ )
				{
					if ( attrs[i].GetType() == typeof( EnumMetaIdentificationAttribute ) )
					{
						m_IDReportingBookReportType = new Guid(((EnumMetaIdentificationAttribute)attrs[i]).ID);
						SetChanged();
					}
				} 
			}
		}
	}

	/// <summary>
	/// Internal use (meta members)
	/// </summary>
	public Guid ReportingBookReportTypeID
	{
		get
		{ 
			return m_IDReportingBookReportType;
		}

		internal set
		{
			m_IDReportingBookReportType = value;
		}
	}

	/// <summary>
	/// Property ReportingBookReportType (ReportingBookReportType), Member:
	/// </summary>
	public ReportingBookReportType ReportingBookReportType
	{
		get
		{				
			OnAccess();
			if (m_IDReportingBookReportType != Guid.Empty)
			{
				ITreeBase obj = Root().Cache.GetObject(m_IDReportingBookReportType);
				if (obj is ReportingBookReportType)
				{
					return (ReportingBookReportType)obj;
				}
                ReportingBookReportTypes objs = Root().Factory.CreateReportingBookReportTypes(null, IsReadOnly);
				objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDReportingBookReportType.ToString().ToUpper() + "'"); 
				return objs[m_IDReportingBookReportType];
			}
			throw new EmptyMemberPropertyException( ObjectType(), Identification(), "ReportingBookReportType" );
		}

		set
		{
			if (Root().AllowSetterToRefreshMember)
			{
			    OnAccess();
			}
			if ( CanChange(true) )
			{
				if (value != null)
				{
					if (Root() == value.Root())
					{
						m_IDReportingBookReportType = value.Identification();
					}
					else
					{
						throw new InconsistentMemberPropertyException( InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID );
					}
				}
				else
				{
					throw new DWCoreEmptyArgumentException("ReportingBookReportType");
				}
				SetChanged();
			}
		}
	}
	
	/// <summary>
	/// Member based access (for meta properties) to property XMLSelection
	/// with backing store access on lazy loading. Value may be null.
	/// </summary>
	public string XMLSelection
	{
		get
		{
			OnAccess();
			// Reading loads the lazy value on demand, unless it is already loaded or all lazy
			// properties were loaded.
			if ( m_Lazy_XMLSelection == false && !LazyLoaded() )
			{
				LoadLazyProperties(true);
			}
			return m_XMLSelection;
 		}
		set
		{
			if (Root().AllowSetterToRefreshMember)
			{
			    OnAccess();
			}

			if ( CanChange(true) )
			{		
				m_XMLSelection = value;
				// A set value counts as loaded and changed so that it is neither reloaded over nor
				// freed before it is saved.
				m_Lazy_XMLSelection = true;
				m_Changed_XMLSelection = true;
				SetChanged();
			}
		}
	}

	/// <summary>
	/// Internal use (meta members)
	/// </summary>
	public Guid XMLTypeID
	{
		get
		{ 
			return m_IDXMLSelection;
		}

		internal set
		{
			m_IDXMLSelection = value;
		}
	}

	/// <summary>
	/// Property XMLType (XMLType), Member:
	/// </summary>
	public XMLType XMLType
	{
		get
		{				
			OnAccess();
			if (m_IDXMLSelection != Guid.Empty)
			{
				ITreeBase obj = Root().Cache.GetObject(m_IDXMLSelection);
				if (obj is XMLType)
				{
					return (XMLType)obj;
				}
                XMLTypes objs = Root().Factory.CreateXMLTypes(null, IsReadOnly);
				objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDXMLSelection.ToString().ToUpper() + "'"); 
				return objs[m_IDXMLSelection];
			}
            return null;
		}

		set
		{
			if (Root().AllowSetterToRefreshMember)
			{
			    OnAccess();
			}
			if ( CanChange(true) )
			{
				if (value != null)
				{
					if (Root() == value.Root())
					{
						m_IDXMLSelection = value.Identification();
					}
					else
					{
						// A value from another root is silently turned into no link instead of
						// throwing, unlike the other reference setters.
						m_IDXMLSelection = Guid.Empty;
					}
				}
				else
				{
					m_IDXMLSelection = Guid.Empty;
				}
				SetChanged();
			}
		}
	}
	
	/// <summary>
	/// Member based access to property IsChild
	/// </summary>
	public bool IsChild
	{
		get
		{
			OnAccess();
			return m_IsChild;
 		}
		set
		{
			if (Root().AllowSetterToRefreshMember)
			{
			    OnAccess();
			}
			if ( CanChange(true) )
			{		
				m_IsChild = value;
				SetChanged();				
            }
		}
	}
	#endregion Properties
}
#endregion

}
