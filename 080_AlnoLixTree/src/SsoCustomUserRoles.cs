/*
 * Holds SsoCustomUserRole members keyed by Guid in m_diction, with typed access by id, by position
 * and through an enumerator. Members come from CreateMember, which builds one per DataRow through
 * the root's factory, or from Add, which creates a new member and links it to the owning
 * SsoCustomUser or SsoRole. RummageTrashcan exposes removed members as a separate read-only trash
 * collection.
 */
using System;
using System.Data;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
  public class SsoCustomUserRoles : DataCollectionBase
  {
    
    protected internal SsoCustomUserRoles(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
    {
    }
    
    #region Collection Members
    
    /// <summary>
    /// CheckTimeStamp and OnAccess run before the lookup. A null lookup result is returned as null,
    /// unless the root's IndexerThrowsException is set, in which case
    /// MemberDoesNotExistOrIsNotAccessibleException is thrown.
    /// </summary>
    public SsoCustomUserRole this[Guid key]
    {
			get
      {
        CheckTimeStamp();
        OnAccess();
        object value = m_diction[key];
        if ((value == null && Root().IndexerThrowsException))
        {
          throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
        }
        return (SsoCustomUserRole)value;
      }
    }

    /// <summary>
    /// Without an order list, the index counts along the enumerator, so Index 2 returns the third
    /// member it yields, and a negative or too large index gives null. With an order list, an Index
    /// at or beyond its Count first appends each dictionary id not yet listed under the next
    /// position. This makes members added after the list was built reachable. The id at Index is
    /// then resolved through the Guid indexer.
    /// </summary>
    public SsoCustomUserRole this[int Index]
    {
			get
      {
        int i = -1;
        SsoCustomUserRole current = null;
        if (m_orderlist == null)
        {
          SsoCustomUserRolesEnumerator enumarator = GetEnumerator();
          while (enumarator.MoveNext())
          {
            i++;
            current = enumarator.Current;
            if ((i == Index))
            {
              return current;
            }
          }
        }
        else
        {
          if ((Index >= m_orderlist.Count))
          {
            foreach (System.Collections.DictionaryEntry entry in m_diction)
            {
              DataObjectBase member = (DataObjectBase)entry.Value;
              Guid id = member.Identification();
              if (!m_orderlist.ContainsValue(id))
              {
                m_orderlist.Add(m_orderlist.Count, member.Identification());
              }
            }
          }
          if ((Index < m_orderlist.Count))
          {
            Guid id = m_orderlist[Index];
            return this[id];
          }
        }
        return null;
      }
    }
    #endregion Collection Members
    
    #region Enumerator
    public SsoCustomUserRolesEnumerator GetEnumerator()
    {
      this.CheckTimeStamp();
      this.OnAccess();
      return new SsoCustomUserRolesEnumerator(base.GetEnumerator());
    }

    /// <summary>
    /// Builds a read-only collection flagged as trash, with this collection's root and where
    /// clause, and fills it with the non-null members in m_trashcan. If none are held, it refreshes
    /// the trash collection from the store and stores each result back into m_trashcan for later
    /// calls; a failure there is logged and swallowed. An empty result is returned as null, not as
    /// an empty collection.
    /// </summary>
    public SsoCustomUserRoles RummageTrashcan()
    {
      CheckTimeStamp();
      OnAccess();
      SsoCustomUserRoles coll = new SsoCustomUserRoles(null, true);
      coll.m_isTrash = true;
      coll.Root(Root());
      coll.m_WhereClause = m_WhereClause;
      foreach(object e in m_trashcan)
      {
				SsoCustomUserRole member = (SsoCustomUserRole)((System.Collections.DictionaryEntry)e).Value;
        if ((member != null))
        {
          coll.m_diction.Add(member.Identification(), member);
        }
      }
      if ((coll.Count == 0))
      {
        try
        {
          coll.Refresh(true);
          foreach (DataObjectBase obj in coll)
          {
            m_trashcan[obj.Identification()] = obj;
          }
        }
        catch (Exception ex)
        {
          LOG.WriteError(ex);
        }
      }
      if ((coll.Count == 0))
      {
        return null;
      }
      return coll;
    }

    #endregion
    #region Identification

    public override string ObjectType()
    {
      return "SsoRoleAuthenticationObj";
    }
    
    internal override string IdentificationColumn()
    {
      return "ID";
    }
    
    internal override bool IsSsoMember()
    {
      return true;
    }
    
    internal override bool MultipleParentType()
    {
      return true;
    }
    #endregion Identification
    
    internal override bool CheckoutEnabled()
    {
      return true;
    }
    internal DataObjectBase Parent
    {
			get
      {
        return m_Parent;
      }
    }

    /// <summary>
    /// The id is parsed from the ID column with the Guid constructor. A member that is already
    /// valid or checked out keeps its field values; any other member is refreshed from dr. The
    /// status comes from StampStatus as an integer; any exception in that block is ignored, and
    /// PostInitialize is skipped with it.
    /// </summary>
    protected internal override DataObjectBase CreateMember(DataRow dr)
    {
      Guid id = new Guid(dr[IdentificationColumn()].ToString());
      SsoCustomUserRole member = Root().Factory.CreateSsoCustomUserRole(id, this, IsReadOnly);
      if ((member != null && !member.IsValid && !member.IsCheckedout))
      {
        member.Refresh(dr);
      }
      try
      {
        EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
        member.InitStatus(status, false);
        member.PostInitialize();
      }
      catch (Exception)
      {
      }
      return member;
    }

    public SsoCustomUserRole Add()
    {
      return Add(Guid.NewGuid());
    }

    /// <summary>
    /// A read-only collection throws CollectionIsReadOnlyException. Otherwise the new member is
    /// marked New, linked to the parent when that is an SsoCustomUser or an SsoRole,
    /// post-initialised and only then added. A null from the factory returns null, and nothing is
    /// added.
    /// </summary>
    public SsoCustomUserRole Add(Guid id)
    {
      OnAccess();
      SsoCustomUserRole result = null;
      if ((!this.IsReadOnly))
      {
        result = Root().Factory.CreateSsoCustomUserRole(id, this, IsReadOnly);
        if ((result != null))
        {
          result.InitStatus(EObjectStatus.New, true);
          if ((m_Parent is SsoCustomUser))
          {
            result.SsoCustomUser = (SsoCustomUser)m_Parent;
          }
          if ((m_Parent is SsoRole))
          {
            result.SsoRole = (SsoRole)m_Parent;
          }
          result.PostInitialize();
          this.AddMemberToCollection(result);
        }
      }
      else
      {
        throw new CollectionIsReadOnlyException(ObjectType());
      }
      return result;
    }

    #region SsoCustomUserRolesEnumerator
    /// <summary>
    /// Wraps the base dictionary enumerator; Current takes each DictionaryEntry and casts its Value
    /// to SsoCustomUserRole.
    /// </summary>
    public class SsoCustomUserRolesEnumerator
    {
			private System.Collections.IEnumerator baseEnumerator;

			public SsoCustomUserRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
        baseEnumerator = baseEnum;
      }

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoCustomUserRole Current
			{
				get
        {
          object obj = baseEnumerator.Current;
          return (SsoCustomUserRole)((System.Collections.DictionaryEntry)obj).Value;
				}
			}

			public void Reset()
			{
        baseEnumerator.Reset();
      }
    }
    #endregion
    
  }
}
