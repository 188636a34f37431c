/*
 * Typed collection of ProjectPreferredRole members, built on DataCollectionBase and its m_diction
 * map from Guid to member. Members can be reached by Guid, by position, or through a typed
 * enumerator that wraps the base one. Before reading, the public entry points call CheckTimeStamp
 * and then OnAccess. CreateMember turns data rows into members through Root().Factory, while Add
 * creates new, unsaved members. RummageTrashcan exposes removed members as a separate read-only
 * collection and caches what it loads back into m_trashcan.
 */
using System;
using System.Collections;
using System.Data;
using System.Drawing.Design;
using System.ComponentModel;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
  public class ProjectPreferredRoles : DataCollectionBase
  {
    /// <summary>
    /// The ReadOnly flag governs Add (which throws when set) and is passed on to every member the
    /// factory creates.
    /// </summary>
    protected internal ProjectPreferredRoles(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }
    

    /// <summary>
    /// Looks up a member by its identification Guid. When the lookup yields null, it returns null
    /// unless the root's IndexerThrowsException is set, in which case it throws
    /// MemberDoesNotExistOrIsNotAccessibleException.
    /// </summary>
    public ProjectPreferredRole this[Guid key]
    {
      get
      {
        CheckTimeStamp();
        OnAccess();
        object item = m_diction[key];
        if (item == null && this.Root().IndexerThrowsException)
        {
          throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
        }
        return (ProjectPreferredRole)item;
      }
    }

    /// <summary>
    /// Position lookup with two paths. Without an order list, it walks the enumerator and counts
    /// from -1 upward, so Index 2 returns the third member enumerated, and an Index past the end
    /// returns null. With an order list, it maps the position to a Guid and then goes through the
    /// Guid indexer, so the timestamp check and the exception rule apply.
    /// </summary>
    public ProjectPreferredRole this[int Index]
    {
      get
      {

        int aux = -1;
        ProjectPreferredRole po = null;

        if (m_orderlist==null)
        {
          ProjectPreferredRolesEnumerator enumerator = this.GetEnumerator();
          while (enumerator.MoveNext())
          {
            aux++;
            po = enumerator.Current;
            if (aux==Index)
            {
              return po;
            }
          }
        }
        else
        {
          // When the requested position is beyond the known order, every member not yet listed is
          // appended. This lets members added since the list was built become reachable by
          // position.
          if (Index >= m_orderlist.Count)
          {
            foreach (DictionaryEntry entry in m_diction)
            {
              DataObjectBase member = (DataObjectBase)entry.Value;
              Guid id = member.Identification();
              if (!m_orderlist.ContainsValue(id))
              {
                // The key is the current count, which keeps positions contiguous. For example,
                // with 3 listed entries, the next unlisted member gets position 3.
                m_orderlist.Add(m_orderlist.Count, member.Identification());
              }
            }
          }
          
          if (Index < m_orderlist.Count)
          {
            Guid key = m_orderlist[Index];
            return this[key];
          }
        }

        return null;
      }
    }



/// <summary>
/// Base entries are DictionaryEntry pairs; the wrapper returns their Value cast to
/// ProjectPreferredRole.
/// </summary>
public ProjectPreferredRolesEnumerator GetEnumerator()
{ 
  CheckTimeStamp();
  OnAccess(); 
  return new ProjectPreferredRolesEnumerator(base.GetEnumerator());
}
   
/// <summary>
/// Builds a parentless, read-only collection flagged as trash. It shares this collection's Root and
/// where clause, so a refresh selects the same scope. The collection is filled from m_trashcan,
/// skipping null entries.
/// </summary>
public ProjectPreferredRoles RummageTrashcan()
{
  CheckTimeStamp();
  OnAccess(); 

  ProjectPreferredRoles trash = new ProjectPreferredRoles(null, true);
  trash.m_isTrash = true;
  trash.Root(this.Root());
  
  trash.m_WhereClause = m_WhereClause;

  foreach (DictionaryEntry entry in m_trashcan)
  {
    ProjectPreferredRole _objectTmp = (ProjectPreferredRole)entry.Value;
    if (_objectTmp!=null)
    {
      trash.m_diction.Add(_objectTmp.Identification(), _objectTmp);
    }
  }
  
  // When the cache held nothing, this reloads from the data source and stores each result in
  // m_trashcan, so the next call is served from the cache. Any failure is logged and swallowed,
  // and the result then counts as empty.
  if (trash.Count==0)
  {
    try
    {
      trash.Refresh(true);
      foreach (DataObjectBase member in trash)
      {
        m_trashcan[member.Identification()] = member;
      }
    }
    catch (Exception ex)
    {
      Log.LOG.WriteError(ex);
    }
  }
  
  // Callers get null, never an empty collection.
  if (trash.Count == 0) 
   return null;
  
  return trash;
}

    public override string ObjectType()
    {
      return "PreferredModelRoleAuthorizationObject";
    }
    
    internal override string IdentificationColumn()
    {
      return "ID";
    }

    internal override bool IsSsoMember() { return false; }

    internal override bool MultipleParentType() {
      return true;
    }
    
    internal override bool CheckoutEnabled()  { return true; }

    /// <summary>
    /// The ID column's text is parsed with the Guid constructor, so text that is not in a Guid
    /// format throws FormatException. The row is applied only to an element that is not yet valid
    /// and not checked out, which keeps local checked-out edits from being overwritten.
    /// </summary>
    protected internal override DataObjectBase CreateMember(DataRow dr)
    { 
      Guid oID = new Guid(dr[this.IdentificationColumn()].ToString());
      ProjectPreferredRole Element = this.Root().Factory.CreateProjectPreferredRole(oID, this, this.IsReadOnly); 
      
      if (Element != null && !Element.IsValid && !Element.IsCheckedout) Element.Refresh(dr);

      // Status comes from the StampStatus column. A missing column, a bad value or a null element
      // is caught here, and the element is returned without status initialisation.
      try
      {
        EObjectStatus nStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
        Element.InitStatus(nStatus, false);
        Element.PostInitialize();
      }
      catch (Exception)
      {
      }
      
      return Element;
    }
    
    
		/// <summary>
		/// Return an ProjectPreferredRole, whose identifier is newly generated and not repeated (see Global Unique Identifier)
		/// </summary>
		public ProjectPreferredRole Add()
    {
      // Each call gets a fresh Guid, so repeated calls never reuse an identifier.
      return Add(Guid.NewGuid());
    }
    
		/// <summary>
		/// Return an ProjectPreferredRole, whose identifier is specified
		/// </summary>
		public ProjectPreferredRole Add(Guid id)
    {
      OnAccess();
      ProjectPreferredRole Element = null;
      
			// A read-only collection throws CollectionIsReadOnlyException instead of adding.
			// Otherwise the new element is marked New and linked to its Project only when this
			// collection's parent is a Project. It is then post-initialised before it enters the
			// collection. If the factory yields null, nothing is added and null is returned.
			if (!this.IsReadOnly)
      { 
        Element = this.Root().Factory.CreateProjectPreferredRole(id, this, this.IsReadOnly);
        
        if (Element!=null)
        {
          Element.InitStatus(EObjectStatus.New, true);
          
          if (this.m_Parent is Project) Element.Project = (Project)this.m_Parent;
          
          Element.PostInitialize(); 
          
          AddMemberToCollection(Element);  
        }
        
      }			
      else
      {
        throw new CollectionIsReadOnlyException(this.ObjectType());
      }
      
      return Element; 
		}    
    
    /// <summary>
    /// Strongly typed wrapper over the base enumerator. Current requires each base item to be a
    /// DictionaryEntry whose Value is a ProjectPreferredRole.
    /// </summary>
    public class ProjectPreferredRolesEnumerator
    {
      IEnumerator baseEnumerator;

      public ProjectPreferredRolesEnumerator(IEnumerator baseEnum)
      {
        baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      public ProjectPreferredRole Current
      {
        get
        {
          object current = baseEnumerator.Current;
          return (ProjectPreferredRole)((DictionaryEntry)current).Value;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }

    }
  }
}
