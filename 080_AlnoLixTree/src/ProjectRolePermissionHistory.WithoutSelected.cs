/*
 * Holds one historical row of a role permission: its ID, role key and permission key. It reads
 * columns named by ProjectRolePermission's MEMBER_ constants, so both classes follow the same row
 * layout. Each getter loads on first use when Loaded is false.
 */
using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
  public class ProjectRolePermissionHistory : HistoryBase
  {
    private Guid m_ID;								
private Guid m_IDRole;								
private Guid m_IDPermission;								
  
    internal ProjectRolePermissionHistory(DataObjectBase Parent) : base(Parent) {}

    /// <summary>
    /// None of the three columns is checked for DBNull; each is converted straight to a Guid.
    /// </summary>
    internal override void RefreshMember(DataRow dr)
    {
      m_ID = DWConvertion.ToGuid(dr[ProjectRolePermission.MEMBER_ID]);								
m_IDRole = DWConvertion.ToGuid(dr[ProjectRolePermission.MEMBER_IDROLE]);								
m_IDPermission = DWConvertion.ToGuid(dr[ProjectRolePermission.MEMBER_IDPERMISSION]);								
    }

    public Guid ID
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_ID;
      }
    }

public Guid IDRole
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_IDRole;
      }
    }

public Guid IDPermission
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_IDPermission;
      }
    }
  }
}
