/*
 * Maps one application activity log row of sixteen columns onto a tree object: IDs for project,
 * booking store, user and reference, a time, integer action and result codes, and eight text
 * fields. RefreshMember reads the row, turning DBNull into Guid.Empty for IDProject and Reference
 * and into null for the text columns. UpdateMember writes Guid.Empty back as DBNull for those same
 * two GUID columns, so an empty ID survives a round trip as a database null. Every public getter
 * calls OnAccess before returning its field. Every setter is gated by CanChange and followed by
 * SetChanged. ApplicationBookingStore resolves its ID through the root's cache or a filtered query
 * and returns null when the ID is empty.
 */
using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
// ----------------------------------------------------------------------------

/// <summary>
/// Represents an application activity log entry.
/// </summary>
public class ApplicationActivityLog : DataObjectBase
{
	// -----------------------------------------------------------
	// --- C L A S S   I N F O R M A T I O N                     ---
	// -----------------------------------------------------------

	#region class information

    /// <summary>
    /// Identifies system specific information.
    /// </summary>
    internal const string CLASSNAME     = "ApplicationActivityLog";
    /// <summary>
    /// ObjectType and ObjectName return the same text as a literal instead of this constant, so a
    /// rename has to change all three.
    /// </summary>
    internal const string OBJECT_TYPE   = "ApplicationActivityLog";
    /// <summary>
    /// With this false, IsSsoMember is always false.
    /// </summary>
    internal const bool   OBJECTGROUP_SSO = false;

    /// <summary>
    /// These sixteen names are used by DataMembers, RefreshMember, UpdateMember and the Property_
    /// accessors, and must match the table's column names exactly.
    /// </summary>
    internal const string MEMBER_ID = "ID";
    internal const string MEMBER_IDPROJECT = "IDProject";
    internal const string MEMBER_IDAPPLICATIONBOOKINGSTORE = "IDApplicationBookingStore";
    internal const string MEMBER_USERID = "UserID";
    internal const string MEMBER_TIME = "Time";
    internal const string MEMBER_ACTION = "Action";
    internal const string MEMBER_RESULTVALUE = "ResultValue";
    internal const string MEMBER_REFERENCE = "Reference";
    internal const string MEMBER_MODULE = "Module";
    internal const string MEMBER_YEAR = "Year";
    internal const string MEMBER_PERIOD = "Period";
    internal const string MEMBER_SCENARIO = "Scenario";
    internal const string MEMBER_GROUPINFO = "GroupInfo";
    internal const string MEMBER_EXTENDEDINFO = "ExtendedInfo";
    internal const string MEMBER_COMPUTER = "Computer";
    internal const string MEMBER_IPADRESS = "IPAdress";

    #endregion

	// --------------------------------------------------------
	// --- M e m b e r   a c c e s s                          ---
	// --------------------------------------------------------

	#region member access

    #region Member Property

    public static string Property_ID
    {
        get { return MEMBER_ID; }
    }
    public static string Property_IDProject
    {
        get { return MEMBER_IDPROJECT; }
    }
    public static string Property_IDApplicationBookingStore
    {
        get { return MEMBER_IDAPPLICATIONBOOKINGSTORE; }
    }
    public static string Property_UserID
    {
        get { return MEMBER_USERID; }
    }
    public static string Property_Time
    {
        get { return MEMBER_TIME; }
    }
    public static string Property_Action
    {
        get { return MEMBER_ACTION; }
    }
    public static string Property_ResultValue
    {
        get { return MEMBER_RESULTVALUE; }
    }
    public static string Property_Reference
    {
        get { return MEMBER_REFERENCE; }
    }
    public static string Property_Module
    {
        get { return MEMBER_MODULE; }
    }
    public static string Property_Year
    {
        get { return MEMBER_YEAR; }
    }
    public static string Property_Period
    {
        get { return MEMBER_PERIOD; }
    }
    public static string Property_Scenario
    {
        get { return MEMBER_SCENARIO; }
    }
    public static string Property_GroupInfo
    {
        get { return MEMBER_GROUPINFO; }
    }
    public static string Property_ExtendedInfo
    {
        get { return MEMBER_EXTENDEDINFO; }
    }
    public static string Property_Computer
    {
        get { return MEMBER_COMPUTER; }
    }
    public static string Property_IPAdress
    {
        get { return MEMBER_IPADRESS; }
    }

    #endregion

    /// <summary>
    /// Returns a new collection on each call, listing all sixteen columns in declaration order.
    /// </summary>
    internal override StringCollection DataMembers()
    {
        StringCollection dm = new StringCollection();
        dm.Add(MEMBER_ID);
        dm.Add(MEMBER_IDPROJECT);
        dm.Add(MEMBER_IDAPPLICATIONBOOKINGSTORE);
        dm.Add(MEMBER_USERID);
        dm.Add(MEMBER_TIME);
        dm.Add(MEMBER_ACTION);
        dm.Add(MEMBER_RESULTVALUE);
        dm.Add(MEMBER_REFERENCE);
        dm.Add(MEMBER_MODULE);
        dm.Add(MEMBER_YEAR);
        dm.Add(MEMBER_PERIOD);
        dm.Add(MEMBER_SCENARIO);
        dm.Add(MEMBER_GROUPINFO);
        dm.Add(MEMBER_EXTENDEDINFO);
        dm.Add(MEMBER_COMPUTER);
        dm.Add(MEMBER_IPADRESS);
        return dm;
    }

    #region ctor

    protected internal ApplicationActivityLog(DataCollectionBase Parent, bool ReadOnly)
        : base(Parent, ReadOnly)
	{
    }
    #endregion

    public override Guid Identification()
    {
        return m_ID;
    }

    /// <summary>
    /// Sets the key without CanChange or SetChanged.
    /// </summary>
    internal override void Identification(Guid ID)
    {
        this.m_ID = ID;
    }

    internal override string IdentificationColumn()
    {
        return MEMBER_ID;
    }

    internal override bool IsSsoMember()
    {
        return OBJECTGROUP_SSO && !IsReadOnly;
    }

    internal override bool MultipleParentType()
    {
        return true;
    }

    /// <summary>
    /// There is no name column, so the identification name is always empty.
    /// </summary>
    public override string IdentificationName()
    {
        return string.Empty;
    }

    /// <summary>
    /// Return the object class type of the current instance.
    /// <remarks>Return the general class type name e.g. Application.</remarks>
    /// </summary>
    /// <returns></returns>
    public override string ObjectType()
    {
        return "ApplicationActivityLog";
    }

    /// <summary>
    /// Return the object class name of this members.
    /// </summary>
    /// <returns></returns>
    public static string ObjectName()
    {
        return "ApplicationActivityLog";
    }

    /// <summary>
    /// Refresh the internal collections.
    /// </summary>
    protected override void RefreshCollections()
    {
        if (this.ID != System.Guid.Empty)
        {
        }
    }

    /// <summary>
    /// Indicates whether unique names are forced for the current object.
    /// </summary>
    /// <returns>True, if the current object must have unique names.</returns>
    protected override bool MakeNameUnique()
    {
        return false;
    }

    /// <summary>
    /// Clear current member
    /// </summary>
    protected internal override void Clear()
    {
        // Resets everything except m_ID and m_Time after base.Clear; the time keeps whatever value
        // it had.
        base.Clear();
        m_IDProject = System.Guid.Empty;
        m_IDApplicationBookingStore = System.Guid.Empty;
        m_UserID = System.Guid.Empty;
        // Integer codes go back to 0 and text fields to null, the same values RefreshMember uses
        // for a missing text column.
        m_Action = 0;
        m_ResultValue = 0;
        m_Reference = System.Guid.Empty;
        m_Module = null;
        m_Year = null;
        m_Period = null;
        m_Scenario = null;
        m_GroupInfo = null;
        m_ExtendedInfo = null;
        m_Computer = null;
        m_IPAdress = null;
    }

    internal override bool SupportLazyLoading()
    {
        return false;
    }

    internal override void RefreshMember(System.Data.DataRow dr)
    {
        this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
                // A DBNull project becomes Guid.Empty, and UpdateMember later writes Guid.Empty
                // back as DBNull.
                if (!(dr[MEMBER_IDPROJECT] is DBNull))
                {
                    m_IDProject = DWConvertion.ToGuid(dr[MEMBER_IDPROJECT].ToString());
                }
                else
                {
                    m_IDProject = System.Guid.Empty;
                }
            // Booking store and user IDs have no DBNull branch, so what a null column yields
            // depends on DWConvertion.ToGuid.
            m_IDApplicationBookingStore = DWConvertion.ToGuid(dr[MEMBER_IDAPPLICATIONBOOKINGSTORE].ToString());
            m_UserID = DWConvertion.ToGuid(dr[MEMBER_USERID].ToString());
            // Direct unboxing: the column must hold a DateTime, since DBNull or any other type
            // makes the cast throw InvalidCastException.
            m_Time = (System.DateTime)dr[MEMBER_TIME];
            // Convert.ToInt32 accepts other numeric or numeric-text values, such as a boxed long 5
            // becoming 5, but throws InvalidCastException on DBNull.
            m_Action = System.Convert.ToInt32(dr[MEMBER_ACTION]);
            m_ResultValue = System.Convert.ToInt32(dr[MEMBER_RESULTVALUE]);
                // Same DBNull-to-Guid.Empty mapping as IDProject, mirrored in UpdateMember.
                if (!(dr[MEMBER_REFERENCE] is DBNull))
                {
                    m_Reference = DWConvertion.ToGuid(dr[MEMBER_REFERENCE].ToString());
                }
                else
                {
                    m_Reference = System.Guid.Empty;
                }
                // Each text column is cast directly to string when not DBNull, so a column of
                // another type throws InvalidCastException.
                if (!(dr[MEMBER_MODULE] is DBNull))
                {
                    m_Module = (string)dr[MEMBER_MODULE];
                }
                else
                {
                    m_Module = null;
                }
                if (!(dr[MEMBER_YEAR] is DBNull))
                {
                    m_Year = (string)dr[MEMBER_YEAR];
                }
                else
                {
                    m_Year = null;
                }
                if (!(dr[MEMBER_PERIOD] is DBNull))
                {
                    m_Period = (string)dr[MEMBER_PERIOD];
                }
                else
                {
                    m_Period = null;
                }
                if (!(dr[MEMBER_SCENARIO] is DBNull))
                {
                    m_Scenario = (string)dr[MEMBER_SCENARIO];
                }
                else
                {
                    m_Scenario = null;
                }
                if (!(dr[MEMBER_GROUPINFO] is DBNull))
                {
                    m_GroupInfo = (string)dr[MEMBER_GROUPINFO];
                }
                else
                {
                    m_GroupInfo = null;
                }
                if (!(dr[MEMBER_EXTENDEDINFO] is DBNull))
                {
                    m_ExtendedInfo = (string)dr[MEMBER_EXTENDEDINFO];
                }
                else
                {
                    m_ExtendedInfo = null;
                }
                if (!(dr[MEMBER_COMPUTER] is DBNull))
                {
                    m_Computer = (string)dr[MEMBER_COMPUTER];
                }
                else
                {
                    m_Computer = null;
                }
                if (!(dr[MEMBER_IPADRESS] is DBNull))
                {
                    m_IPAdress = (string)dr[MEMBER_IPADRESS];
                }
                else
                {
                    m_IPAdress = null;
                }
    }

    /// <summary>
    /// Values go to the array slots named by DataColumnCollection.IndexOf; a column missing from dt
    /// gives -1 and an IndexOutOfRangeException.
    /// </summary>
    protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
    {
        arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            // Guid.Empty becomes DBNull here, the reverse of RefreshMember, so a log entry without
            // a project is stored as a database null.
            if (m_IDProject == System.Guid.Empty)
            {
                arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
            }
        // These two IDs are written as they are, so Guid.Empty is stored as the all-zero GUID
        // rather than DBNull.
        arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONBOOKINGSTORE)] = m_IDApplicationBookingStore;
        arr[dt.Columns.IndexOf(MEMBER_USERID)] = m_UserID;
        arr[dt.Columns.IndexOf(MEMBER_TIME)] = m_Time;
        arr[dt.Columns.IndexOf(MEMBER_ACTION)] = m_Action;
        arr[dt.Columns.IndexOf(MEMBER_RESULTVALUE)] = m_ResultValue;
            if (m_Reference == System.Guid.Empty)
            {
                arr[dt.Columns.IndexOf(MEMBER_REFERENCE)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_REFERENCE)] = m_Reference;
            }
        // Text fields are written as they are, including null references; no null-to-DBNull
        // mapping happens in this method.
        arr[dt.Columns.IndexOf(MEMBER_MODULE)] = m_Module;
        arr[dt.Columns.IndexOf(MEMBER_YEAR)] = m_Year;
        arr[dt.Columns.IndexOf(MEMBER_PERIOD)] = m_Period;
        arr[dt.Columns.IndexOf(MEMBER_SCENARIO)] = m_Scenario;
        arr[dt.Columns.IndexOf(MEMBER_GROUPINFO)] = m_GroupInfo;
        arr[dt.Columns.IndexOf(MEMBER_EXTENDEDINFO)] = m_ExtendedInfo;
        arr[dt.Columns.IndexOf(MEMBER_COMPUTER)] = m_Computer;
        arr[dt.Columns.IndexOf(MEMBER_IPADRESS)] = m_IPAdress;
    }

    protected override void UpdateMemberFinished()
    {
    }

    protected override void LoadLazy(DataRow dr, bool refresh)
    {
        // If new, there is nothing to load yet
            if (!IsValid) return;

    }

    #endregion

    #region access / callback methods to be called by derived classes

    protected override void FreeUnchangedLazyProperties(bool recursive)
	{
	}

    #endregion

    #region post update methods

    /// <summary>
    /// Saves only a valid object that is checked out or new, returning false only when Update
    /// fails; recursive is not used because this object has no child collections.
    /// </summary>
    internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
    {
        if (this.IsValid)
        {
            if (this.IsCheckedout || this.IsNew)
            {
                if (!this.Update(throwException))
                {
                    return false;
                }
            }
        }

        return true;
    }
    #endregion

	// ----------------------------------------------
	// --- M e m b e r   A c c e s s                ---
	// ----------------------------------------------

	#region Member Access
		public System.Guid ID
        {
			get
            {
                return this.m_ID;
			}
		}

        /// <summary>
        /// Hides the base Parent with a typed one; OnAccess runs before the cast, which throws
        /// InvalidCastException if the parent is another collection type.
        /// </summary>
        public new ApplicationActivityLogs Parent
        {
            get
            {
                this.OnAccess();
                return (ApplicationActivityLogs)(this.m_Parent);
            }

        }

        public System.Guid IDProject
        {
            get
            {
                this.OnAccess();
                return m_IDProject;
            }
            set
            {
                // Every setter follows this pattern: OnAccess only when the root allows setters to
                // refresh, then the assignment and SetChanged only when CanChange is true;
                // otherwise the value is dropped silently.
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_IDProject = value;
			        // SetChanged runs even when the new value equals the old one; there is no
			        // comparison.
			        this.SetChanged();
                }
            }
        }

        /// <summary>
        /// Changing this ID also changes what ApplicationBookingStore resolves to, since that
        /// property has no setter of its own.
        /// </summary>
        public System.Guid IDApplicationBookingStore
        {
            get
            {
                this.OnAccess();
                return m_IDApplicationBookingStore;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_IDApplicationBookingStore = value;
			        this.SetChanged();
                }
            }
        }

        /// <summary>
        /// Unlike the getters above, this one does not call OnAccess itself. It reads
        /// m_IDApplicationBookingStore as it stands.
        /// </summary>
        public AlnoLix.Tree.ApplicationBookingStore ApplicationBookingStore
        {
            get
            {
                if (this.m_IDApplicationBookingStore != System.Guid.Empty)
                {
                    // The cache is checked first, and the type test stops a cached object of
                    // another kind with the same GUID from being returned.
                    ITreeBase obj = Root().Cache.GetObject(m_IDApplicationBookingStore);
                    if (obj is ApplicationBookingStore)
                    {
                        return (ApplicationBookingStore)obj;
                    }

                    // The fallback collection has no parent and takes this object's read-only
                    // flag. It is filtered on ID='<upper-case GUID>' after WC_PREFIX, then indexed
                    // by the same GUID.
                    ApplicationBookingStores childcol = Root().Factory.CreateApplicationBookingStores(null, this.IsReadOnly);
                    childcol.Init("" + WC_PREFIX + "ID='" + m_IDApplicationBookingStore.ToString().ToUpper() + "'");
                    return childcol[m_IDApplicationBookingStore];
                }
                else
                {
                    // An empty ID gives null here, where AleaUserPermission's navigation getters
                    // throw instead.
                    return null;
                }

            }
        }

        public System.Guid UserID
        {
            get
            {
                this.OnAccess();
                return m_UserID;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_UserID = value;
			        this.SetChanged();
                }
            }
        }

        /// <summary>
        /// Time keeps its construction default until RefreshMember or this setter replaces it.
        /// </summary>
        public System.DateTime Time
        {
            get
            {
                this.OnAccess();
                return this.m_Time;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_Time = value;
			        this.SetChanged();
                }
            }
        }

        /// <summary>
        /// Action and ResultValue are plain integers; this class gives no meaning to any particular
        /// value.
        /// </summary>
        public int Action
        {
            get
            {
                this.OnAccess();
                return m_Action;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_Action = value;
			        this.SetChanged();
                }
            }
        }

        public int ResultValue
        {
            get
            {
                this.OnAccess();
                return m_ResultValue;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_ResultValue = value;
			        this.SetChanged();
                }
            }
        }

        /// <summary>
        /// A Reference of Guid.Empty is stored as DBNull by UpdateMember.
        /// </summary>
        public System.Guid Reference
        {
            get
            {
                this.OnAccess();
                return m_Reference;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_Reference = value;
			        this.SetChanged();
                }
            }
        }

        /// <summary>
        /// Module and the text properties below accept null, which UpdateMember passes into the
        /// value array unchanged.
        /// </summary>
        public string Module
        {
            get
            {
                this.OnAccess();
                return m_Module;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_Module = value;
			        this.SetChanged();
                }
            }
        }

        public string Year
        {
            get
            {
                this.OnAccess();
                return m_Year;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_Year = value;
			        this.SetChanged();
                }
            }
        }

        public string Period
        {
            get
            {
                this.OnAccess();
                return m_Period;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_Period = value;
			        this.SetChanged();
                }
            }
        }

        public string Scenario
        {
            get
            {
                this.OnAccess();
                return m_Scenario;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_Scenario = value;
			        this.SetChanged();
                }
            }
        }

        public string GroupInfo
        {
            get
            {
                this.OnAccess();
                return m_GroupInfo;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_GroupInfo = value;
			        this.SetChanged();
                }
            }
        }

        public string ExtendedInfo
        {
            get
            {
                this.OnAccess();
                return m_ExtendedInfo;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_ExtendedInfo = value;
			        this.SetChanged();
                }
            }
        }

        public string Computer
        {
            get
            {
                this.OnAccess();
                return m_Computer;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_Computer = value;
			        this.SetChanged();
                }
            }
        }

        public string IPAdress
        {
            get
            {
                this.OnAccess();
                return m_IPAdress;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
                if (CanChange())
                {
                    m_IPAdress = value;
			        this.SetChanged();
                }
            }
        }



		#endregion

    // -------------------------------------------------------
	// private members
	// -------------------------------------------------------

	#region private members

	private System.Guid m_ID ;
	private System.Guid m_IDProject ;
	private System.Guid m_IDApplicationBookingStore ;
	private System.Guid m_UserID ;
	/// <summary>
	/// Initialised to local time at construction, so a new entry carries its creation time unless
	/// Time is set; Clear does not reset it.
	/// </summary>
	private System.DateTime m_Time = System.DateTime.Now;
	private int m_Action ;
	private int m_ResultValue ;
	private System.Guid m_Reference ;
	private string m_Module ;
	private string m_Year ;
	private string m_Period ;
	private string m_Scenario ;
	private string m_GroupInfo ;
	private string m_ExtendedInfo ;
	private string m_Computer ;
	private string m_IPAdress ;
	#endregion
}
}
