/*
 * Loads and indexes the stored history versions of one parent object. Init records the root and
 * parent. If the dictionary is still empty, GetMembers asks Root.Data.SelectHistoryIDs for the
 * rows matching the parent's object type and upper-cased Guid. Each row becomes a
 * ModelSQLListHistory through the root's factory and RefreshStamp, and is stored under its
 * StampVersion. Lookups by position, stamp time or version then scan these entries.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;


namespace AlnoLix.Tree
{
  //******************************** HISTORY *********************************
  public class ModelSQLListHistories : DictionaryBase
  {
    /// <summary>
    /// Points at this instance, so adds go through DictionaryBase's own dictionary.
    /// </summary>
    private IDictionary m_diction;
    private Root m_Root;
    private DataObjectBase m_Parent;
    internal ModelSQLListHistories()
    {
      m_diction = this;
    }

    /// <summary>
    /// The range test stops an out-of-range long from wrapping on the cast. 4294967297 would become
    /// 1 and could match version 1, but here it returns false.
    /// </summary>
    public bool Contains(long key)
    {
      return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
    }

    public void Clear()
    {
    }

    /// <summary>
    /// A null Parent keeps any parent set earlier. Loading happens only while the dictionary is
    /// empty, so a repeated Init does not reload.
    /// </summary>
    public void Init(Root root, DataObjectBase Parent)
    {
      m_Root = root;
      if (Parent != null)
      {
        m_Parent = Parent;
      }
      InitializeCollection();
    }

    protected virtual bool InitializeCollection()
    {
      if(Count == 0)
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
        DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
        foreach (DataRow dr in dt.Rows)
        {
          ModelSQLListHistory member = this.CreateMember(dr);
          if(member!=null) AddMemberToCollection(member);
        }
      }
      catch (Exception e)
      {
        throw e;
      }
    }

    /// <summary>
    /// Entries are keyed by StampVersion, so two rows with the same version make Add throw an
    /// ArgumentException.
    /// </summary>
    internal void AddMemberToCollection(ModelSQLListHistory Obj)
    {
      m_diction.Add(Obj.StampVersion, Obj);
    }
    /// <summary>
    /// Position follows the hashtable's enumeration order, which is not guaranteed to match version
    /// order. An index outside the range yields null.
    /// </summary>
    public ModelSQLListHistory this[int index] 
    {
      get
      {
        int i=-1;
        ModelSQLListHistory dob = null;
        ModelSQLListHistoriesEnumerator enumerator = this.GetEnumerator ();
        while ( enumerator.MoveNext() )
        {
          i++;
          dob = enumerator.Current;
          if (i == index) { return dob; }
        }
        return null;
      }
    }
    private ModelSQLListHistoriesEnumerator GetEnumerator()
    {
      return new ModelSQLListHistoriesEnumerator(base.GetEnumerator());
    }

    public ModelSQLListHistory this[DateTime Index]
    {
      get
      { return TimeStamp(Index); }
    }

    /// <summary>
    /// StampTime must equal the argument exactly. The first hit is returned, or null if none
    /// matches.
    /// </summary>
    private ModelSQLListHistory TimeStamp(DateTime TimeStamp)
    {
      ModelSQLListHistory dobs = null;

      ModelSQLListHistoriesEnumerator enumerator = this.GetEnumerator ();
      while ( enumerator.MoveNext() )
      {
        dobs = enumerator.Current;
        if(dobs!=null)
        {
          if(dobs.StampTime.Equals(TimeStamp))
          {
            return dobs;
          }
        }
      }
      return null;
    }
    public ModelSQLListHistory GetHistoryByVersion(int Version)
    {
      ModelSQLListHistory dobs = null;
      ModelSQLListHistoriesEnumerator enumerator = this.GetEnumerator ();
      while ( enumerator.MoveNext() )
      {
        dobs = enumerator.Current;
        if(dobs.StampVersion == Version)
        {
          return dobs;
        }
      }
      return null;
    }

    protected internal ModelSQLListHistory CreateMember(DataRow dr)
    {
      ModelSQLListHistory obj = m_Root.Factory.CreateModelSQLListHistory(m_Root, m_Parent);
      if(obj != null) obj.RefreshStamp(dr);
      return obj;
    }

    public class ModelSQLListHistoriesEnumerator
    {
      private IEnumerator baseEnumerator;
      public ModelSQLListHistoriesEnumerator(IEnumerator baseEnum)
      {
        baseEnumerator = baseEnum;
      }
      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }
      public ModelSQLListHistory Current
      {
        get
        {
          object current = baseEnumerator.Current;
          return (ModelSQLListHistory) ((DictionaryEntry) current).Value;
        }
      }
      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }
  }
}
