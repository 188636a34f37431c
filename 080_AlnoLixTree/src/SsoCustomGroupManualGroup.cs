/*
 * Models one link pairing a custom group with a manual group, stored as three Guid columns: its
 * own ID and the two group ids. RefreshMember loads the fields from a DataRow, UpdateMember writes
 * them back into a row array, and UpdateWithChildCollections saves the object when it is new or
 * checked out. The SsoCustomGroup and SsoManualGroup properties turn the stored ids into objects,
 * first through the root cache and then by loading a one-row collection filtered on the id. Their
 * setters store only the target's Identification(), after checking that both objects share the
 * same root.
 */
using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tree.Cache;

namespace AlnoLix.Tree
{
  public class SsoCustomGroupManualGroup : DataObjectBase
  {
    
    #region Members
    
    /// <summary>
    /// These column names are the keys for reading DataRow cells and for finding DataTable column
    /// indexes, so each must match its table column exactly.
    /// </summary>
    internal const string CLASSNAME = "SsoCustomGroupManualGroup";
    internal const string OBJECT_TYPE = "SsoCustomGroupManualGroup";
    internal const bool OBJECTGROUP_SSO = true;
    internal const string MEMBER_ID = "ID";
    internal const string MEMBER_IDCUSTOMGROUP = "IDCustomGroup";
    internal const string MEMBER_IDMANUALGROUP = "IDManualGroup";
    
    #region Variables
    
    private Guid m_ID;
    private Guid m_IDCustomGroup;
    private Guid m_IDManualGroup;
    
    #endregion
    
    #region XX Member Properties XX
    
    public static string Property_ID
    {
      get
      {
        return SsoCustomGroupManualGroup.MEMBER_ID;
      }
    }
    
    public static string Property_IDCustomGroup
    {
      get
      {
        return SsoCustomGroupManualGroup.MEMBER_IDCUSTOMGROUP;
      }
    }
    
    public static string Property_IDManualGroup
    {
      get
      {
        return SsoCustomGroupManualGroup.MEMBER_IDMANUALGROUP;
      }
    }

    
    #endregion
    
    /// <summary>
    /// Must name the same three columns that RefreshMember reads and UpdateMember writes.
    /// </summary>
    internal override StringCollection DataMembers()
    {
      return new StringCollection() {MEMBER_ID, MEMBER_IDCUSTOMGROUP, MEMBER_IDMANUALGROUP};
    }
    
    #endregion
    
    #region Constructors
    
    protected internal SsoCustomGroupManualGroup(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
    {
    }
    
    #endregion
    
    #region Identification
    
    public override Guid Identification()
    {
      return this.m_ID;
    }
    
    internal override void Identification(Guid ID)
    {
      this.m_ID = ID;
    }
    
    internal override string IdentificationColumn()
    {
      return SsoCustomGroupManualGroup.MEMBER_ID;
    }


    internal override bool IsSsoMember()
    {
      return SsoCustomGroupManualGroup.OBJECTGROUP_SSO;
    }

    internal override bool MultipleParentType()
    {
      return true;
    }

    public override string IdentificationName()
    {
      return string.Empty;
    }

    public override string ObjectType()
    {
      return SsoCustomGroupManualGroup.OBJECT_TYPE;
    }

    public static string ObjectName()
    {
      return SsoCustomGroupManualGroup.OBJECT_TYPE;
    }
    
    #endregion Identification

    #region Methods

    protected override void RefreshCollections()
    {
			if ((ID == Guid.Empty))
			{
			}
    }

    protected override bool MakeNameUnique()
    {
      return false;
    }

    /// <summary>
    /// Base state is cleared first, then both group ids go back to Guid.Empty; m_ID is not touched
    /// here, so the object keeps its identity after a clear.
    /// </summary>
    protected internal override void Clear()
    {
      base.Clear();
      this.m_IDCustomGroup = Guid.Empty;
      this.m_IDManualGroup = Guid.Empty;
		}

    internal override bool SupportLazyLoading()
    {
      return false;
    }
    
    #endregion
    
    #region Refresh & Update
    /// <summary>
    /// Each cell is turned into a string and passed to DWConvertion.ToGuid; the row must contain
    /// all three columns, or the DataRow indexer throws.
    /// </summary>
    internal override void RefreshMember(DataRow dr)
    {
      this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
      this.m_IDCustomGroup = DWConvertion.ToGuid(dr[MEMBER_IDCUSTOMGROUP].ToString());
      this.m_IDManualGroup = DWConvertion.ToGuid(dr[MEMBER_IDMANUALGROUP].ToString());
    }
    
    /// <summary>
    /// Each field is placed at its column's index in dt, so arr must follow the layout of
    /// dt.Columns; IndexOf returns -1 for a missing column, and the array write would then throw.
    /// </summary>
    protected override void UpdateMember(DataTable dt, ref object[] arr)
    {
      arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
      arr[dt.Columns.IndexOf(MEMBER_IDCUSTOMGROUP)] = this.m_IDCustomGroup;
      arr[dt.Columns.IndexOf(MEMBER_IDMANUALGROUP)] = this.m_IDManualGroup;
    }
    
    protected override void UpdateMemberFinished()
    {
    }
    #endregion Refresh & Update
    
    #region Load Lazy
    protected override void LoadLazy(DataRow dr, bool refresh)
    {
			if (IsValid)
			{
			}
    }

    #endregion Load Lazy

    #region Save & Free Lazy Loading Members
    
    protected override void FreeUnchangedLazyProperties(bool recursive)
    {
    }
    #endregion Save & Free
    
    #region Collection Update
    /// <summary>
    /// Saves only this object, and only when it is valid and either checked out or new; any other
    /// state counts as success. False is returned only when Update(throwException) returns false.
    /// </summary>
    internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
    {
      if (IsValid)
      {
        if ((IsCheckedout || IsNew))
        {
          if (!Update(throwException))
          {
            return false;
          }
        }
      }
      return true;
    }
    #endregion Collection Update
    
    #region Related Members

    public Guid ID
    {
			get
      {
        return this.m_ID;
      }
    }
    
    public SsoCustomGroupManualGroups Parent
    {
			get
      {
        this.OnAccess();
        return (SsoCustomGroupManualGroups)m_Parent;
      }
    }

    public SsoCustomGroupManualGroupHistories History
    {
			get
      {
        return Root().Factory.CreateSsoCustomGroupManualGroupHistories(Root(), this);
      }
    }

    /// <summary>
    /// The internal setter writes the field directly and skips CanChange and SetChanged, so the
    /// object is not marked changed; the SsoCustomGroup setter is the tracked path.
    /// </summary>
    public Guid SsoCustomGroupID
    {
			get
      {
        return m_IDCustomGroup;
      }
			internal set
      {
        m_IDCustomGroup = value;
      }
    }

    /// <summary>
    /// A cache hit of the right type is returned as it is. Otherwise a new parentless collection
    /// with this object's read-only flag is initialised with the filter WC_PREFIX + ID='&lt;id in
    /// upper case&gt;', and the collection's Guid indexer supplies the result. An empty id throws
    /// EmptyMemberPropertyException rather than returning null.
    /// </summary>
    public SsoCustomGroup SsoCustomGroup
    {
			get
      {
				if (m_IDCustomGroup != Guid.Empty)
				{
          ITreeBase itb = Root().Cache.GetObject(m_IDCustomGroup);
          if (itb is SsoCustomGroup) 
					{
            return (SsoCustomGroup)itb;
					}
          SsoCustomGroups coll = Root().Factory.CreateSsoCustomGroups(null, IsReadOnly);
          coll.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDCustomGroup.ToString().ToUpper() + "'");
          return coll[m_IDCustomGroup];
				}
        throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoCustomGroup");
      }
			// OnAccess runs first only when the root allows setters to refresh the member. If
			// CanChange(true) refuses, the whole assignment is skipped, a null value included, and
			// no exception is raised. Otherwise null throws DWCoreEmptyArgumentException, and an
			// object from another root throws InconsistentMemberPropertyException before
			// SetChanged can run.
			set
      {
        if (Root().AllowSetterToRefreshMember)
        {
          this.OnAccess();
        }
        if (this.CanChange(true))
        {
          if ((value != null))
          {
            if ((this.Root() == value.Root()))
            {
              m_IDCustomGroup = value.Identification();
            }
            else
            {
              throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), Root().CosID, value.Root().CosID);
            }
          }
          else
          {
            throw new DWCoreEmptyArgumentException("SsoCustomGroup");
          }
          SetChanged();
        }
      }
    }

    /// <summary>
    /// The internal setter bypasses change tracking, as SsoCustomGroupID's does.
    /// </summary>
    public Guid SsoManualGroupID
    {
			get
      {
        return m_IDManualGroup;
      }
			internal set
      {
        m_IDManualGroup = value;
      }
    }

    /// <summary>
    /// This getter does the same cache-then-collection lookup as SsoCustomGroup, keyed on the
    /// manual group id. An empty id throws EmptyMemberPropertyException.
    /// </summary>
    public SsoManualGroup SsoManualGroup
    {
			get
      {
				if (m_IDManualGroup != Guid.Empty)
				{
          ITreeBase itb = Root().Cache.GetObject(m_IDManualGroup);
          if (itb is SsoManualGroup) 
					{
            return (SsoManualGroup)itb;
					}
          SsoManualGroups coll = Root().Factory.CreateSsoManualGroups(null, IsReadOnly);
          coll.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDManualGroup.ToString().ToUpper() + "'");
          return coll[m_IDManualGroup];
				}
        throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoManualGroup");
      }
			// The rules for null, for an object from another root and for a refused CanChange are
			// the same as in the SsoCustomGroup setter.
			set
      {
        if (Root().AllowSetterToRefreshMember)
        {
          this.OnAccess();
        }
        if (this.CanChange(true))
        {
          if ((value != null))
          {
            if ((this.Root() == value.Root()))
            {
              m_IDManualGroup = value.Identification();
            }
            else
            {
              throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), Root().CosID, value.Root().CosID);
            }
          }
          else
          {
            throw new DWCoreEmptyArgumentException("SsoManualGroup");
          }
          SetChanged();
        }
      }
    }
    #endregion Related Members

  }
}
