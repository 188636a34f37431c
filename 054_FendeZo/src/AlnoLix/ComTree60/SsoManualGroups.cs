/*
 * Defines two COM-visible collections. SsoManualGroups is a keyed collection of manual groups
 * flagged as SSO members, reached by GUID, by zero-based position, by case-insensitive name or
 * through a trashcan of deleted groups. Its lookups first run CheckTimeStamp and OnAccess, and
 * failures on the public paths are rewrapped as COMTreeException. Its Add links a new group to the
 * owning group when the collection's parent is itself a manual group of the same class.
 * SsoManualGroupRoleHistories holds a parent's saved history versions keyed by StampVersion; they
 * are loaded once from the root's data layer while the collection is empty and searched by
 * position, exact stamp time or version.
 */
#region library imports
using System;
using System.ComponentModel;
using System.Collections;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Database;
using AlnoLix.Tools.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Resource;
using AlnoLix.Replication;
using AlnoLix.Tools.XML;
#endregion

namespace AlnoLix.ComTree60
{
//---------------------------------------------------------------------------
// CLASS  SsoManualGroups
//---------------------------------------------------------------------------


[ClassInterface(ClassInterfaceType.AutoDual)] 
[ComVisible(true)]
[Guid("98ce323c-a07f-4a6b-8371-dcbfec3cfef3")]
[Description("The collection object for data type SsoManualGroup")]
public class SsoManualGroups : DataCollectionBase
{
  //---------------------------------------------------------------------------
  // Constructor
  //---------------------------------------------------------------------------
  protected internal SsoManualGroups(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
  {}

  //---------------------------------------------------------------------------
  // Strong enumerator
  //---------------------------------------------------------------------------
  internal SsoManualGroupsEnumerator GetStrongEnumerator()
  {
    CheckTimeStamp();
    OnAccess();
    // Every walk used by Item and Name starts with the stale-data check and access hook run here.
    return new SsoManualGroupsEnumerator(m_Collection.Values.GetEnumerator());
  }

  //---------------------------------------------------------------------------
  [DispId(50000)]
  [Description("Returns a SsoManualGroup object by key. the function returns an exception if the key does not exist.")]
  public SsoManualGroup ItemByGuid(string key)
  {
    try
    {
      CheckTimeStamp();
      OnAccess();
	    // A null or non-GUID key throws while parsing. That error and the not-found exception
	    // below both leave as a COMTreeException because they sit inside the try.
	    object o = m_Collection[new System.Guid(key)];
	    if(o == null) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
	    return (SsoManualGroup)o;
	  }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
  }

  //---------------------------------------------------------------------------
  internal SsoManualGroup ItemByGuid(System.Guid key)
  {
    try
    {
      CheckTimeStamp();
      OnAccess();
	    // Takes an already parsed GUID; a miss still throws the not-found exception wrapped in
	    // COMTreeException.
	    object o = m_Collection[key];
	    if(o == null) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
	    return (SsoManualGroup)o;
	  }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
  }

  //---------------------------------------------------------------------------
  [DispId(50001)]
  [Description("Returns a SsoManualGroup object by numeric index. The function returns null if no SsoManualGroup object with the given index was found.")]
  public SsoManualGroup Item(int Index)
  {
    try
    {
	    // Position starts at -1 so the first group walked is index 0. Index 1 gives the second
	    // group, and any index below zero or past the last group returns null.
	    int l = -1;
      SsoManualGroup m = null;
      SsoManualGroupsEnumerator enume = GetStrongEnumerator();
      while (enume.MoveNext())
      {
        l++;
        m = enume.Current;
        if(l == Index)
          return m;
      }
      return null;
    }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
  }

  //---------------------------------------------------------------------------
  [DispId(50002)]
  [Description("Returns a SsoManualGroup by name. Returns an exception if no SsoManualGroup object with name memberName was found.")]
  public SsoManualGroup ItemByName(string memberName)
  {
    try
    {
      CheckTimeStamp();
      OnAccess();
      // Name runs the timestamp check and access hook again. A null memberName yields null there
      // and therefore the not-found exception here.
      SsoManualGroup obj = this.Name(memberName);
      if(obj == null)
        throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
      else
        return obj;
    }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
  }

  //---------------------------------------------------------------------------
  [DispId(50003)]
  [Description("Tests if the member with the name is contained in this collection.")]
  public bool ContainsName(string name)
  {
    // There is no try block here, so enumeration errors pass through unwrapped. An unknown or null
    // name simply gives false.
    return (this.Name(name) != null);
  }

  private SsoManualGroup Name(string membername)
  {
    if(membername == null)
      return null;
    else
    {
      SsoManualGroup m = null;
      SsoManualGroupsEnumerator enume = GetStrongEnumerator();
      while(enume.MoveNext())
      {
        m = enume.Current;
        // Upper-casing both sides makes the match case-insensitive. Groups with a null Name are
        // skipped, and the first hit in enumeration order is returned.
        if(m != null && m.Name != null && m.Name.ToUpper().Equals(membername.ToUpper()))
          return m;
      }
      return null;
    }
  }

  //---------------------------------------------------------------------------
  [DispId(50005)]
  [Description("Returns the deleted SsoManualGroups which were moved to the trashcan. A checkin empties the trashcan.")]
  public SsoManualGroups Trashcan()
  {
    try
    {
      CheckTimeStamp();
      OnAccess();
      // The trash is shown through a new read-only, parentless collection marked as trash and
      // attached to the same root.
      SsoManualGroups trashcan = new SsoManualGroups(null, true);
      trashcan.m_isTrash = true;
      trashcan.SetRoot(this.Root);
      foreach(DictionaryEntry entry in m_trashcan)
      {
        SsoManualGroup obj = (SsoManualGroup)entry.Value;
        if(obj != null)
          trashcan.m_Collection.Add(obj.Identification(), obj);
      }

      // Only an empty cache triggers Refresh(true) on the trash view, and what it loads is stored
      // back into m_trashcan for later calls.
      if(trashcan.Count == 0)
      {
        try
        {
          trashcan.Refresh(true);
          foreach(DataObjectBase obj in trashcan)
            m_trashcan[obj.Identification()] = obj;
        }
        catch (Exception ex2)
        {
          // Refresh failures are only logged, so the caller then gets null rather than an error.
          Log.LOG.WriteError(ex2);
        }
      }

      // Null, not an empty collection, means the trash holds nothing.
      if (trashcan.Count == 0)
        return null;
      else
        return trashcan;
    }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
  }

  //---------------------------------------------------------------------------
  // Definitions
  //---------------------------------------------------------------------------
  [ComVisible(false)]
  public override string ObjectType(){return "SsoManualGroup";}
  internal override string IdentificationColumn(){return "ID";}
  /// <summary>
  /// Reports these members as SSO members.
  /// </summary>
  internal override bool IsSsoMember(){return true;}
  internal override bool MultipleParentType(){return true;}
  internal override bool CheckoutEnabled(){return true;}

  //---------------------------------------------------------------------------
  // Methods
  //---------------------------------------------------------------------------
  internal SsoManualGroup Parent
  {
    get
    {
      // Casts the owning object to SsoManualGroup. When the collection belongs to another kind of
      // object the cast throws InvalidCastException, and with no parent it returns null.
      return (SsoManualGroup)m_Parent;
    }
  }

  //---------------------------------------------------------------------------
  // create member
  //---------------------------------------------------------------------------
  protected internal override DataObjectBase CreateMember(DataRow dr)
  {
    // The ID column must hold GUID text, or parsing throws before the factory is called.
    System.Guid id = new System.Guid(dr[this.IdentificationColumn()].ToString());
    SsoManualGroup m = this.Root.Factory.CreateSsoManualGroup(id, this, this.IsReadOnly);
    if(m != null)
	  {
		  // Only a group that is both valid and checked out keeps its in-memory values; every
		  // other one is reloaded from the row.
		  if(m.IsValid == false || m.IsCheckedout == false)
			  m.Refresh(dr);
	  }
	  // Post initialization
	  try
	  {
		  // StampStatus is read as an integer and cast to EObjectStatus. If the column is missing,
		  // the value won't convert, or m is null, the empty catch skips InitStatus and
		  // PostInitialize.
		  EObjectStatus objst = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
		  m.InitStatus(objst, false); 
		  //call special postcreate
		  m.PostInitialize();
	  }
	  catch
	  {}

    return m;
  }

  //---------------------------------------------------------------------------
  // Add new
  //---------------------------------------------------------------------------
  [DispId(50010)]
  [Description("Create a new SsoManualGroup object and add it to the collection")]
  public SsoManualGroup Add()
  {
    try
    {
      // Only the access hook runs before adding; no timestamp check is made.
      OnAccess();
      SsoManualGroup result = null;

	    if(!IsReadOnly)
	    {
			  System.Guid id = System.Guid.NewGuid();
        SsoManualGroup m;
			  m = this.Root.Factory.CreateSsoManualGroup(id, this, IsReadOnly);
			  if(m != null)
			  {
				  m.InitStatus(EObjectStatus.New, true);
				  // The exact runtime types are compared, so only an owner of the same class as
				  // the new group links it by its identification. Subclasses are not counted, and
				  // a null parent or any other owner leaves IDParentManualGroup unset.
				  if(m_Parent != null && m.GetType() == m_Parent.GetType())
				  {
					  m.IDParentManualGroup = m_Parent.Identification();
				  }
				  //call special postcreate
				  m.PostInitialize();
				  // The group joins the collection only after its status, parent link and
				  // PostInitialize are set. A null result means the factory produced no group.
				  AddMemberToCollection(m);
				  result = m;
			  }
	    }
	    else
	    {
		    // Read-only collections refuse new groups, and the catch below rewraps this as a
		    // COMTreeException.
		    throw new CollectionIsReadOnlyException(ObjectType());
	    }
      return result;
    }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
	}
  
  //---------------------------------------------------------------------------
  // Strong Enumerator
  //---------------------------------------------------------------------------
  internal class SsoManualGroupsEnumerator
  {
    private IEnumerator baseEnumerator;

    public SsoManualGroupsEnumerator(IEnumerator baseEnum)
    {
      baseEnumerator = baseEnum;
    }

  	public bool MoveNext()
    {
      return baseEnumerator.MoveNext();
    }

    public SsoManualGroup Current
    {
      get
      {
        object baseCurr = baseEnumerator.Current;
        // The value enumerator yields groups directly, so each is cast to SsoManualGroup; any
        // other value type throws InvalidCastException.
        return (SsoManualGroup)baseCurr;
      }
    }

    public void Reset()
    {
      baseEnumerator.Reset();
    }
  }

  //---------------------------------------------------------------------------
  // EOC
  //---------------------------------------------------------------------------
}


//---------------------------------------------------------------------------
// HISTORY COLLECTION 
//---------------------------------------------------------------------------
[ClassInterface(ClassInterfaceType.AutoDual)]
[ComVisible(true)]
[Guid("6322a1e3-507f-41b1-b193-776558d94c45")]
[Description("The history collection object for data type SsoManualGroupRole")]
public class SsoManualGroupRoleHistories : DictionaryBase
{
  // Member
  private IDictionary m_diction;
  private Root m_Root;
  private DataObjectBase m_Parent; //SsoManualGroup

  //---------------------------------------------------------------------------
  // Constructor 
  //---------------------------------------------------------------------------
  internal SsoManualGroupRoleHistories(Root root)
  {
    // The collection views itself as IDictionary, so adds and lookups use DictionaryBase's inner
    // hash table.
    m_diction = this;
    m_Root = root;
  }
  
  #region NOT IMPLEMENTED FUNCTIONS
  //---------------------------------------------------------------------------
  // Interface
  //---------------------------------------------------------------------------
  [DispId(50000)]
  [Description("Tests if the member with the long/Key key is contained in this collection.")]
  public bool Contains(long key)
  {
    // Keys are int stamp versions, so a long key is looked up as the matching int key.
    return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
  }

  //---------------------------------------------------------------------------
  [DispId(50001)]
  [Description("This method is empty and does nothing. It prevents from being executed.")]
  public new void Clear()
  {
    // Nothing to do here!!
  }
  #endregion NOT IMPLEMENTED FUNCTIONS

  //---------------------------------------------------------------------------
  [DispId(50002)]
  [Description("Init the collection with the object related to the parent only")]
  public void Init(DataObjectBase Parent)
  {
    try
    {
      // With a null Parent the earlier parent stays. With none at all, loading fails on m_Parent
      // and is rewrapped as a COMTreeException.
      if(Parent != null)
        m_Parent = Parent;
      this.InitializeCollection();
    }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }

  }

	protected virtual bool InitializeCollection()
	{
		// Rows are fetched only while the dictionary is empty, so later Init calls never reload,
		// even for another parent.
		if(this.Count == 0)
		{
			GetMembers();
			return true;
		}
		return false;
	}
    
  //---------------------------------------------------------------------------
  private void GetMembers()
  {
    try
    {
      // Selects the history rows for the parent's object type and its GUID text in upper case.
      DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
      foreach(DataRow dr in dt.Rows)
      {
        SsoManualGroupRoleHistory o = this.CreateMember(dr);
		    if(o != null)
			    this.AddMemberToCollection(o);
      }
    }
    catch(Exception ex)
    {
      throw ex;
    }
  }
  
  //------------------------------------------------------------------------------------
  internal void AddMemberToCollection(SsoManualGroupRoleHistory Obj)
  {
    // StampVersion is the key, so two rows with the same version make the hash table throw
    // ArgumentException and stop the load.
    m_diction.Add(Obj.StampVersion, Obj);
  }

  //---------------------------------------------------------------------------
  [DispId(50010)]
  [Description("Returns a SsoManualGroupRoleHistory by index. Returns null if no SsoManualGroupRoleHistory with the given index was found.")]
  public SsoManualGroupRoleHistory Item(int index)
  {
    // Indexes follow the hash table's own order, not version or time. Index 0 is the first entry
    // walked, and out-of-range values give null.
    int l = -1;
    SsoManualGroupRoleHistory m = null;
    SsoManualGroupRoleHistoriesEnumerator enume = GetEnumerator();
    while (enume.MoveNext())
    {
      l++;
      m = enume.Current;
      if(l == index)
        return m;
    }
    return null;
  }

  //------------------------------------------------------------------------------------
  private SsoManualGroupRoleHistoriesEnumerator GetEnumerator()
  {
    return new SsoManualGroupRoleHistoriesEnumerator(base.GetEnumerator());
  }

  //---------------------------------------------------------------------------
  [DispId(50011)]
  [Description("Returns a SsoManualGroupRoleHistory by time stamp.Returns null if no SsoManualGroupRoleHistory with the correct timestamp was found.")]
  public SsoManualGroupRoleHistory ItemByTime(System.DateTime Index)
  {
    return this.TimeStamp(Index);
  }

  //---------------------------------------------------------------------------
  private SsoManualGroupRoleHistory TimeStamp(DateTime TimeStamp)
  {  
    SsoManualGroupRoleHistory m = null;
    SsoManualGroupRoleHistoriesEnumerator enume = this.GetEnumerator();
    while (enume.MoveNext())
    {
      m = enume.Current;
      if(m != null)
      {
        // Matching needs equal ticks, so asking for 09:30:00 misses a stamp taken at 09:30:00.25.
        if(m.StampTime.Equals(TimeStamp))
          return m;
      }
    }
    return null;
  }
  
  //---------------------------------------------------------------------------
  [DispId(50012)]
  [Description("Returns a SsoManualGroupRoleHistory by version. Returns null if no SsoManualGroupRoleHistory with the given version was found.")]
  public SsoManualGroupRoleHistory GetHistoryByVersion(int Version)
  {
    SsoManualGroupRoleHistory o = null;
    SsoManualGroupRoleHistoriesEnumerator enume = GetEnumerator();
    while (enume.MoveNext())
    {
      o = enume.Current;
	    // Versions are compared one by one during the walk. The first equal StampVersion is
	    // returned, or null once the walk ends without one.
	    if (o.StampVersion == Version)
	    {
		    return o;
	    }
    }
    return null;
  }

  //---------------------------------------------------------------------------
  protected internal SsoManualGroupRoleHistory CreateMember(DataRow dr)
  {
    SsoManualGroupRoleHistory obj;
    // A new history object gets the root and parent, then RefreshStamp fills its stamp, including
    // the version that becomes its key.
    obj = new SsoManualGroupRoleHistory(m_Root, m_Parent);
    if(obj != null)
      obj.RefreshStamp(dr);
    return obj;
  }

  //---------------------------------------------------------------------------
  // Enumerator
  //---------------------------------------------------------------------------
  public class SsoManualGroupRoleHistoriesEnumerator
  {
    private IEnumerator baseEnumerator;

    public SsoManualGroupRoleHistoriesEnumerator(IEnumerator baseEnum)
    {
      baseEnumerator = baseEnum;
    }

  	public bool MoveNext()
    {
      return baseEnumerator.MoveNext();
    }

    public SsoManualGroupRoleHistory Current
    {
      get
      {
        object baseCurr = baseEnumerator.Current;
        // Dictionary enumeration yields DictionaryEntry items, so the value is unwrapped before
        // the cast.
        return (SsoManualGroupRoleHistory)(((DictionaryEntry)baseCurr).Value);
      }
    }

    public void Reset()
    {
      baseEnumerator.Reset();
    }
  }
  //---------------------------------------------------------------------------
  // EOC
  //---------------------------------------------------------------------------
}
}
