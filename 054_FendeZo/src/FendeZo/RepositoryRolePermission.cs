/*
 * Defines two data objects and one history collection, all exposed to COM.
 * RepositoryRolePermission links a repository role to a permission through two GUIDs. Permission
 * holds a type GUID, a name, an optional description, a lazily read XML definition and an optional
 * XML type reference. RefreshMember copies row columns into fields, and UpdateMember writes those
 * fields back into a row array by column name. Each reference getter turns its stored GUID into an
 * object by loading a filtered collection from Root.Factory. Setters go through CanChange, require
 * the same Root and call SetChanged, and public getters wrap any failure in COMTreeException.
 */
using System;
using System.Data;
using System.Collections;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
namespace FendeZo
{
 [Guid("b4ee9f80-3d5d-471e-992b-ffcde867b1c7"), 
 System.ComponentModel.Description("Map of repository role to permission"), 
 ComVisible (true), 
 ClassInterface(ClassInterfaceType.AutoDual)] 
 public class RepositoryRolePermission : DataObjectBase
 {
  #region C(s)

  internal protected RepositoryRolePermission
   (DataCollectionBase Parent
   ,bool ReadOnly) : base(Parent, ReadOnly) 
  {
  }

  #endregion //C(s)

  #region Overriden Method(s)/Propert(y/ies) from DataObjectBase
        
  [ComVisibleAttribute(false)]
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
        
  [ComVisibleAttribute(false)]
  public override string IdentificationName()
  {
   // This object has no name of its own, so anything that labels objects by IdentificationName
   // gets an empty string.
   return string.Empty;
  }

  [ComVisibleAttribute(false)]
  public override string ObjectType()
  {
   return OBJECT_TYPE;
  }

  [ComVisibleAttribute(false)]
  public static string ObjectName()
  {
   return OBJECT_TYPE;
  }

  protected override void RefreshCollections() 
  {
   // Compares string forms, so an object whose GUID is still Guid.Empty skips the refresh.
   if (this.ID == System.Guid.Empty.ToString())
    return;
   // Refreshes only a child collection already built through the RegisterredRolePermissions
   // property and never creates one.
   if(m_RegisterredRolePermissions != null)
    m_RegisterredRolePermissions.ForceRefresh();
  }

  protected override bool MakeNameUnique() 
  {
   return false;
  }

  protected internal override void Clear()
  {
   base.Clear();
   
   // Dropping the cached child collection makes the next RegisterredRolePermissions access build a
   // new one from the current ID.
   m_IDRepositoryRole = System.Guid.Empty;
   m_IDPermission = System.Guid.Empty;
   m_RegisterredRolePermissions = null;
  }

  internal override void RefreshMember(DataRow dr)
  {
   // Each GUID is read through the column's string form, so all three columns must be present in
   // dr.
   m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
   m_IDRepositoryRole = DWConvertion.ToGuid(dr[MEMBER_IDREPOSITORYROLE].ToString());
   m_IDPermission = DWConvertion.ToGuid(dr[MEMBER_IDPERMISSION].ToString());
  }
  
  protected override void UpdateMember(DataTable dt, ref object[] arr)
  {
   if(!LazyLoaded())
    LoadLazyProperties(true);
   
   // Each value goes to its column's position, found by name. A column missing from dt gives
   // IndexOf -1, and the assignment then throws.
   arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
   arr[dt.Columns.IndexOf(MEMBER_IDREPOSITORYROLE)] = m_IDRepositoryRole;
   arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;
  }

  protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
  {
   if(IsValid)
   {
   }
  }

  internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
  {
   // An invalid object returns true without saving anything.
   if(IsValid)
   {
    // Saves itself only when checked out or new. A failed Update returns false before any child is
    // touched, so children are never saved ahead of this object.
    if((IsCheckedout || IsNew) && !(Update(throwException)))
     return false;

    // Children are saved only when recursive is set and the collection was already loaded. An
    // untouched collection is skipped.
    if(recursive && m_RegisterredRolePermissions != null)
     if(!m_RegisterredRolePermissions.UpdateChilds(recursive, throwException))
      return false;
   }

   return true;
  }

  #endregion //Overriden Method(s)/Propert(y/ies) from DataObjectBase
        
  #region Public Method(s)/Propert(y/ies)

  [DispId(50000), 
  ComVisible(false),
  System.ComponentModel.Description("read-only ID of the data object")] 
  public String ID
  {
   get
   {
    return m_ID.ToString();
   }
  }

  [DispId(50001), 
   System.ComponentModel.Description("Returns the parent object.")]
  public new RepositoryRolePermissions Parent
  {
   get 
   {
    // The cast assumes the owning collection is a RepositoryRolePermissions.
    OnAccess();
    return (RepositoryRolePermissions)m_Parent;
   }
  }

  [DispId(50002), 
   System.ComponentModel.Description("return the RepositoryRolePermissionHistories collection")]
  public RepositoryRolePermissionHistories History
  {
   get
   {
    try
    {
     // Builds and loads a new history collection on every access. Nothing is cached, so each read
     // queries the data again.
     RepositoryRolePermissionHistories hs = new RepositoryRolePermissionHistories(this.Root);
     hs.Init(this);
     return hs;
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   }
  }

  [DispId(110), 
  System.ComponentModel.Description("Referenced ID of repository role")]
  public RepositoryRole RepositoryRole
  {
   get
   {
    try
    {
     // With a set GUID, the filter is WC_PREFIX followed by ID='<GUID in upper case>'. A fresh
     // RepositoryRoles collection loads by that filter, and ItemByGuid picks the match. An empty
     // GUID throws EmptyMemberPropertyException, wrapped like any other failure here.
     if(m_IDRepositoryRole != System.Guid.Empty)
     {
      RepositoryRoles colType = Root.Factory.CreateRepositoryRoles(null, IsReadOnly);
      colType.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDRepositoryRole.ToString().ToUpper() + "'");
      return colType.ItemByGuid(m_IDRepositoryRole);
     }
     throw new EmptyMemberPropertyException(ObjectType(),Identification(),"RepositoryRole");
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   } 
   set 
   {
    try
    { 
     // When CanChange returns false, the setter leaves everything unchanged. A null value or one
     // from another Root throws before SetChanged, so the object is marked changed only after the
     // GUID is stored.
     if(CanChange(true))
     {
      if(value != null)
      {
       if(Root == value.Root)
        m_IDRepositoryRole = value.Identification();
       else
        throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID); 
      }
      else
       throw new DWCoreEmptyArgumentException("RepositoryRole");
    
      SetChanged();
     }
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   }
  }

  [DispId(120), 
  System.ComponentModel.Description("Referenced ID of permission")]
  public Permission Permission
  {
   get
   {
    try
    {
     // Same lookup as RepositoryRole: each read loads a new Permissions collection filtered on the
     // upper-case GUID.
     if(m_IDPermission != System.Guid.Empty)
     {
      Permissions colType = Root.Factory.CreatePermissions(null, IsReadOnly);
      colType.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDPermission.ToString().ToUpper() + "'");
      return colType.ItemByGuid(m_IDPermission);
     }
     throw new EmptyMemberPropertyException(ObjectType(),Identification(),"Permission");
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   } 
   set 
   {
    try
    { 
     // Same guards as the RepositoryRole setter: CanChange, non-null, same Root, then SetChanged.
     if(CanChange(true))
     {
      if(value != null)
      {
       if(Root == value.Root)
        m_IDPermission = value.Identification();
       else
        throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID); 
      }
      else
       throw new DWCoreEmptyArgumentException("Permission");
    
      SetChanged();
     }
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   }
  }

  [DispId(118400),
  System.ComponentModel.Description("Returns the main RegisterredRolePermissions collection.")]
  public RegisterredRolePermissions RegisterredRolePermissions
  {
   get
   {
    RegisterredRolePermissions coll;
    try
    {
     // Created once and cached. While Identification is still empty, the getter returns null and
     // tries again on the next access. The filter matches the IDRepositoryRolePermission column
     // against this object's GUID in upper case.
     if (m_RegisterredRolePermissions == null && Identification() != System.Guid.Empty)
     {
      m_RegisterredRolePermissions = Root.Factory.CreateRegisterredRolePermissions(this, IsReadOnly);
      m_RegisterredRolePermissions.Init(WC_PREFIX + "IDRepositoryRolePermission='" + Identification().ToString().ToUpper() + "'");
     }
     coll = m_RegisterredRolePermissions;
    }
    catch (Exception e)
    {
     throw new COMTreeException(e);
    }
    return coll;
   }
  }
  #endregion //Public Method(s)/Propert(y/ies)
        
  #region Private Methods
        
  /// <summary>
  /// Returned by ObjectType and ObjectName. The history collection below passes a parent's
  /// ObjectType to SelectHistoryIDs.
  /// </summary>
  internal const string OBJECT_TYPE = "RepositoryRolePermission";
  internal const bool OBJECTGROUP_SSO = false; 
  /// <summary>
  /// These column names serve both RefreshMember and UpdateMember, so renaming one changes both the
  /// read and the write mapping.
  /// </summary>
  internal const string MEMBER_ID = "ID";
  internal const string MEMBER_IDREPOSITORYROLE = "IDRepositoryRole";
  internal const string MEMBER_IDPERMISSION = "IDPermission";
   
  private System.Guid m_ID;
  private System.Guid m_IDRepositoryRole;
  private System.Guid m_IDPermission;
  private RegisterredRolePermissions m_RegisterredRolePermissions;

  #endregion //Private Methods
 }

 /// <summary>
 /// Read-only dictionary of history entries for one parent object, keyed by StampVersion and filled
 /// from the data layer by Init.
 /// </summary>
 [Guid("02d11d9b-71fc-429e-a3c8-f8ab236b3b62"),
 System.ComponentModel.Description("The history collection object for data type ProjectRole"),
 ClassInterface(ClassInterfaceType.AutoDual), ComVisible (true)] 
 public class ProjectRoleHistories : DictionaryBase
 {
  /// <summary>
  /// Points at this same object seen as IDictionary, so Add and Contains go through
  /// DictionaryBase's interface members and its OnValidate and OnInsert hooks.
  /// </summary>
  private IDictionary m_diction;
  private Root m_Root;
  private DataObjectBase m_Parent;

  /// <summary>
  /// Wraps the dictionary enumerator and returns each entry's value cast to ProjectRoleHistory.
  /// Reading Current when not on an entry throws, as the underlying Hashtable enumerator does.
  /// </summary>
  public class ProjectRoleHistoriesEnumerator
  {
   private IEnumerator baseEnumerator;

   public ProjectRoleHistoriesEnumerator(IEnumerator baseEnum)
   {
    this.baseEnumerator = baseEnum;
   }

   public bool MoveNext()
   {
    return baseEnumerator.MoveNext();    
   }

   public ProjectRoleHistory Current
   {
    get
    {
     object o = baseEnumerator.Current;
     return (ProjectRoleHistory) ((System.Collections.DictionaryEntry) o).Value;
    }
   }

   public void Reset()
   {
    baseEnumerator.Reset();
   }
  }

  #region c(s)
  internal ProjectRoleHistories(Root root)
  {
   m_diction = this;
   this.m_Root = root;
  }
  #endregion //c(s)


  #region Public Method(s)/Propert(y/ies)
  [DispId(50000), System.ComponentModel.Description("Tests if the member with the long/Key key is contained in this collection.")] 
  public bool Contains(System.Int64 key)
  {
   return m_diction.Contains(key);
  }

  /// <summary>
  /// Hides DictionaryBase.Clear with an empty body, so a call through this class leaves the loaded
  /// entries in place.
  /// </summary>
  [DispId(50001), System.ComponentModel.Description("This method is empty and does nothing. It prevents from being executed.")]
  public new void Clear()
  {
  }

  [DispId(50002), System.ComponentModel.Description("Init the collection with the object related to the parent only")]
  public void Init(DataObjectBase Parent)
  {
   try
   {
    // A null Parent keeps the earlier parent for the load. If none was ever set, GetMembers fails
    // on the null reference, and the error comes back wrapped in COMTreeException.
    if(Parent != null)
     this.m_Parent = Parent;
    InitializeCollection();
   }
   catch(System.Exception e)
   {
    throw new COMTreeException(e);
   }
  }

  protected virtual bool InitializeCollection() 
  {
   // Loads only while empty, so a second Init on a filled collection changes nothing, even with
   // another parent. Returns true only when a load ran.
   if(this.Count == 0)
   {
    GetMembers();
    return true;
   }
   return false;
  }

  private void GetMembers()
  {
   try
   {
    // Queries by the parent's object type and its GUID as an upper-case string. Each returned row
    // becomes one history member.
    DataTable Dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
    foreach(DataRow dr in Dt.Rows)
    {
     ProjectRoleHistory Obj = CreateMember(dr);    
     if (Obj != null)    
      this.AddMemberToCollection(Obj);
    }
   }
   catch(Exception e)
   {
    throw e;
   }

  }

  internal void AddMemberToCollection(ProjectRoleHistory Obj)
  {
   // Keyed by StampVersion. The Hashtable behind DictionaryBase throws ArgumentException on a
   // duplicate key, which aborts the load.
   m_diction.Add(Obj.StampVersion, Obj);
  }
    
  /// <summary>Returns a ProjectRoleHistory by index. Returns null if no ProjectRoleHistory with the given index was found.</summary>
  [DispId(50010), System.ComponentModel.Description("Returns a ProjectRoleHistory by index. Returns null if no ProjectRoleHistory with the given index was found.")] 
  public ProjectRoleHistory Item(int index)
  {
   // The index is a zero-based position in the hashtable's enumeration order, which follows
   // neither version nor time. Index 0 returns the first entry enumerated. A negative index, or
   // one at or above Count, runs past the end and returns null.
   int i = -1;

   ProjectRoleHistory Obj = null;
   ProjectRoleHistoriesEnumerator enumerator = this.GetEnumerator();
   while (enumerator.MoveNext())
   {
    i = i+1;
    Obj = enumerator.Current;
    if(i == index)
     return Obj;
   }
   
   return null;
  }

  private ProjectRoleHistoriesEnumerator GetEnumerator()
  {
   return new ProjectRoleHistoriesEnumerator(base.GetEnumerator());
  }

  /// <summary>Returns a ProjectRoleHistory by time stamp.Returns null if no ProjectRoleHistory with the correct timestamp was found.</summary>	 
  [DispId(50011), System.ComponentModel.Description("Returns a ProjectRoleHistory by time stamp.Returns null if no ProjectRoleHistory with the correct timestamp was found.")] 
  public ProjectRoleHistory ItemByTime(DateTime Index)
  {
   return TimeStamp(Index);
  }

  /// <summary>
  /// Uses DateTime.Equals, so the ticks must agree exactly. The first match in enumeration order is
  /// returned.
  /// </summary>
  private ProjectRoleHistory TimeStamp(DateTime TimeStamp)
  {
   ProjectRoleHistory Obj = null;
   ProjectRoleHistoriesEnumerator enumerator = this.GetEnumerator();
   while (enumerator.MoveNext())
   {
    Obj = enumerator.Current;
    if(Obj != null)
     if(Obj.StampTime.Equals(TimeStamp))
      return Obj;
   }
   return null;
  }

  /// <summary>Returns a ProjectRoleHistory by version. Returns null if no ProjectRoleHistory with the given version was found.</summary>	 
  [DispId(50012), System.ComponentModel.Description("Returns a ProjectRoleHistory by version. Returns null if no ProjectRoleHistory with the given version was found.")] 
  public ProjectRoleHistory GetHistoryByVersion(int Version)
  {
   // Linear scan comparing each entry's StampVersion with Version. Returns null when none matches.
   ProjectRoleHistory Obj = null;
   ProjectRoleHistoriesEnumerator enumerator = this.GetEnumerator();
   while (enumerator.MoveNext())
   {
    Obj = enumerator.Current;
    if(Obj.StampVersion == Version)
     return Obj;
   }
   return null;
  }
  
  #endregion //Public Method(s)/Propert(y/ies)

  #region Internal Method(s)/Propert(y/ies)
  
  protected internal ProjectRoleHistory CreateMember(DataRow dr)
  {
   // The history object gets the root and parent, then RefreshStamp fills its stamp data from the
   // row.
   ProjectRoleHistory obj = new ProjectRoleHistory(m_Root, m_Parent);
   if(obj != null)
    obj.RefreshStamp(dr);
   return obj;
  }
  #endregion //Internal Method(s)/Propert(y/ies)
 }

 /// <summary>
 /// Permission definition whose XML definition is read from the row only on demand and then kept.
 /// </summary>
 [Guid("b80a3d2d-6fd8-4b05-b268-c57e912ff25b"), 
 ClassInterface(ClassInterfaceType.AutoDual), 
 System.ComponentModel.Description("ObjectStore wide definition of a Permission"), 
 ComVisible (true)] 
 public class Permission : DataObjectBase
 {
  #region C(s)

  internal protected Permission
   (DataCollectionBase Parent
   ,bool ReadOnly) : base(Parent, ReadOnly) 
  {
  }

  #endregion //C(s)

  #region Overriden Method(s)/Propert(y/ies) from DataObjectBase
        
  [ComVisibleAttribute(false)]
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
        
  [ComVisibleAttribute(false)]
  public override string IdentificationName()
  {
   OnAccess();
   return m_Name;
  }

  [ComVisibleAttribute(false)]
  public override string ObjectType()
  {
   return OBJECT_TYPE;
  }

  [ComVisibleAttribute(false)]
  public static string ObjectName()
  {
   return OBJECT_TYPE;
  }

  protected override void UpdateProperties() 
  {
   // Saves properties only when the Properties collection was created through its getter.
   if(m_Properties != null)
    m_Properties.Update();
  }

  protected override void RefreshCollections() 
  {
   if (this.ID != System.Guid.Empty.ToString())
   {
   }
  }

  protected override bool MakeNameUnique() 
  {
   return false;
  }

  protected internal override void Clear()
  {
   base.Clear();
   
   m_Type = System.Guid.Empty;
   m_Name = string.Empty;
   m_Description = null;
   m_XMLDefinition = null;
   m_IDXMLDefinition = System.Guid.Empty;
  }

  internal override void RefreshMember(DataRow dr)
  {
   m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
   m_Type = DWConvertion.ToGuid(dr[MEMBER_TYPE].ToString());
   // Name is cast directly, so the row must hold a string there. Description and IDXMLDefinition
   // map DBNull to null and Guid.Empty. XMLDefinition is not read here; LoadLazy reads it.
   m_Name = (string)dr[MEMBER_NAME];
   if(!(dr[MEMBER_DESCRIPTION] is System.DBNull))
    m_Description = (string)dr[MEMBER_DESCRIPTION];
   else
    m_Description = null;
   if(!(dr[MEMBER_IDXMLDEFINITION] is System.DBNull))
    m_IDXMLDefinition = DWConvertion.ToGuid(dr[MEMBER_IDXMLDEFINITION].ToString());
   else
    m_IDXMLDefinition = System.Guid.Empty;
  }
  
  protected override void UpdateMember(DataTable dt, ref object[] arr)
  {
   // Lazy properties are loaded first, so the stored XML definition is in m_XMLDefinition before
   // it is copied into the array.
   if(!LazyLoaded())
    LoadLazyProperties(true);
   
   arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
   arr[dt.Columns.IndexOf(MEMBER_TYPE)] = m_Type;
   arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
   arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
   arr[dt.Columns.IndexOf(MEMBER_XMLDEFINITION)] = m_XMLDefinition;
   // An empty GUID is written as DBNull, matching RefreshMember, which reads DBNull back as
   // Guid.Empty.
   if(m_IDXMLDefinition == System.Guid.Empty)
    arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = System.DBNull.Value; 
   else
    arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = m_IDXMLDefinition; 
  }

  protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
  {
   if(IsValid)
   {
    // Equivalent to !m_Lazy_XMLDefinition || refresh. The column is read when not yet loaded or
    // when a refresh is asked for, and setting the flag makes later non-refresh loads skip it.
    if( !m_Lazy_XMLDefinition || (m_Lazy_XMLDefinition && refresh == true) )
    {
     if(!(dr[MEMBER_XMLDEFINITION] is System.DBNull))
      m_XMLDefinition = (string)dr[MEMBER_XMLDEFINITION];
     else
      m_XMLDefinition = null;
     m_Lazy_XMLDefinition = true;
    }
   }
  }

  internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
  {
   if(IsValid)
   {
    // No child collections are saved here. Only this object is saved, and only when checked out or
    // new.
    if((IsCheckedout || IsNew) && !(Update(throwException)))
     return false;
   }

   return true;
  }

  #endregion //Overriden Method(s)/Propert(y/ies) from DataObjectBase
        
  #region Public Method(s)/Propert(y/ies)

  [DispId(50000), 
  ComVisible(false),
  System.ComponentModel.Description("read-only ID of the data object")] 
  public String ID
  {
   get
   {
    return m_ID.ToString();
   }
  }

  [DispId(50001), 
   System.ComponentModel.Description("Returns the parent object.")]
  public new Permissions Parent
  {
   get 
   {
    OnAccess();
    return (Permissions)m_Parent;
   }
  }

  [DispId(50002), 
   System.ComponentModel.Description("return the PermissionHistories collection")]
  public PermissionHistories History
  {
   get
   {
    try
    {
     PermissionHistories hs = new PermissionHistories(this.Root);
     hs.Init(this);
     return hs;
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   }
  }

  [DispId(50003), System.ComponentModel.Description("return the Properties collection")]
  public Properties Properties
  {
   get
   {
    try
    {
     // Created on first access and cached. UpdateProperties saves it only after that.
     if(m_Properties == null)
     {
      m_Properties = new Properties(Root);
      m_Properties.Init(this);
     }
     return m_Properties;
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   }
  }

  [DispId(131), 
  System.ComponentModel.Description("Get set the type by using a predefined enumeration. If new type object is not defined as an enum, .Unknown will be return.")]
  public EPermissionType TypeEnum
  {
   get
   {
    System.Type enumType = typeof(EPermissionType);
    // Scans the enum's public static fields, which are its members, for an
    // EnumMetaIdentificationAttribute whose ID equals m_Type in upper-case hyphenated form. An
    // attribute ID written any other way never matches. No match, including Guid.Empty, gives
    // Unknown.
    foreach(System.Reflection.FieldInfo fieldInf in enumType.GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static))
    {
     object[] atts = fieldInf.GetCustomAttributes(false);

     for (int i = 0; i < atts.Length; i++)
     {
      if(atts[i].GetType() == typeof(EnumMetaIdentificationAttribute) && m_Type.ToString().ToUpper() == ((EnumMetaIdentificationAttribute)atts[i]).ID)
      {
       return (EPermissionType)fieldInf.GetValue(fieldInf);
      }
     }
    }
    return EPermissionType.Unknown;
   }
   set
   {    
    System.Type enumType = value.GetType();
    // GetField looks up the member by name. A value with no named member returns null, and the
    // setter then does nothing, as it also does when CanChange is false. A non-GUID attribute ID
    // makes new Guid throw FormatException unwrapped, since this setter has no try block.
    System.Reflection.FieldInfo info = enumType.GetField(value.ToString(),  System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static);
    if(info != null && CanChange(true))
    {
     object[] atts = info.GetCustomAttributes(false);
     for (int i = 0; i < atts.Length; i++)
     {
      if(atts[i].GetType() == typeof(EnumMetaIdentificationAttribute))
      {
       // Unlike the Type setter, this path does not check for a root.
       m_Type = new System.Guid(((EnumMetaIdentificationAttribute)atts[i]).ID);
       SetChanged();
      }
     }
    }
   }
  }
  
  [DispId(130), 
  System.ComponentModel.Description("Referenced ID of Type for the permission")]
  public PermissionType Type
  {
   get
   {
    try
    {
     // Same lookup as the other references: a new PermissionTypes collection filtered on the
     // upper-case GUID. An empty GUID throws rather than returning null.
     if(m_Type != System.Guid.Empty)
     {
      PermissionTypes colType = Root.Factory.CreatePermissionTypes(null, IsReadOnly);
      colType.Init(WC_PREFIX + MEMBER_ID + "='" + m_Type.ToString().ToUpper() + "'");
      return colType.ItemByGuid(m_Type);
     }
     throw new EmptyMemberPropertyException(ObjectType(),Identification(),MEMBER_TYPE);
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   } 
   set 
   {
    try
    { 
     if(CanChange(true))
     {
      if(value != null)
      {
       if(Root == value.Root)
        m_Type = value.Identification();
       else
        throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID); 
      }
      else
       throw new DWCoreEmptyArgumentException(MEMBER_TYPE);
    
      SetChanged();
     }
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   }
  }

  [DispId(100),
  System.ComponentModel.Description("Unique Name of the permission")]
  public string Name
  {
   get 
   {
    OnAccess();
    return m_Name;
   }
   set 
   {
    // Stored as given. MakeNameUnique returns false, and this setter checks nothing about the
    // value.
    if(CanChange(true))
    {
     m_Name = value;
     SetChanged();
    }
   }
  }

  [DispId(110), 
  System.ComponentModel.Description("Description of a permission definition")]
  public string Description
  {
   get 
   {
    OnAccess();
    return m_Description;
   }
   set 
   {
    if(CanChange(true))
    {
     m_Description = value;
     SetChanged();
    }
   }
  }

  [DispId(140), 
  System.ComponentModel.Description("XML document containing the language specific display names and the value range")]
  public string XMLDefinition 
  {
   get 
   {
    try
    {
     OnAccess();
     // Triggers the lazy load only when this field was never loaded or assigned and lazy
     // properties have not been loaded yet.
     if(!m_Lazy_XMLDefinition && !LazyLoaded())
      LoadLazyProperties(true);
     return m_XMLDefinition;
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   } 
   set 
   {
    if(CanChange(true))
    {
     m_XMLDefinition = value;
     // Setting the flag stops a later LoadLazy without refresh from overwriting the assigned value
     // with the stored column.
     m_Lazy_XMLDefinition = true;
     SetChanged();
    }
   }
  }

  [DispId(150), 
  System.ComponentModel.Description("Referenced ID of the XML definition")]
  public XMLType IDXMLDefinition
  {
   get
   {
    try
    {
     // Same lookup through XMLTypes. An empty GUID means no XML type, and the getter throws
     // instead of returning null.
     if(m_IDXMLDefinition != System.Guid.Empty)
     {
      XMLTypes colType = Root.Factory.CreateXMLTypes(null, IsReadOnly);
      colType.Init(WC_PREFIX + MEMBER_ID + "='" + m_IDXMLDefinition.ToString().ToUpper() + "'");
      return colType.ItemByGuid(m_IDXMLDefinition);
     }
     throw new EmptyMemberPropertyException(ObjectType(),Identification(),MEMBER_IDXMLDEFINITION);
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   } 
   set 
   {
    try
    { 
     if(CanChange(true))
     {
      if(value != null)
      {
       if(Root == value.Root)
        m_IDXMLDefinition = value.Identification();
       else
        throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID); 
      }
      else
       throw new DWCoreEmptyArgumentException(MEMBER_IDXMLDEFINITION);
    
      SetChanged();
     }
    }
    catch(Exception e)
    {
     throw new COMTreeException(e);
    }
   }
  }

  /// <summary>Return the culture specific name of the object.</summary>
  [DispId(50100), 
   System.ComponentModel.Description("Return the culture specific name of the object.")]
  public String NameByCulture(string Culture)
  {
   // Reading XMLDefinition here may trigger the lazy load. When PermissionXML.Name returns null,
   // for example for a culture absent from the XML, the plain Name is returned.
   string result = PermissionXML.Name(this.XMLDefinition, Culture);
   if(result == null)
    result = this.Name;
   return result;
  }

  /// <summary>Return the culture specific description of the object.</summary>
  [DispId(50101), 
   System.ComponentModel.Description("Return the culture specific description of the object.")]
  public String DescriptionByCulture(string Culture)
  {
   // Same fallback with Description, which itself may be null when the row held DBNull.
   string result = PermissionXML.Description(this.XMLDefinition, Culture);
   if(result == null)
    result = this.Description;
   return result;
  }
  #endregion //Public Method(s)/Propert(y/ies)
        
  #region Private Methods
        
  internal const string OBJECT_TYPE = "Permission";
  internal const bool OBJECTGROUP_SSO = false; 
  internal const string MEMBER_ID = "ID";
  internal const string MEMBER_TYPE = "Type";
  internal const string MEMBER_NAME = "Name";
  internal const string MEMBER_DESCRIPTION = "Description";
  internal const string MEMBER_XMLDEFINITION = "XMLDefinition";
  internal const string MEMBER_IDXMLDEFINITION = "IDXMLDefinition";
   
  private Properties m_Properties;

  private System.Guid m_ID;
  private System.Guid m_Type;
  private string m_Name = string.Empty;
  private string m_Description;
  private string m_XMLDefinition;
  /// <summary>
  /// True once XMLDefinition has been read from a row or assigned through its setter.
  /// </summary>
  private bool m_Lazy_XMLDefinition;
  private System.Guid m_IDXMLDefinition;

  #endregion //Private Methods
 }
}
