/*
 * Wraps a project string hierarchy so it can act as a reporting hierarchy, a content-package item
 * and a service provider. Each edit first checks the object out through DWCoreObjectUpdater and
 * then writes through it. A rename or a delete also changes the global string lists tied to the
 * hierarchy by owner name, inside one transaction. Member lookups go through GetHierarchy, which
 * builds a custom hierarchy either from the OLAP meta data or from the flattened member
 * collection. Updates, deletes and refreshes raise events after the work succeeds.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using Torvodex.Reporting.Common;

using Torvodex.Reporting.DatabaseObjectModel;
using Torvodex.Reporting.DatabaseObjectModel.Custom;
using Torvodex.Reporting.OlapObjects.Collections;

using AlnoLix.ObjectModel;
using AlnoLix.Tree;

using Torvodex.Olap.ObjectModel.Events;
using Torvodex.Common.ObjectModel;
using Torvodex.List;
using DWCore_DataCollectionBase = AlnoLix.Tree.DataCollectionBase;

namespace Torvodex.Olap.ObjectModel
{
  [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
  internal sealed class ProjectStringHierarchyEx : ProjectStringHierarchy, IStringHierarchy,
      Torvodex.Common.ObjectModel.IContentPackageObject, System.IServiceProvider, Torvodex.Common.ObjectModel.IContentPackageObjectService
  {
    /// <summary>
    /// Cached list view for this hierarchy, built lazily by Lists and cleared on rename so the next
    /// read builds it under the new name.
    /// </summary>
    private SubLists lists;
    /// <summary>
    /// Cached identifier, rebuilt by the StringID getter whenever UniqueName no longer matches it.
    /// </summary>
    private Torvodex.Reporting.Common.StringID stringID;

    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "0")]
    public ProjectStringHierarchyEx(DWCore_DataCollectionBase Parent)
        : base(Parent, false)
    {
    }

    #region IObject Members

    public ObjectPermissionAccess Permission
    {
      get
      {
        // Add and Edit both come from the inherited Edit permission, so a user holding only Edit
        // gets both flags and a user holding only Administer gets only Administer.
        ObjectPermissionAccess permissions = 0;
        if (ParentOlapSubSystem.Project.GetInheritedPermission(PermissionID.ObjectPermission.Edit))
        {
          permissions |= ObjectPermissionAccess.Add;
        }
        if (ParentOlapSubSystem.Project.GetInheritedPermission(PermissionID.ObjectPermission.Edit))
        {
          permissions |= ObjectPermissionAccess.Edit;
        }
        if (ParentOlapSubSystem.Project.GetInheritedPermission(PermissionID.ObjectPermission.Administer))
        {
          permissions |= ObjectPermissionAccess.Administer;
        }
        return permissions;
      }
    }

    public bool IsDeleted
    {
      get
      {
        ObjectDatabaseStatus status = this.ObjectStatus;
        // True only for the deleted status; every other status gives false.
        return (status == ObjectDatabaseStatus.DeletedCheckedOut);
      }
    }



    #endregion

    #region IContentPackageObject Members

    public IContentPackage Package
    {
      get { return this.ProjectContent as IContentPackage; }
    }


    public ContentObjectState ContentState
    {
      get
      {
        // The stored integer is cast straight to the enum, so stored values must match the
        // ContentObjectState values.
        return (ContentObjectState) ProjectContentState;
      }
      set
      {
        // Checked out before the write so that the change is recorded on this object.
        CheckOut();
        ProjectContentState = (int) value;
      }
    }

    public bool AddToPackage(IContentPackage package)
    {
      // A null package is reported as failure rather than an exception.
      if (package == null)
      {
        return false;
      }
      CheckOut();
      // The package must also implement IRepositoryObjectServiceProvider, or this cast throws.
      ProjectContent = ((IRepositoryObjectServiceProvider)package).Service<ProjectContent>();
      ContentState = ContentObjectState.Added;
      return true;
    }

    public bool RemoveFromPackage()
    {
      // Returns false when the object is not in any package.
      if (ProjectContent == null)
      {
        return false;
      }
      CheckOut();
      ProjectContent = null;
      ContentState = ContentObjectState.Removed;
      return true;
    }


    #endregion

    #region IOlapObject Members

    public bool Update()
    {
      UpdateInternal();
      OnUpdated(new StringHierarchyEventArgs(this));
      return true;
    }

    public bool Delete()
    {
      try
      {
        // Both the hierarchy table and the list table join the transaction, so the owned lists and
        // the hierarchy are removed together or not at all.
        string[] cols = { ProjectStringHierarchy.ObjectName(), ProjectList.ObjectName() };
        Root().BeginTransaction(cols);
        string owner = Name;
        ProjectListsEx lists = this.ParentOlapSubSystem.Lists as ProjectListsEx;
        List<ProjectListEx> toBeDeleted = new List<ProjectListEx>();
        // Refreshed so that lists added since the last load are also found.
        lists.Refresh();
        foreach (ProjectListEx list in lists)
        {
          // Exact flag equality: a list typed String | Global matches, while one with an extra
          // flag does not. Owner names are compared ignoring case, so a list owned by "Region"
          // matches a hierarchy named "region".
          if (list.Type == (ListType.String | ListType.Global) && list.OwnerID != null &&
              string.Compare(list.OwnerID, owner, true) == 0)
          {
            toBeDeleted.Add(list);
          }
        }
        // Deleted only after the foreach has finished, so the lists collection is not changed
        // while it is being enumerated.
        foreach (var delete in toBeDeleted)
        {
          delete.Delete();
        }
        DWCoreObjectUpdater.Delete(this, cols);
        Root().CommitTransaction();
      }
      catch (Exception)
      {
        // Any failure undoes the whole transaction and is rethrown, and Deleted is then not
        // raised.
        Root().RollbackTransaction();
        throw;
      }
      OnDeleted(new StringHierarchyEventArgs(this));
      return true;
    }

    public bool CheckOut()
    {
      DWCoreObjectUpdater.CheckOut(this);
      return true;
    }

    public bool CheckIn()
    {
      DWCoreObjectUpdater.CheckIn(this);
      return true;
    }

    public bool UndoCheckOut()
    {
      DWCoreObjectUpdater.UndoCheckOut(this);
      return true;
    }


    public bool IsBuiltIn()
    {
      // The built-in hierarchy is recognised only by its name matching OlapMetaDataHierarchyName
      // exactly.
      if (Name == OlapMetaDataHierarchyName)
      {
        return true;
      }
      return false;
    }

    #endregion

    #region IStringHierarchy Members
    public IStringHierarchyMemberCollection StringMembers
    {
      get
      {
        return (ProjectStringHierarchyMembersEx)ProjectStringHierarchyMembers;
      }
    }

    public void Copy(XmlBuilder builder)
    {
      builder.BeginElement("StringHierarchy");
      builder.AddElement("Description", Description);
      builder.AddElement("ID", ID);
      builder.AddElement("Name", Name);
      builder.AddElement("UniqueName", UniqueName);
      // The built-in flag is written, and members are written only for a hierarchy that is not
      // built in, because the built-in one gets its members from the OLAP meta data.
      builder.AddElement("OlapMetaData", IsBuiltIn());
      if (!IsBuiltIn())
      {
        StringMembers.Copy(builder);
      }
      builder.EndElement();
    }

    public void Overwrite(XmlLoader loader, bool skipName)
    {
      string name;
      string uniqueName;
      string description;
      Guid guid;
      // Nodes with any other name are ignored and the hierarchy is left unchanged.
      if (loader.NodeName.CompareTo("StringHierarchy") == 0)
      {
        // The count is taken before the loop and index 0 is used on each pass, so the loop depends
        // on each Delete removing the first member.
        int totalCount = StringMembers.Count;
        for (int ix = 0; ix < totalCount; ix++)
        {
          StringMembers[0].Delete();
        }
        loader.ReadElement("Name", out name);
        loader.ReadElement("UniqueName", out uniqueName);
        loader.ReadElement("Description", out description);
        loader.ReadElement("ID", out guid);
        // With skipName set, the current name is kept, for example when pasting onto an object
        // whose name must stay as it is.
        if (!skipName)
        {
          UniqueName = uniqueName;
        }
        Description = description;
        loader.SelectElement("StringHierarchyMembers");
        StringMembers.Paste(loader);
        loader.UnselectElement();
        // Update saves the pasted values and raises Updated.
        Update();
      }
    }
    #endregion

    #region IHierarchyBase Members
    public Torvodex.Reporting.Common.StringID StringID
    {
      get {
        // Because the cache is checked against UniqueName on each read, a rename gives a new
        // StringID on the next access.
        if (stringID == null || UniqueName != stringID.Name)
        {
          stringID = new StringID(StringIDType.UName, UniqueName);
        }
        return stringID;
      }
    }

    public string DisplayName
    {
      get { return Name; }
      set
      {
        // The comparison is case-sensitive, so changing only the letter case still counts as a
        // rename.
        if (string.Compare(Name, value) != 0)
        {
          // Name
          MaxValues.EnsureStringMaxLength(ref value, 50);

          CheckOut();

          string oldName = Name;
          Name = value;

          // Update any lists that uses this string-hierarchy
          UpdateOwnerIDForLists(oldName, value);
          // Cleared so that Lists builds a fresh SubLists on its next read.
          lists = null;
        }
      }
    }

    public string UniqueName
    {
      // UniqueName and DisplayName are the same value: both read and write Name through the
      // DisplayName rules.
      get { return DisplayName; }
      set { DisplayName = value; }
    }

    public string Description
    {
      get { return base.Description; }
      set
      {
        // Description
        MaxValues.EnsureStringMaxLength(ref value, 200);

        // The value is truncated to 200 characters first, then checked out and stored.
        CheckOut();

        base.Description = value;
      }
    }
    #endregion

    #region IOlapObject Members
    public bool Refresh()
    {
      // Members are refreshed before the hierarchy itself, and Refreshed is raised only after both
      // are done.
      StringMembers.Refresh();
      Refresh(true);
      if (Refreshed != null)
      {
        Refreshed(this, EventArgs.Empty);
      }
      return true;
    }
    #endregion

    #region IHierarchyBase Members

    /// <summary>
    /// Returns the ILists associated with this String-Hierarchy
    /// </summary>
    public ILists Lists
    {
      get
      {
        if (lists == null)
        {
          lists = new SubLists(this);
        }
        return lists;
      }
    }

    public IMemberDataReader Members
    {
      get { return this.GetHierarchy().Members; }
    }
    public IMemberDataReader GetMembersFromParent(string parentUniqueName, bool rootMembersOnly)
    {
      return this.GetHierarchy().GetMembers(parentUniqueName, rootMembersOnly, false);
    }
    #endregion

    #region IHierarchyBaseEx Members
    public string GetMemberCaption(string uniqueName)
    {
      // An unknown unique name gives an empty caption here, while the list overloads below fall
      // back to the unique name.
      IMember member = this.GetHierarchy().GetMember(uniqueName);
      if (member == null)
      {
        return "";
      }
      return member.Caption;
    }
    public List<string> GetMemberCaptions(List<string> uniqueNames)
    {
      ICustomHierarchy hierarchy = this.GetHierarchy();
      // The result is aligned with the input: for ["A","X"] where only A exists, it returns
      // [caption of A, "X"].
      List<string> captions = new List<string>(uniqueNames.Count);
      foreach (string uName in uniqueNames)
      {
        IMember member = hierarchy.GetMember(uName);
        if (member != null)
        {
          captions.Add(member.Caption);
        }
        else
        {
          captions.Add(uName);
        }
      }
      return captions;
    }
    /// <summary>
    /// Same fallback as above, applied through caller-supplied delegates, so elements of any type
    /// can receive captions in place.
    /// </summary>
    public void GetMemberCaptions<T>(IEnumerable<T> elements, GetUniqueName<T> getUniqueName, SetCaption<T> setCaption)
    {
      ICustomHierarchy hierarchy = this.GetHierarchy();
      foreach (T element in elements)
      {
        IMember member = hierarchy.GetMember(getUniqueName(element));
        if (member != null)
        {
          setCaption(element, member.Caption);
        }
        else
        {
          setCaption(element, getUniqueName(element));
        }
      }
    }
    public IAscendants GetAscendants(string[] members)
    {
      // Ancestor lookup goes to the custom hierarchy built on each call by GetHierarchy.
      return this.GetHierarchy().GetAscendants(members);
    }
    #endregion

    #region IStringHierarchy Members

    /// <summary>
    /// Implements IStringHierarchy.ID
    /// </summary>
    Guid IStringHierarchy.ID
    {
      get { return ID; }
    }

    public OlapSubSystem ParentOlapSubSystem
    {
      get
      {
        return ((ProjectStringHierarchiesEx)Parent).ParentOlapSubSystem;;
      }
    }

    public IMembers GetMemberBaseCollection()
    {
        return ((ProjectStringHierarchyMembersEx)this.StringMembers).GetMemberBaseCollection();
    }

    /// <summary>
    /// Built anew on every call, so each lookup sees the current members. The built-in hierarchy is
    /// built from the subsystem's OLAP meta data member, and any other from the flattened member
    /// collection.
    /// </summary>
    public Torvodex.Reporting.DatabaseObjectModel.Custom.ICustomHierarchy GetHierarchy()
    {
      if (Name == OlapMetaDataHierarchyName)
      {
        return CustomHierarchyFactory.GetOlapMetaDataHierarchy(ParentOlapSubSystem.OlapMetaDataMember, ID);
      }
      else
      {
        return CustomHierarchyFactory.MemberCollectionToCustomHierarchy(this.GetMemberBaseCollection(), ID);
      }
    }
    #endregion

    #region Custom Implementation
    internal void UpdateOwnerIDForLists(string oldName, string newName)
    {
      // A call with an unchanged name returns before any transaction starts.
      if (oldName == newName)
      {
        return;
      }
      try
      {
        ProjectStringHierarchiesEx self = (ProjectStringHierarchiesEx)Parent;
        // The lists come from the primary statistical subsystem of the parent project, not from
        // ParentOlapSubSystem.
        IOlapSubSystem olapSubsys = (IOlapSubSystem)self._parentProject.SubSystems[SubSystemType.PrimaryStatistical];
        string[] cols = { ProjectList.ObjectName() };
        Root().BeginTransaction(cols);
        foreach (ProjectListEx list in olapSubsys.Lists)
        {
          // Only lists typed exactly String | Global have their owner ID moved from the old name
          // to this hierarchy.
          if (list.Type == (ListType.String | ListType.Global))
          {
            list.UpdateOwnerId(oldName, null, this);
          }
        }
        Root().CommitTransaction();
      }
      catch (Exception)
      {
        Root().RollbackTransaction();
        throw;
      }
    }

    internal void UpdateInternal()
    {
      DWCoreObjectUpdater.Update(this);
    }
    #endregion

    #region IServiceProvider Members

    public object GetService(Type serviceType)
    {
      // Three service types are handled, and any other type gives null.
      if (serviceType == typeof(ICustomHierarchy))
      {
        return GetHierarchy();
      }
      if (serviceType == typeof(IOlapSubSystem))
      {
        return ParentOlapSubSystem;
      }
      if (serviceType == typeof(IContentPackageObjectService))
      {
        return this;
      }
      return null;
    }

    #endregion

    #region IServiceProvider<T> Members
    public T Service<T> () where T : class
    {
      // Returns null both for types GetService does not handle and when the result is not a T.
      return GetService(typeof(T)) as T;
    }
    #endregion

    #region IApplicationEvents Members
    public event EventHandler<StringHierarchyEventArgs> Updated;

    private void OnUpdated(StringHierarchyEventArgs e)
    {
      if (Updated != null)
      {
        Updated(this, e);
      }
    }

    public event EventHandler<StringHierarchyEventArgs> Deleted;

    private void OnDeleted(StringHierarchyEventArgs e)
    {
      if (Deleted != null)
      {
        Deleted(this, e);
      }
    }

    public event EventHandler<EventArgs> Refreshed;

    /// <summary>
    /// The name of the OlapMetaData-hierarchy.
    /// </summary>
    public static readonly string OlapMetaDataHierarchyName = "Olap Meta Data";
    #endregion
  }
}
