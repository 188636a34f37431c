/*
 * Holds the ModelSubcube members of one ModelCube, stored by Guid in the inherited m_diction and
 * found by Guid, by position or by name without regard to case. Reads and enumeration pass through
 * CheckTimeStamp and OnAccess from the base class first. Add makes a subcube through
 * Root().Factory, marks it New, points IDModelCube at the parent cube and registers it.
 * CreateMember builds subcubes from data rows. RummageTrashcan gives removed subcubes back as a
 * read-only collection.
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
	/// Summary description for ModelSubcubes.
	/// </summary>
  public class ModelSubcubes : DataCollectionBase
  {
    protected internal ModelSubcubes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){}
    /// <summary>
    /// If the Guid is absent, the result is null. The lookup throws only when the root's
    /// IndexerThrowsException is on.
    /// </summary>
    public ModelSubcube this[System.Guid key]
    {
      get
      {
        CheckTimeStamp();
        OnAccess();
        object dt = m_diction[key];
        if(dt == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
        return (ModelSubcube) dt;
      }
    }
    /// <summary>
    /// If an order list exists and the index reaches past it, each unlisted subcube is first
    /// appended under the next number. Example: list of 1, dictionary of 3, Index 2: the other two
    /// get 1 and 2, then the Guid at 2 is resolved. Without an order list, the enumerator is walked
    /// and counted.
    /// </summary>
    public ModelSubcube this[int Index]
    {
      get
      {
        int i = -1;
        ModelSubcube obj = null;
        if (m_orderlist == null)
        {
          ModelSubcubesEnumerator enumerator = this.GetEnumerator ();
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
    public ModelSubcubesEnumerator GetEnumerator()
    {
      CheckTimeStamp();
      OnAccess();
      return new ModelSubcubesEnumerator(base.GetEnumerator());
    }
    /// <summary>
    /// The copy has no parent, is read-only and marked as trash, and reuses this collection's root
    /// and where clause. It starts from the non-null subcubes in m_trashcan.
    /// </summary>
    public ModelSubcubes RummageTrashcan()
    {
      CheckTimeStamp();
      OnAccess();
      ModelSubcubes trash = new ModelSubcubes(null, true);
      trash.m_isTrash = true;
      trash.Root(Root());
      trash.m_WhereClause = m_WhereClause;
      foreach(DictionaryEntry de in m_trashcan)
      {
        ModelSubcube d = (ModelSubcube)de.Value;
        if(d != null)
        {
          trash.m_diction.Add(d.Identification(), d);
        }
      }
      // When nothing is cached, Refresh(true) fetches the trash and the results are cached back
      // into m_trashcan. A failure is logged, and an empty outcome is returned as null.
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
    public ModelSubcube this[string memberName]
    {
      get
      {
        CheckTimeStamp();
        OnAccess();
        ModelSubcube member = Name(memberName);
        if(member == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
        return member;
      }
    }
    public bool ContainsName(string name)
    {
      return Name(name) != null;
    }

    /// <summary>
    /// Upper-cases both sides and returns the first equal name in enumeration order. Subcubes
    /// without a name never match.
    /// </summary>
    private ModelSubcube Name(string membername)
    {
      if (membername == null)
        return null;

      ModelSubcube member = null;

      ModelSubcubesEnumerator enumerator = this.GetEnumerator ();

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


    public override string ObjectType(){return "ModelSubcube";}
    internal override string IdentificationColumn(){return "ID";}
    internal override bool IsSsoMember(){return false;}
    internal override bool MultipleParentType(){return true;}
    internal override bool CheckoutEnabled(){return true;}
    /// <summary>
    /// This cast requires the parent passed to the constructor to be a ModelCube.
    /// </summary>
    internal ModelCube Parent
    {
      get{return (ModelCube) m_Parent;}
    }
    /// <summary>
    /// The Guid comes from the ID column's text. Row values are used only for a subcube that is not
    /// valid and not checked out. Errors while applying StampStatus or PostInitialize are ignored,
    /// and the subcube is returned anyway.
    /// </summary>
    protected internal override DataObjectBase CreateMember(DataRow dr)
    {
      Guid id = new Guid(dr[IdentificationColumn()].ToString());
      ModelSubcube member = Root().Factory.CreateModelSubcube(id, this, IsReadOnly);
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
    public ModelSubcube Add()
    {
      return Add(System.Guid.NewGuid());
    }

    /// <summary>
    /// A read-only collection refuses creation with CollectionIsReadOnlyException. Otherwise the
    /// factory result, when non-null, is initialised and added.
    /// </summary>
    public ModelSubcube Add(Guid id)
    {
      OnAccess();
      ModelSubcube member = null;
      if(!IsReadOnly)
      {
        member = Root().Factory.CreateModelSubcube(id, this, IsReadOnly);
        if(member != null)
        {
          member.InitStatus(EObjectStatus.New, true);
          member.IDModelCube = m_Parent.Identification();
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
    /// Each DictionaryEntry from the base enumerator is cast to its ModelSubcube value.
    /// </summary>
    public class ModelSubcubesEnumerator
    {
      private IEnumerator baseEnumerator;
      public ModelSubcubesEnumerator(IEnumerator baseEnum)
      {
        baseEnumerator=baseEnum;
      }
      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }
      public ModelSubcube Current
      {
        get
        {
          object current = baseEnumerator.Current;
          return (ModelSubcube) ((DictionaryEntry) current).Value;
        }
      }
      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }// class
  }
}
