using System;
using Common = Torvodex.Common.Tools;
using DB = AlnoLix.ServerAPI.Database;
using Tools = AlnoLix.Tools;
using XML = AlnoLix.ServerAPI.XML;
using System.Collections;
using System.Collections.Generic;
using AlnoLix.Tree;

namespace AlnoLix.Tree {
  /// <summary>
  /// Typed collection of ApplicationPlanningUserPermission objects stored in m_diction by Guid,
  /// with an optional m_orderlist giving positions.
  /// </summary>
  public class ApplicationPlanningUserPermissions : DataCollectionBase {
    /// <summary>
    /// Used to access an collection of ApplicationPlanningUserPermission objects
    /// </summary>
    /// <param name="Parent"></param>
    /// <param name="ReadOnly"></param>
    protected internal ApplicationPlanningUserPermissions(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly) {
    }

    /// <summary>
    /// Indexer to get ApplicationPlanningUserPermission for accessing through its key
    /// </summary>
    /// <param name="key">Key</param>
    public ApplicationPlanningUserPermission this[Guid key] {
      get {
        CheckTimeStamp();
        OnAccess();
        // A missing key gives null here; it becomes an exception only when the root's
        // IndexerThrowsException is set, so callers must handle null otherwise.
        object dO = m_diction[key];
        if (dO == null && this.Root().IndexerThrowsException) {
          throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
        }
        return (ApplicationPlanningUserPermission) dO;
      }
    }

    /// <summary>
    /// Indexer to get ApplicationPlanningUserPermission for accessing through its order sequence in the collection
    /// </summary>
    /// <param name="Index">Sequence index</param>
    public ApplicationPlanningUserPermission this[int Index] {
      // Returns null when Index is negative or at or past the end, and never throws for an
      // out-of-range index.
      get {
        int i = -1;
        ApplicationPlanningUserPermission o = null;
        // Without an order list, the position is taken from enumeration order, so walking to Index
        // costs time in proportion to Index.
        if (m_orderlist == null) {
          foreach(ApplicationPlanningUserPermission activeObj in this) {
            i++;
            o = activeObj;
            if (i == Index) {
              // get out of loop the quick way
              return o;
            }
          }      
        }  
        else {

          // Members present in m_diction but not yet in the order list are appended at the end, so
          // the positions of items already listed do not change.
          if (Index >= m_orderlist.Count) {
            foreach(System.Collections.DictionaryEntry de in m_diction) {
              DataObjectBase obj = (DataObjectBase)de.Value;
              Guid key = obj.Identification();
              // ContainsValue scans the whole list, so this top-up step takes time proportional to
              // the dictionary size times the list size.
              if (!m_orderlist.ContainsValue(key)) {
                m_orderlist.Add(m_orderlist.Count, obj.Identification());
              }
            }
          }

          if (Index < m_orderlist.Count) {
            Guid key = m_orderlist[Index];
            // Goes through the key indexer, so a key that is listed but no longer in m_diction may
            // throw or give null depending on IndexerThrowsException.
            return this[key];
          }
        
        }
        return null;
      }
    }

    /// <summary>
    /// Enumerator for ApplicationPlanningUserPermissions - Hide all the auxiliary stuffs and show only the target objects
    /// </summary>
    public class ApplicationPlanningUserPermissionsEnumerator {
      /// <summary>
      /// Wraps the dictionary enumerator so foreach yields the stored values rather than
      /// DictionaryEntry pairs.
      /// </summary>
      System.Collections.IEnumerator baseEnumerator;

      public ApplicationPlanningUserPermissionsEnumerator(System.Collections.IEnumerator baseEnum) {
        baseEnumerator = baseEnum;
      }

      public bool MoveNext() {
        return baseEnumerator.MoveNext();
      }

      public ApplicationPlanningUserPermission Current {
        get {
          object current = baseEnumerator.Current;
          // Each item from the base enumerator must be a DictionaryEntry whose Value is an
          // ApplicationPlanningUserPermission, or the casts throw.
          return (ApplicationPlanningUserPermission) ((System.Collections.DictionaryEntry) current).Value;
        }
      }

      public void Reset() {
        baseEnumerator.Reset();
      }
    }
		
    /// <summary>
    /// Implement "foreach"
    /// </summary>
    /// <returns></returns>
    public ApplicationPlanningUserPermissionsEnumerator GetEnumerator() {
      // The time stamp check and OnAccess run once when enumeration starts, not on every item.
      CheckTimeStamp();
      OnAccess();
      return new ApplicationPlanningUserPermissionsEnumerator(base.GetEnumerator());
    }

    /// <summary>
    /// Grab any object marked as IsDeleted = True - return ApplicationPlanningUserPermissions collection with all trash objects
    /// </summary>
    /// <returns>ApplicationPlanningUserPermissions Collection</returns>
    public ApplicationPlanningUserPermissions RummageTrashcan() {
      CheckTimeStamp();
      OnAccess();
      // The trash collection has no parent and is read-only, so Add on it always throws
      // CollectionIsReadOnlyException.
      ApplicationPlanningUserPermissions colTrash = new ApplicationPlanningUserPermissions(null, true);
      colTrash.m_isTrash = true;
      colTrash.Root(this.Root());
      // Copies the where clause so a refresh of the trash collection loads the same subset as this
      // collection.
      colTrash.m_WhereClause = this.m_WhereClause;
      foreach (System.Collections.DictionaryEntry de in m_trashcan) {
        ApplicationPlanningUserPermission obj = (ApplicationPlanningUserPermission) de.Value;
        if (obj != null) {
          colTrash.m_diction.Add(obj.Identification(), obj);
        }
      }
      // Try lazy loading when collection is empty
      if (colTrash.Count == 0) {
        try {
          colTrash.Refresh(true);
          foreach(DataObjectBase member in colTrash) {
            m_trashcan[member.Identification()] = member;
          }
        }
        catch (Exception e) {
          // A failed load is only logged, and the method then returns null as if nothing had been
          // deleted.
          Tools.Log.LOG.WriteError(e, new string[0]);
        }
      }
      return colTrash.Count > 0 ? colTrash : null;
    }

    public override string ObjectType() {
      // The object type string differs from the class name; it is the name used in exceptions and
      // elsewhere the type is looked up.
      return "ProjectOrModelUserPermission";
    }
    internal override string IdentificationColumn() {
      return "ID";
    }

    internal override bool IsSsoMember() {
      return false;
    }
    internal override bool MultipleParentType() {
      return true;
    }

    internal override bool CheckoutEnabled() {
      return true;
    }

    /// <summary>
    /// Create DataObject base on data row
    /// </summary>
    /// <param name="dr"></param>
    /// <returns></returns>
    protected internal override DataObjectBase CreateMember(System.Data.DataRow dr) {
      // The row must hold a Guid-parsable ID column, or the Guid constructor throws here.
      Guid newID = new Guid(dr[this.IdentificationColumn()].ToString());
      ApplicationPlanningUserPermission dO = this.Root().Factory.CreateApplicationPlanningUserPermission(newID, this, this.IsReadOnly);
      // Row data is applied only to a member that is not yet valid and not checked out, so local
      // changes to a checked-out member are kept.
      if (dO != null && !dO.IsValid && !dO.IsCheckedout) {
        dO.Refresh(dr);
      }
      // Errors are swallowed, so a missing or non-numeric StampStatus column leaves the member
      // with its earlier status and without PostInitialize; a null dO also ends up here.
      try {
        DB.EObjectStatus status = (DB.EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
        dO.InitStatus(status, false);
        dO.PostInitialize();
      } catch (Exception) {}
      return dO;
    }

    /// <summary>
    /// Provide a method for the developer to explicitly add a new member to the collection
    /// </summary>
    /// <returns>ApplicationPlanningUserPermission</returns>
    public ApplicationPlanningUserPermission Add() {
      // A new random Guid is used, so every call adds a distinct member.
      return Add(Guid.NewGuid());
    }

    /// <summary>
    /// Provide a method for the developer to explicitly add a new member to the collection
    /// </summary>
    /// <param name="id">a valid GUID value</param>
    /// <returns>ApplicationPlanningUserPermission</returns>
    public ApplicationPlanningUserPermission Add(Guid id) {
      OnAccess();
      ApplicationPlanningUserPermission newObj = null;
      // On a read-only collection this always throws instead of returning null; it returns null
      // only when the factory creates nothing.
      if (!this.IsReadOnly) {
        newObj = this.Root().Factory.CreateApplicationPlanningUserPermission(id, this, this.IsReadOnly);
        if (newObj != null) {
          // InitStatus runs before PostInitialize and before the member joins the collection, so
          // it is already marked as checked-out-added when it is added.
          newObj.InitStatus(DB.EObjectStatus.New, true); // everything is checked out, as we are dealing with a new member.
          // The back-reference is set only when the parent is an ApplicationPlanning; with any
          // other parent it is left unset.
          if (m_Parent is ApplicationPlanning)
            newObj.ApplicationPlanning = (ApplicationPlanning)m_Parent;
          newObj.PostInitialize();
          AddMemberToCollection(newObj);
        }
      }
      else {
        throw new CollectionIsReadOnlyException(this.ObjectType());
      }
      return newObj;
    }

  }    
}
