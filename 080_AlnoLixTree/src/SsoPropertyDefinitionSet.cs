/*
 * Holds one SsoPropertyDefinitionSet record, made of an ID, a name and an optional description,
 * together with the SsoPropertyDefinitions that belong to it. RefreshMember copies a data row into
 * the fields, and UpdateMember writes them back into a row array by column name, so DataMembers,
 * the MEMBER_ constants and both methods must list the same columns. The child collection is
 * created the first time its property is read. From then on it is refreshed, unloaded and saved
 * along with the set through RefreshCollections, FreeUnchangedLazyProperties and
 * UpdateWithChildCollections, and Clear drops it so the next read builds it again.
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
  /// Object type SsoPropertyDefinitionSet.
  /// </summary>
  public class SsoPropertyDefinitionSet : DataObjectBase
  {
    #region Static Constants
    internal const string CLASSNAME = "SsoPropertyDefinitionSet";
    internal const string OBJECT_TYPE = SsoPropertyDefinitionSet.CLASSNAME;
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
    /// Returns a fresh StringCollection on each call, naming the three columns that RefreshMember
    /// reads and UpdateMember writes.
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

    private SsoPropertyDefinitions m_SsoPropertyDefinitions;

    #endregion

    #region Construction
    protected internal SsoPropertyDefinitionSet (DataCollectionBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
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
      return SsoPropertyDefinitionSet.OBJECT_TYPE;
    }
    public static string ObjectName()
    {
      return SsoPropertyDefinitionSet.OBJECT_TYPE;
    }

    /// <summary>
    /// Only a child collection that has already been created is refreshed; one never read stays
    /// null.
    /// </summary>
    protected override void RefreshCollections()
    {
      // no refresh with empty keys, causses exception
      if (ID == System.Guid.Empty)
        return;

      if (m_SsoPropertyDefinitions != null)
        m_SsoPropertyDefinitions.ForceRefresh();

    }

    protected override bool MakeNameUnique()
    {
      return false;
    }

    /// <summary>
    /// Setting the child collection to null makes the SsoPropertyDefinitions property create and
    /// initialize a new one on its next read.
    /// </summary>
    protected internal override void Clear()
    {
      base.Clear();
      m_Name = string.Empty;
      m_Description = null;

      m_SsoPropertyDefinitions = null;
    }

    internal override bool SupportLazyLoading()
    {
      return false;
    }

    internal override void RefreshMember(System.Data.DataRow dr)
    {
      m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
      // A direct cast, so a DBNull Name column throws InvalidCastException; only Description maps
      // DBNull to null.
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
    /// DataColumnCollection.IndexOf returns -1 for a missing column, and writing at -1 throws, so
    /// the table must contain all three columns.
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

    protected override void FreeUnchangedLazyProperties(bool recursive)
    {
      if (recursive)
      {
        if (m_SsoPropertyDefinitions != null)
          m_SsoPropertyDefinitions.UnloadLazyProperties(true);
      }
    }

    /// <summary>
    /// Saves this object only when it is valid and either checked out or new; a failed Update
    /// returns false before any child is saved. With recursive set, the child collection is then
    /// saved as well.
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

        if (recursive && m_SsoPropertyDefinitions != null)
        {
          if (!m_SsoPropertyDefinitions.UpdateChilds(recursive, throwException)) { return false; }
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

    public SsoPropertyDefinitionSets Parent
    {
      get
      {
        OnAccess();
        return (SsoPropertyDefinitionSets)m_Parent;
      }
    }

    /// <summary>
    /// Not cached in a field: each read asks the factory for a new histories object built for this
    /// set.
    /// </summary>
    public SsoPropertyDefinitionSetHistories History
    {
      get
      {
        return Root().Factory.CreateSsoPropertyDefinitionSetHistories(Root(), this);
      }
    }

    public string Name
    {
      get
      {
        OnAccess();
        return m_Name;
      }
      // OnAccess runs first only when the root allows setters to refresh. The field changes and
      // SetChanged runs only if CanChange(true) agrees; otherwise the old value stays.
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

    public SsoPropertyDefinitions SsoPropertyDefinitions
    {
      get
      {
        // For NEW or INVALID Objects the collection will be always empty
        if (m_SsoPropertyDefinitions == null
          && ID != System.Guid.Empty)
        {
          m_SsoPropertyDefinitions = Root().Factory.CreateSsoPropertyDefinitions(this, IsReadOnly);
          // The where clause is WC_PREFIX followed by IDSsoPropertyDefinitionSet compared with the
          // upper-cased ID string. The second argument is false for a new set. While ID is
          // Guid.Empty, no collection is built and the property returns null.
          m_SsoPropertyDefinitions.Init(WC_PREFIX + "IDSsoPropertyDefinitionSet='" + ID.ToString().ToUpper() + "'", !IsNew);
        }
        return m_SsoPropertyDefinitions;
      }
    }


    #endregion
  }
}
