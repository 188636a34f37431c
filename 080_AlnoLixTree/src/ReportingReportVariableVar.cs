/*
 * Represents one stored value of a report variable, optionally tied to a role or authorization
 * object, and maps it to and from data rows. RefreshMember fills the key columns from a row, while
 * Content is loaded lazily through LoadLazy. UpdateMember writes all four columns back, and first
 * forces the lazy load so that unloaded content is not written as null. The authorization,
 * reporting role and project role properties all share one ID field, so setting any of them
 * replaces the others, and an empty ID marks the default value. Content edits are tracked so that
 * freeing lazy properties keeps unsaved text.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tree;

namespace AlnoLix.Tree {
	public class ReportingReportVariableVar:DataObjectBase {
	  	/// <summary>
	  	/// Class name and object type use the same string, which ObjectType and ObjectName also
	  	/// return.
	  	/// </summary>
	  	internal const string CLASSNAME = "ReportingReportVariableVar";
	  	internal const string OBJECT_TYPE = "ReportingReportVariableVar";
	  	internal const bool OBJECTGROUP_SSO = false;
		/// <summary>
		/// Column names used to read data rows and to find positions in the update table, so they
		/// must match the columns of the underlying table.
		/// </summary>
		internal const string MEMBER_ID="ID";
		internal const string MEMBER_IDREPORTINGREPORTVARIABLE="IDReportingReportVariable";
		internal const string MEMBER_IDROLEORAUTHORIZATION="IDRoleOrAuthorization";
		internal const string MEMBER_CONTENT="Content";

	
		private System.Guid m_ID;
		private System.Guid m_IDReportingReportVariable;
		private System.Guid m_IDRoleOrAuthorization;
		private string m_Content;


		/// <summary>
		/// True once m_Content holds either the stored value or a newly assigned one; false means
		/// Content must be loaded before it is used.
		/// </summary>
		private bool m_Lazy_Content;


	  
		/// <summary>
		/// True while Content has been set but not yet saved. It keeps FreeUnchangedLazyProperties
		/// from discarding the edit, and UpdateMemberFinished and LoadLazy reset it.
		/// </summary>
		private bool m_Changed_Content;



		
		/// <summary>
		/// Static accessors that expose the internal column-name constants to code outside the
		/// assembly.
		/// </summary>
		public static string Property_ID
		{
		    get { return MEMBER_ID; }
		}

		
		public static string Property_IDReportingReportVariable
		{
		    get { return MEMBER_IDREPORTINGREPORTVARIABLE; }
		}

		
		public static string Property_IDRoleOrAuthorization
		{
		    get { return MEMBER_IDROLEORAUTHORIZATION; }
		}

		
		public static string Property_Content
		{
		    get { return MEMBER_CONTENT; }
		}
		
		/// <summary>
		/// Returns a new collection on each call listing the four persisted columns, including
		/// Content even though it is loaded lazily.
		/// </summary>
		internal override StringCollection DataMembers() {
			StringCollection col = new StringCollection();
			col.Add(ReportingReportVariableVar.MEMBER_ID);
			col.Add(ReportingReportVariableVar.MEMBER_IDREPORTINGREPORTVARIABLE);
			col.Add(ReportingReportVariableVar.MEMBER_IDROLEORAUTHORIZATION);
			col.Add(ReportingReportVariableVar.MEMBER_CONTENT);
			return col;
		}
		
		
    	protected internal ReportingReportVariableVar(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {
			
		}

			
        /// <summary>
        /// The object is keyed by m_ID alone; the internal overload below sets that key.
        /// </summary>
        public override System.Guid Identification() {
        	return this.m_ID;
        }
		internal override void Identification(System.Guid ID) {
			m_ID=ID;
		}
		
        internal override string IdentificationColumn() {
            return MEMBER_ID;
        }
		
        internal override bool IsSsoMember() {
            return false;
        }
		
        internal override bool MultipleParentType() {
            return true;
        }
		 
        /// <summary>
        /// This type has no name column, so the name is always empty and MakeNameUnique has nothing
        /// to do.
        /// </summary>
        public override string IdentificationName() {
               return string.Empty;
        }

        public override string ObjectType() {
            return "ReportingReportVariableVar";
        }

        public static string ObjectName() {
            return "ReportingReportVariableVar";
        }
        
		protected override void RefreshCollections() {
		}
		
		protected override bool MakeNameUnique() {
			return false;
		}

		
    	/// <summary>
    	/// Resets the reference fields and content after the base clear; m_ID is left unchanged so
    	/// the object keeps its identity.
    	/// </summary>
    	protected internal override void Clear()
    	{
			base.Clear();

			this.m_IDReportingReportVariable=System.Guid.Empty;
			this.m_IDRoleOrAuthorization=System.Guid.Empty;
			this.m_Content=null;
    	}
    
    	
		internal override bool SupportLazyLoading()
		{
			return true;
		}

	

		/// <summary>
		/// Reads only the key columns; Content is not read here but in LoadLazy. A DBNull role
		/// column becomes Guid.Empty, which IsDefault treats as the default value.
		/// </summary>
		internal override void RefreshMember(DataRow dr) {
			m_ID=DWConvertion.ToGuid(dr[ReportingReportVariableVar.MEMBER_ID].ToString());
			m_IDReportingReportVariable=DWConvertion.ToGuid(dr[ReportingReportVariableVar.MEMBER_IDREPORTINGREPORTVARIABLE].ToString());
			if(!( dr[ReportingReportVariableVar.MEMBER_IDROLEORAUTHORIZATION] is DBNull)){
			m_IDRoleOrAuthorization = DWConvertion.ToGuid(dr[ReportingReportVariableVar.MEMBER_IDROLEORAUTHORIZATION].ToString());
			} else {
				m_IDRoleOrAuthorization = System.Guid.Empty;
			}
		}
		

		/// <summary>
		/// Forces the lazy load first, because an unloaded m_Content is still null and would
		/// overwrite the stored content. Each value is placed in arr at its column's position in
		/// dt.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr) {
			if (!this.LazyLoaded()) {
				this.LoadLazyProperties(true);
			}
			arr[dt.Columns.IndexOf(ReportingReportVariableVar.MEMBER_ID)]=m_ID;
			arr[dt.Columns.IndexOf(ReportingReportVariableVar.MEMBER_IDREPORTINGREPORTVARIABLE)]=m_IDReportingReportVariable;
			// Guid.Empty is written as DBNull, the reverse of the mapping in RefreshMember.
			if(m_IDRoleOrAuthorization == System.Guid.Empty){
			    arr[dt.Columns.IndexOf(ReportingReportVariableVar.MEMBER_IDROLEORAUTHORIZATION)]= System.DBNull.Value;
			} else {
			    arr[dt.Columns.IndexOf(ReportingReportVariableVar.MEMBER_IDROLEORAUTHORIZATION)]=m_IDRoleOrAuthorization;
			}

			arr[dt.Columns.IndexOf(ReportingReportVariableVar.MEMBER_CONTENT)]=m_Content;
		}

		protected override void UpdateMemberFinished() {
			m_Changed_Content = false;
		}

		/// <summary>
		/// Fills Content only for a valid object, either when it is not yet loaded or again when
		/// refresh is true. A reload discards any unsaved edit, because it also clears
		/// m_Changed_Content.
		/// </summary>
		protected override void LoadLazy(DataRow dr, bool refresh) {
			if (IsValid) {
				if (!m_Lazy_Content || (m_Lazy_Content && refresh != false)) {
					if (!(dr[ReportingReportVariableVar.MEMBER_CONTENT] is DBNull)){
						m_Content  = (string)dr[ReportingReportVariableVar.MEMBER_CONTENT];
					} else {
						m_Content = null;
					}
					m_Lazy_Content = true;
					m_Changed_Content = false;
				}
			}
		}
		
    	/// <summary>
    	/// Drops loaded content only when it has no unsaved change, so the next read of Content
    	/// loads it again.
    	/// </summary>
    	protected override void FreeUnchangedLazyProperties(bool recursive)
    	{
			if (m_Lazy_Content && !m_Changed_Content) {
				m_Lazy_Content = false;
				m_Content = null;
			}
    	}

	
		
		/// <summary>
		/// Saves this object only when it is valid and either checked out or new. Returns false
		/// only when that save fails, and true when nothing needed saving.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (this.IsValid) {
				if (this.IsCheckedout || this.IsNew) {
					if (!this.Update(throwException)) {
						return false;
					}
				}
			}
			return true;
		}
		
		
				
		/// <summary>
		/// Persistent member referencing the unique object's identification ID property. This is database-wide unique.
		/// </summary>
		/// <value></value>
		public System.Guid ID {
			get {
				return this.m_ID; 
			}
		}
		
				
		/// <summary>
		/// Collection of all objects within the cache of this type. Filter can be applied in accord to where-clause.
		/// </summary>
		/// <returns>
		/// ReportingReportVariableVars
		/// </returns>
		public ReportingReportVariableVars Parent
		{
			get {
				// Casts the owning collection, so the cast throws if the parent is not a
				// ReportingReportVariableVars instance.
				this.OnAccess();
				return (ReportingReportVariableVars)this.m_Parent;
			}
		}

				
		/// <summary>
		/// Function to retrieve all versions of this object back in time up until its creation date.
		/// </summary>
		/// <returns>
		/// ReportingReportVariableVarHistories
		/// </returns>
		public ReportingReportVariableVarHistories History
		{
			get {
				// Returns a separate history instance from the factory on every read.
				return this.Root().Factory.CreateReportingReportVariableVarHistories(this.Root(), this);
			}
		}
		
				
		/// <summary>
		/// Persistent member referencing ID property of ReportingReportVariable.
		/// </summary>
		/// <value></value>

		public System.Guid ReportingReportVariableID
		{
			// Raw ID accessor; the internal setter changes the ID without CanChange or SetChanged,
			// unlike the ReportingReportVariable setter.
			get { return m_IDReportingReportVariable; }
			internal set {m_IDReportingReportVariable = value;}
		}
		
        /// <summary>
        /// Object of the type ReportingReportVariable that is referenced by the ReportingReportVariableVar object.
        /// </summary>
        /// <value></value>
		public ReportingReportVariable ReportingReportVariable
		{
            get {
            	// Looks in the root cache first. If the cached object is missing or of another
            	// type, it loads a collection filtered on this ID and returns its entry. An empty
            	// ID throws instead of returning null.
            	if (this.m_IDReportingReportVariable != System.Guid.Empty) {
                    ITreeBase obj = this.Root().Cache.GetObject(this.m_IDReportingReportVariable);
					if (obj is ReportingReportVariable) {
						return (ReportingReportVariable)obj;
					} else {
						ReportingReportVariables col = this.Root().Factory.CreateReportingReportVariables(null, this.IsReadOnly);
						col.Init(WC_PREFIX+"ID='"+this.m_IDReportingReportVariable.ToString().ToUpper()+"'");
						return col[this.m_IDReportingReportVariable];
					}			
            	} else {
            		throw new EmptyMemberPropertyException(this.ObjectType(),this.Identification(),"ReportingReportVariable");
            	}
            }	            		
			set {
				// OnAccess runs only when the root allows setters to refresh the member.
				// CanChange(true) gates the change, and both null and an object from another root
				// throw before the ID is set.
				if (Root().AllowSetterToRefreshMember)
				{
			    this.OnAccess();
				}
				if (this.CanChange(true)) {				
					if (value != null) {
					    if (this.Root() == value.Root()) {
					    	m_IDReportingReportVariable=value.Identification();
					    } else {
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,this.ObjectType(), Root().CosID, value.Root().CosID);
					    }
					} else {
                        throw new DWCoreEmptyArgumentException("ReportingReportVariable");
					}
					this.SetChanged();		
				}	
			}
		}
		
				
		/// <summary>
		/// Persistent member for content.
		/// </summary>
		/// <value></value>
		public string Content
		{
			get {
				this.OnAccess();
				// Loads content on the first read unless the whole object has already been
				// lazy-loaded.
				if (!this.m_Lazy_Content && !LazyLoaded()) {
					this.LoadLazyProperties(true);
				}
			
				return this.m_Content; 
			}
			set {
				if (Root().AllowSetterToRefreshMember)
				{
			    this.OnAccess();
				}
				if (this.CanChange(true)) {
			        this.m_Content = value;
					// Marking the content as loaded keeps a later read from replacing the new
					// value with the stored one. Marking it as changed keeps it through
					// FreeUnchangedLazyProperties.
					m_Lazy_Content = true;
			    	m_Changed_Content = true;
			        this.SetChanged();
			    }
			}
		}
		
        
		/// <summary>
		/// Defines if the current instance is the default role or not
		/// </summary>
		/// <value></value>
		public bool IsDefault
		{
			// True when no role or authorization is set, which includes the case where a role
			// setter received null or an object from another root.
			get { return (this.m_IDRoleOrAuthorization == System.Guid.Empty);}
		}	
		
        /// <summary>
        /// Object of the type AuthorizationObject that is referenced by the ReportingReportVariableVar object.
        /// </summary>
        /// <value></value>
		public AuthorizationObject AuthorizationObject
		{
            get {
            	// Shares m_IDRoleOrAuthorization with ReportingRole and ProjectRole. Returns null
            	// when the ID is empty, or when neither the cache nor a filtered load yields an
            	// AuthorizationObject for that ID.
            	if (this.m_IDRoleOrAuthorization != System.Guid.Empty) {
                    ITreeBase obj = this.Root().Cache.GetObject(this.m_IDRoleOrAuthorization);
					if (obj is AuthorizationObject) {
						return (AuthorizationObject)obj;
					} else {
						AuthorizationObjects col = this.Root().Factory.CreateAuthorizationObjects(null, this.IsReadOnly);
						col.Init(WC_PREFIX+"ID='"+this.m_IDRoleOrAuthorization.ToString().ToUpper()+"'");
						if (col.Count>0) {
							return col[this.m_IDRoleOrAuthorization];
						}
					}			
            	} 
               return null;
            }	            		
			set {
				// Unlike the ReportingReportVariable setter, null or an object from another root
				// clears the ID instead of throwing.
				if (this.CanChange(true)) {				
					if (value != null) {
					    if (this.Root() == value.Root()) {
					    	m_IDRoleOrAuthorization=value.Identification();
					    } else {
					    	m_IDRoleOrAuthorization=System.Guid.Empty;
    					}
					} else {
				    	m_IDRoleOrAuthorization=System.Guid.Empty;
					}
				}	
			}
		}

        /// <summary>
        /// Object of the type ReportingRole that is referenced by the ReportingReportVariableVar object.
        /// </summary>
        /// <value></value>
		public ReportingRole ReportingRole
		{
            get {
            	// Same lookup as AuthorizationObject; if the shared ID belongs to another type,
            	// the filtered ReportingRoles load finds nothing and the getter returns null.
            	if (this.m_IDRoleOrAuthorization != System.Guid.Empty) {
                    ITreeBase obj = this.Root().Cache.GetObject(this.m_IDRoleOrAuthorization);
					if (obj is ReportingRole) {
						return (ReportingRole)obj;
					} else {
						ReportingRoles col = this.Root().Factory.CreateReportingRoles(null, this.IsReadOnly);
						col.Init(WC_PREFIX+"ID='"+this.m_IDRoleOrAuthorization.ToString().ToUpper()+"'");
						if (col.Count>0) {
							return col[this.m_IDRoleOrAuthorization];
						}
					}			
            	} 
               return null;
            }	            		
			set {
				// Replaces whatever role or authorization was set before, because all three
				// properties write the same field.
				if (this.CanChange(true)) {				
					if (value != null) {
					    if (this.Root() == value.Root()) {
					    	m_IDRoleOrAuthorization=value.Identification();
					    } else {
					    	m_IDRoleOrAuthorization=System.Guid.Empty;
    					}
					} else {
				    	m_IDRoleOrAuthorization=System.Guid.Empty;
					}
				}	
			}
		}

        /// <summary>
        /// Object of the type ProjectRole that is referenced by the ReportingReportVariableVar object.
        /// </summary>
        /// <value></value>
		public ProjectRole ProjectRole
		{
            get {
            	// Same lookup and setter rules as ReportingRole, applied to ProjectRole objects.
            	if (this.m_IDRoleOrAuthorization != System.Guid.Empty) {
                    ITreeBase obj = this.Root().Cache.GetObject(this.m_IDRoleOrAuthorization);
					if (obj is ProjectRole) {
						return (ProjectRole)obj;
					} else {
						ProjectRoles col = this.Root().Factory.CreateProjectRoles(null, this.IsReadOnly);
						col.Init(WC_PREFIX+"ID='"+this.m_IDRoleOrAuthorization.ToString().ToUpper()+"'");
						if (col.Count>0) {
							return col[this.m_IDRoleOrAuthorization];
						}
					}			
            	} 
               return null;
            }	            		
			set {
				if (this.CanChange(true)) {				
					if (value != null) {
					    if (this.Root() == value.Root()) {
					    	m_IDRoleOrAuthorization=value.Identification();
					    } else {
					    	m_IDRoleOrAuthorization=System.Guid.Empty;
					    }
					} else {
				    	m_IDRoleOrAuthorization=System.Guid.Empty;
					}
				}	
			}
		}

		/// <summary>
		/// Writes content straight to the database, without checkout or the change flags. A null
		/// argument is stored as an empty string. For a new object nothing is written and the
		/// method returns false; otherwise true means the statement ran without an exception.
		/// </summary>
		public bool SetContentWithoutCheckout(string content)
		{
			bool ret = false;

			string cont = string.Empty;
			if (content != null)
			{
				cont = content;
			}

			m_Content = cont;						

			if (!this.IsNew)
			{
				// Single quotes in the content are doubled so they stay inside the SQL string
				// literal; the GUID is written in upper case.
				string cmd = string.Format("UPDATE coRepVarVal SET Content='{0}' WHERE IDRepVar='{1}'", m_Content.Replace("'", "''"), m_ID.ToString().ToUpper());
				try {
					((IDWCoreSQL)Root().Data).ExecuteNonQuery(cmd);
					ret = true;
				}catch(Exception) {
				}
			}

			return ret;
		}
		

	}
}
