/*
 * Holds VisualFrameworkRoleSetting objects keyed by Guid for one owning VisualFrameworkRole. They
 * can be read by Guid or by position, and each member is added under the owning role's ID.
 * CreateMember builds members from data rows through the root's factory and takes each member's
 * status from the row's StampStatus column. Add creates new members and links each one to the
 * parent role through IDRole. RummageTrashcan gathers removed members into a separate read-only
 * collection, and the nested enumerator yields typed members from the base dictionary enumeration.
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
  /// A strongly typed collection of <see cref="VisualFrameworkRoleSetting"/>.
  /// </summary>

  public class VisualFrameworkRoleSettings : DataCollectionBase
  {

    protected internal VisualFrameworkRoleSettings(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
    {
    }

    /// <summary>
    /// A null lookup result throws MemberDoesNotExistOrIsNotAccessibleException only when the
    /// root's IndexerThrowsException flag is set; otherwise it returns null.
    /// </summary>
    public VisualFrameworkRoleSetting this[System.Guid key]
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
        return (VisualFrameworkRoleSetting)obj;
      }
    }

    /// <summary>
    /// Without an order list, the enumerator is walked and counted from -1, so Index 0 is the first
    /// member met; an index that is never reached returns null.
    /// </summary>
    public VisualFrameworkRoleSetting this[int Index]
    {
      get
      {
        int i = -1;
        VisualFrameworkRoleSetting obj = null;
        if (m_orderlist == null)
        {
          VisualFrameworkRoleSettingsEnumerator enm = GetEnumerator();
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
          // An index beyond the order list first appends every dictionary member not yet listed,
          // each under the next free position. With 1 listed and 2 present, Index 1 gets the
          // second member at key 1.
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

    public VisualFrameworkRoleSettingsEnumerator GetEnumerator()
    {

      CheckTimeStamp();
      OnAccess();
      return new VisualFrameworkRoleSettingsEnumerator(base.GetEnumerator());
    }

    /// <summary>
    /// Returns removed members as a new read-only, parentless trash collection that shares this
    /// root and where clause, or returns null when there are none.
    /// </summary>
    public VisualFrameworkRoleSettings RummageTrashcan()
    {
      CheckTimeStamp();
      OnAccess();
      VisualFrameworkRoleSettings newTrash = new VisualFrameworkRoleSettings(null, true);
      newTrash.m_isTrash = true;
      newTrash.Root(Root());
      newTrash.m_WhereClause = m_WhereClause;

      // first iterate trashcan of this list and fill the new trash with it
      foreach (object objDE in m_trashcan)
      {
        VisualFrameworkRoleSetting obj = (VisualFrameworkRoleSetting)((System.Collections.DictionaryEntry)objDE).Value;
        if (obj != null)
        {
          newTrash.m_diction.Add(obj.Identification(), obj);
        }
      }

      // Only when the local trashcan was empty does the trash collection load itself. Loaded
      // members are cached back into m_trashcan for later calls, and load errors are logged, not
      // thrown.
      if (newTrash.Count == 0)
      {
        try
        {
          newTrash.Refresh(true);

          foreach (DataObjectBase obj in newTrash)
          {
            m_trashcan[obj.Identification()] = obj;
          }
        }
        catch (System.Exception ex)
        {
          Log.LOG.WriteError(ex);
        }
      }

      if (newTrash.Count == 0)
      {
        return null;
      }
      else
      {
        return newTrash;
      }
    }


    /// <summary>
    /// This literal, not the class name, is what the not-found and read-only exceptions receive as
    /// the object type.
    /// </summary>
    public override string ObjectType()
    {
      return "ProjectOrModelRoleSetting";
    }

    internal override string IdentificationColumn()
    {
      return "ID";
    }

    internal override bool IsSsoMember()
    {
      return false;
    }

    internal override bool MultipleParentType()
    {
      return true;
    }

    internal override bool CheckoutEnabled()
    {
      return true;
    }

    /// <summary>
    /// Casts the stored parent, so it assumes the collection was created with a VisualFrameworkRole
    /// as parent.
    /// </summary>
    internal VisualFrameworkRole Parent
    {
      get
      {
        return (VisualFrameworkRole)m_Parent;
      }
    }

    #region IDWCoreCollection Members

    protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
    {
      System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
      VisualFrameworkRoleSetting newObj = Root().Factory.CreateVisualFrameworkRoleSetting(id, this, IsReadOnly);
      if (newObj != null)
      {
        // only set the data, if the object is not valid (already read or changed)
        if (!newObj.IsValid && !newObj.IsCheckedout)
        {
          newObj.Refresh(dr);
        }
        // set status from result set
        // setstatus after resresh, because else the status instead the data will get applied 
        try
        {
          // The status comes from the row's StampStatus column as an integer. If that column is
          // missing or not convertible, the exception is swallowed and both InitStatus and
          // PostInitialize are skipped for this member.
          AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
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
    public VisualFrameworkRoleSetting Add()
    {
      return Add(System.Guid.NewGuid());
    }



    /// <summary>
    /// A read-only collection throws CollectionIsReadOnlyException. A null from the factory adds
    /// nothing and returns null. Otherwise the member is marked New, given the parent's
    /// identification as IDRole, initialized and added.
    /// </summary>
    public VisualFrameworkRoleSetting Add(System.Guid id)
    {
      OnAccess();
      VisualFrameworkRoleSetting newObj = null;
      if (!IsReadOnly)
      {
        newObj = Root().Factory.CreateVisualFrameworkRoleSetting(id, this, IsReadOnly);
        if (newObj != null)
        {
          newObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
          newObj.IDRole = m_Parent.Identification();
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
    /// Collection VisualFrameworkRoleSettingsEnumerator.
    /// </summary>
    public class VisualFrameworkRoleSettingsEnumerator
    {

      private System.Collections.IEnumerator baseEnumerator;

      public VisualFrameworkRoleSettingsEnumerator(System.Collections.IEnumerator baseEnum)
      {
        baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      /// <summary>
      /// Unwraps the DictionaryEntry produced by the base enumerator and casts its Value to the
      /// element type.
      /// </summary>
      public VisualFrameworkRoleSetting Current
      {
        get
        {
          object obj = baseEnumerator.Current;
          return (VisualFrameworkRoleSetting)((System.Collections.DictionaryEntry)obj).Value;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }

  }

}
