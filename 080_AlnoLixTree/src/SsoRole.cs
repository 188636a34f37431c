/*
 * Holds one SsoRole record, made of an ID, a name and an optional description, together with five
 * child collections tied to the role: permissions plus manual and custom group and user
 * assignments. RefreshMember fills the fields from a data row and UpdateMember writes them back by
 * column name, using the columns listed in DataMembers. Each child collection is created the first
 * time its property is read and is filtered on this role's ID. Once created, the collections take
 * part in RefreshCollections, FreeUnchangedLazyProperties and UpdateWithChildCollections, and
 * Clear discards them so they are rebuilt on demand.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database.DWCoreDatabase;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
  /// <summary>
  /// Object type SsoRole.
  /// </summary>
  public class SsoRole : DataObjectBase
  {
    #region Static Constants
    internal const string CLASSNAME = "SsoRole";
    internal const string OBJECT_TYPE = SsoRole.CLASSNAME;
    internal new const bool OBJECTGROUP_SSO = true;

    internal new const string MEMBER_ID = "ID";
    internal new const string MEMBER_NAME = "Name";
    internal new const string MEMBER_DESCRIPTION = "Description";
    #endregion

    #region Member Variables and properties
    private System.Guid m_ID;
    public static string Property_ID
    { get { return MEMBER_ID; } }

    private string m_Name = string.Empty;
    public static string Property_Name
    { get { return MEMBER_NAME; } }

    private string m_Description;
    public static string Property_Description
    { get { return MEMBER_DESCRIPTION; } }


    /// <summary>
    /// Builds a new StringCollection of the three persisted columns on each call; this list,
    /// RefreshMember and UpdateMember must name the same columns.
    /// </summary>
    internal override System.Collections.Specialized.StringCollection DataMembers()
    {
      return new System.Collections.Specialized.StringCollection ()
      {
        MEMBER_ID,
        MEMBER_NAME,
        MEMBER_DESCRIPTION
      };
    }    

    /// <summary>
    /// All collections are initially empty and must be populated explictly
    /// </summary>

    private SsoRolePermissions m_SsoRolePermissions;
    private SsoManualGroupRoles m_SsoManualGroupRoles;
    private SsoCustomGroupRoles m_SsoCustomGroupRoles;
    private SsoManualUserRoles m_SsoManualUserRoles;
    private SsoCustomUserRoles m_SsoCustomUserRoles;

    #endregion

    #region Construction
    protected internal SsoRole (DataCollectionBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
    {
    }
    #endregion

    #region Implemented abstract members from base class
    public override System.Guid Identification()
    {
      return m_ID;
    }

    internal override void Identification(System.Guid ID)
    {
      m_ID = ID;
    }

    internal override string IdentificationColumn()
    {
      return MEMBER_ID;
    }

    internal override bool IsSsoMember()
    {
      return OBJECTGROUP_SSO;
    }

    internal override bool MultipleParentType()
    {
      return true;
    }

    public override string IdentificationName()
    {
      OnAccess();

      return m_Name;
    }

    public override string ObjectType()
    {
      return SsoRole.OBJECT_TYPE;
    }
    public static string ObjectName()
    {
      return SsoRole.OBJECT_TYPE;
    }

    /// <summary>
    /// With an empty ID nothing is refreshed. Otherwise only collections already created are forced
    /// to refresh; the rest are left to be built on their next read.
    /// </summary>
    protected override void RefreshCollections()
    {
      // no refresh with empty keys, causses exception
      if (ID == System.Guid.Empty)
        return;

      if (m_SsoRolePermissions != null)
        m_SsoRolePermissions.ForceRefresh();

      if (m_SsoManualGroupRoles != null)
        m_SsoManualGroupRoles.ForceRefresh();

      if (m_SsoCustomGroupRoles != null)
        m_SsoCustomGroupRoles.ForceRefresh();

      if (m_SsoManualUserRoles != null)
        m_SsoManualUserRoles.ForceRefresh();

      if (m_SsoCustomUserRoles != null)
        m_SsoCustomUserRoles.ForceRefresh();

    }

    protected override bool MakeNameUnique()
    {
      return false;
    }

    /// <summary>
    /// Besides resetting name and description, all five child collections are dropped, so the next
    /// read of each property runs a fresh Init with the current ID.
    /// </summary>
    protected internal override void Clear()
    {
      base.Clear();
      m_Name = string.Empty;
      m_Description = null;

      m_SsoRolePermissions = null;
      m_SsoManualGroupRoles = null;
      m_SsoCustomGroupRoles = null;
      m_SsoManualUserRoles = null;
      m_SsoCustomUserRoles = null;
    }

    internal override bool SupportLazyLoading()
    {
      return false;
    }

    internal override void RefreshMember(System.Data.DataRow dr)
    {
      m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
      // Name is cast directly, so a DBNull there throws InvalidCastException, while a DBNull
      // Description becomes null.
      m_Name = (String)dr[MEMBER_NAME];
      if (! (dr[MEMBER_DESCRIPTION] is DBNull))
      {
        m_Description = (string)dr[MEMBER_DESCRIPTION];
      }
      else
      {
        m_Description = null;
      }
    }

    /// <summary>
    /// IndexOf gives -1 for a column the table lacks, and writing at -1 throws, so the target table
    /// must hold ID, Name and Description.
    /// </summary>
    protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
    {
      arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
      arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
      arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;

    }

    protected override void UpdateMemberFinished()
    {
    }

    protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
    {
      if (!IsValid)
      { }
    }

    /// <summary>
    /// Acts only when recursive is set, and then only on collections that already exist, passing
    /// recursion on to them.
    /// </summary>
    protected override void FreeUnchangedLazyProperties(bool recursive)
    {
      if (recursive)
      {
        if (m_SsoRolePermissions != null)
          m_SsoRolePermissions.UnloadLazyProperties(true);

        if (m_SsoManualGroupRoles != null)
          m_SsoManualGroupRoles.UnloadLazyProperties(true);

        if (m_SsoCustomGroupRoles != null)
          m_SsoCustomGroupRoles.UnloadLazyProperties(true);

        if (m_SsoManualUserRoles != null)
          m_SsoManualUserRoles.UnloadLazyProperties(true);

        if (m_SsoCustomUserRoles != null)
          m_SsoCustomUserRoles.UnloadLazyProperties(true);
      }
    }

    /// <summary>
    /// An invalid role saves nothing and reports true. A valid one that is checked out or new saves
    /// itself first, and a failed Update returns false before any child is touched. Child
    /// collections are saved in this order: permissions, custom groups, custom users, manual
    /// groups, manual users. The first false result stops the rest.
    /// </summary>
    internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
    {
      if (IsValid)
      {
        if (IsCheckedout || IsNew)
        {
          if (!Update(throwException))
            return false;
        }

        if (recursive && m_SsoRolePermissions != null)
        {
          if (!m_SsoRolePermissions.UpdateChilds(recursive, throwException)) { return false; }
        }

        if (recursive && m_SsoCustomGroupRoles != null)
        {
          if (!m_SsoCustomGroupRoles.UpdateChilds(recursive, throwException)) { return false; }
        }

        if (recursive && m_SsoCustomUserRoles != null)
        {
          if (!m_SsoCustomUserRoles.UpdateChilds(recursive, throwException)) { return false; }
        }

        if (recursive && m_SsoManualGroupRoles != null)
        {
          if (!m_SsoManualGroupRoles.UpdateChilds(recursive, throwException)) { return false; }
        }

        if (recursive && m_SsoManualUserRoles != null)
        {
          if (!m_SsoManualUserRoles.UpdateChilds(recursive, throwException)) { return false; }
        }
      }

      return true;
    }
    #endregion

    #region Member access properties
    /// <summary>
    /// Gets the (read-only) Indentification of the object.
    /// </summary>
    public System.Guid ID
    {
      get { return m_ID; }
    }

    public SsoRoles Parent
    {
      get
      {
        OnAccess();
        return (SsoRoles)m_Parent;
      }
    }

    /// <summary>
    /// Each read asks the factory for a new histories object; nothing is kept between calls.
    /// </summary>
    public SsoRoleHistories History
    {
      get
      {
        return Root().Factory.CreateSsoRoleHistories(Root(), this);
      }
    }

    public string Name
    {
      get
      {
        OnAccess();
        return m_Name;
      }
      // OnAccess runs before the assignment only when the root allows setters to refresh. The
      // change and SetChanged happen only if CanChange(true) agrees; otherwise Name keeps its old
      // value.
      set
      {
        if (Root().AllowSetterToRefreshMember)
          OnAccess();
        if (CanChange(true))
        {
          m_Name = value;
          SetChanged();
        }
      }
    }

    public string Description
    {
      get
      {
        OnAccess();
        return m_Description;
      }
      set
      {
        if (Root().AllowSetterToRefreshMember)
          OnAccess();
        if (CanChange(true))
        {
          m_Description = value;
          SetChanged();
        }
      }
    }

    public SsoRolePermissions SsoRolePermissions
    {
      get
      {
        // For NEW or INVALID Objects the collection will be always empty
        if (m_SsoRolePermissions == null
          && ID != System.Guid.Empty)
        {
          m_SsoRolePermissions = Root().Factory.CreateSsoRolePermissions(this, IsReadOnly);
          // The filter is WC_PREFIX plus IDRole compared with the upper-cased role ID. The second
          // argument to Init is false for a new role. While ID is Guid.Empty, the property returns
          // null instead of a collection.
          m_SsoRolePermissions.Init(WC_PREFIX + "IDRole='" + ID.ToString().ToUpper() + "'", !IsNew);
        }
        return m_SsoRolePermissions;
      }
    }

    public SsoManualGroupRoles SsoManualGroupRoles
    {
      get
      {
        // For NEW or INVALID Objects the collection will be always empty
        if (m_SsoManualGroupRoles == null
          && ID != System.Guid.Empty)
        {
          m_SsoManualGroupRoles = Root().Factory.CreateSsoManualGroupRoles(this, IsReadOnly);
          // The four assignment collections share the same IDRole filter and differ only in this
          // SQL subquery. It keeps rows whose IDCombAuthObj appears in the given table, here the
          // IDManualGroup values of oManualGroup.
          string memberSelection = " and (IDCombAuthObj in (select IDManualGroup from oManualGroup))";
          m_SsoManualGroupRoles.Init(WC_PREFIX + "IDRole='" + ID.ToString().ToUpper() + "'" + memberSelection, !IsNew);
        }
        return m_SsoManualGroupRoles;
      }
    }

    public SsoCustomGroupRoles SsoCustomGroupRoles
    {
      get
      {
        // For NEW or INVALID Objects the collection will be always empty
        if (m_SsoCustomGroupRoles == null
          && ID != System.Guid.Empty)
        {
          m_SsoCustomGroupRoles = Root().Factory.CreateSsoCustomGroupRoles(this, IsReadOnly);
          // Same role filter as the manual groups, but restricted to IDCombAuthObj values found in
          // oNTGroup.
          string memberSelection = " and (IDCombAuthObj in (select IDNTGroup from oNTGroup))";
          m_SsoCustomGroupRoles.Init(WC_PREFIX + "IDRole='" + ID.ToString().ToUpper() + "'" + memberSelection, !IsNew);
        }
        return m_SsoCustomGroupRoles;
      }
    }

    public SsoManualUserRoles SsoManualUserRoles
    {
      get
      {
        // For NEW or INVALID Objects the collection will be always empty
        if (m_SsoManualUserRoles == null
          && ID != System.Guid.Empty)
        {
          m_SsoManualUserRoles = Root().Factory.CreateSsoManualUserRoles(this, IsReadOnly);
          // Restricts the role's assignments to IDCombAuthObj values listed as IDManualUser in
          // oManualUser.
          string memberSelection = " and (IDCombAuthObj in (select IDManualUser from oManualUser))";
          m_SsoManualUserRoles.Init(WC_PREFIX + "IDRole='" + ID.ToString().ToUpper() + "'" + memberSelection, !IsNew);
        }
        return m_SsoManualUserRoles;
      }
    }

    public SsoCustomUserRoles SsoCustomUserRoles
    {
      get
      {
        // For NEW or INVALID Objects the collection will be always empty
        if (m_SsoCustomUserRoles == null
          && ID != System.Guid.Empty)
        {
          m_SsoCustomUserRoles = Root().Factory.CreateSsoCustomUserRoles(this, IsReadOnly);
          // Restricts the role's assignments to IDCombAuthObj values listed as IDNTUser in
          // oNTUser.
          string memberSelection = " and (IDCombAuthObj in (select IDNTUser from oNTUser))";
          m_SsoCustomUserRoles.Init(WC_PREFIX + "IDRole='" + ID.ToString().ToUpper() + "'" + memberSelection, !IsNew);
        }
        return m_SsoCustomUserRoles;
      }
    }


    #endregion
  }
}
