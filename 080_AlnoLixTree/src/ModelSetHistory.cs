/*
 * Holds one historical snapshot of a model set's settings, read from a data row. RefreshMember
 * copies the row's columns into private fields. Each public property calls GetMembers first when
 * Loaded is false, so reading any property can trigger loading before the field is returned.
 */
using System;
using System.Data;
using AlnoLix.Tools;



namespace AlnoLix.Tree
{
  public class ModelSetHistory : HistoryBase
  {
    private Guid	m_ID;
    private Guid	m_IDModelDimension;
    private string	m_Name;
    private string m_Description;
    private bool	m_UseSQLList;
    private Guid	m_IDModelSQLList;
    private int	m_Ordinal;
    private bool m_UseOffline;
    private bool m_FlatEntry;
    private bool m_IsNavigation;
    private bool m_IsRecursive;
    private string m_RecursiveMember;

    internal ModelSetHistory(DataObjectBase Parent)
      : base(Parent)
    {
    }

    /// <summary>
    /// ID, IDModelDimension, Name, Ordinal and the flag columns are read without a DBNull test.
    /// Name is cast straight to string, and Convert.ToInt32 throws on DBNull, so the row must
    /// supply these.
    /// </summary>
    internal override void RefreshMember(DataRow dr)
    {
      m_ID = DWConvertion.ToGuid(dr["ID"]);
      m_IDModelDimension = DWConvertion.ToGuid(dr["IDModelDimension"]);
      m_Name = (string) dr["Name"];
      // A DBNull description is stored as null instead of failing the string cast.
      if (!(dr["Description"] is DBNull))
      {
        m_Description = (string) dr["Description"];
      }
      else
      {
        m_Description = null;
      }
      m_UseSQLList = DWConvertion.ToBoolean(dr["UseSQLList"]);
      // Without a linked SQL list, the field holds Guid.Empty rather than null.
      if (!(dr["IDModelSQLList"] is DBNull))
      {
        m_IDModelSQLList = DWConvertion.ToGuid(dr["IDModelSQLList"]);
      }
      else
      {
        m_IDModelSQLList = Guid.Empty;
      }
      m_Ordinal = Convert.ToInt32(dr["Ordinal"]);
      m_UseOffline = DWConvertion.ToBoolean(dr["UseOffline"]);
      m_FlatEntry = DWConvertion.ToBoolean(dr["FlatEntry"]);
      m_IsNavigation = DWConvertion.ToBoolean(dr["IsNavigation"]);
      m_IsRecursive = DWConvertion.ToBoolean(dr["IsRecursive"]);

      // RecursiveMember follows the same rule as Description: DBNull becomes null.
      if (!(dr["RecursiveMember"] is DBNull))
      {
        m_RecursiveMember = (string) dr["RecursiveMember"];
      }
      else
      {
        m_RecursiveMember = null;
      }
    }

    /// <summary>
    /// Like every property below, this loads on first access while Loaded is false.
    /// </summary>
    public Guid ID
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_ID;
      }
    }

    public Guid IDModelDimension
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_IDModelDimension;
      }
    }

    public string Name
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_Name;
      }
    }

    public string Description
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_Description;
      }
    }

    public bool UseSQLList
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_UseSQLList;
      }
    }

    public Guid IDModelSQLList
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_IDModelSQLList;
      }
    }

    public int Ordinal
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_Ordinal;
      }
    }

    public bool UseOffline
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_UseOffline;
      }
    }

    public bool FlatEntry
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_FlatEntry;
      }
    }

    public bool IsNavigation
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_IsNavigation;
      }
    }

    public bool IsRecursive
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_IsRecursive;
      }
    }

    public string RecursiveMember
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_RecursiveMember;
      }
    }
  }
}
