/*
 * Holds one historical version of a model set member: its ID, owning set, name and ordinal, copied
 * from a data row. Each property loads through GetMembers whenever it is read while Loaded is
 * false.
 */
using System;
using System.Data;
using AlnoLix.Tools;



namespace AlnoLix.Tree
{
  public class ModelSetMemberHistory : HistoryBase
  {
    private Guid	m_ID;
    private Guid	m_IDModelSet;
    private string	m_Name;
    private int	m_Ordinal;

    internal ModelSetMemberHistory(DataObjectBase Parent)
      : base(Parent)
    {
    }

    /// <summary>
    /// There are no DBNull checks here. Name is cast directly and Ordinal goes through
    /// Convert.ToInt32, so a DBNull in either column throws.
    /// </summary>
    internal override void RefreshMember(DataRow dr)
    {
      m_ID = DWConvertion.ToGuid(dr["ID"]);
      m_IDModelSet = DWConvertion.ToGuid(dr["IDModelSet"]);
      m_Name = (string) dr["Name"];
      m_Ordinal = Convert.ToInt32(dr["Ordinal"]);
    }

    public Guid ID
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_ID;
      }
    }

    public Guid IDModelSet
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_IDModelSet;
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

    public int Ordinal
    {
      get
      {
        if(!Loaded) GetMembers();
        return m_Ordinal;
      }
    }
  }
}
