/*
 * Holds the child members of a string hierarchy or of a member, so the tree nests through members
 * that own their own collection. Members are added inside a transaction, with a ChildOrder placed
 * between two neighbours, and are pasted from XML in one of two node shapes. AddMembers walks the
 * tree by position and flattens it into the list that GetHierarchy on the owning hierarchy uses
 * for lookups.
 */
using System;
using System.Collections;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseObjectModel;
using Torvodex.Reporting.OlapObjects.Collections;

using AlnoLix.ObjectModel;
using AlnoLix.Tree;

using Torvodex.Olap.ObjectModel.Events;
using Torvodex.Common.ObjectModel;

namespace Torvodex.Olap.ObjectModel
{
  internal sealed class ProjectStringHierarchyMembersEx : ProjectStringHierarchyMembers, IStringHierarchyMemberCollection
  {
    /// <summary>
    /// Set only when the owner is a member, which means this collection holds nested children.
    /// </summary>
    internal IStringHierarchyMember parentHierarchyMember;
    private IStringHierarchy parentHierarchy;

    /// <summary>
    /// Reporting subsystem of the project, used by Paste to find or create the shared string behind
    /// each member. It stays null if the parent is neither a member nor a hierarchy.
    /// </summary>
    private Torvodex.Common.ObjectModel.ICommonSubSystem css;

    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
    public ProjectStringHierarchyMembersEx(AlnoLix.Tree.DataObjectBase Parent) : base(Parent, false)
    {
      if (Parent is IStringHierarchyMember)
      {
        parentHierarchyMember = (IStringHierarchyMember)Parent;
        css = ((parentHierarchyMember.StringHierarchy as ProjectStringHierarchyEx).Project as IProject).SubSystems[SubSystemType.PrimaryReporting] as ICommonSubSystem;
      }
      if (Parent is IStringHierarchy)
      {
        parentHierarchy = (IStringHierarchy)Parent;
        css = ((parentHierarchy as ProjectStringHierarchyEx).Project as IProject).SubSystems[SubSystemType.PrimaryReporting] as ICommonSubSystem;
      }
    }

    #region IStringHierarchyMemberCollection Members

    public IStringHierarchyMember this[int index]
    {
      get
      {
        return (IStringHierarchyMember)base[index];
      }
    }
    public IStringHierarchyMember this[Guid guid]
    {
      get
      {
        return (IStringHierarchyMember)base[guid];
      }
    }
    #endregion

    #region IOlapObject Members

    public bool Refresh()
    {
      // Each member is refreshed and given this collection as its siblings, so the Prev links that
      // Add uses for placement are rebuilt.
      foreach (ProjectStringHierarchyMemberEx member in this)
      {
        member.Refresh();
        member.SetSiblings(this);
      }

      Refresh(true);
      OnRefreshed(new StringHierarchyMemberCollectionEventArgs(this));
      return true;
    }

    #endregion

    #region IStringHierarchyMemberCollection Members
    /// <summary>
    /// Returns a localized name sorted collection of the StringHierarchyMembers
    /// </summary>
    public ICollection SortedByLocalizedName
    {
      get
      {
        // The values are copied into a new list, so sorting never reorders the collection itself.
        ArrayList values = new ArrayList(Dictionary.Values);
        values.Sort(new StringHierarchyMemberLocalizedNameComparer());
        return values;
      }
    }

    /// <summary>
    /// Returns a position sorted collection of the StringHierarchyMembers
    /// </summary>
    public ICollection SortedByPosition
    {
      get
      {
        ArrayList values = new ArrayList(Dictionary.Values);
        values.Sort(new StringHierarchyMemberPositionComparer());
        return values;
      }
    }

    public IStringHierarchyMember Add(string name, string description, IString memberString,
      IStringHierarchyMember putBefore)
    {
      try
      {
        Root().BeginTransaction(new string[] { ProjectStringHierarchyMember.ObjectName() });
        ProjectStringHierarchyMemberEx member = (ProjectStringHierarchyMemberEx)Add();
        member.Name = name;
        member.ProjectSharedString = (ProjectSharedString)memberString;
        
        if (putBefore != null)
        {
          // The new member gets the midpoint between putBefore and its predecessor. For example, a
          // ChildOrder of 4 with Prev at 2 gives 3. With no Prev it gets half of putBefore's
          // order, so 4 gives 2.
          double newChildOrder = ((ProjectStringHierarchyMember)putBefore).ChildOrder;
          if (((ProjectStringHierarchyMemberEx)putBefore).Prev != null)
          {
            newChildOrder +=
              ((ProjectStringHierarchyMember)((ProjectStringHierarchyMemberEx)putBefore).Prev).ChildOrder;
          }
          member.ChildOrder = newChildOrder/2;
        }
        
        // Saved inside the same transaction, and Added is raised only after the commit succeeds.
        DWCoreObjectUpdater.Update(member);
        Root().CommitTransaction();
        OnAdded(new StringHierarchyMemberEventArgs(member));
        return member;
      }
      catch (Exception)
      {
        Root().RollbackTransaction();
        throw;
      }
    }

    public void Copy(XmlBuilder builder)
    {
      builder.BeginElement("StringHierarchyMembers");
      foreach (IStringHierarchyMember member in this.SortedByPosition)
      {
        member.Copy(builder);
      }
      builder.EndElement();
    }

    public void Paste(XmlLoader loader)
    {
      // A collection node adds one member for each child element, while a single member node adds
      // just one member.
      if (loader.NodeName.CompareTo("StringHierarchyMembers") == 0)
      {
        // Add a member per node
        loader.ForEachChildElement(() =>
          {
            Guid projectStringID = GetProjectStringID(loader);
            IString projectString = css.Strings[projectStringID];
            // If no projectString with this ID found
            if (projectString == null)
            {
              // When no shared string matches the stored ID, a placeholder label is created so the
              // member still has a string.
              projectString = css.Strings.Add(StringType.Label, "NewPastedString", string.Empty);
            }
            IStringHierarchyMember member = Add("NewPastedStringHierarchyMember", string.Empty, projectString, null);
            member.Overwrite(loader);
          }
          );
      }
      else if (loader.NodeName.CompareTo("StringHierarchyMember") == 0)
      {
        Guid projectStringID = GetProjectStringID(loader);
        IString projectString = css.Strings[projectStringID];
        if (projectString == null)
        {
          projectString = css.Strings.Add(StringType.Label, "NewPastedString", string.Empty);
        }
        IStringHierarchyMember member = Add("NewPastedStringHierarchyMember", string.Empty, projectString, null);
        member.Overwrite(loader);
      }
    }
    private Guid GetProjectStringID(XmlLoader loader)
    {
      Guid ret = Guid.Empty;
      // Returns Guid.Empty when the node has no ProjectString element.
      if (loader.SelectElement("ProjectString"))
      {
        loader.ReadElement("ID", out ret);
        loader.UnselectElement();
      }
      return ret;
    }
    #endregion

    #region IMemberBase Members

    public void AddMembers(IMembers memberCol)
    {
      // Walks the tree depth first in position order, so each member comes right before its
      // descendants. For example, A with children A1 and A2, followed by B, gives A, A1, A2, B.
      foreach (ProjectStringHierarchyMemberEx hierMember in SortedByPosition)
      {
        memberCol.Add(hierMember);
        if (hierMember.StringMembers != null)
        {
          ((ProjectStringHierarchyMembersEx)hierMember.StringMembers).AddMembers(memberCol);
        }
      }
    }

    public IMembers GetMemberBaseCollection()
    {
      MemberBaseCollection memberCol = new MemberBaseCollection();
      AddMembers(memberCol);
      return memberCol;
    }

    // This subroutine adds all posible members by using recursion.
    // Children in hierarchy and then children, aso

    #endregion

    #region IApplicationEvents Members
    public event EventHandler<StringHierarchyMemberEventArgs> Added;

    private void OnAdded (StringHierarchyMemberEventArgs e)
    {
      if (Added != null)
      {
        Added (this, e);
      }
    }

    public event EventHandler<StringHierarchyMemberCollectionEventArgs> Refreshed;

    private void OnRefreshed (StringHierarchyMemberCollectionEventArgs e)
    {
      if (Refreshed != null)
      {
        Refreshed (this, e);
      }
    }
    #endregion

    #region IStringHierarchyMemberCollection Members


    int IStringHierarchyMemberCollection.Count
    {
      get { return Count; }
    }

    #endregion
  }
}
