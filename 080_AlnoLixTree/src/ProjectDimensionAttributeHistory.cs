/*
 * Holds one historical snapshot of a project dimension attribute record as read-only values. Its
 * fields are set only by RefreshMember, which copies them from a DataRow. Every public getter
 * first calls the base class's GetMembers when Loaded is false and then returns the stored field.
 * Nullable key and name columns come back as Guid.Empty or null, not as DBNull.
 */
using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
  public class ProjectDimensionAttributeHistory : HistoryBase
  {
    /// <summary>
    /// Backing fields for the getters below. None of them is written anywhere except RefreshMember.
    /// </summary>
    private Guid m_ID;								
private Guid m_IDProjectAlias;								
private Guid m_IDDimension;								
private string m_CubeName;								
private string m_DimensionName;								
private System.DateTime m_LastAccess;								
private int m_DisplayLevel;								
private bool m_IsAttributeCache;								
private string m_PrimaryAttributeCubeName;								
private string m_PrimaryAttributeFieldName;								
private string m_SecondaryAttributeCubeName;								
private string m_SecondaryAttributeFieldName;								
private Guid m_IDProjectCacheType;								
private string m_RefreshDefinition;								
  
    internal ProjectDimensionAttributeHistory(DataObjectBase Parent) : base(Parent) {}

    /// <summary>
    /// Copies the row's columns into the fields by column name. Only IDDimension and the five name
    /// columns are checked for DBNull. The other columns are read directly, so they must hold
    /// values: casting DBNull to DateTime or string, or converting it with Convert.ToInt32, throws
    /// InvalidCastException.
    /// </summary>
    internal override void RefreshMember(DataRow dr)
    {
      m_ID = DWConvertion.ToGuid(dr["ID"]);								
m_IDProjectAlias = DWConvertion.ToGuid(dr["IDProjectAlias"]);								
      // An absent dimension is stored as Guid.Empty, so callers test IDDimension against
      // Guid.Empty rather than null.
      if (!(dr["IDDimension"] is DBNull)) m_IDDimension = DWConvertion.ToGuid(dr["IDDimension"]); else m_IDDimension = Guid.Empty;
      								
      if (!(dr["CubeName"] is DBNull)) m_CubeName = (string)dr["CubeName"]; else m_CubeName = null;
      								
      if (!(dr["DimensionName"] is DBNull)) m_DimensionName = (string)dr["DimensionName"]; else m_DimensionName = null;
      								
// This is a direct unboxing cast, so the column must actually hold a DateTime; a string date in
// the row would throw.
m_LastAccess = (DateTime)dr["LastAccess"];								
// Convert.ToInt32 accepts any numeric column type, so a stored long 3 or decimal 3.0 both give 3.
m_DisplayLevel = Convert.ToInt32(dr["DisplayLevel"]);								
m_IsAttributeCache = DWConvertion.ToBoolean(dr["IsAttributeCache"]);								
      if (!(dr["PrimaryAttributeCubeName"] is DBNull)) m_PrimaryAttributeCubeName = (string)dr["PrimaryAttributeCubeName"]; else m_PrimaryAttributeCubeName = null;
      								
      if (!(dr["PrimaryAttributeFieldName"] is DBNull)) m_PrimaryAttributeFieldName = (string)dr["PrimaryAttributeFieldName"]; else m_PrimaryAttributeFieldName = null;
      								
      if (!(dr["SecondaryAttributeCubeName"] is DBNull)) m_SecondaryAttributeCubeName = (string)dr["SecondaryAttributeCubeName"]; else m_SecondaryAttributeCubeName = null;
      								
      if (!(dr["SecondaryAttributeFieldName"] is DBNull)) m_SecondaryAttributeFieldName = (string)dr["SecondaryAttributeFieldName"]; else m_SecondaryAttributeFieldName = null;
      								
m_IDProjectCacheType = DWConvertion.ToGuid(dr["IDProjectCacheType"]);								
m_RefreshDefinition = (string)dr["RefreshDefinition"];								
    }

    /// <summary>
    /// Each getter follows the same pattern: it loads on first use when Loaded is false, then
    /// returns the cached field. Later calls read the field without touching the data source.
    /// </summary>
    public Guid ID
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_ID;
      }
    }

public Guid IDProjectAlias
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_IDProjectAlias;
      }
    }

public Guid IDDimension
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_IDDimension;
      }
    }

public string CubeName
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_CubeName;
      }
    }

public string DimensionName
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_DimensionName;
      }
    }

public DateTime LastAccess
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_LastAccess;
      }
    }

public int DisplayLevel
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_DisplayLevel;
      }
    }

public bool IsAttributeCache
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_IsAttributeCache;
      }
    }

public string PrimaryAttributeCubeName
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_PrimaryAttributeCubeName;
      }
    }

public string PrimaryAttributeFieldName
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_PrimaryAttributeFieldName;
      }
    }

public string SecondaryAttributeCubeName
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_SecondaryAttributeCubeName;
      }
    }

public string SecondaryAttributeFieldName
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_SecondaryAttributeFieldName;
      }
    }

public Guid IDProjectCacheType
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_IDProjectCacheType;
      }
    }

public string RefreshDefinition
    {
      get 
      {
        if (!Loaded) GetMembers();
        return m_RefreshDefinition;
      }
    }
  }
}
