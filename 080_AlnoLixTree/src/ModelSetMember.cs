using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using AlnoLix.Tree;

namespace AlnoLix.Tree 
{
	///**************************************************************************
	/// <summary>
	///   Data object class for the <see cref="ModelSetMember"/> class.
	/// </summary>
	/// <list type="table">
	///	  <listheader>
	///	     <term></term>
	/// 	  <description></description>
	///	  </listheader>
	///   <item>
	///     <term>File</term>
	/// 	<description>ModelSetMember.cs</description>
	///   </item>
	///   <item>
	///     <term>Classes</term>
	/// 	<description><see cref="ModelSetMember"/></description>
	///   </item>
	///   <item>
	///     <term>Base class</term>
	/// 	<description><see cref="DataObjectBase"/></description>
	///   </item>
	///   <item>
  ///     <term>Table</term>
	/// 	<description>uds_ModelSetMember</description>
	///   </item>
	///   <item>
	///     <term>Member/Table prefix</term>
	/// 	<description></description>
	///   </item>
	/// </list>
	///*************************************************************************/
	public class ModelSetMember : DataObjectBase
	{
    // Metadata
    internal const string CLASSNAME = "ModelSetMember";
    internal const string OBJECT_TYPE = "ModelSetMember";
    internal const bool OBJECTGROUP_SSO = false;

    internal const string MEMBER_ID = @"ID";
    internal const string MEMBER_IDMODELSET = @"IDModelSet";
    internal const string MEMBER_NAME = @"Name";
    internal const string MEMBER_ORDINAL = @"Ordinal";

    // Property names
    public static string Property_ID { get { return MEMBER_ID; } }
    public static string Property_IDModelSet { get { return MEMBER_IDMODELSET; } }
    public static string Property_Name { get { return MEMBER_NAME; } }
    public static string Property_Ordinal { get { return MEMBER_ORDINAL; } }

    internal override StringCollection DataMembers() 
    { 
      // The member names of the four columns read and written below.
      return new StringCollection() { MEMBER_ID, MEMBER_IDMODELSET, MEMBER_NAME, MEMBER_ORDINAL }; 
    }

    // Property field references
    private Guid m_ID;
    private Guid m_IDModelSet;
    private string m_Name = string.Empty;
    private int m_Ordinal;

  ///*********************************************************************
  /// <summary>
  /// For internal use.Constructor. This will never be invoked by .Net-
  /// run-time since Clients can only use the overloaded constructor with 
  /// the Key. Defines the search path for herarchical objects. Initiates
  /// all properties to their  specified default values.
  /// </summary>
  ///*********************************************************************
    protected internal ModelSetMember(
			DataCollectionBase Parent,
			bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}		

    
	///*********************************************************************
	/// <summary>
	/// For internal use. Reflects to a shallow class for a fas way of 
	/// publishing the primary key
	/// </summary>
	///*********************************************************************
	public override Guid Identification()
	{
    return m_ID;
	}
	///*********************************************************************
	/// <summary>
	/// For internal use. Reflects to a shallow class for a fast way of 
	/// publishing the primary key
	/// </summary>
	///*********************************************************************
	internal override void Identification (Guid ID)
	{
		m_ID = ID;
	}
	///*********************************************************************
	/// <summary>
	/// For internal use. Reflects to a shallow class for a fast way of 
	/// publishing the primary key
	/// </summary>
	///*********************************************************************
	internal override string IdentificationColumn ()
	{
	  return ModelSetMember.MEMBER_ID;
	}

	///*********************************************************************
	/// <summary>
	/// For internal use by ObjectMaker, the dynamic instansiation of 
	/// Collections and Objects. Since all Objects currently are in private
	/// assemblies, we must do a treadmill to override the base class 
	/// definition. This is harmless and can be viewed as 
	///   return ModelSetMember.OBJECTGROUP_SSO;
	/// </summary>
	///*********************************************************************
	internal override bool IsSsoMember()
	{
		return ModelSetMember.OBJECTGROUP_SSO;
	}

	///*********************************************************************
	/// <summary>
	/// For internal use - see <see cref="IsSSOMember"/>
	/// </summary>
	///*********************************************************************
	internal override bool MultipleParentType()
	{
	  return true;
	}

	///*********************************************************************
	/// <summary>
	/// Reflects to <see cref="DataObjectBase"/>. Returns the identification
	/// name if applicable.
	/// </summary>
	/// <returns>Return value...</returns>
	/// <remarks>For classes that does have a name member (i.e GUI people names)
	/// this returns the name in the identification.</remarks>
	///*********************************************************************
	public override string IdentificationName()
	{
	  OnAccess ();
	  return m_Name; 
	}

  ///*********************************************************************
  /// <summary>
  /// Reflects to <see cref="DataObjectBase"/>. Return the String type for
  /// the <see cref="ModelSetMember"/> class.
  /// </summary>
  /// <returns>Return value...</returns>
  /// <remarks>This is oveloaded since Client may want to know the type of 
  /// a member instance in the base collection only. </remarks>
  ///*********************************************************************
	public override string ObjectType()
	{
    return ModelSetMember.OBJECT_TYPE;
	}
	
	///*********************************************************************
	/// <summary>
	/// Static method of <see cref="ModelSetMember.ObjectType()"/>
	/// </summary>
	/// <returns>Return value...</returns>
	/// <remarks>Client which never asserts an instance may use this to get 
	/// the String type back.
	/// </remarks>
	///*********************************************************************
	public static string ObjectName()
	{
		return ModelSetMember.OBJECT_TYPE;
	}

  protected override void RefreshCollections()
  {
  }

  protected override bool MakeNameUnique ()
  {
    // Returns false, which the base class reads as no renaming to a unique name.
    return false;
  }

  ///*********************************************************************
  /// <summary>
  /// Just Initialize local properties
  /// </summary>
  ///*********************************************************************
  protected internal override void Clear ()
  {
    base.Clear();
    // The id is not reset, so the member keeps its identity after Clear.
    m_IDModelSet = Guid.Empty;
    m_Name = string.Empty;
    m_Ordinal = 0;
  }
  
  // The Lazy Load mechanisms
  internal override bool SupportLazyLoading()
  {
    // Every column loads at once, so LoadLazy has nothing to defer.
    return false;
  }
  /// <summary>
  /// Implementing the virtual method in <see cref="DataObjectBase"/>
  /// </summary>
  internal override void RefreshMember(DataRow dr)
  {
    // Prim key *MUST* be the first case member
    m_ID = DWConvertion.ToGuid(dr[ModelSetMember.MEMBER_ID].ToString());

    // Guid columns are converted from their text form; Ordinal goes through Convert.ToInt32. Name
    // is cast directly and throws on DBNull.
    m_IDModelSet = DWConvertion.ToGuid (dr[MEMBER_IDMODELSET].ToString());
    m_Name = (string) dr[ModelSetMember.MEMBER_NAME];
    m_Ordinal = Convert.ToInt32(dr[ModelSetMember.MEMBER_ORDINAL]);
  }
  
  protected override void UpdateMember(DataTable dt, ref object[] arr)
  {
    // Prim key *MUST* be the first case member
    arr[dt.Columns.IndexOf (ModelSetMember.MEMBER_ID)] = m_ID;

    // Each value goes to the slot of its column name; IndexOf returns -1 for a missing column, and
    // writing at -1 throws.
    arr[dt.Columns.IndexOf (MEMBER_IDMODELSET)] = m_IDModelSet;
    arr[dt.Columns.IndexOf (ModelSetMember.MEMBER_NAME)] = m_Name;
    arr[dt.Columns.IndexOf (ModelSetMember.MEMBER_ORDINAL)] = m_Ordinal;
  }

  protected override void UpdateMemberFinished ()
  {
      // For inherited class
  }
  
  ///*********************************************************************
  /// <summary>
  /// A null-implemented method for future use
  /// </summary>
  ///*********************************************************************
  protected override void LoadLazy (DataRow dr, bool refresh)
  {
    if (!IsValid)
    {
    }
  }

  /// <summary>
  /// No lazily loaded properties to free
  /// </summary>
  /// <param name="recursive"></param>
  protected override void FreeUnchangedLazyProperties(bool recursive)
  {
  }

  ///*********************************************************************
  /// <summary>
  /// Implements an object union-halt test together with its parent: i.e
  /// the object will not be updated until the parent object is updated.
  /// What test really entails depends on the implementation.
  /// </summary>
  ///*********************************************************************
  internal override bool UpdateWithChildCollections (bool recursive, bool throwException)
  {
    // Only a valid member that is checked out or new is written. Otherwise this reports success
    // without an update.
    if (IsValid)
    {
      if (IsCheckedout || IsNew)
      {
        // A failed update returns false; throwException decides whether Update throws instead.
        if (!Update(throwException))
        {
          return false;
        }
      }
    }
    return true;
  }
  
		///*********************************************************************
		/// <summary>
		/// The primary key of the instance, unique for every Server instance
		/// </summary>
		/// <remarks>This is reflected to the class <see cref="DataObjectShallow"/>, i.e
		/// it's implemented in order to publish the primary key in a
		/// generic way.
		/// </remarks>
		///*********************************************************************
		public Guid ID {
			get
			{
				// Read without OnAccess, so it returns whatever id is set even before the member
				// has been accessed.
				return m_ID;
			}
		}

		///*********************************************************************
		/// <summary>
		/// Read-only property referring to the parental object instance. 
		/// <seealso cref="BAddAsParent"/>, <seealso cref="BAddAsChild"/>
		/// </summary>
		///*********************************************************************
		public ModelSetMembers Parent
		{
			get
			{ 
        OnAccess ();
				return (ModelSetMembers) m_Parent;
			}
		}

	///*********************************************************************
	/// <summary>
	/// Return a collection of objects to the object, think of it
	/// as BAddAsChild.
	/// </summary>
	/// <returns>Return value...</returns>
	/// <remarks>
	/// </remarks>
	///*********************************************************************
    public ModelSetMemberHistories History
    {
      get
      { 
        // A new history collection comes from the factory on every read; callers should keep the
        // result rather than read the property again.
        return Root().Factory.CreateModelSetMemberHistories (Root(), this);
      }
    }

  public Guid ModelSetID
  {
    get
    {
      // Returns the raw id without triggering OnAccess, unlike Name and Ordinal.
      return m_IDModelSet;
    }

    internal set 
    {
      m_IDModelSet = value;
    }
  }

  ///*********************************************************************
  /// <summary>
  /// The ModelSetMember property for the ModelSetMember family, overloaded
  /// property to conserve parentheses and to simplify client-sets and 
  /// -queries. It will dynamically instasiate the ModelSet
  /// object.
  /// </summary>
  /// <returns>Return value...</returns>
  ///*********************************************************************
  public ModelSet ModelSet
  {
    get
    {
      // An empty id throws EmptyMemberPropertyException instead of returning null.
      if (m_IDModelSet != Guid.Empty)
      {
        // The root cache is tried first. Only on a miss, or a non-ModelSet hit, is the set loaded
        // with an id-filtered query.
        ITreeBase  obj = Root().Cache.GetObject (m_IDModelSet);
        if (obj is ModelSet)
        {
          return (ModelSet) obj;
        }
        ModelSets col = Root().Factory.CreateModelSets(null, IsReadOnly);
        col.Init (WC_PREFIX + "ID='" + m_IDModelSet.ToString().ToUpper() + "'");
        // The lookup is subject to the root's indexer throw-or-null rule when the set is not
        // found.
        return col [m_IDModelSet];          
      }

      throw new EmptyMemberPropertyException (ObjectType(), Identification(), "ModelSet");
    }
    set
    {
      // The setter reads the current state first only when the root allows setters to refresh the
      // member.
      if (Root().AllowSetterToRefreshMember)
      {
        OnAccess ();
      }
      if (CanChange (true))
      {
       if (value != null)
       {
          // The set must belong to the same root; only its id is stored.
          if (Root () == value.Root ())
          {
            m_IDModelSet = value.Identification ();
          }
          else
          {
            throw new InconsistentMemberPropertyException (InconsistentMemberPropertyException.Property.Root, ObjectType (), Root().CosID, value.Root().CosID);
          }
        }
        else
        {
          // Null is refused with an exception, so the link can never be cleared through this
          // setter.
          throw new AlnoLix.Tools.DWCoreEmptyArgumentException ("ModelSet");
        }
        // Only reached after a successful assignment, so failed checks never mark the member
        // changed.
        SetChanged();
      }
    }
  }
  
  public string Name
  {
    get
    {
      OnAccess ();
      return m_Name;
    }

    set 
    { 
      if (Root().AllowSetterToRefreshMember)
      {
        OnAccess ();
      }
      if (CanChange (true))
      {
        // The value is stored without validation; null and empty are accepted, and uniqueness is
        // not enforced since MakeNameUnique returns false.
        m_Name =  value;
        SetChanged();
      }
    }
  }

  public int Ordinal
  {
    get
    {
      OnAccess ();
      return m_Ordinal;
    }

    set 
    { 
      if (Root().AllowSetterToRefreshMember)
      {
        OnAccess ();
      }
      if (CanChange (true))
      {
        // Any int is accepted, including negatives and repeats.
        m_Ordinal =  value;
        SetChanged();
      }
    }
  }
	} // End of object class
} // End namespace
