/*
 * Holds one historical version of a project shared string value: its ID, the shared string key,
 * the language key and the text content. RefreshMember fills the fields from a DataRow, and each
 * getter loads them on first use when Loaded is false.
 */
using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
  public class ProjectSharedStringValueHistory : HistoryBase
  {
    private Guid m_ID;								
private Guid m_IDProjectSharedString;								
private Guid m_IDProjectLanguage;								
private string m_Content;								
  
    internal ProjectSharedStringValueHistory(DataObjectBase Parent) : base(Parent) {}

    /// <summary>
    /// Only Content may be DBNull, in which case it becomes null; the three key columns are
    /// converted directly.
    /// </summary>
    internal override void RefreshMember(DataRow dr)
    {
      m_ID = DWConvertion.ToGuid(dr["ID"]);								
m_IDProjectSharedString = DWConvertion.ToGuid(dr["IDProjectSharedString"]);								
m_IDProjectLanguage = DWConvertion.ToGuid(dr["IDProjectLanguage"]);								
      if (!(dr["Content"] is DBNull)) m_Content = (string)dr["Content"]; else m_Content = null;
    }

    public Guid ID
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_ID;
      }
    }

public Guid IDProjectSharedString
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_IDProjectSharedString;
      }
    }

public Guid IDProjectLanguage
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_IDProjectLanguage;
      }
    }

public string Content
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_Content;
      }
    }
  }
}
