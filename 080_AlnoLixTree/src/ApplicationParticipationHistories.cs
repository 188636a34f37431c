/*
 * Loads and holds the stored history entries of one parent data object, keyed by each entry's
 * StampVersion. Init takes the root and parent, then fills the dictionary once from the rows that
 * Root.Data.SelectHistoryIDs returns for the parent. Each row becomes an entry through the root's
 * factory and RefreshStamp. Lookups by position, time and version all walk one typed enumerator,
 * and Init must run first.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{

  public class ApplicationParticipationHistories : DictionaryBase
  {
    /// <summary>
    /// Points at this instance, so additions and key checks go through DictionaryBase's IDictionary
    /// implementation.
    /// </summary>
    private IDictionary m_diction;
    private Root m_Root;
    private DataObjectBase m_Parent;

    internal ApplicationParticipationHistories() : base()
    {
      this.m_diction = this;
    }

    public bool Contains(long key)
    {
      // The range check keeps the cast from wrapping: 4294967297 would otherwise become 1 and
      // match version 1.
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

      // A null Parent keeps any earlier parent; on a first call m_Parent stays null, yet
      // GetMembers needs it set.
      if(Parent != null) {
        this.m_Parent = Parent;
      }
      InitializeCollection();
    }

    protected virtual bool InitializeCollection()
    {
      // Loads only into an empty collection, so a repeated Init on a filled one does not query
      // again or add the same versions twice.
      if (this.Count == 0) {
        GetMembers();
        return true;
      }
      return false;
    }

    private void GetMembers()
    {
      try {
        // The parent's identification is sent as an upper-cased string together with its object
        // type.
        DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
        foreach (DataRow dr in dt.Rows)
        {
          ApplicationParticipationHistory obj = CreateMember(dr);
          // Rows for which the factory returns null are skipped.
          if(obj != null)
            AddMemberToCollection(obj);
        }
      } catch (Exception ex) {
        throw ex;
      }
    }

    internal void AddMemberToCollection(ApplicationParticipationHistory Obj)
    {
      // DictionaryBase throws ArgumentException on a second entry with the same version, which
      // ends the load loop.
      this.m_diction.Add(Obj.StampVersion, Obj);
    }
    #endregion
    #region Indexers

    public ApplicationParticipationHistory this[int index]
    {
      get
      {
        // Positions count along the Hashtable's enumeration order, not version order; a negative
        // or too large index returns null.
        int Ind = -1;
        ApplicationParticipationHistory Obj = null;
        ApplicationParticipationHistoriesEnumerator oEnum = GetEnumerator();
        while (oEnum.MoveNext()) {
          Ind++;
          Obj = oEnum.Current;
          if(Ind == index)
            return Obj;
        }
        return null;
      }
    }

    private ApplicationParticipationHistoriesEnumerator GetEnumerator()
    {
      return new ApplicationParticipationHistoriesEnumerator(base.GetEnumerator());
    }

    public ApplicationParticipationHistory this[System.DateTime Index]
    {
      get
      {
        return TimeStamp(Index);
      }
    }

    private ApplicationParticipationHistory TimeStamp(System.DateTime TimeStamp)
    {
      ApplicationParticipationHistory Obj = null;
      ApplicationParticipationHistoriesEnumerator oEnum = GetEnumerator();
      while (oEnum.MoveNext()) {
        Obj = oEnum.Current;
        if(Obj != null) {
          // The first entry whose StampTime equals the argument is returned; with no match the
          // result is null.
          if(Obj.StampTime.Equals(TimeStamp)) {
            return Obj;
          }
        }
      }
      return null;
    }

    public ApplicationParticipationHistory GetHistoryByVersion(int Version)
    {
      ApplicationParticipationHistory Obj = null;
      ApplicationParticipationHistoriesEnumerator oEnum = GetEnumerator();
      // Scans every entry instead of using the version key directly.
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

    public class ApplicationParticipationHistoriesEnumerator
    {
      private System.Collections.IEnumerator baseEnumerator;

      public ApplicationParticipationHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
      {
        this.baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      public ApplicationParticipationHistory Current
      {
        get {
          object obj = baseEnumerator.Current;
          // Each base item is a DictionaryEntry whose Value holds the history object.
          return (ApplicationParticipationHistory)((System.Collections.DictionaryEntry)obj).Value;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }

    protected internal ApplicationParticipationHistory CreateMember(DataRow dr)
    {
      // Relies on m_Root and m_Parent from Init; RefreshStamp then fills the new entry's stamp
      // fields from the row.
      ApplicationParticipationHistory Obj = m_Root.Factory.CreateApplicationParticipationHistory(m_Root, m_Parent);
      if (Obj != null) {
        Obj.RefreshStamp(dr);
      }
      return Obj;
    }

    #endregion
  }

}
