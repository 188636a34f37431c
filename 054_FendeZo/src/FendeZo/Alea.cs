/*
 * Keeps one Alea record (ID, project ID, name, optional description and nullable version stamp)
 * and exposes it to COM. Values arrive from a DataRow through RefreshMember and leave through
 * UpdateMember, which writes them into an object array by column position. Property setters change
 * a field only when CanChange(true) allows it, and then call SetChanged. The AleaRoles child
 * collection is created on first access, then refreshed, saved and dropped together with the
 * object through RefreshCollections, UpdateWithChildCollections and Clear. The permission and role
 * queries turn the IDs returned by the data layer into a filter string and use it to initialise a
 * new collection.
 */
using System;
using System.Data;
using System.Text;
using System.ComponentModel;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace FendeZo{
	/// <summary>
	/// Alea database 
	/// </summary>
	[Description("Alea database ")]
    [ComVisible(true)]
    [Guid("8fd2474f-7aed-4f31-8e8d-2f5b1c84e948"), ClassInterface(ClassInterfaceType.AutoDual)]
	public class Alea : DataObjectBase 
	{

		#region definitions
		/// <summary>
		/// Returned by both ObjectType and ObjectName, so the instance and static forms always
		/// report the same type string.
		/// </summary>
		internal const string OBJECT_TYPE		  = "Alea";
		internal const bool	OBJECTGROUP_SSO			  = false;

		/// <summary>
		/// These column names are used to read the DataRow in RefreshMember and to find array slots
		/// in UpdateMember, so they must match the table's column names; MEMBER_ID is also used to
		/// read rows from GetModelPermissions and GetModelRoles.
		/// </summary>
		internal const string MEMBER_ID		 	= "ID";
		internal const string MEMBER_IDPROJECT 	= "IDProject";
		internal const string MEMBER_NAME 		= "Name";
		internal const string MEMBER_DESCRIPTION 		= "Description";
		internal const string MEMBER_VERSIONSTAMP = "VersionStamp";
		#endregion
		
		#region members
		/// <summary>
		/// Guid.Empty until Identification(Guid) or RefreshMember sets it; while it is empty the
		/// AleaRoles getter returns null and RefreshCollections does nothing.
		/// </summary>
		private Guid		m_ID;
		private Guid		m_IDProject;
		private string		m_Name							= String.Empty;
		/// <summary>
		/// Null here stands for a DBNull column value, and UpdateMember writes that null back
		/// unchanged.
		/// </summary>
		private string		m_Description;
		/// <summary>
		/// Its null state mirrors a DBNull column: RefreshMember and Clear call SetNull, and
		/// UpdateMember writes DBNull.Value when Null is set.
		/// </summary>
		private IntValue	m_VersionStamp					= new IntValue(IntValue.DefaultValue, false);
		
		
		/// <summary>
		/// Null means the roles collection has not been built yet; the AleaRoles getter creates it
		/// on demand.
		/// </summary>
		private AleaRoles			m_AleaRoles				= null;
		#endregion
		
	
		#region construction
		internal protected Alea (DataCollectionBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{
		}
		#endregion
				
		#region abstract methods
		[ComVisible(false)]
		public override Guid Identification() {return m_ID;}

		internal override void Identification(Guid ID) {m_ID= ID;}

		internal override string IdentificationColumn() {return MEMBER_ID;}

		internal override bool IsSsoMember() {return OBJECTGROUP_SSO;}
		
		internal override bool MultipleParentType(){return true;}

		[ComVisible(false)]
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name; 
        }

		[ComVisible(false)]
		public override string ObjectType(){return OBJECT_TYPE;}

		[ComVisible(false)]
		public static string ObjectName(){return OBJECT_TYPE;}

		protected override void RefreshCollections()
		{	
			// An object whose ID is still the empty Guid string
			// ("00000000-0000-0000-0000-000000000000") has no stored children to reload, so it
			// returns early.
			if (this.ID == Guid.Empty.ToString())
							return;
			// Only a collection that was already created is refreshed; one never accessed will be
			// built fresh with current data the first time it is read.
			if (this.m_AleaRoles != null)
				this.m_AleaRoles.ForceRefresh();
		}

		protected override bool MakeNameUnique(){return false;}

		/// <summary>
		/// reset the object
		/// </summary>
		protected internal override void Clear()
		{
			// The base state is reset first, then this class's own fields.
			base.Clear();
			m_IDProject				= Guid.Empty;				
			m_Name					= string.Empty;				
			// Description is reset to null rather than an empty string, the same value
			// RefreshMember assigns for a DBNull column.
			m_Description			= null;
			m_VersionStamp.SetNull();
			
			// Dropping the cached collection makes the next AleaRoles read rebuild it for whatever
			// ID the object has then.
			this.m_AleaRoles = null;
		}

	    /// <summary>
	    /// Get all values from the datarow 
	    /// </summary>
	    internal override void RefreshMember(System.Data.DataRow dr)
	    {
	        m_ID				    = DWConvertion.ToGuid(dr[Alea.MEMBER_ID].ToString());
	        m_IDProject				= DWConvertion.ToGuid(dr[Alea.MEMBER_IDPROJECT].ToString());
	        // Name is cast directly, so the column must hold a string; a DBNull value would make
	        // this cast throw InvalidCastException.
	        m_Name				    = (string)dr[Alea.MEMBER_NAME];
            
            if(!(dr[Alea.MEMBER_DESCRIPTION] is System.DBNull))
                m_Description		    = (string)dr[Alea.MEMBER_DESCRIPTION];
            else
                m_Description = null;
            
            
            // Convert.ToInt32 accepts any numeric column type, so a stored long 7 becomes 7; a
            // DBNull value leaves the stamp null instead.
            if(!(dr[Alea.MEMBER_VERSIONSTAMP] is System.DBNull))
                m_VersionStamp.Value    = Convert.ToInt32(dr[Alea.MEMBER_VERSIONSTAMP]);
            else
                m_VersionStamp.SetNull();
	    }

	    /// <summary>
	    /// update all values in the array that will be send to server on save. 
	    /// </summary>
	    protected override void UpdateMember(DataTable dt, ref object[] arr)
	    {
			// Lazy properties are loaded before any field is copied, so the array never gets
			// values that were not yet loaded.
			if (!LazyLoaded()) LoadLazyProperties(true);
			
	        // Each value goes to the index of its named column in dt, so the order of the columns
	        // does not matter, but arr must have a slot for every column.
	        arr[dt.Columns.IndexOf(Alea.MEMBER_ID)]				   = m_ID;
	        arr[dt.Columns.IndexOf(Alea.MEMBER_IDPROJECT)]		   = m_IDProject;
	        arr[dt.Columns.IndexOf(Alea.MEMBER_NAME)]			   = m_Name;
	        arr[dt.Columns.IndexOf(Alea.MEMBER_DESCRIPTION)]		   = m_Description;
	        // A null version stamp is sent as DBNull.Value, not as the IntValue's default number.
	        if(m_VersionStamp.Null)
		        arr[dt.Columns.IndexOf(Alea.MEMBER_VERSIONSTAMP)]	   = DBNull.Value; 
	        else
		        arr[dt.Columns.IndexOf(Alea.MEMBER_VERSIONSTAMP)]	   = m_VersionStamp.Value;

	    }

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			// Alea has no lazily loaded members, so nothing is read here beyond the validity
			// check.
			if (!this.IsValid) return;
		}
		/// <summary>
		/// Saves this object only when it is checked out or new, then saves the roles collection;
		/// the first step that returns false stops the chain, so children are not saved after the
		/// parent's own update fails. An invalid object returns true without saving anything.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (this.IsValid)
			{
				if (this.IsCheckedout || this.IsNew)
					if (!Update(throwException)) return false;
                // A roles collection that was never created has no changes to save, so it is
                // skipped.
                if (this.m_AleaRoles != null)
                    if (!this.m_AleaRoles.UpdateChilds(recursive, throwException)) return false;
			}
			return true;
		}
		#endregion
			
		#region Properties
		/// <summary>
		/// Read-only ID of the object.
		/// </summary>
		[DispId(50000)]
		[Description("read-only ID of the data object")]
		public string ID{get {return m_ID.ToString();}}
		
		/// <summary>
		/// Returns the parent object.
		/// </summary>
		[DispId(50001)]
		[Description("Returns the parent object.")]
		public Aleas Parent
		{
			get{
				OnAccess();
				// The parent is the collection passed to the constructor, cast to Aleas.
				return (Aleas)this.m_Parent;
			}
		}

		/// <summary>
		/// Property History returns the object history.
		/// </summary>
		[DispId(50002)]
		[Description("return the AleaHistories collection")]
		public AleaHistories History
		{
			get{
				try
				{
					// A new history collection is built and initialised for this object on every
					// read; nothing is cached.
					AleaHistories hist = new AleaHistories(this.Root);
					hist.Init(this);
					return hist;
				}
				catch (Exception e){throw new COMTreeException(e);}
			}
		}

		#region members
		#region Referenced members

		/// <summary>Referenced ID of the project. <P></summary>
		[DispId(120)]
		[Description("Referenced ID of the project")]
		internal Guid IDProject 
		{
			get 
			{
				OnAccess();
				return m_IDProject;
			}
			set 
			{
				// The field is stored and the object marked changed only when CanChange(true)
				// succeeds; otherwise the old value stays.
				if (CanChange(true))
				{
					m_IDProject = value;
					SetChanged();
				}
			}
		}
		#endregion

		/// <summary>Unique name of the object within application. <P></summary>
		[DispId(130)]
		[Description("Unique Name of the object within application")]
		public string Name 
		{
			get 
			{
				OnAccess();
				return m_Name;
			}
			set 
			{
				// Same guarded change pattern as IDProject: assign, then SetChanged.
				if (CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
		}

		/// <summary>The description of the alea database.<P></summary>
		[DispId(100)]
		[Description("Description of the alea database")]
		public string Description 
		{
			get 
			{
				OnAccess();
				return m_Description;
			}
			set 
			{
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}

		/// <summary>Version identifier of the entry. Managed by the subsystem alea.<P></summary>
		[DispId(140)]
		[Description("Version identifier of the entry. Managed by the subsystem alea.")]
		public IntValue VersionStamp 
		{
			get 
			{
				OnAccess();
				return m_VersionStamp;
			}
			set 
			{
				if (CanChange(true))
				{
					m_VersionStamp = value;
					SetChanged();
				}
			}
		}
		#endregion
		#endregion
		#region child collections

		/// <summary>
		/// Returns the main AleaRoles collection.
		/// </summary>
		[DispId(108600)]
		[Description("Returns the main AleaRoles collection.")]
		public AleaRoles AleaRoles
		{
			get
			{
				try
				{
					// The collection is built only once, and only for an object with an ID; before
					// an ID is set, this returns null.
					if(this.m_AleaRoles == null && this.Identification() != Guid.Empty)
					{
						this.m_AleaRoles = Root.Factory.CreateAleaRoles(this, this.IsReadOnly);
						// The child query filters on IDProjectOrModel with the upper-case form of
						// this object's Guid.
						this.m_AleaRoles.Init(WC_PREFIX + "IDProjectOrModel='" + this.Identification().ToString().ToUpper() + "'");
					}
					return m_AleaRoles;
				}
				catch (Exception e){throw new COMTreeException(e);}
			}
		}
		#endregion

		#region other methods
		/// <summary>
		/// The method returns true if the current user inherits the defined permission. The current state of the permission will 
		/// be inherited from all relevant authorization objects the user is assigned to depending on the sso ticket. 
		/// </summary>
		[DispId(50100)]
		[Description("The method returns true if the current user inherits the defined permission. The current state of the permission will be inherited from all relevant authorization objects the user is assigned to depending on the sso ticket. ")]
		public bool GetInheritedPermission(Permission Source)
		{
			try
			{
				// A null permission yields false instead of an exception.
				if(Source == null)
					return false;
				
				// Both IDs are passed as upper-case Guid strings; any failure from the data layer
				// is rethrown as a COMTreeException.
				return this.Root.Data.HasModelPermission
                    (this.Identification().ToString().ToUpper(), Source.Identification().ToString().ToUpper()); 
			}
			catch(Exception exGetEffective)            
			{
				throw new COMTreeException(exGetEffective);
			}
		}

        [DispId(50101)]
        [Description("The method retrieves the effective permissisons for a specific user or group on this object. If WhatIf is set to " +
            "true, the checked out records of the current connected user is taken into account.")]
        public Permissions GetEffectivePermissions(AuthorizationObject UserOrGroup, bool WhatIf)
        {
            if (UserOrGroup == null) return null;
            string IDCollection = string.Empty;
            // The result collection has this object as parent and is created with the second
            // argument set to true.
            Permissions ret = this.Root.Factory.CreatePermissions(this, true);
            // The query asks for this object's permissions of the AleaPermission type that apply
            // to the given user or group, and passes WhatIf through to the data layer.
            DataTable dt = this.Root.Data.GetModelPermissions(this.Identification().ToString().ToUpper(),
                this.Root.TypeInfo.PermissionTypes.GetPermissionType(AlnoLix.Tree.EPermissionType.AleaPermission).ID.ToString().ToUpper(),
                UserOrGroup.Identification().ToString().ToUpper(),
                WhatIf);
            try
            {
                StringBuilder sbWhere = new StringBuilder();
                // Each returned ID becomes one equality clause, joined with " or "; two rows A and
                // B give "<prefix>ID='A' or <prefix>ID='B'".
                foreach (DataRow dr in dt.Rows)
                {
                    string s = WC_PREFIX + "ID='" + dr[MEMBER_ID].ToString().ToUpper() + "'";
                    if (sbWhere.Length > 0) sbWhere.Append(" or ");
                    sbWhere.Append(s);
                }
                IDCollection = sbWhere.ToString();
            }
            finally
            {
                if (dt != null) dt.Dispose();
            }

            // With no matching rows, "0=1" is used, a condition no row satisfies, so the
            // collection comes back empty instead of being initialised with an empty filter.
            if(IDCollection.Length <=0)
                IDCollection = "0=1";
            ret.Init(IDCollection);

            return ret;		
        }

        /// <summary>
		/// The method retrieves the effective roles for a specific user or group on this object.
		/// </summary>
		[DispId(50104)]
		[Description("The method retrieves the effective roles for a specific user or group on this object.")]
		public AleaRoles GetEffectiveRoles(AuthorizationObject UserOrGroup)
        {
            if (UserOrGroup == null) return null;
            string IDCollection = string.Empty;
            // Each call builds a new roles collection for the result; the cached m_AleaRoles is
            // not used.
            AleaRoles ret = this.Root.Factory.CreateAleaRoles(this, true);
            DataTable dt = this.Root.Data.GetModelRoles(this.Identification().ToString().ToUpper(),
                UserOrGroup.Identification().ToString().ToUpper());
            try
            {
                StringBuilder sbWhere = new StringBuilder();
                // Rows are turned into a quoted, comma-separated list; each value is parsed as a
                // Guid first, so a value that is not a Guid throws FormatException.
                foreach (DataRow dr in dt.Rows)
                {
                    Guid guid = new Guid(dr[MEMBER_ID].ToString());
                    string s = "'" + guid.ToString().ToUpper() + "'";
                    if (sbWhere.Length > 0) sbWhere.Append(",");
                    sbWhere.Append(s);
                }
                IDCollection = sbWhere.ToString();
                // The prefix and "ID in (...)" are added only around a non-empty list, so two rows
                // give "<prefix>ID in ('A','B')".
                if (IDCollection.Length > 0) IDCollection = WC_PREFIX + "ID in (" + IDCollection + ")";
            }
            finally
            {
                if (dt != null) dt.Dispose();
            }

            // No roles found: "0=1" gives an empty result collection, as in
            // GetEffectivePermissions.
            if (IDCollection.Length <= 0)
                IDCollection = "0=1";
            ret.Init(IDCollection);
            return ret;		
        }

        #endregion
    }
}
