/*
 * Holds the history versions of one parent object, keyed by StampVersion in DictionaryBase's
 * storage. Init stores the root and the parent. If the collection is still empty, it loads history
 * rows from the root's data layer for the parent's object type and upper-cased id; each row
 * becomes a member through the factory and RefreshStamp. Members are then found by position, by
 * exact stamp time or by version number, each time by walking the dictionary enumerator.
 */
using System;
using System.Data;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerConnect;

namespace AlnoLix.Tree
{
  public class ModelScriptParameterHistories : System.Collections.DictionaryBase
  {

    /// <summary>
    /// Pointing m_diction at this makes every dictionary operation here act on DictionaryBase's own
    /// storage.
    /// </summary>
    internal ModelScriptParameterHistories()
    {
      m_diction = this;
    }
    
    public bool Contains(Int64 key)
    {
      return m_diction.Contains(key);
    }

    public class ModelScriptParameterHistoriesEnumerator
    {
      public ModelScriptParameterHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
      {
        baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      public ModelScriptParameterHistory Current
      {
        get
        {
          System.Collections.DictionaryEntry entry = (System.Collections.DictionaryEntry)baseEnumerator.Current;
          return (ModelScriptParameterHistory)entry.Value;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }

      private System.Collections.IEnumerator baseEnumerator;
    }

    public void Clear()
    {
      //we may enable this method to clean up the collection, 
      //disabled because it could give undesired behaviour for the client.
    }

    /// <summary>
    /// Initializes the collection with the passed root object and optionally parent
    /// </summary>
    public void Init(Root root, DataObjectBase Parent)
    {
      // Init must run before any lookup, because loading needs m_Root and m_Parent. A null Parent
      // leaves any earlier parent in place.
      m_Root = root;
      if (Parent != null)
      {
        m_Parent = Parent;
      }

      InitializeCollection();
    }

    /// <summary>
    /// Loads only into an empty collection, so a second Init adds no duplicates. Returns whether
    /// loading ran.
    /// </summary>
    protected virtual bool InitializeCollection()
    {
      if (this.Count == 0)
      {
        this.GetMembers();
        return true;
      }
      return false;
    }
    private void GetMembers()
    {
      try
      {
        DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
        foreach (System.Data.DataRow dr in dt.Rows)
        {
          // Each row yields at most one member, and rows for which the factory gives null are
          // skipped.
          ModelScriptParameterHistory obj = this.CreateMember(dr);
          if (obj != null)
          {
            AddMemberToCollection(obj);
          }
        }

      }
      catch (Exception Ex)
      {
        throw Ex;
      }
    }
    /// <summary>
    /// Adds a member to the local list
    /// </summary>
    internal void AddMemberToCollection(ModelScriptParameterHistory Obj)
    {
      // Keyed by StampVersion, so a second member with the same version makes Add throw
      // ArgumentException.
      this.m_diction.Add(Obj.StampVersion, Obj);
    }

    /// <summary>
    /// Position follows the order in which DictionaryBase enumerates its entries, not the version
    /// numbers. i reaches 0 on the first member, and an index out of range gives null.
    /// </summary>
    public ModelScriptParameterHistory this[int index]
    {
      get
      {
        int i = -1;
        ModelScriptParameterHistory obj = null;

        ModelScriptParameterHistoriesEnumerator enumerator = this.GetEnumerator();
        while (enumerator.MoveNext())
        {
          i++;
          obj = enumerator.Current;
          if (i == index)
            return obj;
        }
        return null;
      }
    }

    private ModelScriptParameterHistoriesEnumerator GetEnumerator()
    {
      return new ModelScriptParameterHistoriesEnumerator(this.m_diction.GetEnumerator());
    }

    public ModelScriptParameterHistory this[System.DateTime Index]
    {
      get
      {
        return (TimeStamp(Index) );
      }
    }

    /// <summary>
    /// Returns the first member whose StampTime equals the given value exactly, or null; null
    /// members are skipped.
    /// </summary>
    private ModelScriptParameterHistory TimeStamp(System.DateTime TimeStamp)
    {
      ModelScriptParameterHistory item;
      ModelScriptParameterHistoriesEnumerator enumerator = this.GetEnumerator();
      while (enumerator.MoveNext())
      {
        item = enumerator.Current;
        if (item != null)
          if (item.StampTime.Equals(TimeStamp))
          {
            return item;
          }
      }
      return null;
    }

    /// <summary>
    /// Linear search by StampVersion; returns null when no version matches.
    /// </summary>
    public ModelScriptParameterHistory GetHistoryByVersion(int Version)
    {
      ModelScriptParameterHistory item;
      ModelScriptParameterHistoriesEnumerator enumerator = this.GetEnumerator();
      while (enumerator.MoveNext())
      {
        item = enumerator.Current;
        if (item.StampVersion == Version)
        {
          return item;
        }
      }
      return null;
    }


    /// <summary>
    /// The factory gets the root and the parent, and only the stamp data of the row is applied,
    /// through RefreshStamp.
    /// </summary>
    protected internal ModelScriptParameterHistory CreateMember(System.Data.DataRow dr)
    {
      ModelScriptParameterHistory member = this.m_Root.Factory.CreateModelScriptParameterHistory(this.m_Root, m_Parent);

      if (member != null)
      {
        member.RefreshStamp(dr);
      }

      return member;
    }

    private System.Collections.IDictionary m_diction;
    private Root m_Root;       // the root object
    private DataObjectBase m_Parent;
  }
}
