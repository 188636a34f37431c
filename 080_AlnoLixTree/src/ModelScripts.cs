/*
 * Holds the ModelScript members of one Model, keyed by Guid in the inherited m_diction, with
 * lookup by Guid, by position or by name ignoring case. Each public read and the enumerator run
 * CheckTimeStamp and OnAccess from the base class first. New scripts come from Add, which creates
 * them through Root().Factory, marks them New, sets IDModel to the parent's identification and
 * registers them. Loaded scripts come from data rows via CreateMember. RummageTrashcan returns
 * removed scripts as a read-only collection.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlTypes;
using System.Data.SqlClient;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary.Database;
using Torvodex.Common.Tools.IO;
using Torvodex.Common.Tools.Debug.Tracing;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for ModelScripts.
	/// </summary>
  public class ModelScripts : DataCollectionBase
  {
    protected internal ModelScripts(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){}
    /// <summary>
    /// An unknown Guid gives null unless the root's IndexerThrowsException is set, in which case
    /// the lookup throws.
    /// </summary>
    public ModelScript this[System.Guid key]
    {
      get
      {
        CheckTimeStamp();
        OnAccess();
        object dt = m_diction[key];
        if(dt == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
        return (ModelScript) dt;
      }
    }
    /// <summary>
    /// With an order list, a request beyond its length first appends every script not yet listed,
    /// numbered from the current count. Example: a list of 2 and a dictionary of 4, Index 3: two
    /// Guids are added as 2 and 3, and entry 3 is fetched by Guid. Without an order list the
    /// enumerator is counted through.
    /// </summary>
    public ModelScript this[int Index]
    {
      get
      {
        int i = -1;
        ModelScript obj = null;
        if (m_orderlist == null)
        {
          ModelScriptsEnumerator enumerator = this.GetEnumerator ();
          while ( enumerator.MoveNext() ) {i++;obj = enumerator.Current; if (i == Index) {return obj;}}
        }
        else
        {
          if(Index >= m_orderlist.Count)
          {
            foreach(DictionaryEntry de in m_diction)
            {
              DataObjectBase dob = (DataObjectBase)de.Value;
              Guid memberId = dob.Identification();
              if(!m_orderlist.ContainsValue(memberId))
              {
                m_orderlist.Add(m_orderlist.Count, dob.Identification());
              }
            }
          }
          if(Index < m_orderlist.Count)
          {
            Guid id = m_orderlist[Index];
            return this[id];
          }
        }
        return null;
      }
    }
    public ModelScriptsEnumerator GetEnumerator()
    {
      CheckTimeStamp();
      OnAccess();
      return new ModelScriptsEnumerator(base.GetEnumerator());
    }
    /// <summary>
    /// The trash view is read-only and parentless, carries the trash flag and copies this
    /// collection's root and where clause. Its first contents are the non-null scripts already held
    /// in m_trashcan.
    /// </summary>
    public ModelScripts RummageTrashcan()
    {
      CheckTimeStamp();
      OnAccess();
      ModelScripts trash = new ModelScripts(null, true);
      trash.m_isTrash = true;
      trash.Root(Root());
      trash.m_WhereClause = m_WhereClause;
      foreach(DictionaryEntry de in m_trashcan)
      {
        ModelScript d = (ModelScript)de.Value;
        if(d != null)
        {
          trash.m_diction.Add(d.Identification(), d);
        }
      }
      // An empty cache triggers Refresh(true), and whatever it loads is written back into
      // m_trashcan. Errors go to the log, and a collection that is still empty is returned as
      // null.
      if(trash.Count == 0)
      {
        try
        {
          trash.Refresh(true);
          foreach(DataObjectBase dob in trash) m_trashcan[dob.Identification()] = dob;
        }
        catch(Exception e)
        {
          LOG.WriteError(e);
        }
      }
      if(trash.Count == 0) return null;
      return trash;
    }
    public ModelScript this[string memberName]
    {
      get
      {
        CheckTimeStamp();
        OnAccess();
        ModelScript member = Name(memberName);
        if(member == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
        return member;
      }
    }
    public bool ContainsName(string name)
    {
      return Name(name) != null;
    }

    /// <summary>
    /// This is a case-insensitive linear search that returns the first script whose upper-cased
    /// name equals the upper-cased argument. A null argument returns null at once.
    /// </summary>
    private ModelScript Name(string membername)
    {
      if (membername == null)
        return null;

      ModelScript member = null;

      ModelScriptsEnumerator enumerator = this.GetEnumerator ();

      while ( enumerator.MoveNext () )
      {
        member = enumerator.Current;
        if (member != null && member.Name != null && member.Name.ToUpper().Equals(membername.ToUpper()))
        {
          return member;
        }
      }

      return null;
    }


    public override string ObjectType(){return "ModelScript";}
    internal override string IdentificationColumn(){return "ID";}
    internal override bool IsSsoMember(){return false;}
    internal override bool MultipleParentType(){return true;}
    internal override bool CheckoutEnabled(){return true;}
    /// <summary>
    /// This cast assumes the collection was constructed with a Model as its parent.
    /// </summary>
    internal Model Parent
    {
      get{return (Model) m_Parent;}
    }
    /// <summary>
    /// A malformed ID column throws while building the Guid. Row data refreshes the script only if
    /// it is not valid and not checked out. Status and PostInitialize failures are swallowed, so
    /// the script is returned regardless.
    /// </summary>
    protected internal override DataObjectBase CreateMember(DataRow dr)
    {
      Guid id = new Guid(dr[IdentificationColumn()].ToString());
      ModelScript member = Root().Factory.CreateModelScript(id, this, IsReadOnly);
      if(member!= null && !member.IsValid && !member.IsCheckedout) member.Refresh(dr);
      try
      {
        EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
        member.InitStatus(status, false);
        member.PostInitialize();
      }
      catch(Exception) {}
      return member;
    }
    public ModelScript Add()
    {
      return Add(System.Guid.NewGuid());
    }

    public ModelScript Add(Guid id)
    {
      OnAccess();
      ModelScript member = null;
      if(!IsReadOnly)
      {
        // Creation is allowed only on a writable collection; a read-only one throws
        // CollectionIsReadOnlyException instead.
        member = Root().Factory.CreateModelScript(id, this, IsReadOnly);
        if(member != null)
        {
          member.InitStatus(EObjectStatus.New, true);
          member.IDModel = m_Parent.Identification();
          member.PostInitialize();
          AddMemberToCollection(member);
        }

      }
      else
      {
        throw new CollectionIsReadOnlyException(this.ObjectType());
      }

      return member;
    }

    /// <summary>
    /// Turns the base enumerator's DictionaryEntry items into typed ModelScript values.
    /// </summary>
    public class ModelScriptsEnumerator
    {
      private IEnumerator baseEnumerator;
      public ModelScriptsEnumerator(IEnumerator baseEnum)
      {
        baseEnumerator=baseEnum;
      }
      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }
      public ModelScript Current
      {
        get
        {
          object current = baseEnumerator.Current;
          return (ModelScript) ((DictionaryEntry) current).Value;
        }
      }
      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }// class
  }
}
