/*
 * Holds the stored history entries of one parent data object, keyed by StampVersion. Init records
 * root and parent and, when the dictionary is empty, loads it from the rows
 * Root.Data.SelectHistoryIDs returns for that parent. Each row is turned into an entry by the
 * root's factory and RefreshStamp. Lookups by position, time or version use a typed enumerator
 * over the entries, so Init has to come first.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{

  public class VisualFrameworkToolBarItemHistories : DictionaryBase
  {
    /// <summary>
    /// Refers to this instance so that Add and Contains use DictionaryBase's IDictionary members
    /// and their key checks.
    /// </summary>
    private IDictionary m_diction;
    private Root m_Root;
    private DataObjectBase m_Parent;

    internal VisualFrameworkToolBarItemHistories() : base()
    {
      this.m_diction = this;
    }

    public bool Contains(long key)
    {
      // Without the range check a long such as 4294967298 would truncate to 2 and find version 2.
      return key >= int.MinValue && key <= int.MaxValue && this.m_diction.Contains((int)key);
    }

    public void Clear()
    {
      // Not supported
    }

    #region Init methodes

    public void Init(Root root, DataObjectBase Parent)
    {
      this.m_Root = root;

      // Passing null keeps the previous parent, which on the first call is still null, although
      // GetMembers reads it.
      if(Parent != null) {
        this.m_Parent = Parent;
      }
      InitializeCollection();
    }

    protected virtual bool InitializeCollection()
    {
      // A collection that already holds entries is not reloaded, so calling Init again neither
      // queries nor adds versions twice.
      if (this.Count == 0) {
        GetMembers();
        return true;
      }
      return false;
    }

    private void GetMembers()
    {
      try {
        // The query takes the parent's object type and its identification as an upper-cased
        // string.
        DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
        foreach (DataRow dr in dt.Rows)
        {
          VisualFrameworkToolBarItemHistory obj = CreateMember(dr);
          // A null from the factory means that row is not added.
          if(obj != null)
            AddMemberToCollection(obj);
        }
      } catch (Exception ex) {
        throw ex;
      }
    }

    internal void AddMemberToCollection(VisualFrameworkToolBarItemHistory Obj)
    {
      // A version already present makes DictionaryBase throw ArgumentException, which stops the
      // loading loop.
      this.m_diction.Add(Obj.StampVersion, Obj);
    }
    #endregion
    #region Indexers

    public VisualFrameworkToolBarItemHistory this[int index]
    {
      get
      {
        // The index follows the Hashtable's enumeration order rather than version order; an
        // out-of-range or negative index gives null.
        int Ind = -1;
        VisualFrameworkToolBarItemHistory Obj = null;
        VisualFrameworkToolBarItemHistoriesEnumerator oEnum = GetEnumerator();
        while (oEnum.MoveNext()) {
          Ind++;
          Obj = oEnum.Current;
          if(Ind == index)
            return Obj;
        }
        return null;
      }
    }

    private VisualFrameworkToolBarItemHistoriesEnumerator GetEnumerator()
    {
      return new VisualFrameworkToolBarItemHistoriesEnumerator(base.GetEnumerator());
    }

    public VisualFrameworkToolBarItemHistory this[System.DateTime Index]
    {
      get
      {
        return TimeStamp(Index);
      }
    }

    private VisualFrameworkToolBarItemHistory TimeStamp(System.DateTime TimeStamp)
    {
      VisualFrameworkToolBarItemHistory Obj = null;
      VisualFrameworkToolBarItemHistoriesEnumerator oEnum = GetEnumerator();
      while (oEnum.MoveNext()) {
        Obj = oEnum.Current;
        if(Obj != null) {
          // Returns the first entry with an equal StampTime, or null if none matches.
          if(Obj.StampTime.Equals(TimeStamp)) {
            return Obj;
          }
        }
      }
      return null;
    }

    public VisualFrameworkToolBarItemHistory GetHistoryByVersion(int Version)
    {
      VisualFrameworkToolBarItemHistory Obj = null;
      VisualFrameworkToolBarItemHistoriesEnumerator oEnum = GetEnumerator();
      // Walks all entries rather than looking the version up as a key.
      while (oEnum.MoveNext()) {
        Obj = oEnum.Current;
        if(Obj.StampVersion == Version) {
          return Obj;
        }
      }
      return null;
    }

    #endregion

    #region local classes

    public class VisualFrameworkToolBarItemHistoriesEnumerator
    {
      private System.Collections.IEnumerator baseEnumerator;

      public VisualFrameworkToolBarItemHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
      {
        this.baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      public VisualFrameworkToolBarItemHistory Current
      {
        get {
          object obj = baseEnumerator.Current;
          // The base enumerator yields DictionaryEntry values; the history object sits in Value.
          return (VisualFrameworkToolBarItemHistory)((System.Collections.DictionaryEntry)obj).Value;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }

    protected internal VisualFrameworkToolBarItemHistory CreateMember(DataRow dr)
    {
      // Needs m_Root and m_Parent from Init; RefreshStamp copies the row's stamp data into the new
      // entry.
      VisualFrameworkToolBarItemHistory Obj = m_Root.Factory.CreateVisualFrameworkToolBarItemHistory(m_Root, m_Parent);
      if (Obj != null) {
        Obj.RefreshStamp(dr);
      }
      return Obj;
    }

    #endregion
  }

}
