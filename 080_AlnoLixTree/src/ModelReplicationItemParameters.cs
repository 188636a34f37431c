using System;
using System.Collections;
using System.Collections.Specialized;
using System.Data;
using System.ComponentModel;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
  public class ModelReplicationItemParameters : DataCollectionBase 
  {
    #region Constructor
    /// <summary>
    /// Creates a new instance of <see cref="ModelReplicationItemParameters">collection of ModelReplicationItem objects</see>
    /// </summary>
    protected internal ModelReplicationItemParameters( DataObjectBase Parent, bool ReadOnly ) : base( Parent, ReadOnly ) 
    {}
    #endregion
    #region Indexer
    /// <summary>
    /// Gets the ModelReplicationItemParameter with the specified id.
    /// </summary>
    public ModelReplicationItemParameter this[ Guid key ] 
    {
      get 
      {
        CheckTimeStamp(); 
        OnAccess();
        object obj = m_diction[ key ];
        // A missing key yields null unless the root is set to throw, so callers must handle both
        // outcomes.
        if ( obj == null && this.Root().IndexerThrowsException ) 
          throw new MemberDoesNotExistOrIsNotAccessibleException( this.ObjectType(), key );
        return ( ModelReplicationItemParameter )obj;
      }
    }
    /// <summary>
    /// Gets the ModelReplicationItemParameter with the specified id.
    /// </summary>
    public ModelReplicationItemParameter this[ int Index ] 
    {
      get 
      {
        // Positions start at -1 so that the first member enumerated gets index 0.
        int nCount = -1;
        ModelReplicationItemParameter member = null;
        // With no order list, positions follow the enumeration order of the underlying dictionary.
        // That order is not insertion order and may change between loads.
        if ( m_orderlist == null ) 
        {
          // case nothing has been changed
          ModelReplicationItemParametersEnumerator modelspacesenum = GetEnumerator();
          while ( modelspacesenum.MoveNext() ) 
          {
            nCount ++;
            member = modelspacesenum.Current;
            if ( nCount == Index ) return member;
          }
        }
        else 
        {
          // case something has been changed
          if ( Index >= m_orderlist.Count ) 
          {
            foreach ( DictionaryEntry de in m_diction ) 
            {
              DataObjectBase element = ( DataObjectBase )de.Value;
              Guid key = element.Identification();
              // The membership check keeps a member from getting two positions when this step runs
              // again.
              if ( m_orderlist.ContainsValue( key ) == false ) 
              {
                m_orderlist.Add( m_orderlist.Count, element.Identification() );
              }
            }
          }
          // Negative or out-of-range indexes fall through and return null rather than throwing.
          if ( Index < m_orderlist.Count ) 
          {
            Guid key = m_orderlist[ Index ];
            // Going through the Guid indexer applies the timestamp check and access hook again,
            // and may throw if the member has since gone and the root throws on missing members.
            return this[ key ];
          }
        }
        return null;
      }
    }
    #endregion
    #region Implementation of virtual members
    #region Indexer
    /// <summary>
    /// Returns a <see cref="ModelReplicationItemParametersEnumerator">ModelReplicationItemParameters.ModelReplicationItemParametersEnumerator</see> to enumerate 
    /// all collection members.
    /// </summary>
    /// <returns><b>ModelReplicationItemParametersEnumerator</b></returns>
    public ModelReplicationItemParametersEnumerator GetEnumerator()
    {
      CheckTimeStamp(); 
      OnAccess();
      return new ModelReplicationItemParametersEnumerator (base.GetEnumerator());
    }
    #endregion
    #region Trashcan and modification methods
    /// <summary>
    /// returns the trashcan for this collection
    /// </summary>
    public ModelReplicationItemParameters RummageTrashcan()
    {
      CheckTimeStamp(); 
      OnAccess();
      // The trashcan is a separate read-only collection with no parent, flagged as trash, that
      // shares this collection's root and where clause so a refresh loads the deleted members that
      // match the same filter as the live collection.
      ModelReplicationItemParameters trashcan = new ModelReplicationItemParameters( null, true );
      trashcan.m_isTrash = true;
      trashcan.Root( this.Root() );
      trashcan.m_WhereClause = m_WhereClause;
      
      //Copy Trashcanobjects already loaded
      foreach (object obj in this.m_trashcan )
      {
        ModelReplicationItemParameter member = (ModelReplicationItemParameter)((System.Collections.DictionaryEntry)obj).Value;
        if( member != null )
          trashcan.m_diction.Add( member.Identification(), member );
      }

      // The database is read only when nothing is in memory. The loaded members are then cached in
      // m_trashcan so that later calls take the in-memory path.
      if (trashcan.Count == 0) // no objects in trashcan in memory
      {
        try
        {
          trashcan.Refresh(true);
          foreach (DataObjectBase member in trashcan)
          {
            this.m_trashcan[member.Identification()] = member;
          }            
        }
        catch (Exception ex)
        {
          AlnoLix.Tools.Log.LOG.WriteError(ex);
        }
      }
      // Callers get null rather than an empty collection when there is nothing to restore, so they
      // must check for null.
      if( trashcan.Count == 0 )
        return null;
      return trashcan;
    }
    #endregion
    #region ObjectType
    /// <summary>
    /// Returns the name of the collection.
    /// </summary>
    /// <returns><b>Name of the collection</b></returns>
    public override string ObjectType()
    {
      return "ModelReplicationItemParameter";
    }
    #endregion
    #region IdentificationColumn
    /// <summary>
    /// Returns Name of the column with the unique field.
    /// </summary>
    /// <returns></returns>
    internal override string IdentificationColumn()
    {
      return "ID";
    }
    #endregion
    #region IsSsoMember
    /// <summary>
    /// returns if SSO 
    /// </summary>
    /// <returns></returns>
    internal override bool IsSsoMember()
    {
      return false;
    }
    #endregion
    #region MultipleParent
    /// <summary>
    /// Returns if this member could have multiple parent objects of different types.
    /// This could be TRUE if implementing an N:M relationship.
    /// </summary>
    /// <returns></returns>
    internal override bool MultipleParentType()
    {
      return true;
    }
    #endregion
    #region Checkout
    /// <summary>
    /// returns if the objects in collection are checkoutable.
    /// </summary>
    /// <returns></returns>
    internal override bool CheckoutEnabled()
    {
      return true;
    }
    #endregion
    #region Property Parent
    /// <summary> 
    /// Returns parent because ot has an other type.
    /// </summary>
    internal ModelReplicationItem Parent
    {
      // The parent is cast directly to ModelReplicationItem. Because the collection allows several
      // parent types, this throws InvalidCastException for any other parent.
      get
      {
        return (ModelReplicationItem)m_Parent ;
      }
    }
    #endregion
    #region CreateMember
    /// <summary>
    /// Creates the member item that is stored in the collection.
    /// </summary>
    /// <param name="dr"></param>
    /// <returns></returns>
    protected internal override DataObjectBase CreateMember( System.Data.DataRow dr )
    {
      // The ID column text must parse as a Guid. Otherwise the Guid constructor throws and the row
      // is not turned into a member.
      Guid id = new Guid( dr[IdentificationColumn()].ToString() );
      // The factory may return an instance that already exists, so the refresh below is
      // conditional.
      ModelReplicationItemParameter member = Root().Factory.CreateModelReplicationItemParameter( id, this, IsReadOnly );
      if( member != null )
      {
        // A checked-out member keeps its local state. Refreshing it from the row would overwrite
        // edits that are not yet saved.
        if( member.IsValid == false && member.IsCheckedout == false ) //if checkedout then refreshed allready
          member.Refresh( dr );
        //get the status of the member
        try
        {
          EObjectStatus status = (EObjectStatus)Convert.ToInt32( dr["StampStatus"] );
          member.InitStatus( status ); //don't set as changed or the parent would be set as changed as well.
          member.PostInitialize();
        }
        catch
        {}
      }
      return member;
    }
    #endregion
    #region Add
    /// <summary>
    /// Adds new member to Collection but not to DataBase.
    /// </summary>
    /// <returns>new created Member</returns>
    public ModelReplicationItemParameter Add()
    {
      // Each call gets a fresh Guid, so repeated calls never collide on the key.
      return this.Add( Guid.NewGuid() );
    }
    /// <summary>
    /// Adds new member with specified id to Collection.
    /// </summary>
    /// <param name="id">Identification of new member</param>
    /// <returns></returns>
    public ModelReplicationItemParameter Add( Guid id )
    {
      OnAccess();
      ModelReplicationItemParameter member = null;
      // Read-only collections reject additions with an exception instead of returning null.
      if( IsReadOnly == false )
      {
        member = Root().Factory.CreateModelReplicationItemParameter( id, this, IsReadOnly );
        if( member != null )
        {
          // The member is marked new before the parent link and PostInitialize, so initialisation
          // sees it as unsaved. It is added only to memory, not to the database.
          member.InitStatus( EObjectStatus.New, true );
          // The new parameter takes its replication item from the collection's parent, so the
          // collection must have a parent when Add is called.
          member.IDReplicationItem = m_Parent.Identification();
          member.PostInitialize();
          AddMemberToCollection( member );
        }
      }
      else
        throw new CollectionIsReadOnlyException( this.ObjectType() );
      return member;
    }	
    #endregion
    #endregion
    #region Member-Iterator 
    /// <summary>
    /// This class represents an enumerator to iterate on <see cref="ModelReplicationItemParameters">ModelReplicationItemParameters</see>.
    /// </summary>
    public class ModelReplicationItemParametersEnumerator 
    {
      private System.Collections.IEnumerator baseEnumerator;
      /// <summary>
      /// Creates a new instance of <see cref="ModelReplicationItemParametersEnumerator">ModelReplicationItemParameters.ModelReplicationItemParametersEnumerator</see>
      /// </summary>
      /// <param name="baseEnum"></param>
      public ModelReplicationItemParametersEnumerator(System.Collections.IEnumerator baseEnum) 
      {
        baseEnumerator = baseEnum;
      }
      /// <summary>
      /// Moves to the next element in the <see cref="ModelReplicationItemParameters">ModelReplicationItemParameters</see>.
      /// </summary>
      /// <returns><strong>true,</strong> if there is a next element in the <see cref="ModelReplicationItemParameters">ModelReplicationItemParameters</see>, 
      /// otherwise returns <strong>false.</strong> </returns>
      public bool MoveNext() 
      {
        return (baseEnumerator.MoveNext());
      }
      /// <summary>
      /// Returns the current <see cref="ModelReplicationItemParameter">ModelReplicationItemParameter</see> of the <see cref="ModelReplicationItemParameters">ModelReplicationItemParameters</see>.
      /// </summary>
      public ModelReplicationItemParameter Current
      {
        get 
        {
          object obj = baseEnumerator.Current ;
          // Entries come from a dictionary, so the member is the entry's Value and not the entry
          // itself.
          return (ModelReplicationItemParameter)((DictionaryEntry)obj).Value ;
        }
      }
      /// <summary>
      /// Sets the enumerator to its starting position, which is before the first element in the collection.
      /// </summary>
      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }	
    #endregion
  }
  /// <summary>
  /// History record for a cube rule. Each value is loaded on first access through the base class.
  /// </summary>
  public class ModelCubeRuleHistory : HistoryBase
  {
    private Guid m_ID;
    private Guid m_IDModelCube;
    private Guid m_IDModelRule;
    private int m_Ordinal;
    internal ModelCubeRuleHistory( DataObjectBase Parent )
      : base( Parent )
    {
    }
    /// <summary>
    /// The four columns are read unconditionally, so a history row must contain ID, IDModelCube,
    /// IDModelRule and a numeric Ordinal.
    /// </summary>
    internal
    override void RefreshMember( System.Data.DataRow dr )
    {
      m_ID = DWConvertion.ToGuid( dr["ID"] );
      m_IDModelCube = DWConvertion.ToGuid( dr["IDModelCube"] );
      m_IDModelRule = DWConvertion.ToGuid( dr["IDModelRule"] );
      m_Ordinal = Convert.ToInt32( dr["Ordinal"] );
    }
    public Guid ID
    {
      get
      {
        // The first read of any property loads every member, so later reads return the cached
        // values.
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_ID;
      }
    }
    public Guid IDModelCube
    {
      get
      {
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_IDModelCube;
      }
    }
    public Guid IDModelRule
    {
      get
      {
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_IDModelRule;
      }
    }
    public int Ordinal
    {
      get
      {
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_Ordinal;
      }
    }
  }
  
  public class ModelAttributeTableMaps : DataCollectionBase 
  {
    #region Constructor
    /// <summary>
    /// Creates a new instance of <see cref="ModelAttributeTableMaps">collection of ModelAttributeTableMap objects</see>
    /// </summary>
    protected internal ModelAttributeTableMaps( DataObjectBase Parent, bool ReadOnly ) : base( Parent, ReadOnly ) 
    {}
    #endregion
    #region Indexer
    /// <summary>
    /// Gets the ModelAttributeTableMap with the specified id.
    /// </summary>
    public ModelAttributeTableMap this[ Guid key ] 
    {
      get 
      {
        CheckTimeStamp(); 
        OnAccess();
        object obj = m_diction[ key ];
        if ( obj == null && this.Root().IndexerThrowsException ) 
          throw new MemberDoesNotExistOrIsNotAccessibleException( this.ObjectType(), key );
        return ( ModelAttributeTableMap )obj;
      }
    }
    /// <summary>
    /// Gets the ModelAttributeTableMap with the specified id.
    /// </summary>
    public ModelAttributeTableMap this[ int Index ] 
    {
      get 
      {
        int nCount = -1;
        ModelAttributeTableMap member = null;
        // Without an order list, positions follow dictionary enumeration order and are not stable
        // across reloads.
        if ( m_orderlist == null ) 
        {
          // case nothing has been changed
          ModelAttributeTableMapsEnumerator modelspacesenum = GetEnumerator();
          while ( modelspacesenum.MoveNext() ) 
          {
            nCount ++;
            member = modelspacesenum.Current;
            if ( nCount == Index ) return member;
          }
        }
        else 
        {
          // case something has been changed
          if ( Index >= m_orderlist.Count ) 
          {
            foreach ( DictionaryEntry de in m_diction ) 
            {
              DataObjectBase element = ( DataObjectBase )de.Value;
              Guid key = element.Identification();
              if ( m_orderlist.ContainsValue( key ) == false ) 
              {
                m_orderlist.Add( m_orderlist.Count, element.Identification() );
              }
            }
          }
          if ( Index < m_orderlist.Count ) 
          {
            Guid key = m_orderlist[ Index ];
            return this[ key ];
          }
        }
        return null;
      }
    }
    #endregion
    #region Implementation of virtual members
    #region Indexer
    /// <summary>
    /// Returns a <see cref="ModelAttributeTableMapsEnumerator">ModelAttributeTableMaps.ModelAttributeTableMapsEnumerator</see> to enumerate 
    /// all collection members.
    /// </summary>
    /// <returns><b>ModelAttributeTableMapsEnumerator</b></returns>
    public ModelAttributeTableMapsEnumerator GetEnumerator()
    {
      CheckTimeStamp(); 
      OnAccess();
      return new ModelAttributeTableMapsEnumerator (base.GetEnumerator());
    }
    #endregion
    #region Trashcan and modification methods
    /// <summary>
    /// returns the trashcan for this collection
    /// </summary>
    public ModelAttributeTableMaps RummageTrashcan()
    {
      CheckTimeStamp(); 
      OnAccess();
      // This follows the same trashcan pattern as the replication parameters: a parentless,
      // read-only, trash-flagged copy that uses the same where clause.
      ModelAttributeTableMaps trashcan = new ModelAttributeTableMaps( null, true );
      trashcan.m_isTrash = true;
      trashcan.Root( this.Root() );
      trashcan.m_WhereClause = m_WhereClause;
      
      //Copy Trashcanobjects already loaded
      foreach (object obj in this.m_trashcan )
      {
        ModelAttributeTableMap member = (ModelAttributeTableMap)((System.Collections.DictionaryEntry)obj).Value;
        if( member != null )
          trashcan.m_diction.Add( member.Identification(), member );
      }

      // The database is read only when no deleted maps are already in memory. Results are cached
      // back into m_trashcan.
      if (trashcan.Count == 0) // no objects in trashcan in memory
      {
        try
        {
          trashcan.Refresh(true);
          foreach (DataObjectBase member in trashcan)
          {
            this.m_trashcan[member.Identification()] = member;
          }            
        }
        catch (Exception ex)
        {
          AlnoLix.Tools.Log.LOG.WriteError(ex);
        }
      }
      if( trashcan.Count == 0 )
        return null;
      return trashcan;
    }
    #endregion
    #region ObjectType
    /// <summary>
    /// Returns the name of the collection.
    /// </summary>
    /// <returns><b>Name of the collection</b></returns>
    public override string ObjectType()
    {
      return "ModelAttributeTableMap";
    }
    #endregion
    #region IdentificationColumn
    /// <summary>
    /// Returns Name of the column with the unique field.
    /// </summary>
    /// <returns></returns>
    internal override string IdentificationColumn()
    {
      return "ID";
    }
    #endregion
    #region IsSsoMember
    /// <summary>
    /// returns if SSO 
    /// </summary>
    /// <returns></returns>
    internal override bool IsSsoMember()
    {
      return false;
    }
    #endregion
    #region MultipleParent
    /// <summary>
    /// Returns if this member could have multiple parent objects of different types.
    /// This could be TRUE if implementing an N:M relationship.
    /// </summary>
    /// <returns></returns>
    internal override bool MultipleParentType()
    {
      return true;
    }
    #endregion
    #region Checkout
    /// <summary>
    /// returns if the objects in collection are checkoutable.
    /// </summary>
    /// <returns></returns>
    internal override bool CheckoutEnabled()
    {
      return true;
    }
    #endregion
    #region CreateMember
    /// <summary>
    /// Creates the member item that is stored in the collection.
    /// </summary>
    /// <param name="dr"></param>
    /// <returns></returns>
    protected internal override DataObjectBase CreateMember( System.Data.DataRow dr )
    {
      Guid id = new Guid( dr[IdentificationColumn()].ToString() );
      ModelAttributeTableMap member = Root().Factory.CreateModelAttributeTableMap( id, this, IsReadOnly );
      if( member != null )
      {
        // A checked-out map is not refreshed from the row, so local changes survive a reload of
        // the collection.
        if( member.IsValid == false && member.IsCheckedout == false ) //if checkedout then refreshed allready
          member.Refresh( dr );
        //get the status of the member
        try
        {
          // Status errors are swallowed, so a row without StampStatus still produces a member.
          EObjectStatus status = (EObjectStatus)Convert.ToInt32( dr["StampStatus"] );
          member.InitStatus( status ); //don't set as changed or the parent would be set as changed as well.
          member.PostInitialize();
        }
        catch
        {}
      }
      return member;
    }
    #endregion
    #region Add
    /// <summary>
    /// Adds new member to Collection but not to DataBase.
    /// </summary>
    /// <returns>new created Member</returns>
    public ModelAttributeTableMap Add()
    {
      return this.Add( Guid.NewGuid() );
    }
    /// <summary>
    /// Adds new member with specified id to Collection.
    /// </summary>
    /// <param name="id">Identification of new member</param>
    /// <returns></returns>
    public ModelAttributeTableMap Add( Guid id )
    {
      OnAccess();
      ModelAttributeTableMap member = null;
      if( IsReadOnly == false )
      {
        member = Root().Factory.CreateModelAttributeTableMap( id, this, IsReadOnly );
        if( member != null )
        {
          // The map is flagged new before PostInitialize and before it joins the collection.
          member.InitStatus( EObjectStatus.New, true );
          // The table link is set only when the collection hangs under a ModelAttributeTable.
          // Under any other parent type the new map is left without a table and must be linked by
          // the caller.
          if( this.m_Parent is ModelAttributeTable)
            member.ModelAttributeTable = (ModelAttributeTable)this.m_Parent;
          member.PostInitialize();
          AddMemberToCollection( member );
        }
      }
      else
        throw new CollectionIsReadOnlyException( this.ObjectType() );
      return member;
    }	
    #endregion
    #endregion
    #region Member-Iterator 
    /// <summary>
    /// This class represents an enumerator to iterate on <see cref="ModelAttributeTableMaps">ModelAttributeTableMaps</see>.
    /// </summary>
    public class ModelAttributeTableMapsEnumerator 
    {
      private System.Collections.IEnumerator baseEnumerator;
      /// <summary>
      /// Creates a new instance of <see cref="ModelAttributeTableMapsEnumerator">ModelAttributeTableMaps.ModelAttributeTableMapsEnumerator</see>
      /// </summary>
      /// <param name="baseEnum"></param>
      public ModelAttributeTableMapsEnumerator(System.Collections.IEnumerator baseEnum) 
      {
        baseEnumerator = baseEnum;
      }
      /// <summary>
      /// Moves to the next element in the <see cref="ModelAttributeTableMaps">ModelAttributeTableMaps</see>.
      /// </summary>
      /// <returns><strong>true,</strong> if there is a next element in the <see cref="ModelAttributeTableMaps">ModelAttributeTableMaps</see>, 
      /// otherwise returns <strong>false.</strong> </returns>
      public bool MoveNext() 
      {
        return (baseEnumerator.MoveNext());
      }
      /// <summary>
      /// Returns the current <see cref="ModelAttributeTableMap">ModelAttributeTableMap</see> of the <see cref="ModelAttributeTableMaps">ModelAttributeTableMaps</see>.
      /// </summary>
      public ModelAttributeTableMap Current
      {
        get 
        {
          object obj = baseEnumerator.Current ;
          return (ModelAttributeTableMap)((DictionaryEntry)obj).Value ;
        }
      }
      /// <summary>
      /// Sets the enumerator to its starting position, which is before the first element in the collection.
      /// </summary>
      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }	
    #endregion
  }
  
  /// <summary>
  /// Version history of a model attribute, keyed by stamp version. Members are created from rows
  /// returned by SelectHistoryIDs for the parent's type and upper-cased ID.
  /// </summary>
  public class ModelAttributeHistories : System.Collections.DictionaryBase 
  {
    private System.Collections.IDictionary m_diction;
    private Root m_Root; 
    private DataObjectBase m_Parent; 
    internal ModelAttributeHistories()
    {
      // The dictionary alias points at this instance, so adds and lookups go to the
      // DictionaryBase's own store.
      m_diction = this;
    }
    /// <summary>
    /// returns true if collection contains history for key
    /// </summary>
    public bool Contains( long key )
    {
      return m_diction.Contains( key );
    }
    /// <summary>
    /// empties the History-container
    /// </summary>
    public new void Clear()
    {
    }
    /// <summary>
    /// members of initialization
    /// </summary>
    public void Init( Root root, DataObjectBase Parent )
    {
      m_Root = root;
      // A null parent keeps the parent set earlier. Loading with no parent at all fails when the
      // parent's type is read.
      if( Parent != null )
      {
        m_Parent = Parent;
      }
      InitializeCollection();
    }
    protected virtual  bool InitializeCollection()
    {
      // Members are fetched only while the collection is empty, so calling Init again does not
      // reload or duplicate entries.
      if( Count == 0 )
      {
        GetMembers();
        return true;
      }
      return false;
    }
    private void GetMembers()
    {
      try
      {
        // The parent ID is upper-cased to match the form used in the history query.
        DataTable dt = m_Root.Data.SelectHistoryIDs( m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper() );
        ModelAttributeHistory history;
        foreach( DataRow dr in dt.Rows )
        {
          history = this.CreateMember( dr );
          // Null results from the factory are skipped, so the collection never holds a null entry.
          if( history != null ) { AddMemberToCollection( history ); }
        }
      }
      catch( Exception ex )
      {
        throw ( ex );
      }
    }
    internal void AddMemberToCollection( ModelAttributeHistory Obj )
    {
      // Keys are stamp versions. Two histories with the same version make Add throw
      // ArgumentException, which aborts the load.
      m_diction.Add( Obj.StampVersion, Obj );
    }
    public ModelAttributeHistory this[ int index ]
    {
      get
      { 
        // Position counting starts at -1 so the first entry is index 0. The order is hashtable
        // order, not version order, and an out-of-range index returns null.
        int i = -1;
        ModelAttributeHistory hist = null;
        ModelAttributeHistoriesEnumerator e = this.GetEnumerator();
        while( e.MoveNext() )
        {
          i ++;
          hist = e.Current;
          if( i == index ) return hist;
        }
        return null;
      }
    }
    #region Indexer
    /// <summary>
    /// Returns a <see cref="ModelAttributeHistoriesEnumerator">ModelAttributeHistories.ModelAttributeHistoriesEnumerator</see> to enumerate 
    /// all collection members.
    /// </summary>
    /// <returns><b>ModelAttributeHistoriesEnumerator</b></returns>
    private ModelAttributeHistoriesEnumerator GetEnumerator()
    {
      return new ModelAttributeHistoriesEnumerator (base.GetEnumerator());
    }
    #endregion
    #region Indexer Time
    /// <summary>
    /// returns History which has this TimeStamp
    /// </summary>
    public ModelAttributeHistory this[ DateTime Index ]
    {
      get
      {
        return TimeStamp( Index );
      }
    }
    /// <summary>
    /// returns the version which has this timestamp
    /// </summary>
    /// <param name="TimeStamp"></param>
    /// <returns></returns>
    ModelAttributeHistory TimeStamp( DateTime TimeStamp )
    {
      ModelAttributeHistory history = null;
      ModelAttributeHistoriesEnumerator e = this.GetEnumerator();
      while( e.MoveNext() )
      {
        history = e.Current;
        if( history != null )
        {
          // Only an exact DateTime match is found. A timestamp that differs by any tick returns
          // null.
          if( history.StampTime.Equals( TimeStamp ) )
          {
            return history;
          }
        }
      }
      return null;
    }
    /// <summary>
    /// returns the history by a specific version
    /// </summary>
    /// <param name="Version"></param>
    /// <returns></returns>
    public ModelAttributeHistory GetHistoryByVersion( int Version )
    {
      ModelAttributeHistory history = null;
      ModelAttributeHistoriesEnumerator e = this.GetEnumerator();
      while( e.MoveNext() )
      {
        history = e.Current;
        // This is a linear scan over all entries. The first history whose version matches is
        // returned, and null is returned when none matches.
        if( history.StampVersion == Version )
        {
          return history;
        }
      }
      return null;
    }
    #endregion
    #region CreateMember
    /// <summary>
    /// Creates the member item that is stored in the collection.
    /// </summary>
    /// <param name="dr"></param>
    /// <returns></returns>
    protected internal ModelAttributeHistory CreateMember( DataRow dr )
    {
      // The factory builds an empty history tied to the parent. Only the stamp is filled from the
      // row here, and the full member data is loaded later on first access.
      ModelAttributeHistory history = m_Root.Factory.CreateModelAttributeHistory( m_Root, m_Parent );
      if( history != null )
      {
        history.RefreshStamp( dr );
      }
      return history;
    }
    #endregion
    #region Member-Iterator 
    /// <summary>
    /// This class represents an enumerator to iterate on <see cref="ModelAttributeHistories">hashtable of ModelAttribute objects</see>.
    /// </summary>
    public class ModelAttributeHistoriesEnumerator 
    {
      private System.Collections.IEnumerator baseEnumerator;
      /// <summary>
      /// Creates a new instance of <see cref="ModelAttributeHistoriesEnumerator">ModelAttributeHistories.ModelAttributeHistoriesEnumerator</see>
      /// </summary>
      /// <param name="baseEnum"></param>
      public ModelAttributeHistoriesEnumerator(System.Collections.IEnumerator baseEnum) 
      {
        baseEnumerator = baseEnum;
      }
      /// <summary>
      /// Moves to the next element in the <see cref="ModelAttributeHistories">ModelAttributeHistories</see>.
      /// </summary>
      /// <returns><strong>true,</strong> if there is a next element in the <see cref="ModelAttributeHistories">ModelAttributeHistories</see>, 
      /// otherwise returns <strong>false.</strong> </returns>
      public bool MoveNext() 
      {
        return (baseEnumerator.MoveNext());
      }
      /// <summary>
      /// Returns the current <see cref="ModelAttributeHistory">ModelAttributeHistory</see> of the <see cref="ModelAttributeHistories">Hashtable for ModelAttribute</see>.
      /// </summary>
      public ModelAttributeHistory Current
      {
        get 
        {
          object obj = baseEnumerator.Current ;
          return (ModelAttributeHistory)((DictionaryEntry)obj).Value ;
        }
      }
      /// <summary>
      /// Sets the enumerator to its starting position, which is before the first element in the collection.
      /// </summary>
      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }	
    #endregion
  }
  /// <summary>
  /// Link row between an authorization object and a repository role. It stores only the two foreign
  /// keys and its own ID.
  /// </summary>
  public class AuthorizationObjectRepositoryRole : DataObjectBase 
  {
    #region internal const
    internal const string CLASSNAME = "AuthorizationObjectRepositoryRole";
    internal const string OBJECT_TYPE = CLASSNAME;
    internal const bool OBJECTGROUP_SSO = false;
    internal const string MEMBER_ID = "ID";
    internal const string MEMBER_IDREPOSITORYROLE = "IDRepositoryRole";
    internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
    #endregion
    #region MemberVariables
    private System.Guid m_ID;
    private Guid m_IDRepositoryRole;
    private Guid m_IDAuthorizationObject;
    #endregion
    #region properties Member
    public static string Property_ID
    {
      get
      {
        return MEMBER_ID;
      }
    }
    public static string Property_IDRepositoryRole
    {
      get
      {
        return MEMBER_IDREPOSITORYROLE;
      }
    }
    public static string Property_IDAuthorizationObject
    {
      get
      {
        return MEMBER_IDAUTHORIZATIONOBJECT;
      }
    }
    #endregion
    #region DataMemberCollection
    /// <summary>
    /// Creates a collection of the names of all DB-columns for this specific object type.
    /// The sequence of member-definition in this method has to correspond to the sequence of member assign-ment in method UpdateMember(...).
    /// </summary>
    /// <returns></returns>
    internal
    override StringCollection DataMembers()
    {
      // Column names are listed in the same order in which UpdateMember assigns them.
      StringCollection sc = new StringCollection();
      sc.Add( MEMBER_ID );
      sc.Add( MEMBER_IDREPOSITORYROLE );
      sc.Add( MEMBER_IDAUTHORIZATIONOBJECT );
      return sc;
    }
    #endregion
    #region constructor
    /// <summary>
    /// for use only within Factory
    /// </summary>
    /// <param name="Parent"></param>
    protected internal AuthorizationObjectRepositoryRole( DataCollectionBase Parent, bool ReadOnly ) : base( Parent, ReadOnly )
    { }
    #endregion
    #region methods
    #region ID
    /// <summary>
    /// returns the identification of the object
    /// </summary>
    /// <returns></returns>
    public override Guid Identification()
    {
      return m_ID;
    }
    /// <summary>
    /// sets the Identification only for this instance
    /// </summary>
    /// <param name="ID"></param>
    internal override void Identification( Guid ID )
    {
      this.m_ID = ID;
    }
    /// <summary>
    /// returns the unique identification-column of the objects table (ID)
    /// </summary>
    /// <returns></returns>
    internal override string IdentificationColumn()
    {
      return AuthorizationObjectRepositoryRole.MEMBER_ID;
    }
    #endregion
    #region IsSsoMember
    /// <summary>
    /// returns if the objectype is a sso member
    /// </summary>
    /// <returns></returns>
    internal override bool IsSsoMember()
    {
      return false;
    }
    #endregion
    #region MultipleParent
    /// <summary>
    /// returns if this objct has multiple parent objcts
    /// </summary>
    /// <returns></returns>
    internal override bool MultipleParentType()
    {
      return true;
    }
    #endregion
    #region IdentificationName
    /// <summary>
    /// return the identification-column of the parent-object if ParentObject is not Sso. Otherwise returns the specified identification member-value.
    /// </summary>
    /// <returns></returns>
    public override string IdentificationName()
    {
      //not a Member-Parentobject 
      return String.Empty;
    }
    #endregion
    #region ObjectType
    /// <summary>
    /// returns the type of the object which methods are called
    /// </summary>
    /// <returns></returns>
    public override string ObjectType()
    {
      return AuthorizationObjectRepositoryRole.OBJECT_TYPE;
    }
    /// <summary>
    /// returns the name of the object
    /// </summary>
    /// <returns></returns>
    public static string ObjectName()
    {
      return AuthorizationObjectRepositoryRole.CLASSNAME;
    }
    #endregion
    #region RefreshCollections
    /// <summary>
    /// updates all related collections
    /// </summary>
    protected override void RefreshCollections()
    {
    }
    #endregion
    #region MakeNameUnique
    /// <summary>
    /// tells if the name of this object has to be unique within the repository
    /// </summary>
    /// <returns></returns>
    protected override bool MakeNameUnique()
    {
      return false;
    }
    #endregion
    #region Clear
    /// <summary>
    /// initialises all members of object
    /// </summary>
    protected internal override void Clear()
    {
      base.Clear();
      // The ID is not reset here beyond whatever the base class clears. Only the two foreign keys
      // are set to empty.
      m_IDRepositoryRole = Guid.Empty;
      m_IDAuthorizationObject = Guid.Empty;
    }
    #endregion
    #region SupportLazyLoading
    /// <summary>
    /// returns if the object supports lazy loading with respect to users-setting.
    /// </summary>
    /// <returns></returns>
    internal override bool SupportLazyLoading()
    {
      // Lazy loading is switched off, so every member is read in full when the row is refreshed.
      return false;
    }
    #endregion
    #region RefreshMember
    /// <summary>
    /// reads the specific member-data from database into the object.
    /// </summary>
    /// <param name="dr"></param>
    internal override void RefreshMember( DataRow dr )
    {
      // The values pass through their string form before conversion to Guids.
      m_ID = DWConvertion.ToGuid( dr[AuthorizationObjectRepositoryRole.MEMBER_ID].ToString() );
      m_IDRepositoryRole = DWConvertion.ToGuid( dr[AuthorizationObjectRepositoryRole.MEMBER_IDREPOSITORYROLE].ToString() );
      m_IDAuthorizationObject = DWConvertion.ToGuid( dr[AuthorizationObjectRepositoryRole.MEMBER_IDAUTHORIZATIONOBJECT].ToString() );
    }
    #endregion
    #region UpdateMember
    /// <summary>
    /// updates all objects of the sub-or collections of this object one by one
    /// </summary>
    /// <param name="dt"></param>
    /// <param name="arr"></param>
    protected override void UpdateMember( DataTable dt, ref object[] arr )
    {
      // Values are placed by column index, so the array follows the table layout and not the order
      // of these statements. A missing column gives index -1 and makes the assignment throw.
      arr[dt.Columns.IndexOf( MEMBER_ID )] = m_ID;
      arr[dt.Columns.IndexOf( MEMBER_IDREPOSITORYROLE )] = m_IDRepositoryRole;
      arr[dt.Columns.IndexOf( MEMBER_IDAUTHORIZATIONOBJECT )] = m_IDAuthorizationObject;
    }
    #endregion
    #region UpdateMemberFinished
    /// <summary>
    /// after updating all properties, initaites an update of the related objects one by one. 
    /// </summary>
    protected override void UpdateMemberFinished()
    {
    }
    #endregion
    #region LoadLazy
    /// <summary>
    /// initiate the lazy-loading of specific members. Members are only refreshed if used.
    /// </summary>
    /// <param name="dr"></param>
    /// <param name="refresh"></param>
    protected override void LoadLazy( DataRow dr, bool refresh )
    {
      bool b = this.IsValid;
    }
    #endregion
    #region UnloadNotModifiedLazyObjects
    /// <summary>
    /// reset all lazy loaders if their value was not changed. 
    /// </summary>
    /// <param name="recursive"></param>
    protected override void FreeUnchangedLazyProperties( bool recursive )
    {
    }
    #endregion
    #region Member Update
    /// <summary>
    /// Updates this object and all containing colletions an their member-objects if they are not readonly or new.
    /// If collections are checked-out or this objcts is checkout, they could throw an exception of collection.update is true
    /// </summary>
    /// <param name="recursive"></param>
    /// <returns>return true if update of all changed and not-new members done.</returns>
    internal
    override bool UpdateWithChildCollections( bool recursive, bool throwException )
    {
      // Only valid objects that are checked out or new are written. Every other object counts as
      // up to date and returns true without touching the database.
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
    #endregion
    #region public Member Properties
    #region ID
    public Guid ID
    {
      get
      {
        return m_ID;
      }
    }
    #endregion
    #region ParentObject
    /// <summary>
    /// return the specific parent-object.
    /// </summary>
    public AuthorizationObjectRepositoryRoles Parent
    {
      get
      {
        OnAccess();
        return ( AuthorizationObjectRepositoryRoles )m_Parent;
      }
    }
    #endregion
    #region History
    /// <summary>
    /// returns the history-objects for this objct.
    /// </summary>
    public AuthorizationObjectRepositoryRoleHistories History
    {
      get
      {
        // A new history collection is built on every read, so callers should keep the result
        // rather than read the property repeatedly.
        return this.Root().Factory.CreateAuthorizationObjectRepositoryRoleHistories( this.Root(), this );
      }
    }
    #endregion
    #region IDRepositoryRole
    /// <summary>
    /// returns the unique identification of the foreign-key to the corresponding object
    /// </summary>
    public Guid RepositoryRoleID
    {
      internal set
      {
        m_IDRepositoryRole = value;
      }
      get
      {
        return m_IDRepositoryRole;
      }
    }
    /// <summary>
    /// returns the corresponding master-object 
    /// </summary>
    public RepositoryRole RepositoryRole
    {
      get
      {
        // An empty foreign key throws instead of returning null, so a link must have a role set
        // before the role is read.
        if( this.m_IDRepositoryRole != Guid.Empty )
        {
          // The cache is tried first. Only a cached object of the right type is accepted, and
          // anything else falls through to a database load filtered by the upper-cased ID.
          ITreeBase o = Root().Cache.GetObject( this.m_IDRepositoryRole );
          if( o != null && o is RepositoryRole )
            return ( RepositoryRole )o;
          RepositoryRoles c = Root().Factory.CreateRepositoryRoles( null, IsReadOnly );
          c.Init( DataObjectBase.WC_PREFIX + "ID='" + this.m_IDRepositoryRole.ToString().ToUpper() + "'" );
          // A role that no longer exists yields null or an exception, depending on the root's
          // indexer setting.
          return c[this.m_IDRepositoryRole];
        }
        else throw new EmptyMemberPropertyException( this.ObjectType(), this.Identification(), "RepositoryRole" );
      }
      set
      {
        if( this.Root().AllowSetterToRefreshMember )
        {
          this.OnAccess();
        }
        // If the object cannot be changed, the assignment is ignored without an error.
        if( CanChange( true ) )
        {
          if( value != null )
          {
            // Both objects must belong to the same root. A role from another root throws and
            // leaves the key unchanged.
            if( this.Root() == value.Root() )
            {
              m_IDRepositoryRole = value.Identification();
            }
            else
            {
              throw new InconsistentMemberPropertyException( InconsistentMemberPropertyException.Property.Root, this.ObjectType(), Root().CosID, value.Root().CosID );
            }
          }
          else throw new DWCoreEmptyArgumentException( "RepositoryRole" );
          // The object is marked changed only after the key has been set successfully.
          SetChanged();
        }
      }
    }
    #endregion
    #region IDAuthorizationObject
    /// <summary>
    /// returns the unique identification of the foreign-key to the corresponding object
    /// </summary>
    public Guid AuthorizationObjectID
    {
      internal set
      {
        m_IDAuthorizationObject = value;
      }
      get
      {
        return m_IDAuthorizationObject;
      }
    }
    /// <summary>
    /// returns the corresponding master-object 
    /// </summary>
    public AuthorizationObject AuthorizationObject
    {
      get
      {
        // As with the role, an empty key throws, and lookup goes from the cache to a load by ID.
        if( this.m_IDAuthorizationObject != Guid.Empty )
        {
          ITreeBase o = Root().Cache.GetObject( this.m_IDAuthorizationObject );
          if( o != null && o is AuthorizationObject )
            return ( AuthorizationObject )o;
          AuthorizationObjects c = Root().Factory.CreateAuthorizationObjects( null, IsReadOnly );
          c.Init( DataObjectBase.WC_PREFIX + "ID='" + this.m_IDAuthorizationObject.ToString().ToUpper() + "'" );
          return c[this.m_IDAuthorizationObject];
        }
        else throw new EmptyMemberPropertyException( this.ObjectType(), this.Identification(), "AuthorizationObject" );
      }
      set
      {
        if( this.Root().AllowSetterToRefreshMember )
        {
          this.OnAccess();
        }
        if( CanChange( true ) )
        {
          if( value != null )
          {
            // An authorization object from a different root is rejected and the stored key is left
            // as it was.
            if( this.Root() == value.Root() )
            {
              m_IDAuthorizationObject = value.Identification();
            }
            else
            {
              throw new InconsistentMemberPropertyException( InconsistentMemberPropertyException.Property.Root, this.ObjectType(), Root().CosID, value.Root().CosID );
            }
          }
          else throw new DWCoreEmptyArgumentException( "AuthorizationObject" );
          SetChanged();
        }
      }
    }
    #endregion
    #endregion 
  }
  /// <summary>
  /// History record for an authorization object. Each value is loaded on first access through the
  /// base class.
  /// </summary>
  public class AuthorizationObjectHistory : HistoryBase
  {
    private Guid m_ID;
    private Guid m_IDAuthorizationObjectType;
    private string m_Name;
    private string m_Description;
    private string m_Identity;
    private bool m_Active;
    private bool m_AddedByLogon;
    internal AuthorizationObjectHistory( DataObjectBase Parent )
      : base( Parent )
    {
    }
    internal
    override void RefreshMember( System.Data.DataRow dr )
    {
      m_ID = DWConvertion.ToGuid( dr["ID"] );
      m_IDAuthorizationObjectType = DWConvertion.ToGuid( dr["IDAuthorizationObjectType"] );
      // Name and Identity are cast directly, so history rows are expected to hold non-null values
      // for them.
      m_Name = (string)dr["Name"];
      // A database null in Description becomes a null string instead of failing the cast.
      if( (dr["Description"] is System.DBNull) == false )  m_Description = (string)dr["Description"];
      else m_Description = null;
      m_Identity = (string)dr["Identity"];
      m_Active = DWConvertion.ToBoolean( dr["Active"] );
      m_AddedByLogon = DWConvertion.ToBoolean( dr["AddedByLogon"] );
    }
    public Guid ID
    {
      get
      {
        // The first property read loads every member at once, and later reads use the cached
        // fields.
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_ID;
      }
    }
    public Guid IDAuthorizationObjectType
    {
      get
      {
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_IDAuthorizationObjectType;
      }
    }
    public string Name
    {
      get
      {
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_Name;
      }
    }
    public string Description
    {
      get
      {
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_Description;
      }
    }
    public string Identity
    {
      get
      {
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_Identity;
      }
    }
    public bool Active
    {
      get
      {
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_Active;
      }
    }
    public bool AddedByLogon
    {
      get
      {
        if( Loaded == false )
        {
          GetMembers();
        }
        return m_AddedByLogon;
      }
    }
  }
  
  /// <summary>
  /// Version history of a planning role setting. It works the same way as the attribute histories:
  /// entries are keyed by stamp version and loaded only while the collection is empty.
  /// </summary>
  public class ApplicationPlanningRoleSettingHistories : System.Collections.DictionaryBase 
  {
    private System.Collections.IDictionary m_diction;
    private Root m_Root; 
    private DataObjectBase m_Parent; 
    internal ApplicationPlanningRoleSettingHistories()
    {
      // Dictionary calls go to this instance's own storage.
      m_diction = this;
    }
    /// <summary>
    /// returns true if collection contains history for key
    /// </summary>
    public bool Contains( long key )
    {
      return m_diction.Contains( key );
    }
    /// <summary>
    /// empties the History-container
    /// </summary>
    public new void Clear()
    {
    }
    /// <summary>
    /// members of initialization
    /// </summary>
    public void Init( Root root, DataObjectBase Parent )
    {
      m_Root = root;
      // Passing a null parent keeps any parent set by an earlier Init.
      if( Parent != null )
      {
        m_Parent = Parent;
      }
      InitializeCollection();
    }
    protected virtual  bool InitializeCollection()
    {
      // A collection that already has entries is not reloaded.
      if( Count == 0 )
      {
        GetMembers();
        return true;
      }
      return false;
    }
    private void GetMembers()
    {
      try
      {
        DataTable dt = m_Root.Data.SelectHistoryIDs( m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper() );
        ApplicationPlanningRoleSettingHistory history;
        foreach( DataRow dr in dt.Rows )
        {
          history = this.CreateMember( dr );
          if( history != null ) { AddMemberToCollection( history ); }
        }
      }
      catch( Exception ex )
      {
        throw ( ex );
      }
    }
    internal void AddMemberToCollection( ApplicationPlanningRoleSettingHistory Obj )
    {
      // A duplicate stamp version makes the load fail with ArgumentException.
      m_diction.Add( Obj.StampVersion, Obj );
    }
    public ApplicationPlanningRoleSettingHistory this[ int index ]
    {
      get
      { 
        // The index counts in hashtable enumeration order from 0. An out-of-range index returns
        // null.
        int i = -1;
        ApplicationPlanningRoleSettingHistory hist = null;
        ApplicationPlanningRoleSettingHistoriesEnumerator e = this.GetEnumerator();
        while( e.MoveNext() )
        {
          i ++;
          hist = e.Current;
          if( i == index ) return hist;
        }
        return null;
      }
    }
    #region Indexer
    /// <summary>
    /// Returns a <see cref="ApplicationPlanningRoleSettingHistoriesEnumerator">ApplicationPlanningRoleSettingHistories.ApplicationPlanningRoleSettingHistoriesEnumerator</see> to enumerate 
    /// all collection members.
    /// </summary>
    /// <returns><b>ApplicationPlanningRoleSettingHistoriesEnumerator</b></returns>
    private ApplicationPlanningRoleSettingHistoriesEnumerator GetEnumerator()
    {
      return new ApplicationPlanningRoleSettingHistoriesEnumerator (base.GetEnumerator());
    }
    #endregion
    #region Indexer Time
    /// <summary>
    /// returns History which has this TimeStamp
    /// </summary>
    public ApplicationPlanningRoleSettingHistory this[ DateTime Index ]
    {
      get
      {
        return TimeStamp( Index );
      }
    }
    /// <summary>
    /// returns the version which has this timestamp
    /// </summary>
    /// <param name="TimeStamp"></param>
    /// <returns></returns>
    ApplicationPlanningRoleSettingHistory TimeStamp( DateTime TimeStamp )
    {
      ApplicationPlanningRoleSettingHistory history = null;
      ApplicationPlanningRoleSettingHistoriesEnumerator e = this.GetEnumerator();
      while( e.MoveNext() )
      {
        history = e.Current;
        if( history != null )
        {
          // Timestamps must match exactly for a history to be found.
          if( history.StampTime.Equals( TimeStamp ) )
          {
            return history;
          }
        }
      }
      return null;
    }
    /// <summary>
    /// returns the history by a specific version
    /// </summary>
    /// <param name="Version"></param>
    /// <returns></returns>
    public ApplicationPlanningRoleSettingHistory GetHistoryByVersion( int Version )
    {
      ApplicationPlanningRoleSettingHistory history = null;
      ApplicationPlanningRoleSettingHistoriesEnumerator e = this.GetEnumerator();
      while( e.MoveNext() )
      {
        history = e.Current;
        // Returns the first history with that version, or null if none matches.
        if( history.StampVersion == Version )
        {
          return history;
        }
      }
      return null;
    }
    #endregion
    #region CreateMember
    /// <summary>
    /// Creates the member item that is stored in the collection.
    /// </summary>
    /// <param name="dr"></param>
    /// <returns></returns>
    protected internal ApplicationPlanningRoleSettingHistory CreateMember( DataRow dr )
    {
      // Only the stamp is read from the row. The rest of the history loads on first property
      // access.
      ApplicationPlanningRoleSettingHistory history = m_Root.Factory.CreateApplicationPlanningRoleSettingHistory( m_Root, m_Parent );
      if( history != null )
      {
        history.RefreshStamp( dr );
      }
      return history;
    }
    #endregion
    #region Member-Iterator 
    /// <summary>
    /// This class represents an enumerator to iterate on <see cref="ApplicationPlanningRoleSettingHistories">hashtable of ApplicationPlanningRoleSetting objects</see>.
    /// </summary>
    public class ApplicationPlanningRoleSettingHistoriesEnumerator 
    {
      private System.Collections.IEnumerator baseEnumerator;
      /// <summary>
      /// Creates a new instance of <see cref="ApplicationPlanningRoleSettingHistoriesEnumerator">ApplicationPlanningRoleSettingHistories.ApplicationPlanningRoleSettingHistoriesEnumerator</see>
      /// </summary>
      /// <param name="baseEnum"></param>
      public ApplicationPlanningRoleSettingHistoriesEnumerator(System.Collections.IEnumerator baseEnum) 
      {
        baseEnumerator = baseEnum;
      }
      /// <summary>
      /// Moves to the next element in the <see cref="ApplicationPlanningRoleSettingHistories">ApplicationPlanningRoleSettingHistories</see>.
      /// </summary>
      /// <returns><strong>true,</strong> if there is a next element in the <see cref="ApplicationPlanningRoleSettingHistories">ApplicationPlanningRoleSettingHistories</see>, 
      /// otherwise returns <strong>false.</strong> </returns>
      public bool MoveNext() 
      {
        return (baseEnumerator.MoveNext());
      }
      /// <summary>
      /// Returns the current <see cref="ApplicationPlanningRoleSettingHistory">ApplicationPlanningRoleSettingHistory</see> of the <see cref="ApplicationPlanningRoleSettingHistories">Hashtable for ApplicationPlanningRoleSetting</see>.
      /// </summary>
      public ApplicationPlanningRoleSettingHistory Current
      {
        get 
        {
          object obj = baseEnumerator.Current ;
          return (ApplicationPlanningRoleSettingHistory)((DictionaryEntry)obj).Value ;
        }
      }
      /// <summary>
      /// Sets the enumerator to its starting position, which is before the first element in the collection.
      /// </summary>
      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }	
    #endregion
  }
}
