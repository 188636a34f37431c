/*
 * Exposes a COM-visible keyed collection of Project objects, reachable by GUID, by zero-based
 * position, by case-insensitive name, and through a separate trashcan of deleted members. Each
 * lookup first runs the base class's CheckTimeStamp and OnAccess before touching m_Collection.
 * Failures on the public paths are rewrapped as COMTreeException. CreateMember turns a data row
 * into a Project through the root factory and applies the row's stamp status. Add makes a
 * brand-new member with a fresh GUID and New status. The position and name searches both walk the
 * members through the nested strong enumerator.
 */
#region library imports
using System;
using System.ComponentModel;
using System.Collections;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Database;
using AlnoLix.Tools.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Resource;
using AlnoLix.Replication;
using AlnoLix.Tools.XML;
using AlnoLix.ServerLibrary;
#endregion

namespace AlnoLix.ComTree60
{
//---------------------------------------------------------------------------
// CLASS  Projects
//---------------------------------------------------------------------------
[ClassInterface(ClassInterfaceType.AutoDual)]
[ComVisible(true)]
[Guid("96325d0a-89ef-4e48-b235-539871bb3bb6")]
[Description("The collection object for data type Project")]
public class Projects : DataCollectionBase
{
  //---------------------------------------------------------------------------
  // Constructor
  //---------------------------------------------------------------------------
  protected internal Projects(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
  {}

  //---------------------------------------------------------------------------
  // Strong enumerator
  //---------------------------------------------------------------------------
  internal ProjectsEnumerator GetStrongEnumerator()
  {
    // Runs the stale-data check and access hook before handing out the enumerator, so every walk
    // done by Item and Name starts with them.
    CheckTimeStamp();
    OnAccess();
    return new ProjectsEnumerator(m_Collection.Values.GetEnumerator());
  }

  //---------------------------------------------------------------------------
  [DispId(50000)]
  [Description("Returns a Project object by key. the function returns an exception if the key does not exist.")]
  public Project ItemByGuid(string key)
  {
    try
    {
      CheckTimeStamp();
      OnAccess();
	    // The string must parse as a GUID. A null or malformed key throws here and reaches the
	    // caller as a COMTreeException, just like the not-found case below, because both sit
	    // inside the try.
	    object o = m_Collection[new System.Guid(key)];
	    if(o == null) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
	    return (Project)o;
	  }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
  }

  //---------------------------------------------------------------------------
  internal Project ItemByGuid(System.Guid key)
  {
    try
    {
      CheckTimeStamp();
      OnAccess();
	    object o = m_Collection[key];
	    if(o == null) throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
	    return (Project)o;
	  }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
  }

  //---------------------------------------------------------------------------
  [DispId(50001)]
  [Description("Returns a Project object by numeric index. The function returns null if no Project object with the given index was found.")]
  public Project Item(int Index)
  {
    try
    {
	    // Counting starts at -1 so the first member enumerated gets position 0. For Index 2 the
	    // third member is returned, and a negative Index or one at or past the count walks to the
	    // end and returns null.
	    int l = -1;
      Project m = null;
      ProjectsEnumerator enume = GetStrongEnumerator();
      while (enume.MoveNext())
      {
        l++;
        m = enume.Current;
        if(l == Index)
          return m;
      }
      return null;
    }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
  }

  //---------------------------------------------------------------------------
  [DispId(50002)]
  [Description("Returns a Project by name. Returns an exception if no Project object with name memberName was found.")]
  public Project ItemByName(string memberName)
  {
    try
    {
      CheckTimeStamp();
      OnAccess();
      // Name repeats the timestamp check and access hook through GetStrongEnumerator. A null
      // memberName makes Name return null, which becomes the not-found exception.
      Project obj = this.Name(memberName);
      if(obj == null)
        throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
      else
        return obj;
    }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
  }

  //---------------------------------------------------------------------------
  [DispId(50003)]
  [Description("Tests if the member with the name is contained in this collection.")]
  public bool ContainsName(string name)
  {
    // This path has no try block, so errors from the enumeration reach the caller unwrapped. An
    // unknown or null name gives false rather than an exception.
    return (this.Name(name) != null);
  }

  private Project Name(string membername)
  {
    if(membername == null)
      return null;
    else
    {
      Project m = null;
      ProjectsEnumerator enume = GetStrongEnumerator();
      while(enume.MoveNext())
      {
        m = enume.Current;
        // Both sides are upper-cased, so "alpha" matches a member named "ALPHA". Members with a
        // null Name are skipped, and the first match in enumeration order wins.
        if(m != null && m.Name != null && m.Name.ToUpper().Equals(membername.ToUpper()))
          return m;
      }
      return null;
    }
  }

  //---------------------------------------------------------------------------
  [DispId(50005)]
  [Description("Returns the deleted Projects which were moved to the trashcan. A checkin empties the trashcan.")]
  public Projects Trashcan()
  {
    try
    {
      CheckTimeStamp();
      OnAccess();
      // The trash is shown through a separate read-only collection with no parent, marked as trash
      // and attached to the same root as this collection.
      Projects trashcan = new Projects(null, true);
      trashcan.m_isTrash = true;
      trashcan.SetRoot(this.Root);
      foreach(DictionaryEntry entry in m_trashcan)
      {
        Project obj = (Project)entry.Value;
        if(obj != null)
          trashcan.m_Collection.Add(obj.Identification(), obj);
      }

      // Only when the cached m_trashcan entries give nothing is the trash loaded with
      // Refresh(true). Whatever it loads is copied back into m_trashcan, so the next call is
      // served from the cache.
      if(trashcan.Count == 0)
      {
        try
        {
          trashcan.Refresh(true);
          foreach(DataObjectBase obj in trashcan)
            m_trashcan[obj.Identification()] = obj;
        }
        catch (Exception ex2)
        {
          // A failed refresh is logged and swallowed, leaving the trash view empty so the method
          // returns null.
          Log.LOG.WriteError(ex2);
        }
      }

      // An empty trash is reported as null, never as an empty collection.
      if (trashcan.Count == 0)
        return null;
      else
        return trashcan;
    }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
  }

  //---------------------------------------------------------------------------
  // Definitions
  //---------------------------------------------------------------------------
  [ComVisible(false)]
  public override string ObjectType(){return "Project";}
  internal override string IdentificationColumn(){return "ID";}
  internal override bool IsSsoMember(){return false;}
  internal override bool MultipleParentType(){return true;}
  internal override bool CheckoutEnabled(){return true;}

  //---------------------------------------------------------------------------
  // create member
  //---------------------------------------------------------------------------
  protected internal override DataObjectBase CreateMember(DataRow dr)
  {
    // The ID column value is turned into text and parsed. It must hold a GUID the Guid constructor
    // accepts, or this throws before any member is made.
    System.Guid id = new System.Guid(dr[this.IdentificationColumn()].ToString());
    Project m = this.Root.Factory.CreateProject(id, this, this.IsReadOnly);
    if(m != null)
	  {
		  // A member the factory returns as both valid and checked out keeps its current field
		  // values; any other member is reloaded from the row.
		  if(m.IsValid == false || m.IsCheckedout == false)
			  m.Refresh(dr);
	  }
	  // Post initialization
	  try
	  {
		  // Status comes from the StampStatus column as an integer cast to EObjectStatus. If the
		  // column is missing, the value won't convert, or m is null, the empty catch skips
		  // InitStatus and PostInitialize.
		  EObjectStatus objst = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
		  m.InitStatus(objst, false); 
		  //call special postcreate
		  m.PostInitialize();
	  }
	  catch
	  {}

    return m;
  }

  //---------------------------------------------------------------------------
  // Add new
  //---------------------------------------------------------------------------
  [DispId(50010)]
  [Description("Create a new Project object and add it to the collection")]
  public Project Add()
	{
    try
    {
      // Only the access hook runs here; no timestamp check is made before adding.
      OnAccess();
      Project result = null;

	    if(!IsReadOnly)
	    {
			  System.Guid id = System.Guid.NewGuid();
        Project m;
			  m = this.Root.Factory.CreateProject(id, this, IsReadOnly);
			  if(m != null)
			  {
				  // Status New is set and PostInitialize runs before the member joins the
				  // collection. A factory that returns null leaves result null.
				  m.InitStatus(EObjectStatus.New, true);
				  //call special postcreate
				  m.PostInitialize();
				  AddMemberToCollection(m);
				  result = m;
			  }
	    }
	    else
	    {
		    // A read-only collection refuses new members, and the catch below rewraps this as a
		    // COMTreeException.
		    throw new CollectionIsReadOnlyException(ObjectType());
	    }
      return result;
    }
    catch(Exception ex)
    {
      throw new COMTreeException(ex);
    }
	}
  
  //---------------------------------------------------------------------------
  // Strong Enumerator
  //---------------------------------------------------------------------------
  internal class ProjectsEnumerator
  {
    private IEnumerator baseEnumerator;

    public ProjectsEnumerator(IEnumerator baseEnum)
    {
      baseEnumerator = baseEnum;
    }

  	public bool MoveNext()
    {
      return baseEnumerator.MoveNext();
    }

    /// <summary>
    /// Items come from the collection's value enumerator and are cast straight to Project, so a
    /// value of another type throws InvalidCastException.
    /// </summary>
    public Project Current
    {
      get
      {
        object baseCurr = baseEnumerator.Current;
        return (Project)baseCurr;
      }
    }

    public void Reset()
    {
      baseEnumerator.Reset();
    }
  }

  //---------------------------------------------------------------------------
  // EOC
  //---------------------------------------------------------------------------
}
}
