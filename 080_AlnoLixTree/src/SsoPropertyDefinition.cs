/*
 * Represents one property definition: a name, an optional description and two Guid references, to
 * a definition set and to a data type, persisted through the DataObjectBase refresh and update
 * cycle. RefreshMember and UpdateMember map the fields to the columns listed in DataMembers, and
 * UpdateWithChildCollections saves the object when it is new or checked out. The data type can be
 * read and set in three ways: as the raw Guid, as an SsoPropertyDataType object resolved through
 * the root cache or a filtered collection, and as an ESsoPropertyDataType value matched by
 * reflection on EnumMetaIdentificationAttribute ids.
 */
using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tree.Cache;

namespace AlnoLix.Tree
{
  public class SsoPropertyDefinition : DataObjectBase
  {
    
    #region Members
    
    internal const string CLASSNAME = "SsoPropertyDefinition";
    internal const string OBJECT_TYPE = "SsoPropertyDefinition";
    internal const bool OBJECTGROUP_SSO = true;
    internal const string MEMBER_ID = "ID";
    internal const string MEMBER_NAME = "Name";
    internal const string MEMBER_DESCRIPTION = "Description";
    internal const string MEMBER_IDSSOPROPERTYDEFINITIONSET = "IDSsoPropertyDefinitionSet";
    internal const string MEMBER_IDSSOPROPERTYDATATYPE = "IDSsoPropertyDataType";
    
    #region Variables
    
    /// <summary>
    /// Starts as an empty string, so IdentificationName and Name don't return null before the first
    /// refresh; Clear restores the same value.
    /// </summary>
    private string m_Name = string.Empty;
    private Guid m_ID;
    private string m_Description;
    private Guid m_IDSsoPropertyDefinitionSet;
    private Guid m_IDSsoPropertyDataType;
    
    #endregion
    
    #region XX Member Properties XX
    
    public static string Property_ID
    {
      get
      {
        return SsoPropertyDefinition.MEMBER_ID;
      }
    }
    
    public static string Property_Name
    {
      get
      {
        return SsoPropertyDefinition.MEMBER_NAME;
      }
    }
    
    public static string Property_Description
    {
      get
      {
        return SsoPropertyDefinition.MEMBER_DESCRIPTION;
      }
    }
    
    public static string Property_IDSsoPropertyDefinitionSet
    {
      get
      {
        return SsoPropertyDefinition.MEMBER_IDSSOPROPERTYDEFINITIONSET;
      }
    }
    
    public static string Property_IDSsoPropertyDataType
    {
      get
      {
        return SsoPropertyDefinition.MEMBER_IDSSOPROPERTYDATATYPE;
      }
    }

    
    #endregion
    
    internal override StringCollection DataMembers()
    {
      return new StringCollection() {MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_IDSSOPROPERTYDEFINITIONSET, MEMBER_IDSSOPROPERTYDATATYPE};
    }
    
    #endregion
    
    #region Constructors
    
    protected internal SsoPropertyDefinition(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
      return SsoPropertyDefinition.MEMBER_ID;
    }


    internal override bool IsSsoMember()
    {
      return SsoPropertyDefinition.OBJECTGROUP_SSO;
    }

    internal override bool MultipleParentType()
    {
      return true;
    }

    /// <summary>
    /// Calls OnAccess before returning the name, as the Name getter does.
    /// </summary>
    public override string IdentificationName()
    {
      OnAccess();
      return this.m_Name;
    }

    public override string ObjectType()
    {
      return SsoPropertyDefinition.OBJECT_TYPE;
    }

    public static string ObjectName()
    {
      return SsoPropertyDefinition.OBJECT_TYPE;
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
    /// Base state is cleared first; Name returns to an empty string while Description becomes null,
    /// and m_ID is kept.
    /// </summary>
    protected internal override void Clear()
    {
      base.Clear();
      this.m_Name = string.Empty;
      this.m_Description = null;
      this.m_IDSsoPropertyDefinitionSet = Guid.Empty;
      this.m_IDSsoPropertyDataType = Guid.Empty;
		}

    internal override bool SupportLazyLoading()
    {
      return false;
    }
    
    #endregion
    
    #region Refresh & Update
    /// <summary>
    /// Name is cast without a DBNull check, so a DBNull Name cell throws InvalidCastException,
    /// while a DBNull Description becomes null. Both id cells go through ToString and
    /// DWConvertion.ToGuid.
    /// </summary>
    internal override void RefreshMember(DataRow dr)
    {
      this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
      this.m_Name = ((string)(dr[MEMBER_NAME]));
      if (!(dr[MEMBER_DESCRIPTION] is DBNull))
      {
        this.m_Description = ((string)(dr[MEMBER_DESCRIPTION]));
      }
      else
      {
        this.m_Description = null;
      }
      this.m_IDSsoPropertyDefinitionSet = DWConvertion.ToGuid(dr[MEMBER_IDSSOPROPERTYDEFINITIONSET].ToString());
      this.m_IDSsoPropertyDataType = DWConvertion.ToGuid(dr[MEMBER_IDSSOPROPERTYDATATYPE].ToString());
    }
    
    /// <summary>
    /// Each field is written at its column's index in dt, so arr must follow dt.Columns and every
    /// listed column must exist, since IndexOf gives -1 for a missing one.
    /// </summary>
    protected override void UpdateMember(DataTable dt, ref object[] arr)
    {
      arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
      arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
      arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
      arr[dt.Columns.IndexOf(MEMBER_IDSSOPROPERTYDEFINITIONSET)] = this.m_IDSsoPropertyDefinitionSet;
      arr[dt.Columns.IndexOf(MEMBER_IDSSOPROPERTYDATATYPE)] = this.m_IDSsoPropertyDataType;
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
    /// state reports success. False comes back only when Update(throwException) returns false.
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
    
    public SsoPropertyDefinitions Parent
    {
			get
      {
        this.OnAccess();
        return (SsoPropertyDefinitions)m_Parent;
      }
    }

    /// <summary>
    /// Asks the root's factory for this definition's history collection on every read.
    /// </summary>
    public SsoPropertyDefinitionHistories History
    {
			get
      {
        return Root().Factory.CreateSsoPropertyDefinitionHistories(Root(), this);
      }
    }

    /// <summary>
    /// The setters here share one pattern. OnAccess runs first only when the root allows setters to
    /// refresh the member. When CanChange(true) refuses, the value is dropped without an error; an
    /// accepted value is stored and SetChanged records the change.
    /// </summary>
    public string Name
    {
			get
      {
        this.OnAccess();
        return this.m_Name;
      }
			set
      {
        if (Root().AllowSetterToRefreshMember)
        {
          this.OnAccess();
        }
        if (this.CanChange(true))
        {
          this.m_Name = value;
          this.SetChanged();
        }
      }
    }

    public string Description
    {
			get
      {
        this.OnAccess();
        return this.m_Description;
      }
			set
      {
        if (Root().AllowSetterToRefreshMember)
        {
          this.OnAccess();
        }
        if (this.CanChange(true))
        {
          this.m_Description = value;
          this.SetChanged();
        }
      }
    }

    /// <summary>
    /// Changing this id is the only way to repoint SsoPropertyDefinitionSet, which has no setter of
    /// its own.
    /// </summary>
    public Guid IDSsoPropertyDefinitionSet
    {
			get
      {
        this.OnAccess();
        return this.m_IDSsoPropertyDefinitionSet;
      }
			set
      {
        if (Root().AllowSetterToRefreshMember)
        {
          this.OnAccess();
        }
        if (this.CanChange(true))
        {
          this.m_IDSsoPropertyDefinitionSet = value;
          this.SetChanged();
        }
      }
    }

    /// <summary>
    /// Checks the root cache first and otherwise loads a parentless collection, with this object's
    /// read-only flag, filtered on the upper-case id. An empty id gives null here, whereas
    /// SsoPropertyDataType throws.
    /// </summary>
    public SsoPropertyDefinitionSet SsoPropertyDefinitionSet
    {
			get
      {
				OnAccess();
				if ((m_IDSsoPropertyDefinitionSet != Guid.Empty))
				{
          ITreeBase itb = Root().Cache.GetObject(m_IDSsoPropertyDefinitionSet);
          if (itb is SsoPropertyDefinitionSet) 
					{
            return (SsoPropertyDefinitionSet)itb;
					}
          SsoPropertyDefinitionSets coll = Root().Factory.CreateSsoPropertyDefinitionSets(null, IsReadOnly);
          coll.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDSsoPropertyDefinitionSet.ToString().ToUpper() + "'");
          return coll[m_IDSsoPropertyDefinitionSet];
				}
        return null;
      }
    }

    /// <summary>
    /// Walks the public static fields of ESsoPropertyDataType and, for each attribute whose type is
    /// exactly EnumMetaIdentificationAttribute, compares its ID with the stored Guid in upper-case
    /// hyphenated form. The comparison is ordinal string equality, so an attribute ID written in
    /// lower case or with braces never matches. The first matching field's value is returned; with
    /// no match, the result is Unknown.
    /// </summary>
    public ESsoPropertyDataType SsoPropertyDataTypeEnum
    {
			get
      {
        OnAccess();
        System.Type enumType = typeof(ESsoPropertyDataType);
        System.Reflection.FieldInfo[] fInfos = enumType.GetFields(System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
        foreach (System.Reflection.FieldInfo fInfo in fInfos)
        {
          object[] atts = fInfo.GetCustomAttributes(false);
          for (int i = 0; (i < atts.Length); i++)
          {
            if ((atts[i].GetType() == typeof(EnumMetaIdentificationAttribute)))
            {
              if ((m_IDSsoPropertyDataType.ToString().ToUpper() == ((EnumMetaIdentificationAttribute)(atts[i])).ID))
              {
                return (ESsoPropertyDataType)fInfo.GetValue(fInfo);
              }
            }
          }
        }
        return ESsoPropertyDataType.Unknown;
      }
			// A member without the attribute leaves the ID as it was.
			set
      {
        if (Root().AllowSetterToRefreshMember)
        {
          OnAccess();
        }
        // The field is looked up by the value's name, so a number that is not a declared member
        // formats as digits, finds no field, and the setter then does nothing.
        System.Type enumType = value.GetType();
        System.Reflection.FieldInfo fInfo = enumType.GetField(value.ToString(), System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
        if (CanChange(true) && (fInfo != null))
        {
          object[] atts = fInfo.GetCustomAttributes(false);
          for (int i = 0; (i < atts.Length); i++)
          {
            if ((atts[i].GetType() == typeof(EnumMetaIdentificationAttribute)))
            {
              // new Guid throws FormatException if the attribute's ID is not a Guid string;
              // SetChanged runs once for each matching attribute.
              m_IDSsoPropertyDataType = new System.Guid(((EnumMetaIdentificationAttribute)(atts[i])).ID);
              SetChanged();
            }
          }
        }
      }
    }

    /// <summary>
    /// Reads and writes the raw field without OnAccess; the internal setter skips CanChange and
    /// SetChanged, so the change is not tracked.
    /// </summary>
    public Guid SsoPropertyDataTypeID
    {
			get
      {
        return this.m_IDSsoPropertyDataType;
      }
			internal set
      {
        this.m_IDSsoPropertyDataType = value;
      }
    }

    /// <summary>
    /// Resolved through the cache and then a filtered collection, as SsoPropertyDefinitionSet is,
    /// but an empty id throws EmptyMemberPropertyException.
    /// </summary>
    public SsoPropertyDataType SsoPropertyDataType
    {
			get
      {
        OnAccess();
				if ((m_IDSsoPropertyDataType != Guid.Empty))
				{
          ITreeBase itb = Root().Cache.GetObject(m_IDSsoPropertyDataType);
          if (itb is SsoPropertyDataType) 
					{
            return (SsoPropertyDataType)itb;
					}
          SsoPropertyDataTypes coll = Root().Factory.CreateSsoPropertyDataTypes(null, IsReadOnly);
          coll.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDSsoPropertyDataType.ToString().ToUpper() + "'");
          return coll[m_IDSsoPropertyDataType];
				}
        throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoPropertyDataType");
      }
			// Stores only the target's Identification(). Once CanChange accepts, null throws
			// DWCoreEmptyArgumentException and an object from a different root throws
			// InconsistentMemberPropertyException; both cases leave the id unchanged.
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
              m_IDSsoPropertyDataType = value.Identification();
            }
            else
            {
              throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), Root().CosID, value.Root().CosID);
            }
          }
          else
          {
            throw new DWCoreEmptyArgumentException("SsoPropertyDataType");
          }
          SetChanged();
        }
      }
    }
    #endregion Related Members

  }
}
