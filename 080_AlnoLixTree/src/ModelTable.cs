/*
 * Represents one model table record: its ID, its model and database-provider links, name,
 * description and classification, plus lazily created collections of fields and import/exports.
 * RefreshMember copies a DataRow into the fields, and UpdateMember writes them back into a row
 * array by column name. DataMembers lists the same six columns. Getters mostly call OnAccess
 * first, and setters store a value only when CanChange allows and then mark the object changed.
 * Linked Model and ProjectDataSource objects are resolved from the root cache, falling back to a
 * one-row query by ID. UpdateWithChildCollections saves the table and then, when recursive, its
 * child collections.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.Common;

namespace AlnoLix.Tree
{
public class ModelTable : DataObjectBase
{
	//---------------------------------------------------------------------------
	//
	// 	Constants
	//
	//---------------------------------------------------------------------------
	
	internal const	string				CLASSNAME				= "ModelTable";
	/// <summary>
	/// ObjectType and ObjectName both return this value.
	/// </summary>
	internal const	string				OBJECT_TYPE				= "ModelTable";
	internal const	bool				OBJECTGROUP_SSO			= false;

						//members PRIMARY_KEYS
	internal const	string				MEMBER_ID				= "ID";
	/// <summary>
	/// These column names are shared by DataMembers, RefreshMember and UpdateMember, and so must
	/// match the database columns.
	/// </summary>
	internal const	string				MEMBER_IDMODEL			= "IDModel";
	internal const	string				MEMBER_IDDATABASEPROVIDER = "IDDatabaseProvider";
	internal const	string				MEMBER_NAME				= "Name";
	internal const	string				MEMBER_DESCRIPTION		= "Description";
	internal const	string				MEMBER_CLASSIFICATION	= "Classification";
	//---------------------------------------------------------------------------
	//
	// 	Members
	//
	//---------------------------------------------------------------------------
	
	private			System.Guid			m_ID					= System.Guid.Empty;
	private			System.Guid			m_IDModel				= System.Guid.Empty;
	private			System.Guid			m_IDDatabaseProvider	= System.Guid.Empty;
	/// <summary>
	/// Name starts as an empty string, while Description and Classification start as null. Clear
	/// restores the same defaults.
	/// </summary>
	private			string				m_Name					= string.Empty;
	// local variable for virtual property Name
	private			string				m_Description			= null;
	private			string				m_Classification		= null;
	/// <summary>
	/// The child collections stay null until their properties are first read.
	/// </summary>
	private			ModelFields			m_ModelFields			= null;
	private			ModelImportExports	m_ModelImportExports	= null;

//---------------------------------------------------------------------------
//
// 	Properties
//
//---------------------------------------------------------------------------

					//members PRIMARY_KEYS
	public static string Property_ID
	{					
		get {
				return			MEMBER_ID;
			}
	}
	public static string Property_IDModel
	{					
		get {
				return			MEMBER_IDMODEL;
			}
	}
	public static string Property_IDDatabaseProvider
	{					
		get {
				return			MEMBER_IDDATABASEPROVIDER;
			}
	}
	public static string Property_Name
	{					
		get {
				return			MEMBER_NAME;
			}
	}
	public static string Property_Description
	{					
		get {
				return			MEMBER_DESCRIPTION;
			}
	}
	public static string Property_Classification
	{					
		get {
				return			MEMBER_CLASSIFICATION;
			}
	}

//---------------------------------------------------------------------------
//
// 	Member management
//
//---------------------------------------------------------------------------

	internal override StringCollection		DataMembers( )
	{
		// A new collection is built on each call, so callers may change it freely.
		return new StringCollection( )
		{
			MEMBER_ID,
			MEMBER_IDMODEL,
			MEMBER_IDDATABASEPROVIDER,
			MEMBER_NAME, 
			MEMBER_DESCRIPTION,
			MEMBER_CLASSIFICATION
			
		};
	} 


	//---------------------------------------------------------------------------
	//
	// 	Construction / Destruction
	//
	//---------------------------------------------------------------------------

	protected internal				ModelTable( DataCollectionBase Parent, bool ReadOnly ) 
		: base( Parent, ReadOnly )
	{
	} 


	//---------------------------------------------------------------------------
	//
	// 	Identification management
	//
	//---------------------------------------------------------------------------

	public override System.Guid	Identification( ) 
	{ 
		return m_ID;
	} 

	internal override void		Identification( System.Guid ID ) 
	{ 
		m_ID = ID; 
	}

	internal override string 	IdentificationColumn( ) 
	{
		return MEMBER_ID;
	}

	internal override bool		IsSsoMember( ) 
	{
		return			OBJECTGROUP_SSO;
	} 
	
	internal override bool		MultipleParentType( ) 
	{
		return true;
	} 

	public override string		IdentificationName ( ) 
	{
		OnAccess();
		// The display name is the table Name, read after OnAccess.
		return m_Name;
	}


	//---------------------------------------------------------------------------
	//
	//	Name management
	//
	//---------------------------------------------------------------------------

	public override string		ObjectType( ) 
	{ 
		return			OBJECT_TYPE;
	} 

	public static string		ObjectName( ) 
	{ 
		return			OBJECT_TYPE;
	} 

	//---------------------------------------------------------------------------
	//
	//	Collection handling
	//
	//---------------------------------------------------------------------------

	protected override	void	RefreshCollections( )
	{

		// Without an ID there is nothing to reload. Only collections that already exist are forced
		// to refresh, and unopened ones stay lazy.
		if ( ID == Guid.Empty )
			return;

		if ( m_ModelFields != null )
			m_ModelFields.ForceRefresh();
		if ( m_ModelImportExports != null )
			m_ModelImportExports.ForceRefresh();
	}

	protected override bool 	MakeNameUnique( )
	{
		return			false;
	}

	//---------------------------------------------------------------------------
	//
	// 	Construction / Destruction
	//
	//---------------------------------------------------------------------------

	protected internal override void	Clear( )
	{
		// m_ID is not reset here, and the child collections are dropped so they are rebuilt on
		// next access.
		base.Clear( );
		m_IDModel				= System.Guid.Empty;
		m_IDDatabaseProvider	= System.Guid.Empty;
		m_Name					= string.Empty;
		m_Description			= null; 
		m_Classification		= null; 
		m_ModelFields			= null;
		m_ModelImportExports 	= null;
	} 



	internal override bool	SupportLazyLoading( )
	{
		return			false;
	} 

	//---------------------------------------------------------------------------
	//
	//	Low level database access: loading
	//
	//---------------------------------------------------------------------------

	internal override void		RefreshMember( DataRow dr ) 
	{

		// Name is cast without a DBNull check, so the row must carry a non-null name. Description
		// and Classification map DBNull to null.
		m_ID					= DWConvertion.ToGuid( dr[MEMBER_ID].ToString( ) );
		m_IDModel				= DWConvertion.ToGuid( dr[MEMBER_IDMODEL].ToString( ) );
		m_IDDatabaseProvider 	= DWConvertion.ToGuid( dr[MEMBER_IDDATABASEPROVIDER].ToString( ) );
		m_Name 					= (string) dr[MEMBER_NAME];
		if ( dr[MEMBER_DESCRIPTION]	is System.DBNull )
				m_Description		= null;
		else 
				m_Description 		= (string) dr[MEMBER_DESCRIPTION];
		if ( dr[MEMBER_CLASSIFICATION]	is System.DBNull )
				m_Classification		= null;
		else 
				m_Classification 		= (string) dr[MEMBER_CLASSIFICATION];
	} 

	//---------------------------------------------------------------------------
	//
	//	Low level database access: update & insert
	//
	//---------------------------------------------------------------------------

	protected override void		UpdateMember( DataTable dt, ref object[] arr )
	{
		// Positions come from the DataTable's own column order, not from DataMembers. A missing
		// column gives IndexOf -1, and indexing with it throws.
		arr[dt.Columns.IndexOf( MEMBER_ID				)] = m_ID;
		arr[dt.Columns.IndexOf( MEMBER_IDMODEL			)] = m_IDModel;
		arr[dt.Columns.IndexOf( MEMBER_IDDATABASEPROVIDER	)] = m_IDDatabaseProvider;
		arr[dt.Columns.IndexOf( MEMBER_NAME 			)] = m_Name;
		arr[dt.Columns.IndexOf( MEMBER_DESCRIPTION	 	)] = m_Description;
		arr[dt.Columns.IndexOf( MEMBER_CLASSIFICATION	)] = m_Classification;
	}

	protected override void		UpdateMemberFinished( )
	{
	}

	protected override void 	LoadLazy( DataRow dr, bool refresh ) 
	{
		if( IsValid ) {		//execute if object is valid

		}
	} 

	protected	override void	FreeUnchangedLazyProperties( bool recursive )
	{

		// The table has no lazy properties of its own, so only a recursive call reaches the child
		// collections.
		if (recursive) {
			if (m_ModelFields != null)	m_ModelFields.UnloadLazyProperties( recursive );
			if (m_ModelImportExports != null)	m_ModelImportExports.UnloadLazyProperties( recursive );
		}
	}

	internal override bool	UpdateWithChildCollections ( bool recursive, bool throwException ) 
	{
		// An invalid object returns true without saving anything.
		if( IsValid ) 
		{
			// The table itself is saved only when checked out or new, and a failed save stops
			// before any child is saved. Fields are saved before import/exports, and the first
			// child failure returns false.
			if (IsCheckedout || IsNew)
				if (!Update( throwException))
					return false;
			if ( recursive && m_ModelFields != null )
				if (!m_ModelFields.UpdateChilds( recursive, throwException ))
					return false;
			if ( recursive && m_ModelImportExports != null )
				if (!m_ModelImportExports.UpdateChilds( recursive, throwException ))
					return false;
		}
		return true; 
	} 

	//---------------------------------------------------------------------------
	//
	// 	Public properties
	//
	//---------------------------------------------------------------------------

					//members PRIMARY_KEYS
	public System.Guid ID 
	{
		get{
			// no OnAccessMemberCheck here otherwise will endless loop
			// because it is called within OnAccessMemberCheck method
			return			m_ID;
		}
	}
	
	public new ModelTables 		Parent 		
	{
		get {
			OnAccess();
			return (ModelTables)m_Parent;
		}
	}

	public ModelTableHistories History 		
	{
		get {
			// Each read asks the factory for a new history collection for this table.
			return Root().Factory.CreateModelTableHistories ( Root(), this );
		}
	}
	

					//members FOREIGN_KEYS
	public System.Guid IDModel
	{
		get {
				OnAccess();
				return	m_IDModel;
			}
		set {
				// When the root allows it, the setter first loads the object, so the change
				// applies to current data. The value is stored and the object marked changed only
				// when CanChange(true) agrees.
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange( true )) {
					m_IDModel = value;
					SetChanged();
				}
			}
	}
	public Model Model 		
	{
		get {
			// An empty IDModel gives null. Otherwise the cache is tried first, then a Models query
			// on the upper-cased ID, whose indexer returns null or throws when nothing matches.
			// Unlike most getters, this one does not call OnAccess.
			if (m_IDModel != System.Guid.Empty) {
			
					ITreeBase obj;
					obj = Root().Cache.GetObject ( m_IDModel );
					if (obj is Model)
						return (Model) obj;
					else {
						Models objs = Root().Factory.CreateModels( null, IsReadOnly ) ;
						objs.Init ( WC_PREFIX +Model.Property_ID+"='"+m_IDModel.ToString().ToUpper()+"'");
						return objs[m_IDModel];
					}
			} else
				return null;
		}
	}

					//members FOREIGN_KEYS
	public System.Guid DatabaseProviderID
	{
		get {
				// Both accessors skip OnAccess, CanChange and SetChanged, so setting this ID does
				// not mark the table changed.
				return m_IDDatabaseProvider;
			}
		internal set {
				m_IDDatabaseProvider = value;
			}
	}
	public ProjectDataSource DatabaseProvider
	{
		get {
				OnAccess();
				if( m_IDDatabaseProvider != System.Guid.Empty ) 
				{
					ITreeBase obj;
	 				obj = Root().Cache.GetObject ( m_IDDatabaseProvider );
					if (obj is ProjectDataSource)
						return (ProjectDataSource) obj;
					else {
						ProjectDataSources objs = Root().Factory.CreateProjectDataSources( null, IsReadOnly );
						objs.Init ( WC_PREFIX +ProjectDataSource.Property_ID+"='"+m_IDDatabaseProvider.ToString().ToUpper()+"'");
						return objs[m_IDDatabaseProvider];
					}
				}
				// Unlike Model, an empty provider ID throws EmptyMemberPropertyException instead
				// of returning null.
				throw new EmptyMemberPropertyException ( ObjectType(), Identification(),"DatabaseProvider" );
			}
		set {
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange( true )) {

						// The provider must belong to the same root, or an
						// InconsistentMemberPropertyException names both CosIDs. Null throws
						// DWCoreEmptyArgumentException. SetChanged runs only after a successful
						// assignment.
						if ( value != null )
							if ( this.Root() == value.Root() )
								m_IDDatabaseProvider = value.Identification();
							else
								throw new InconsistentMemberPropertyException ( 
									   InconsistentMemberPropertyException.Property.Root, //exception subobject
									   ObjectType(), //classname of the source object 
									   this.Root().CosID, //databasename of the source object
									   value.Root().CosID); //databasename of the target object

						else
							// property must not be EMPTY
							throw new DWCoreEmptyArgumentException ( "DatabaseProvider" );
					SetChanged();
				}
			} 
	}

					//members NORMAL
	public string Name
	{
		get {
				OnAccess();
				return m_Name;
			}
		set {
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
			// check if value has been changed
				if (CanChange( true )) {
					// Any value is accepted here, including null, and MakeNameUnique returns
					// false, so duplicate names are not adjusted.
					m_Name = value;
					SetChanged();
				} 
		} 
	}	

	public string Description
	{
		get {
				OnAccess();
				return m_Description;
			}
		set {
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
			// check if value has been changed
				if (CanChange( true )) {

						m_Description = value; 
					SetChanged();
				} 
		} 
	}	

	public string Classification
	{
		get {
				OnAccess();
				return m_Classification;
			}
		set {
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
			// check if value has been changed
				if (CanChange( true )) {

						m_Classification = value; 
					SetChanged();
				} 
		} 
	}	


	//---------------------------------------------------------------------------
	//
	// 	Dependend objects
	//
	//---------------------------------------------------------------------------

					//childcollections

	public ModelFields ModelFields 
	{
		get {
			// check if inner objects collection has been instantiated
			// as inner objects are lazy loaded
			if ( ( m_ModelFields == null )&&( Identification() != System.Guid.Empty ) )
			{
				m_ModelFields = Root().Factory.CreateModelFields ( this, IsReadOnly );
				m_ModelFields.Init ( WC_PREFIX +ModelField.Property_IDTable+"='"+Identification().ToString().ToUpper()+"'", ! IsNew);
			}
			return m_ModelFields;
		}
	}
	public ModelImportExports ModelImportExports 
	{
		get {
			// check if inner objects collection has been instantiated
			// as inner objects are lazy loaded
			if ( ( m_ModelImportExports == null )&&( Identification() != System.Guid.Empty ) )
			{
				m_ModelImportExports = Root().Factory.CreateModelImportExports ( this, IsReadOnly );
				// Same lazy pattern, filtered on the IDModelTable column of the import/exports and
				// passed false for a new table.
				m_ModelImportExports.Init ( WC_PREFIX +ModelImportExport.Property_IDModelTable+"='"+Identification().ToString().ToUpper()+"'", ! IsNew);
			}
			return m_ModelImportExports;
		}
	}

}
}
