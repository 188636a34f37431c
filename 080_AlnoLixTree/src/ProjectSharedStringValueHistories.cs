/*
 * Keeps the history entries of one parent object in a dictionary keyed by each entry's
 * StampVersion. Init records the root and parent and, only when the collection is empty, queries
 * the history IDs for that parent. Each row is turned into an entry through the factory and
 * RefreshStamp. Lookups by position, by time stamp and by version all scan the enumerator
 * linearly.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
  public class ProjectSharedStringValueHistories : DictionaryBase
  {
    private IDictionary m_diction;
    private Root m_Root;
    private DataObjectBase m_Parent;

    internal ProjectSharedStringValueHistories()
    {
      // DictionaryBase implements IDictionary explicitly, so Add and Contains run through this
      // interface reference to the same object.
      m_diction = this;
    }

    /// <summary>
    /// The range test keeps out-of-range values from wrapping in the cast. For example, 4294967297
    /// would otherwise become 1 and could match version 1.
    /// </summary>
    public bool Contains(long key) { return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key); }
    /// <summary>
    /// This hides the base Clear with an empty body, so calling Clear through this type leaves
    /// every entry in place.
    /// </summary>
    public void Clear() { }

    /// <summary>
    /// A null Parent keeps any earlier parent. The first Init needs a non-null Parent, because
    /// GetMembers reads m_Parent.
    /// </summary>
    public void Init(Root root, DataObjectBase Parent)
    {
      m_Root = root;
      if (Parent != null) m_Parent = Parent;
      InitializeCollection();
    }

    /// <summary>
    /// Loads only when empty and returns whether a load ran, so repeated Init calls do not add
    /// entries twice.
    /// </summary>
    protected virtual bool InitializeCollection()
    {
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
        // The query is keyed by the parent's object type and its upper-cased ID.
        DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
        foreach (DataRow dr in dt.Rows)
        {
          ProjectSharedStringValueHistory member = this.CreateMember(dr);
          if (member != null) AddMemberToCollection(member);
        }
      }
      catch (Exception ex)
      {
        throw ex;
      }
    }

    /// <summary>
    /// A second entry with the same StampVersion makes the dictionary's Add throw
    /// ArgumentException.
    /// </summary>
    internal void AddMemberToCollection(ProjectSharedStringValueHistory Obj)
    {
      m_diction.Add(Obj.StampVersion, Obj);
    }

    /// <summary>
    /// Position follows the dictionary's enumeration order, not version order. A negative or
    /// too-large index returns null.
    /// </summary>
    public ProjectSharedStringValueHistory this[int index]
    {
      get
      {
        int n = -1;
        ProjectSharedStringValueHistory tb = null;

        ProjectSharedStringValueHistoriesEnumerator enumerator = this.GetEnumerator();
        while (enumerator.MoveNext())
        {
          n++;
          tb = enumerator.Current;

          if (n == index)
          {
            return tb;
          }
        }
        return null;
      }
    }

    private ProjectSharedStringValueHistoriesEnumerator GetEnumerator()
    {
      return new ProjectSharedStringValueHistoriesEnumerator(base.GetEnumerator());
    }

    /// <summary>
    /// Returns the first entry whose StampTime equals the given value exactly, or null when none
    /// does.
    /// </summary>
    public ProjectSharedStringValueHistory this[DateTime Index]
    {
      get
      {
        return TimeStamp(Index);
      }
    }

    private ProjectSharedStringValueHistory TimeStamp(DateTime TimeStamp)
    {
      ProjectSharedStringValueHistory tb = null;
      ProjectSharedStringValueHistoriesEnumerator enumerator = this.GetEnumerator();
      while (enumerator.MoveNext())
      {
        tb = enumerator.Current;

        if (tb != null)
        {
          if (tb.StampTime.Equals(TimeStamp)) return tb;
        }
      }
      return null;
    }

    public ProjectSharedStringValueHistory GetHistoryByVersion(int Version)
    {
      ProjectSharedStringValueHistory tb = null;

      ProjectSharedStringValueHistoriesEnumerator enumerator = this.GetEnumerator();
      while (enumerator.MoveNext())
      {
        tb = enumerator.Current;

        if (tb.StampVersion == Version)
          return tb;
      }
      return null;
    }

    /// <summary>
    /// The factory receives the root and parent; the entry is filled by RefreshStamp from the
    /// history-ID row.
    /// </summary>
    protected internal ProjectSharedStringValueHistory CreateMember(DataRow dr)
    {
      ProjectSharedStringValueHistory tb = m_Root.Factory.CreateProjectSharedStringValueHistory(m_Root, m_Parent);

      if (tb != null)
        tb.RefreshStamp(dr);

      return tb;
    }

    /// <summary>
    /// Wraps the base enumerator and casts each DictionaryEntry's Value to
    /// ProjectSharedStringValueHistory.
    /// </summary>
    public class ProjectSharedStringValueHistoriesEnumerator
    {
      IEnumerator baseEnumerator;

      public ProjectSharedStringValueHistoriesEnumerator(IEnumerator baseEnum)
      {
        baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      public ProjectSharedStringValueHistory Current
      {
        get
        {
          object current = baseEnumerator.Current;
          return (ProjectSharedStringValueHistory)((DictionaryEntry)current).Value;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }

    }
  }
}
