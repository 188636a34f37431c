/*
 * Holds the saved history versions of one parent object in a dictionary keyed by each entry's
 * StampVersion. Init records the parent and, only while the dictionary is empty, loads the
 * parent's history rows from the root's data layer, turning each row into a history object through
 * CreateMember. Entries are found by zero-based position, exact stamp time or version, each by a
 * linear walk through the nested enumerator, which unwraps dictionary entries to their values. The
 * Clear declared here does nothing, but it only hides the base method, so a call through a
 * DictionaryBase or IDictionary reference still empties the dictionary.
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
using AlnoLix.ServerLibrary;
#endregion

namespace AlnoLix.ComTree60
{
//---------------------------------------------------------------------------
// CLASS  SsoCustomGroupRoleHistories
//---------------------------------------------------------------------------
[ClassInterface(ClassInterfaceType.AutoDual)]
[ComVisible(true)]
[Guid("2664658f-c2af-4040-acc0-8cf666abed5d")]
[Description("The history collection object for data type SsoCustomGroupRole")]
public class SsoCustomGroupRoleHistories : DictionaryBase
{
  // Member
  private IDictionary m_diction;
  private Root m_Root;
  private DataObjectBase m_Parent; //SsoCustomGroupRole

  //---------------------------------------------------------------------------
  // Constructor 
  //---------------------------------------------------------------------------
  internal SsoCustomGroupRoleHistories(Root root)
  {
    // m_diction is this instance seen as IDictionary, so Add and Contains go through
    // DictionaryBase's interface members and its inner hash table.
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
      // A null Parent keeps whatever parent was set before. If none was ever set, loading fails on
      // m_Parent and surfaces as a COMTreeException.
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
		// Rows are loaded only while the dictionary is empty. A second Init with a different
		// parent updates m_Parent but keeps the members already loaded.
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
      // History rows are selected by the parent's object type and its GUID as upper-case text.
      DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
      foreach(DataRow dr in dt.Rows)
      {
        SsoCustomGroupRoleHistory o = this.CreateMember(dr);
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
  internal void AddMemberToCollection(SsoCustomGroupRoleHistory Obj)
  {
    // Entries are keyed by StampVersion. A second entry with the same version makes the hash table
    // throw ArgumentException, which ends the load and reaches Init's caller as a
    // COMTreeException.
    m_diction.Add(Obj.StampVersion, Obj);
  }

  //---------------------------------------------------------------------------
  [DispId(50010)]
  [Description("Returns a SsoCustomGroupRoleHistory by index. Returns null if no SsoCustomGroupRoleHistory with the given index was found.")]
  public SsoCustomGroupRoleHistory Item(int index)
  {
    // Positions follow the inner hash table's enumeration order, not version or time. The first
    // entry walked is index 0, and an out-of-range index returns null.
    int l = -1;
    SsoCustomGroupRoleHistory m = null;
    SsoCustomGroupRoleHistoriesEnumerator enume = GetEnumerator();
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
  private SsoCustomGroupRoleHistoriesEnumerator GetEnumerator()
  {
    return new SsoCustomGroupRoleHistoriesEnumerator(base.GetEnumerator());
  }

  //---------------------------------------------------------------------------
  [DispId(50011)]
  [Description("Returns a SsoCustomGroupRoleHistory by time stamp.Returns null if no SsoCustomGroupRoleHistory with the correct timestamp was found.")]
  public SsoCustomGroupRoleHistory ItemByTime(System.DateTime Index)
  {
    return this.TimeStamp(Index);
  }

  //---------------------------------------------------------------------------
  private SsoCustomGroupRoleHistory TimeStamp(DateTime TimeStamp)
  {  
    SsoCustomGroupRoleHistory m = null;
    SsoCustomGroupRoleHistoriesEnumerator enume = this.GetEnumerator();
    while (enume.MoveNext())
    {
      m = enume.Current;
      if(m != null)
      {
        // DateTime.Equals compares ticks, so the time must match exactly. A stamp of 10:00:00.5 is
        // not found by asking for 10:00:00.
        if(m.StampTime.Equals(TimeStamp))
          return m;
      }
    }
    return null;
  }
  
  //---------------------------------------------------------------------------
  [DispId(50012)]
  [Description("Returns a SsoCustomGroupRoleHistory by version. Returns null if no SsoCustomGroupRoleHistory with the given version was found.")]
  public SsoCustomGroupRoleHistory GetHistoryByVersion(int Version)
  {
    SsoCustomGroupRoleHistory o = null;
    SsoCustomGroupRoleHistoriesEnumerator enume = GetEnumerator();
    while (enume.MoveNext())
    {
      o = enume.Current;
	    if (o.StampVersion == Version)
	    {
		    return o;
	    }
    }
    return null;
  }

  //---------------------------------------------------------------------------
  protected internal SsoCustomGroupRoleHistory CreateMember(DataRow dr)
  {
    SsoCustomGroupRoleHistory obj;
    // Each history object gets the root and parent, then takes its stamp data from the row,
    // including the version used as its key.
    obj = new SsoCustomGroupRoleHistory(m_Root, m_Parent);
    if(obj != null)
      obj.RefreshStamp(dr);
    return obj;
  }

  //---------------------------------------------------------------------------
  // Enumerator
  //---------------------------------------------------------------------------
  public class SsoCustomGroupRoleHistoriesEnumerator
  {
    private IEnumerator baseEnumerator;

    public SsoCustomGroupRoleHistoriesEnumerator(IEnumerator baseEnum)
    {
      baseEnumerator = baseEnum;
    }

  	public bool MoveNext()
    {
      return baseEnumerator.MoveNext();
    }

    public SsoCustomGroupRoleHistory Current
    {
      get
      {
        object baseCurr = baseEnumerator.Current;
        // The base enumerator yields DictionaryEntry items, so the value is taken out and cast to
        // the history type.
        return (SsoCustomGroupRoleHistory)(((DictionaryEntry)baseCurr).Value);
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
