/*
 * Holds the ModelRule members of one parent, keyed by Guid in the inherited m_diction, and serves
 * them by Guid, by position or by case-insensitive name. Every public lookup and the enumerator
 * call CheckTimeStamp and OnAccess from the base class before touching members. Members come
 * either from data rows through CreateMember or from Add, which builds them with Root().Factory,
 * marks them New, links them to the parent and registers them with AddMemberToCollection.
 * RummageTrashcan exposes removed members as a separate read-only collection.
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
	/// Summary description for ModelRules.
	/// </summary>
  public class ModelRules : DataCollectionBase
  {
    protected internal ModelRules(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){}
    /// <summary>
    /// A missing key reads as null, and only becomes a MemberDoesNotExistOrIsNotAccessibleException
    /// when the root's IndexerThrowsException flag is set, so callers see either outcome.
    /// </summary>
    public ModelRule this[System.Guid key]
    {
      get
      {
        CheckTimeStamp();
        OnAccess();
        object dt = m_diction[key];
        if(dt == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
        return (ModelRule) dt;
      }
    }
    /// <summary>
    /// Without an order list, position is the dictionary's enumeration order. With one, positions
    /// map to Guids, and a request past its end first appends each unlisted dictionary member at
    /// the next free position. Example: three listed (0 to 2), five stored, Index 4: the two
    /// unlisted members take 3 and 4, then 4 resolves through the Guid indexer.
    /// </summary>
    public ModelRule this[int Index]
    {
      get
      {
        int i = -1;
        ModelRule obj = null;
        if (m_orderlist == null)
        {
          ModelRulesEnumerator enumerator = this.GetEnumerator ();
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
    public ModelRulesEnumerator GetEnumerator()
    {
      CheckTimeStamp();
      OnAccess();
      return new ModelRulesEnumerator(base.GetEnumerator());
    }
    /// <summary>
    /// The result is a new read-only collection with no parent, flagged as trash and sharing this
    /// collection's root and where clause, filled from the non-null entries of m_trashcan.
    /// </summary>
    public ModelRules RummageTrashcan()
    {
      CheckTimeStamp();
      OnAccess();
      ModelRules trash = new ModelRules(null, true);
      trash.m_isTrash = true;
      trash.Root(Root());
      trash.m_WhereClause = m_WhereClause;
      foreach(DictionaryEntry de in m_trashcan)
      {
        ModelRule d = (ModelRule)de.Value;
        if(d != null)
        {
          trash.m_diction.Add(d.Identification(), d);
        }
      }
      // With nothing cached, Refresh(true) loads the trash and each loaded member is stored back
      // into m_trashcan for later calls. A failure is only logged, and an empty result is returned
      // as null rather than as an empty collection.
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
    public ModelRule this[string memberName]
    {
      get
      {
        CheckTimeStamp();
        OnAccess();
        ModelRule member = Name(memberName);
        if(member == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
        return member;
      }
    }
    public bool ContainsName(string name)
    {
      return Name(name) != null;
    }

    /// <summary>
    /// Names are compared upper-cased, so "rule1" finds "RULE1". The first match in enumeration
    /// order wins, unnamed members are skipped and a null name finds nothing.
    /// </summary>
    private ModelRule Name(string membername)
    {
      if (membername == null)
        return null;

      ModelRule member = null;

      ModelRulesEnumerator enumerator = this.GetEnumerator ();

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


    public override string ObjectType(){return "ModelRule";}
    internal override string IdentificationColumn(){return "ID";}
    internal override bool IsSsoMember(){return false;}
    internal override bool MultipleParentType(){return true;}
    internal override bool CheckoutEnabled(){return true;}
    internal DataObjectBase Parent
    {
      get{return m_Parent;}
    }
    protected internal override DataObjectBase CreateMember(DataRow dr)
    {
      // The ID column text is parsed into the Guid, so a malformed value throws here. Row values
      // are applied only to a member that is neither valid nor checked out. Any exception from the
      // status and PostInitialize steps is discarded and the member is still returned.
      Guid id = new Guid(dr[IdentificationColumn()].ToString());
      ModelRule member = Root().Factory.CreateModelRule(id, this, IsReadOnly);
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
    public ModelRule Add()
    {
      return Add(System.Guid.NewGuid());
    }

    public ModelRule Add(Guid id)
    {
      OnAccess();
      ModelRule member = null;
      if(!IsReadOnly)
      {
        member = Root().Factory.CreateModelRule(id, this, IsReadOnly);
        if(member != null)
        {
          member.InitStatus(EObjectStatus.New, true);
          // When the parent is itself a ModelRule, the new rule inherits the parent's IDModel and
          // IDModelRuleGroup. Otherwise both fields take the parent's own identification.
          if(member.GetType() == m_Parent.GetType())
          {
            member.IDModel = ((ModelRule)m_Parent).IDModel;
          }
          else
          {
            member.IDModel = m_Parent.Identification();
          }
          if(member.GetType() == m_Parent.GetType())
          {
            member.IDModelRuleGroup = ((ModelRule)m_Parent).IDModelRuleGroup;
          }
          else
          {
            member.IDModelRuleGroup = m_Parent.Identification();
          }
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
    /// Unwraps each DictionaryEntry from the base enumerator into its ModelRule value. Name and the
    /// position indexer both walk members this way.
    /// </summary>
    public class ModelRulesEnumerator
    {
      private IEnumerator baseEnumerator;
      public ModelRulesEnumerator(IEnumerator baseEnum)
      {
        baseEnumerator=baseEnum;
      }
      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }
      public ModelRule Current
      {
        get
        {
          object current = baseEnumerator.Current;
          return (ModelRule) ((DictionaryEntry) current).Value;
        }
      }
      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }// class
  }
}
