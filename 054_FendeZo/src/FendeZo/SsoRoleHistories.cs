/*
 * Provides COM-visible containers and one data object for SSO data: a list of stored role
 * versions, typed collections of property data types and permissions, and a single user-dependent
 * property value. SsoRoleHistories fills itself once from the history ID rows of its parent object
 * and keys each SsoRoleHistory by its stamp version. The two DataCollectionBase subclasses share
 * one pattern: lookups run CheckTimeStamp and OnAccess, walk m_Collection through a typed
 * enumerator, and most wrap failures in COMTreeException. SsoManualUserPropertyValue reads its ID
 * columns on refresh, loads its string, XML and binary values lazily, and writes all six columns
 * back in UpdateMember.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;

namespace FendeZo
{
  #region ''''''''''''''''''''''''' SsoRoleHistory Collections '''''''''''''''''''''''''
  /// <summary>
  /// The history collection object for data type SsoRole
  /// </summary>
  [ClassInterface(ClassInterfaceType.AutoDual)]
  [Guid("5c67fa70-129f-4988-8aee-e2f5bb4eeb74")]
  [ComVisible(true)]
  [Description("The history collection object for data type SsoRole")]
  public class SsoRoleHistories : DictionaryBase
  {
    #region IDictionnary
    /// <summary>
    /// Adapts the DictionaryBase enumerator, which yields DictionaryEntry pairs, so that Current
    /// returns the stored SsoRoleHistory. The order follows the underlying hashtable, not insertion
    /// or version order.
    /// </summary>
    public class SsoRoleHistoriesEnumerator
    {
      private IEnumerator baseEnumerator;

      public SsoRoleHistoriesEnumerator(IEnumerator baseEnum)
      {
        baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      public SsoRoleHistory Current
      {
        get
        {
          // Only the Value half of the pair is returned; the key is the StampVersion the history
          // was added under.
          object obj = ((DictionaryEntry)baseEnumerator.Current).Value;
          return (SsoRoleHistory)obj;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }
    #endregion

    #region Members and access methods
    /// <summary>
    /// Refers to this same object through its IDictionary interface, so Contains and Add reach
    /// DictionaryBase's explicit implementations, which the public Contains and Clear here hide.
    /// </summary>
    private IDictionary m_diction;
    /// <summary>
    /// Supplies the data layer used by GetMembers and is handed to every history this collection
    /// creates.
    /// </summary>
    private Root m_Root;
    /// <summary>
    /// The object whose history is listed; Init sets it, and GetMembers needs it because its type
    /// and identification select the rows.
    /// </summary>
    private DataObjectBase m_Parent;
    #endregion


    #region Basic methods
    /// <summary>
    /// Builds an empty collection; nothing is loaded until Init supplies a parent.
    /// </summary>
    internal SsoRoleHistories(Root root)
		{
      m_diction = this as IDictionary;
      m_Root = root;
    }

    /// <summary>
    /// Checks the StampVersion keys used by AddMemberToCollection through the underlying hashtable,
    /// without scanning the entries.
    /// </summary>
    [Description("Tests if the member with the long/Key key is contained in this collection.")]
    [DispId(50000)]
    public new bool Contains(Int64 key)
    {
      return m_diction.Contains(key);
    }

    /// <summary>
    /// Hides DictionaryBase.Clear with an empty body, so loaded histories stay in place and
    /// InitializeCollection, which loads only into an empty collection, will not load again after a
    /// call.
    /// </summary>
    [Description("This method is empty and does nothing. It prevents from being executed.")]
    [DispId(50001)]
    public new void Clear()
    { }

    /// <summary>
    /// A null argument keeps the earlier parent, so the first call must pass one, or GetMembers has
    /// no parent to read. Any failure, including one from the load, is rethrown wrapped in
    /// COMTreeException.
    /// </summary>
    [Description("Init the collection with the object related to the parent only")]
    [DispId(50002)]
    public void Init(DataObjectBase Parent)
    {
      try
      {
        if (Parent != null)
        {
          m_Parent = Parent;
        }

        InitializeCollection();
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }

    protected virtual bool InitializeCollection()
    {
      // Loading happens only into an empty collection: a second Init, even with another parent,
      // returns false and keeps the histories already loaded.
      if (Count == 0)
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
        // Asks the data layer for the history rows of the parent, passing its object type and its
        // identification as an upper-case string.
        DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

        // Each row becomes one history; a null result from CreateMember is skipped.
        foreach (DataRow dr in dt.Rows)
        {
          SsoRoleHistory Obj = CreateMember(dr);

          if (Obj != null)
          {
            AddMemberToCollection(Obj);
          }
        }
      }
      catch (Exception Ex)
      {
        throw Ex;
      }
    }

    internal void AddMemberToCollection(SsoRoleHistory Obj)
    {
      // Keyed by StampVersion. DictionaryBase adds through its hashtable, which throws
      // ArgumentException for a key already present, so two rows with the same version stop the
      // load part way and Init reports the failure.
      m_diction.Add(Obj.StampVersion, Obj);
    }
    #endregion


    #region Member access methods
    /// <summary>
    /// Returns a SsoRoleHistory by index.
    /// Returns null if no SsoRoleHistory with the given index was found.
    /// </summary>
    [Description("Returns a SsoRoleHistory by index. Returns null if no SsoRoleHistory with the given index was found.")]
    [DispId(50010)]
    public SsoRoleHistory Item(int index)
    {
      // Counting starts at -1 so the first element gets index 0: with three entries, index 2
      // returns the third one enumerated, while index 3 or any negative index returns null.
      // Position follows hashtable order, not version order.
      int count = -1;
      SsoRoleHistory element = null;

      SsoRoleHistoriesEnumerator Coll = GetEnumerator();
      while (Coll.MoveNext())
      {
        count++;
        element = Coll.Current;

        if (count == index)
        {
          return element;
        }
      }

      return null;
    }

    /// <summary>
    /// Return a typed enumerator object.
    /// </summary>
    private SsoRoleHistoriesEnumerator GetEnumerator()
    {
      // A fresh wrapper around the inner hashtable's enumerator is made for each lookup.
      return new SsoRoleHistoriesEnumerator(base.GetEnumerator());
    }

    /// <summary>
    /// Returns a SsoRoleHistory by time stamp.
    /// Returns null if no SsoRoleHistory with the correct timestamp was found.
    /// </summary>
    [Description("Returns a SsoRoleHistory by time stamp.Returns null if no SsoRoleHistory with the correct timestamp was found.")]
    [DispId(50011)]
    public SsoRoleHistory ItemByTime(DateTime Index)
    {
      return TimeStamp(Index);
    }

    /// <summary>
    /// Linear scan comparing StampTime with DateTime.Equals, which compares ticks, so the query
    /// must match to the tick; a time one millisecond off finds nothing. The first match in
    /// enumeration order is returned.
    /// </summary>
    private SsoRoleHistory TimeStamp(DateTime TimeStamp)
    {
      SsoRoleHistory tempObj = null;

      SsoRoleHistoriesEnumerator Coll = GetEnumerator();
      while (Coll.MoveNext())
      {
        tempObj = Coll.Current;

        if (tempObj != null)
        {
          if (tempObj.StampTime.Equals(TimeStamp))
            return tempObj;
        }
      }

      return null;
    }

    /// <summary>
    /// Returns a SsoRoleHistory by version. 
    /// Returns null if no SsoRoleHistory with the given version was found.
    /// </summary>
    [Description("Returns a SsoRoleHistory by version. Returns null if no SsoRoleHistory with the given version was found.")]
    [DispId(50012)]
    public SsoRoleHistory GetHistoryByVersion(int Version)
    {
      // Scans rather than using the hashtable key and returns the first entry whose StampVersion
      // equals the given number, or null when none does.
      SsoRoleHistory tempHistory = null;

      SsoRoleHistoriesEnumerator Coll = GetEnumerator();
      while (Coll.MoveNext())
      {
        tempHistory = Coll.Current;

        if (tempHistory.StampVersion == Version)
          return tempHistory;
      }

      return null;
    }
    #endregion


    #region Protected and internal methods
    protected internal SsoRoleHistory CreateMember(DataRow dr)
    {
      // Each history shares the collection's root and parent; RefreshStamp then fills it from the
      // row before it is added.
      SsoRoleHistory historyObj = new SsoRoleHistory(m_Root, m_Parent);

      if (historyObj != null)
      {
        historyObj.RefreshStamp(dr);
      }
      return historyObj;
    }
    #endregion
  }
  #endregion

  #region ''''''''''''''''''''''''''' SsoPropertyDataType Collections '''''''''''''''''''''''''''
  /// <summary>
  /// The collection object for data type SsoPropertyDataType
  /// </summary>
  [ClassInterface(ClassInterfaceType.AutoDual)]
  [Guid("1b09e681-bb17-4f2d-a92d-96174fe71998")]
  [ComVisible(true)]
  [Description("The collection object for data type SsoPropertyDataType")]
  public class SsoPropertyDataTypes : DataCollectionBase
  {
    #region IDictionnary
    /// <summary>
    /// Unlike the history enumerator, this one walks m_Collection.Values, so Current casts each
    /// value directly with no DictionaryEntry to unwrap.
    /// </summary>
    internal class SsoPropertyDataTypesEnumerator
    {
      private IEnumerator baseEnumerator;

      public SsoPropertyDataTypesEnumerator(IEnumerator baseEnum)
      {
        baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      public SsoPropertyDataType Current
      {
        get
        {
          object obj = baseEnumerator.Current;
          return (SsoPropertyDataType)obj;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }
    #endregion

    /// <summary>
    /// Both arguments go straight to DataCollectionBase; ReadOnly later decides whether Add may
    /// create members.
    /// </summary>
    protected internal SsoPropertyDataTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

    internal SsoPropertyDataTypesEnumerator GetStrongEnumerator()
    {
      // CheckTimeStamp and OnAccess run before the enumerator is handed out, so the scans in Item
      // and Name go through the same checks as the keyed lookups.
      CheckTimeStamp();
      OnAccess();
      return new SsoPropertyDataTypesEnumerator(m_Collection.Values.GetEnumerator());
    }

    #region Member access methods
    /// <summary>
    /// Returns a SsoPropertyDataType object by key.
    /// the function returns an exception if the key does not exist.
    /// </summary>
    [Description("Returns a SsoPropertyDataType object by key. the function returns an exception if the key does not exist.")]
    [DispId(50000)]
    public SsoPropertyDataType ItemByGuid(string key)
    {
      // The string is parsed with the Guid constructor, so a null or badly formed key fails before
      // the lookup. That failure, a missing member reported as
      // MemberDoesNotExistOrIsNotAccessibleException, and any other exception all leave wrapped in
      // COMTreeException.
      try
      {
        CheckTimeStamp();
        OnAccess();
        object obj = m_Collection[new Guid(key)];
        if (obj == null)
        {
          throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
        }
        else
        {
          return (SsoPropertyDataType)obj;
        }
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }

    /// <summary>
    /// Internal counterpart of the string overload for callers that already hold a Guid, with the
    /// same checks and wrapping.
    /// </summary>
    internal SsoPropertyDataType ItemByGuid(Guid key)
    {
      try
      {
        CheckTimeStamp();
        OnAccess();
        object obj = m_Collection[key];
        if (obj == null)
        {
          throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
        }
        else
        {
          return (SsoPropertyDataType)obj;
        }
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }

    /// <summary>
    /// Returns a SsoPropertyDataType object by numeric index.
    /// The function returns null if no SsoPropertyDataType object 
    /// with the given index was found.
    /// </summary>
    [Description("Returns a SsoPropertyDataType object by numeric index. The function returns null if no SsoPropertyDataType object with the given index was found.")]
    [DispId(50001)]
    new public SsoPropertyDataType Item(int Index)
    {
      try
      {
        // Counting starts at -1 so the first value has index 0; with two members, index 1 returns
        // the second in enumeration order and index 2 returns null instead of throwing.
        int count = -1;
        SsoPropertyDataType element = null;

        SsoPropertyDataTypesEnumerator Coll = GetStrongEnumerator();
        while (Coll.MoveNext())
        {
          count++;
          element = Coll.Current;

          if (count == Index)
          {
            return element;
          }
        }
        return null;
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }

    /// <summary>
    /// Returns a SsoPropertyDataType by name.
    /// Returns an exception
    /// if no SsoPropertyDataType object with name memberName was found.
    /// </summary>
    [Description("Returns a SsoPropertyDataType by name. Returns an exception if no SsoPropertyDataType object with name memberName was found.")]
    [DispId(50002)]
    new public SsoPropertyDataType ItemByName(string memberName)
    {
      try
      {
        // CheckTimeStamp and OnAccess run here and again inside Name through GetStrongEnumerator.
        // A null name and a name with no match both end in
        // MemberDoesNotExistOrIsNotAccessibleException.
        CheckTimeStamp();
        OnAccess();
        SsoPropertyDataType result = Name(memberName);
        if (result == null)
        {
          throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
        }
        return result;
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }

    /// <summary>
    /// Tests if the member with the name is contained in this collection.
    /// </summary>
    [Description("Tests if the member with the name is contained in this collection.")]
    [DispId(50003)]
    public bool ContainsName(string name)
    {
      // Unlike ItemByName, it returns false for a null name or no match and does not wrap
      // exceptions.
      return Name(name) != null;
    }

    /// <summary>
    /// Case-insensitive match made by upper-casing both sides: a member named "Text" is found by
    /// "TEXT" or "text". Members with a null Name are skipped, and the first match in enumeration
    /// order is returned.
    /// </summary>
    private SsoPropertyDataType Name(string membername)
    {
      if (membername == null)
        return null;
      SsoPropertyDataType tempObject = null;

      SsoPropertyDataTypesEnumerator Coll = GetStrongEnumerator();
      while (Coll.MoveNext())
      {
        tempObject = Coll.Current;

        if ((tempObject != null) && (tempObject.Name != null) && tempObject.Name.ToUpper().Equals(membername.ToUpper()))
        {
          return tempObject;
        }
      }
      return null;
    }

    /// <summary>
    /// Returns the deleted SsoPropertyDataTypes which were moved to the trashcan.
    /// A checkin empties the trashcan.
    /// </summary>
    [Description("Returns the deleted SsoPropertyDataTypes which were moved to the trashcan. A checkin empties the trashcan.")]
    [DispId(50005)]
    public SsoPropertyDataTypes Trashcan()
    {
      // Builds a new read-only, parentless collection flagged as trash that shares this root, and
      // fills it from m_trashcan keyed by each element's identification. A repeated identification
      // makes Add throw, which reaches the caller as COMTreeException.
      SsoPropertyDataTypes deletedObjects = null;
      SsoPropertyDataType element;

      try
      {
        CheckTimeStamp();
        OnAccess();

        deletedObjects = new SsoPropertyDataTypes(null, true);
        deletedObjects.m_isTrash = true;

        deletedObjects.SetRoot(Root);

        foreach (DictionaryEntry de in m_trashcan)
        {
          element = (SsoPropertyDataType)de.Value;
          if (element != null)
            deletedObjects.m_Collection.Add(element.Identification(), element);
        }

        // When the in-memory trashcan gives nothing, the new collection refreshes itself and its
        // members are stored back into m_trashcan by identification, so a later call is served
        // from memory. A failing refresh is only logged and leaves the result empty.
        if (deletedObjects.Count == 0)
        {
          try
          {
            deletedObjects.Refresh(true);

            foreach (DataObjectBase objectBase in deletedObjects)
            {
              m_trashcan[objectBase.Identification()] = objectBase;
            }
          }
          catch (Exception ex)
          {
            AlnoLix.Tools.Log.LOG.WriteError(ex);
          }
        }

        // An empty trashcan yields null, not an empty collection.
        if (deletedObjects.Count != 0)
        {
          return deletedObjects;
        }
        return null;
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }
    #endregion

    #region Protected and internal methods
    [ComVisible(false)]
    public override string ObjectType()
    {
      return "SsoPropertyDataType";
    }

    #region Integrity checking methods
    /// <summary>
    /// Names the column that CreateMember reads each member's Guid from.
    /// </summary>
    internal override string IdentificationColumn()
    {
      return "ID";
    }

    internal override bool IsSsoMember()
    {
      return true;
    }

    internal override bool MultipleParentType()
    {
      return true;
    }

    internal override bool CheckoutEnabled()
    {
      return false;
    }
    #endregion

    protected internal override DataObjectBase CreateMember(DataRow dr)
    {
      // The ID column is parsed as a Guid, so a missing or malformed value throws before the
      // factory is called.
      Guid ID = new Guid(dr[this.IdentificationColumn()].ToString());
      SsoPropertyDataType member = Root.Factory.CreateSsoPropertyDataType(ID, this, IsReadOnly);

      if (member != null)
      {
        // Row data is applied unless the member is both valid and checked out, so a checked-out
        // member keeps its local state; the condition reduces to !IsValid || !IsCheckedout.
        if (!member.IsValid || (member.IsValid && !member.IsCheckedout))
        {
          member.Refresh(dr);
        }
      }

      // Every member built here gets status New. Any exception from InitStatus or PostInitialize
      // is discarded, so the member is returned even when that setup failed.
      try
      {
        AlnoLix.ServerAPI.Database.EObjectStatus status = AlnoLix.ServerAPI.Database.EObjectStatus.New;
        member.InitStatus(status, false);
        member.PostInitialize();
      }
      catch
      { }

      return member;
    }
    #endregion

    /// <summary>
    /// Create a new SsoPropertyDataType object and add it to the collection
    /// </summary>
    [Description("Create a new SsoPropertyDataType object and add it to the collection")]
    [DispId(50010)]
    public SsoPropertyDataType Add()
    {
      // OnAccess runs but CheckTimeStamp does not. A read-only collection throws
      // CollectionIsReadOnlyException, and a null factory result makes Add return null.
      try
      {
        OnAccess();
        SsoPropertyDataType member = null;

        if (!IsReadOnly)
        {
          // A fresh Guid identifies the member. InitStatus(New, true) and PostInitialize run
          // before it is added, so it enters the collection already marked as new.
          Guid guid = Guid.NewGuid();
          SsoPropertyDataType newObj = this.Root.Factory.CreateSsoPropertyDataType(guid, this, IsReadOnly);

          if (newObj != null)
          {
            newObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
            newObj.PostInitialize();

            AddMemberToCollection(newObj);
            member = newObj;
          }
        }
        else
        {
          throw new CollectionIsReadOnlyException(ObjectType());
        }

        return member;
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }
  }
  #endregion

  #region ''''''''''''''''''''''''''' SsoPermission Collections '''''''''''''''''''''''''''
  /// <summary>
  /// The collection object for data type SsoPermission
  /// </summary>
  [ClassInterface(ClassInterfaceType.AutoDual)]
  [Guid("2d8bc8fc-9ce7-41e2-8306-6f34b5cc5d52")]
  [ComVisible(true)]
  [Description("The collection object for data type SsoPermission")]
  public class SsoPermissions : DataCollectionBase
  {
    #region IDictionnary
    /// <summary>
    /// Same adapter as for property data types: it walks m_Collection.Values and casts each value
    /// to SsoPermission.
    /// </summary>
    internal class SsoPermissionsEnumerator
    {
      private IEnumerator baseEnumerator;

      public SsoPermissionsEnumerator(IEnumerator baseEnum)
      {
        baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      public SsoPermission Current
      {
        get
        {
          object obj = baseEnumerator.Current;
          return (SsoPermission)obj;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }
    #endregion

    protected internal SsoPermissions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

    internal SsoPermissionsEnumerator GetStrongEnumerator()
    {
      // The checks run before enumeration, as they do for every scan in this class.
      CheckTimeStamp();
      OnAccess();
      return new SsoPermissionsEnumerator(m_Collection.Values.GetEnumerator());
    }

    #region Member access methods
    /// <summary>
    /// Returns a SsoPermission object by key.
    /// the function returns an exception if the key does not exist.
    /// </summary>
    [Description("Returns a SsoPermission object by key. the function returns an exception if the key does not exist.")]
    [DispId(50000)]
    public SsoPermission ItemByGuid(string key)
    {
      // A malformed or null key fails in the Guid constructor; that error and a missing member
      // both reach the caller as COMTreeException.
      try
      {
        CheckTimeStamp();
        OnAccess();
        object obj = m_Collection[new Guid(key)];
        if (obj == null)
        {
          throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
        }
        else
        {
          return (SsoPermission)obj;
        }
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }

    /// <summary>
    /// Guid overload used by GetSsoPermission; a miss throws
    /// MemberDoesNotExistOrIsNotAccessibleException wrapped in COMTreeException.
    /// </summary>
    internal SsoPermission ItemByGuid(Guid key)
    {
      try
      {
        CheckTimeStamp();
        OnAccess();
        object obj = m_Collection[key];
        if (obj == null)
        {
          throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
        }
        else
        {
          return (SsoPermission)obj;
        }
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }

    /// <summary>
    /// Returns a SsoPermission object by numeric index.
    /// The function returns null if no SsoPermission object 
    /// with the given index was found.
    /// </summary>
    [Description("Returns a SsoPermission object by numeric index. The function returns null if no SsoPermission object with the given index was found.")]
    [DispId(50001)]
    new public SsoPermission Item(int Index)
    {
      try
      {
        // Zero-based position in enumeration order; an index below zero or past the last member
        // returns null.
        int count = -1;
        SsoPermission element = null;

        SsoPermissionsEnumerator Coll = GetStrongEnumerator();
        while (Coll.MoveNext())
        {
          count++;
          element = Coll.Current;

          if (count == Index)
          {
            return element;
          }
        }
        return null;
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }

    /// <summary>
    /// Returns a SsoPermission by name.
    /// Returns an exception
    /// if no SsoPermission object with name memberName was found.
    /// </summary>
    [Description("Returns a SsoPermission by name. Returns an exception if no SsoPermission object with name memberName was found.")]
    [DispId(50002)]
    new public SsoPermission ItemByName(string memberName)
    {
      try
      {
        // A null or unmatched name throws rather than returning null; ContainsName tests without
        // throwing.
        CheckTimeStamp();
        OnAccess();
        SsoPermission result = Name(memberName);
        if (result == null)
        {
          throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
        }
        return result;
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }

    /// <summary>
    /// Tests if the member with the name is contained in this collection.
    /// </summary>
    [Description("Tests if the member with the name is contained in this collection.")]
    [DispId(50003)]
    public bool ContainsName(string name)
    {
      return Name(name) != null;
    }

    /// <summary>
    /// Same case-insensitive first-match scan as for property data types; a null name on either
    /// side never matches.
    /// </summary>
    private SsoPermission Name(string membername)
    {
      if (membername == null)
        return null;
      SsoPermission tempObject = null;

      SsoPermissionsEnumerator Coll = GetStrongEnumerator();
      while (Coll.MoveNext())
      {
        tempObject = Coll.Current;

        if ((tempObject != null) && (tempObject.Name != null) && tempObject.Name.ToUpper().Equals(membername.ToUpper()))
        {
          return tempObject;
        }
      }
      return null;
    }

    /// <summary>
    /// Returns the deleted SsoPermissions which were moved to the trashcan.
    /// A checkin empties the trashcan.
    /// </summary>
    [Description("Returns the deleted SsoPermissions which were moved to the trashcan. A checkin empties the trashcan.")]
    [DispId(50005)]
    public SsoPermissions Trashcan()
    {
      SsoPermissions deletedObjects = null;
      SsoPermission element;

      try
      {
        CheckTimeStamp();
        OnAccess();

        // The copy is read-only and parentless. It is refilled through Refresh(true) only when
        // m_trashcan held nothing, and refresh errors are logged rather than thrown.
        deletedObjects = new SsoPermissions(null, true);
        deletedObjects.m_isTrash = true;

        deletedObjects.SetRoot(Root);

        foreach (DictionaryEntry de in m_trashcan)
        {
          element = (SsoPermission)de.Value;
          if (element != null)
            deletedObjects.m_Collection.Add(element.Identification(), element);
        }

        if (deletedObjects.Count == 0)
        {
          try
          {
            deletedObjects.Refresh(true);

            foreach (DataObjectBase objectBase in deletedObjects)
            {
              m_trashcan[objectBase.Identification()] = objectBase;
            }
          }
          catch (Exception ex)
          {
            AlnoLix.Tools.Log.LOG.WriteError(ex);
          }
        }

        if (deletedObjects.Count != 0)
        {
          return deletedObjects;
        }
        return null;
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }
    #endregion

    #region Protected and internal methods
    [ComVisible(false)]
    public override string ObjectType()
    {
      return "SsoPermission";
    }

    #region Integrity checking methods
    internal override string IdentificationColumn()
    {
      return "ID";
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
    /// Permissions report checkout as enabled, unlike property data types.
    /// </summary>
    internal override bool CheckoutEnabled()
    {
      return true;
    }
    #endregion

    protected internal override DataObjectBase CreateMember(DataRow dr)
    {
      Guid ID = new Guid(dr[this.IdentificationColumn()].ToString());
      SsoPermission member = Root.Factory.CreateSsoPermission(ID, this, IsReadOnly);

      if (member != null)
      {
        // A valid, checked-out member keeps its current state; others take the row's values.
        if (!member.IsValid || (member.IsValid && !member.IsCheckedout))
        {
          member.Refresh(dr);
        }
      }

      try
      {
        // Status comes from the StampStatus column, converted to an integer and cast to the enum.
        // A missing or non-numeric value lands in the empty catch, so the member is returned
        // without InitStatus and PostInitialize having run.
        AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
        member.InitStatus(status, false);
        member.PostInitialize();
      }
      catch
      { }

      return member;
    }
    #endregion

    /// <summary>
    /// Create a new SsoPermission object and add it to the collection
    /// </summary>
    [Description("Create a new SsoPermission object and add it to the collection")]
    [DispId(50010)]
    public SsoPermission Add()
    {
      try
      {
        OnAccess();
        SsoPermission member = null;

        // A read-only collection refuses to create members; otherwise a new permission identified
        // by a fresh Guid is marked as new and added.
        if (!IsReadOnly)
        {
          Guid guid = Guid.NewGuid();
          SsoPermission newObj = this.Root.Factory.CreateSsoPermission(guid, this, IsReadOnly);

          if (newObj != null)
          {
            newObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
            newObj.PostInitialize();

            AddMemberToCollection(newObj);
            member = newObj;
          }
        }
        else
        {
          throw new CollectionIsReadOnlyException(ObjectType());
        }

        return member;
      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }

    /// <summary>
    /// Returns a SsoPermission by enum.
    /// Returns an exception
    /// if no Permission object for this enum was found.
    /// </summary>
    [Description("Returns a SsoPermission by enum. Returns an exception if no Permission object for this enum was found.")]
    [DispId(50031)]
    public SsoPermission GetSsoPermission(ESsoPermission enumPermission)
    {
      try
      {
        // Maps the enum value to its field by name and reads that field's
        // EnumMetaIdentificationAttribute, whose ID string is parsed as the permission's Guid.
        EnumMetaIdentificationAttribute enumAttribute = null;
        Type typ = typeof(ESsoPermission);
        // A value with no named field, such as a number outside the enum, makes GetField return
        // null, so the next line throws; this reaches the caller as COMTreeException.
        System.Reflection.FieldInfo fi = typ.GetField(enumPermission.ToString());
        object[] attr = fi.GetCustomAttributes(false);
        // Only an exact type match counts, so a subclass of the attribute is ignored; when several
        // match, the last one wins.
        for (int c = 0; c < attr.Length; c++)
        {
          if (attr[c].GetType() == typeof(EnumMetaIdentificationAttribute))
            enumAttribute = (EnumMetaIdentificationAttribute)attr[c];
        }
        Guid id;
        if (enumAttribute != null)
        {
          id = new Guid(enumAttribute.ID);
        }
        else
        {
          id = Guid.Empty;
        }
        // ItemByGuid already wraps its own failures, so a missing permission arrives as a
        // COMTreeException wrapped in another.
        return ItemByGuid(id);

      }
      catch (Exception e)
      {
        throw new COMTreeException(e);
      }
    }
  }
  #endregion

  #region ''''''''''''''''''''''''''''' SsoManualUserPropertyValue '''''''''''''''''''''''''''''
  /// <summary>
  /// A single property value linked by Guid to a property definition and an authentication object,
  /// carrying a string, XML or binary payload. RefreshMember sets the IDs, and the payloads are
  /// loaded lazily.
  /// </summary>
  [ClassInterface(ClassInterfaceType.AutoDual)]
  [Guid("e7a91fbb-27dd-4a0c-8e0e-f84709b9bb8d")]
  [ComVisible(true)]
  [Description("A single user or group dependent property value ")]
  public class SsoManualUserPropertyValue : DataObjectBase
  {
    #region Private Members
    /// <summary>
    /// ObjectType and ObjectName both report this value, which differs from the class name.
    /// </summary>
    internal const string OBJECT_TYPE = "SsoPropertyValue";
    internal const bool OBJECTGROUP_SSO = true;
    /// <summary>
    /// Column names used both to read rows and to place values in UpdateMember, so they must match
    /// the table's columns.
    /// </summary>
    internal const string MEMBER_ID = "ID";
    internal const string MEMBER_IDSSOPROPERTYDEFINITION = "IDSsoPropertyDefinition";
    internal const string MEMBER_IDCOMBAUTHOBJ = "IDCombAuthObj";
    internal const string MEMBER_STRINGVALUE = "StringValue";
    internal const string MEMBER_XMLVALUE = "XmlValue";
    internal const string MEMBER_BINARYVALUE = "BinaryValue";

    private Guid m_ID;
    private Guid m_IDSsoPropertyDefinition;
    private Guid m_IDCombAuthObj;
    private string m_StringValue;
    /// <summary>
    /// Each lazy flag becomes true once its value has been read from a row or set through its
    /// property; a true flag stops LoadLazy without refresh from overwriting that value.
    /// </summary>
    private bool m_Lazy_StringValue;
    private string m_XmlValue;
    private bool m_Lazy_XmlValue;
    private byte[] m_BinaryValue;
    private bool m_Lazy_BinaryValue;
    #endregion

    #region Constructors
    protected internal SsoManualUserPropertyValue(DataCollectionBase Parent, bool ReadOnly)
      : base(Parent, ReadOnly)
    { }
    #endregion

    #region Private methods
    [ComVisible(false)]
    public override Guid Identification()
    {
      return m_ID;
    }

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

    [ComVisible(false)]
    public override string IdentificationName()
    {
      return string.Empty;
    }
    #endregion

    #region Protected and internal methods
    [ComVisible(false)]
    public override string ObjectType()
    {
      return OBJECT_TYPE;
    }

    [ComVisible(false)]
    static public string ObjectName()
    {
      return OBJECT_TYPE;
    }

    protected override void RefreshCollections()
    { }

    protected override bool MakeNameUnique()
    {
      return false;
    }

    /// <summary>
    /// Resets everything but m_ID, including the lazy flags, so a later LoadLazy reads each value
    /// again even without refresh.
    /// </summary>
    protected internal override void Clear()
    {
      base.Clear();

      m_IDSsoPropertyDefinition = Guid.Empty;
      m_IDCombAuthObj = Guid.Empty;
      m_StringValue = null;
      m_XmlValue = null;
      m_BinaryValue = null;
      m_Lazy_StringValue = false;
      m_Lazy_XmlValue = false;
      m_Lazy_BinaryValue = false;
    }

    /// <summary>
    /// Reads only the three ID columns and leaves the value columns to LoadLazy, so a refresh here
    /// does not touch the loaded payloads.
    /// </summary>
    internal override void RefreshMember(DataRow dr)
    {
      m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
      m_IDSsoPropertyDefinition = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDSSOPROPERTYDEFINITION].ToString());
      m_IDCombAuthObj = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDCOMBAUTHOBJ].ToString());
    }

    protected override void UpdateMember(DataTable dt, ref Object[] arr)
    {
      // The lazy values are loaded first, so columns never read are written back with their stored
      // contents rather than null. Each column is found with IndexOf, so the table must hold all
      // six: a missing one gives -1, and the assignment throws.
      if (!LazyLoaded())
      {
        LoadLazyProperties(true);
      }

      arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
      arr[dt.Columns.IndexOf(MEMBER_IDSSOPROPERTYDEFINITION)] = m_IDSsoPropertyDefinition;
      arr[dt.Columns.IndexOf(MEMBER_IDCOMBAUTHOBJ)] = m_IDCombAuthObj;
      arr[dt.Columns.IndexOf(MEMBER_STRINGVALUE)] = m_StringValue;
      arr[dt.Columns.IndexOf(MEMBER_XMLVALUE)] = m_XmlValue;
      arr[dt.Columns.IndexOf(MEMBER_BINARYVALUE)] = m_BinaryValue;
    }

    protected override void LoadLazy(DataRow dr, bool refresh)
    {
      // An invalid object loads nothing, and its flags and values stay as they were.
      if (IsValid)
      {
        // The test reduces to !flag || refresh. Without refresh, only values not yet loaded or set
        // are read; for example, a StringValue set locally survives while XmlValue is fetched.
        // With refresh, every value is replaced from the row.
        if (!m_Lazy_StringValue || (m_Lazy_StringValue && refresh == true))
        {

          // DBNull becomes null; any other cell content must be a string, or the cast throws.
          if (!(dr[MEMBER_STRINGVALUE] is System.DBNull))
          {
            m_StringValue = ((string)dr[MEMBER_STRINGVALUE]);
          }
          else
          {
            m_StringValue = null;
          }

          m_Lazy_StringValue = true;
        }

        if (!m_Lazy_XmlValue || (m_Lazy_XmlValue && refresh == true))
        {

          if (!(dr[MEMBER_XMLVALUE] is System.DBNull))
          {
            m_XmlValue = ((string)dr[MEMBER_XMLVALUE]);
          }
          else
          {
            m_XmlValue = null;
          }

          m_Lazy_XmlValue = true;
        }

        if (!m_Lazy_BinaryValue || (m_Lazy_BinaryValue && refresh == true))
        {

          if (!(dr[MEMBER_BINARYVALUE] is System.DBNull))
          {
            // A non-null binary cell must hold a byte array, or the cast throws.
            m_BinaryValue = ((byte[])dr[MEMBER_BINARYVALUE]);
          }
          else
          {
            m_BinaryValue = null;
          }

          m_Lazy_BinaryValue = true;
        }

      }
    }

    /// <summary>
    /// Only a valid object that is checked out or new is written through Update. The result is
    /// false only when that Update fails, and true in every other case.
    /// </summary>
    internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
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

    #region Public methods and properties
    /// <summary>read-only ID of the data object</summary>
    [DispId(50000)]
    [Description("read-only ID of the data object")]
    public string ID
    {
      get
      {
        return m_ID.ToString();
      }
    }

    /// <summary>Returns the parent object.</summary>
    [DispId(50001)]
    [Description("Returns the parent object.")]
    new public SsoManualUserPropertyValues Parent
    {
      get
      {
        OnAccess();
        // The stored parent is cast through object to SsoManualUserPropertyValues, so a parent of
        // any other type throws InvalidCastException here.
        return (SsoManualUserPropertyValues)(object)m_Parent;
      }
    }

    /// <summary>return the SsoManualUserPropertyValueHistories collection</summary>
    [DispId(50002)]
    [Description("return the SsoManualUserPropertyValueHistories collection")]
    public SsoManualUserPropertyValueHistories History
    {
      get
      {
        try
        {
          // A new collection is built and given this object through Init on every read, so nothing
          // is cached between reads.
          SsoManualUserPropertyValueHistories histories = new SsoManualUserPropertyValueHistories(Root);
          histories.Init(this);
          return histories;
        }
        catch (Exception e)
        {
          throw new COMTreeException(e);
        }
      }
    }
    #endregion

    #region Member properties

    /// <summary>Referenced ID of the user property definition</summary>
    [DispId(110)]
    [Description("Referenced ID of the user property definition")]
    public SsoPropertyDefinition SsoPropertyDefinition
    {
      get
      {
        try
        {
          // Each read builds a new definition collection, initialised with WC_PREFIX plus an ID
          // clause holding the upper-case Guid, and then fetches the member by Guid. An unset
          // reference throws EmptyMemberPropertyException instead.
          if (m_IDSsoPropertyDefinition != Guid.Empty)
          {
            SsoPropertyDefinitions coll = Root.Factory.CreateSsoPropertyDefinitions(null, IsReadOnly);
            coll.Init(WC_PREFIX + "ID='" + m_IDSsoPropertyDefinition.ToString().ToUpper() + "'");
            return coll.ItemByGuid(m_IDSsoPropertyDefinition);
          }
          else
          {
            throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoPropertyDefinition");
          }
        }
        catch (Exception e)
        {
          throw new COMTreeException(e);
        }
      }
      set
      {
        try
        {
          // When CanChange returns false, the value is left as it is and nothing is marked
          // changed. A null definition, or one from another Root, throws before SetChanged runs,
          // and the error leaves wrapped in COMTreeException.
          if (CanChange(true))
          {
            if (value != null)
            {
              if (this.Root == value.Root)
              {
                m_IDSsoPropertyDefinition = value.Identification();
              }
              else
              {
                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
              }
            }
            else
            {
              throw new AlnoLix.Tools.DWCoreEmptyArgumentException("SsoPropertyDefinition");
            }

            SetChanged();
          }
        }
        catch (Exception e)
        {
          throw new COMTreeException(e);
        }
      }
    }

    /// <summary>Referenced ID of Sso authentication object</summary>
    [DispId(120)]
    [Description("Referenced ID of Sso authentication object")]
    internal Guid IDCombAuthObj
    {
      get
      {
        OnAccess();
        return m_IDCombAuthObj;
      }
      set
      {
        // The reference changes only when CanChange allows it, and the object is then marked
        // changed.
        if (CanChange(true))
        {
          m_IDCombAuthObj = value;
          SetChanged();
        }
      }
    }

    /// <summary>String value if property definition is set to string data type, can be null</summary>
    [DispId(130)]
    [Description("String value if property definition is set to string data type, can be null")]
    public string StringValue
    {
      get
      {
        try
        {
          OnAccess();
          // Loads only when this value has not been read or set and LazyLoaded reports false; a
          // value set locally is returned without going to storage.
          if (!m_Lazy_StringValue && !LazyLoaded())
          {
            LoadLazyProperties(false);
          }

          return m_StringValue;
        }
        catch (Exception e)
        {
          throw new COMTreeException(e);
        }
      }
      set
      {
        // Setting also marks the value as loaded, so a later lazy load without refresh keeps it.
        if (CanChange(true))
        {
          m_StringValue = value;
          m_Lazy_StringValue = true;
          SetChanged();
        }
      }
    }

    /// <summary>Xml if property definition is set to be of xml data type, can be null</summary>
    [DispId(140)]
    [Description("Xml if property definition is set to be of xml data type, can be null")]
    public string XmlValue
    {
      get
      {
        try
        {
          OnAccess();
          // Same lazy rule as StringValue: storage is read only when the value has neither been
          // loaded nor set.
          if (!m_Lazy_XmlValue && !LazyLoaded())
          {
            LoadLazyProperties(false);
          }

          return m_XmlValue;
        }
        catch (Exception e)
        {
          throw new COMTreeException(e);
        }
      }
      set
      {
        // Marks the XML as loaded along with the change, so a lazy load without refresh will not
        // replace it.
        if (CanChange(true))
        {
          m_XmlValue = value;
          m_Lazy_XmlValue = true;
          SetChanged();
        }
      }
    }

    /// <summary>Binary value, if property definition set to data type binary, can be null</summary>
    [DispId(150)]
    [Description("Binary value, if property definition set to data type binary, can be null")]
    public byte[] BinaryValue
    {
      get
      {
        try
        {
          OnAccess();
          // Same lazy rule as the other values; a null result can mean either a DBNull cell or no
          // stored value.
          if (!m_Lazy_BinaryValue && !LazyLoaded())
          {
            LoadLazyProperties(false);
          }

          return m_BinaryValue;
        }
        catch (Exception e)
        {
          throw new COMTreeException(e);
        }
      }
      set
      {
        // Marks the binary value as loaded along with the change, so a lazy load without refresh
        // will not replace it.
        if (CanChange(true))
        {
          m_BinaryValue = value;
          m_Lazy_BinaryValue = true;
          SetChanged();
        }
      }
    }
    #endregion
  }
  #endregion
}
