/*
 * Holds SsoPropertyDataType objects keyed by Guid and lets callers reach them by Guid, by
 * position, by name ignoring case, or by an ESsoPropertyDataType value. Members come in two ways.
 * CreateMember asks the root's factory for the object and fills it from a data row. Add creates a
 * member in the New state. Lookups by Guid, name and enumeration value call CheckTimeStamp and
 * OnAccess first; a missing member yields null or throws, depending on the root's
 * IndexerThrowsException flag. RummageTrashcan builds a separate read-only collection of removed
 * members, and the nested enumerator turns the base dictionary enumeration into typed members.
 */
using System;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Database.DWCoreDatabase;
using AlnoLix.ServerLibrary;
using AlnoLix.LogAPI;

namespace AlnoLix.Tree
{

  /// <summary>
  /// A strongly typed collection of <see cref="SsoPropertyDataType"/>.
  /// </summary>

  public class SsoPropertyDataTypes : DataCollectionBase
  {

    protected internal SsoPropertyDataTypes(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
    {
    }

    /// <summary>
    /// Direct dictionary lookup by Guid. When the result is null and the root's
    /// IndexerThrowsException flag is set, it throws MemberDoesNotExistOrIsNotAccessibleException
    /// naming the object type and the key; otherwise it returns null.
    /// </summary>
    public SsoPropertyDataType this[System.Guid key]
    {
      get
      {
        CheckTimeStamp();
        OnAccess();
        object obj = m_diction[key];
        if (obj == null && Root ().IndexerThrowsException)
        {
          throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
        }
        return (SsoPropertyDataType)obj;
      }
    }

    /// <summary>
    /// Positional access. Without an order list it walks the enumerator and counts from -1, so
    /// Index 2 returns the third member met. A negative or too large Index runs past the end and
    /// returns null.
    /// </summary>
    public SsoPropertyDataType this[int Index]
    {
      get
      {
        int i = -1;
        SsoPropertyDataType obj = null;
        if (m_orderlist == null)
        {
          SsoPropertyDataTypesEnumerator enm = GetEnumerator();
          while (enm.MoveNext())
          {
            i++;
            obj = enm.Current;
            if (i == Index)
              return obj;

          }
        }
        else
        {
          // The order list can lag behind the dictionary. If it has 2 entries while the dictionary
          // holds 3, a request for Index 2 appends the unlisted member under key 2 before the
          // lookup below.
          if (Index >= m_orderlist.Count)
          {
            foreach (System.Collections.DictionaryEntry de in m_diction)
            {
              DataObjectBase member = (DataObjectBase)de.Value;
              System.Guid id = member.Identification();
              if (!m_orderlist.ContainsValue(id))
                m_orderlist.Add(m_orderlist.Count, member.Identification());
            }
          }
          if (Index < m_orderlist.Count)
          {
            System.Guid key = m_orderlist[Index];
            return this[key];
          }
        }
        return null;
      }
    }

    public SsoPropertyDataTypesEnumerator GetEnumerator()
    {

      CheckTimeStamp();
      OnAccess();
      return new SsoPropertyDataTypesEnumerator(base.GetEnumerator());
    }

    /// <summary>
    /// Returns members removed from this collection as a new read-only, parentless collection
    /// flagged as trash, sharing this collection's root and where clause.
    /// </summary>
    public SsoPropertyDataTypes RummageTrashcan()
    {
      CheckTimeStamp();
      OnAccess();
      SsoPropertyDataTypes newTrash = new SsoPropertyDataTypes(null, true);
      newTrash.m_isTrash = true;
      newTrash.Root(Root());
      newTrash.m_WhereClause = m_WhereClause;

      // first iterate trashcan of this list and fill the new trash with it
      foreach (object objDE in m_trashcan)
      {
        SsoPropertyDataType obj = (SsoPropertyDataType)((System.Collections.DictionaryEntry)objDE).Value;
        if (obj != null)
        {
          newTrash.m_diction.Add(obj.Identification(), obj);
        }
      }

      // When the local trashcan held nothing, the trash collection loads itself through
      // Refresh(true), and any failure there is only logged.
      if (newTrash.Count == 0)
      {
        try
        {
          newTrash.Refresh(true);

          foreach (DataObjectBase obj in newTrash)
          {
            // Stores each loaded member in this collection's trashcan, so a later call is served
            // from the first loop without another refresh.
            m_trashcan[obj.Identification()] = obj;
          }
        }
        catch (System.Exception ex)
        {
          Log.LOG.WriteError(ex);
        }
      }

      // Callers get null, not an empty collection, when no trashed member was found.
      if (newTrash.Count == 0)
      {
        return null;
      }
      else
      {
        return newTrash;
      }
    }

    public SsoPropertyDataType this[string memberName]
    {
      get
      {
        CheckTimeStamp();
        OnAccess();
        SsoPropertyDataType obj = Name(memberName);
        if (obj == null && Root ().IndexerThrowsException)
        {
          throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
        }
        return obj;
      }
    }

    public bool ContainsName(string name)
    {
      return ! (Name(name) == null);
    }

    /// <summary>
    /// Linear search through the enumerator. A null name returns null at once, so
    /// ContainsName(null) is false.
    /// </summary>
    private SsoPropertyDataType Name(string membername)
    {
      if (membername == null)
      {
        return null;
      }

      SsoPropertyDataType obj = null;

      SsoPropertyDataTypesEnumerator enumerator = GetEnumerator();
      while (enumerator.MoveNext())
      {
        obj = enumerator.Current;
        // Both sides are upper-cased, so "abc" matches a member named "ABC"; members with a null
        // Name are skipped, and the first match wins.
        if (obj != null && obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper()))
        {
          return obj;
        }
      }
      return null;
    }

    /// <summary>
    /// Turns the enumeration value into its Guid through SsoPropertyDataType.GetEnumID, then uses
    /// the Guid indexer, so the same timestamp check and throw rule apply.
    /// </summary>
    public SsoPropertyDataType this[ESsoPropertyDataType enumKey]
    {
      get
      {
        System.Guid id = SsoPropertyDataType.GetEnumID(enumKey);
        return this[id];
      }
    }


    public override string ObjectType()
    {
      return SsoPropertyDataType.ObjectName();
    }

    internal override string IdentificationColumn()
    {
      return SsoPropertyDataType.Property_ID;
    }

    internal override bool IsSsoMember()
    {
      return true;
    }

    internal override bool MultipleParentType()
    {
      return true;
    }

    internal override bool CheckoutEnabled()
    {
      return false;
    }

    #region IDWCoreCollection Members

    protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
    {
      // new Guid(string) throws on text that is not a Guid; this happens outside the try block
      // below, so such a row fails the whole call.
      System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
      SsoPropertyDataType newObj = Root().Factory.CreateSsoPropertyDataType(id, this, IsReadOnly);
      if (newObj != null)
      {
        // only set the data, if the object is not valid (already read or changed)
        if (!newObj.IsValid && !newObj.IsCheckedout)
        {
          newObj.Refresh(dr);
        }
        // Every member built from a row gets status New. If InitStatus throws, PostInitialize is
        // skipped and the exception is swallowed, but the object is still returned.
        try
        {
          AlnoLix.ServerAPI.Database.EObjectStatus status = AlnoLix.ServerAPI.Database.EObjectStatus.New;
          newObj.InitStatus(status, false);

          newObj.PostInitialize();
        }
        catch (System.Exception)
        { }
      }
      return newObj;
    }

    #endregion

    #region add element

    // The collection element doesn't exist (it hasn't been loaded from the server)
    // if an element is added, it will have the state "new" 
    // and it will be edited
    public SsoPropertyDataType Add()
    {
      return Add(System.Guid.NewGuid());
    }



    /// <summary>
    /// Throws CollectionIsReadOnlyException on a read-only collection. If the factory returns null,
    /// nothing is added and null is returned; otherwise the new member is marked New, initialized
    /// and added.
    /// </summary>
    public SsoPropertyDataType Add(System.Guid id)
    {
      OnAccess();
      SsoPropertyDataType newObj = null;
      if (!IsReadOnly)
      {
        newObj = Root().Factory.CreateSsoPropertyDataType(id, this, IsReadOnly);
        if (newObj != null)
        {
          newObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);

          newObj.PostInitialize();
          AddMemberToCollection(newObj);
        }
      }
      else
      {
        throw new CollectionIsReadOnlyException(ObjectType());
      }

      return newObj;
    }
    #endregion

    /// <summary>
    /// Collection SsoPropertyDataTypesEnumerator.
    /// </summary>
    public class SsoPropertyDataTypesEnumerator
    {

      private System.Collections.IEnumerator baseEnumerator;

      public SsoPropertyDataTypesEnumerator(System.Collections.IEnumerator baseEnum)
      {
        baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      /// <summary>
      /// The base enumerator yields DictionaryEntry items; the member is their Value, cast to the
      /// element type.
      /// </summary>
      public SsoPropertyDataType Current
      {
        get
        {
          object obj = baseEnumerator.Current;
          return (SsoPropertyDataType)((System.Collections.DictionaryEntry)obj).Value;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }

  }

}
