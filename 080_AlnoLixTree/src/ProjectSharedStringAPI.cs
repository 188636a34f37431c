namespace AlnoLix.Tree
{
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.ServerAPI.Data.CMP;
	using AlnoLix.ServerLibrary;
	using AlnoLix.Tree.ObjectManager;
	using AlnoLix.Tools;
	using AlnoLix.Tools.Log;
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Collections.Specialized;
	using System.Data;

	/// <summary>
	///		Class		:	ProjectSharedString
	/// </summary>
	public class ProjectSharedString : DataObjectBase
	{
		#region Definitions

		internal const string CLASSNAME = "ProjectSharedString";
		internal const string OBJECT_TYPE = "ProjectSharedString";
		internal const Boolean OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECT = "IDProject";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDCREATORLANGUAGE = "IDCreatorLanguage";
		internal const string MEMBER_IDPROJECTSHAREDSTRINGTYPE = "IDProjectSharedStringType";

		#endregion

		#region Member Variables
		
		private System.Guid m_ID;
		private System.Guid m_IDProject;		
		private string m_Name = String.Empty;
		private string m_Description;
		private System.Guid m_IDCreatorLanguage;
		private System.Guid m_IDProjectSharedStringType;
		private ProjectSharedStringValues m_ProjectSharedStringValues;
		private SortedList<string, string> m_stringvalues;

		#endregion

		#region ID Property

		/// <summary>
		/// ID Identification
		/// </summary>
		public static string Property_ID { get { return ProjectSharedString.MEMBER_ID; } }

		#endregion
		#region IDProject Property

		/// <summary>
		/// IDProject Identification
		/// </summary>
		public static string Property_IDProject { get { return ProjectSharedString.MEMBER_IDPROJECT; } }

		#endregion
		#region Name Property

		/// <summary>
		/// Name Identification
		/// </summary>
		public static string Property_Name { get { return ProjectSharedString.MEMBER_NAME; } }

		#endregion
		#region Description Property

		/// <summary>
		/// Description Identification
		/// </summary>
		public static string Property_Description { get { return ProjectSharedString.MEMBER_DESCRIPTION; } }

		#endregion
		#region IDCreatorLanguage Property

		/// <summary>
		/// IDCreatorLanguage Identification
		/// </summary>
		public static string Property_IDCreatorLanguage { get { return ProjectSharedString.MEMBER_IDCREATORLANGUAGE; } }

		#endregion
		#region IDProjectSharedStringType Property

		/// <summary>
		/// IDProjectSharedStringType Identification
		/// </summary>
		public static string Property_IDProjectSharedStringType { get { return ProjectSharedString.MEMBER_IDPROJECTSHAREDSTRINGTYPE; } }

		#endregion

		#region DataMembers

		/// <summary>
		/// Gets the names of the data members of the object
		/// </summary>
		internal override StringCollection DataMembers()
		{
			StringCollection list = new StringCollection();

			// add the codes of the properties
			list.Add(ProjectSharedString.MEMBER_ID);
			list.Add(ProjectSharedString.MEMBER_IDPROJECT);
			list.Add(ProjectSharedString.MEMBER_NAME);
			list.Add(ProjectSharedString.MEMBER_DESCRIPTION);
			list.Add(ProjectSharedString.MEMBER_IDCREATORLANGUAGE);
			list.Add(ProjectSharedString.MEMBER_IDPROJECTSHAREDSTRINGTYPE);
			return list;
		}

		#endregion
		#region Constructors

		/// <summary>
		/// Constructs a instance of the object
		/// </summary>
		/// <param name="Parent">A reference to the DataCollection object to which this object belongs</param>
		/// <param name="ReadOnly">Specfies if the object is read-only</param>
		protected internal ProjectSharedString(DataCollectionBase Parent, Boolean ReadOnly) : base(Parent, ReadOnly)
		{
			
		}
		
		#endregion

		#region IObjectIdentification Members

		/// <summary>
		/// Identificates an object
		/// </summary>
		/// <returns>The ID of the object if it is identifiable, otherwise an Empty System.Guid</returns>
		/// <remarks>
		/// If handling the parents identification, the system inforces to get a valid identity and if there is no valid identity for a
		/// child object, one will be asigned as the child is written to the database. See Write-Method for persistence management.
		/// 
		/// To check if an object is identifiable use IsIdentifiable instead.
		/// </remarks>
		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Sets the identity of the object
		/// </summary>
		/// <param name="ID">The new ID of the object</param>
		/// <remarks>
		/// There is no need of changing the identity of an object explicitly. Only internal classesa are allowed to do this.
		/// </remarks>
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		/// <summary>
		/// Returns the column that represents the Identification of an object
		/// </summary>
		/// <remarks>
		/// This method prevents from making members of an business object with the identification member are accessed 'illegal'. 
		/// The name of the property especially may not be aliased. The System makes usage of member names as database column names and in 
		/// compound SQL expressions (full table SELECTS). 
		/// </remarks>
		internal override string IdentificationColumn()
		{
			return ProjectSharedString.MEMBER_ID;
		}

		/// <summary>
		/// Sepcifies if this member is a member that is managed in the SSO global network
		/// </summary>
		/// <remarks>
		/// Acomplished through a SSO handler, SHandler*.dll
		/// </remarks>
		internal override bool IsSsoMember()
		{
			return ProjectSharedString.OBJECTGROUP_SSO;
		}

		/// <summary>
		/// Tells if the parent collection has the possibility of variations on the children
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// Returns the name (identification) for an Object
		/// </summary>
		/// <remarks>
		/// Object's can be identified through two different IDs - as the long Identification-ID or as the readable IdentificationName-ID
		/// </remarks>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		#endregion
		#region IPersistance Members

		/// <summary>
		/// Reads object type for the object
		/// </summary>
		public override string ObjectType()
		{
			return ProjectSharedString.OBJECT_TYPE;
		}

		/// <summary>
		/// Gives information of the objecttype
		/// </summary>
		public static string ObjectName()
		{
			return ProjectSharedString.OBJECT_TYPE;
		}

		/// <summary>
		/// Refreshes all child collections if existing
		/// </summary>
		/// <remarks>
		/// This method only make sense if lazy loading is enabled
		/// </remarks>
		protected override void RefreshCollections()
		{
			// An object without an ID has no stored children to reload.
			if (ID == System.Guid.Empty)
				return;

			if (m_ProjectSharedStringValues != null)
				m_ProjectSharedStringValues.ForceRefresh();
		}

		/// <summary>
		/// Specifies if the objects name should be unique within the parent collection
		/// </summary>
		protected override bool MakeNameUnique()
		{
			///
			/// do not adapt this setting !!
			/// it must returns false !
			/// 
			return false;
		}
		#endregion

		#region Clear

		/// <summary>
		/// Clears all internal values to initial state
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();

			m_IDProject = System.Guid.Empty;
			m_Name = String.Empty;
			m_Description = null;
			m_IDCreatorLanguage = System.Guid.Empty;
			m_IDProjectSharedStringType = System.Guid.Empty;
			m_ProjectSharedStringValues = null;
		}

		#endregion
		#region Save

		/// <summary>
		/// Specifies if lazy loading is enabled
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Refreshes a value from the DataRow to the member
		/// </summary>
		/// <remarks>
		/// This method is used by the base object to refresh the members to it's own values
		/// It should not be used outside the objects to refresh its members
		/// </remarks>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// Name is cast directly and fails on DBNull. Description is the only column here that
			// tolerates a database null, which maps to null.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProject = DWConvertion.ToGuid(dr[MEMBER_IDPROJECT].ToString());
			m_Name = (string) dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull)) 
				m_Description = (string) dr[MEMBER_DESCRIPTION]; 
			else
				m_Description = null;

			m_IDCreatorLanguage = DWConvertion.ToGuid(dr[MEMBER_IDCREATORLANGUAGE].ToString());
			m_IDProjectSharedStringType = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTSHAREDSTRINGTYPE].ToString());
		}

		/// <summary>
		/// Updates a value from the member to the DataRow
		/// </summary>
		/// <remarks>
		/// This method is used by the base object to update all members before persisting them to the database
		/// It should not be used outside the objects to update its members
		/// </remarks>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// Each value is placed by column name, not by position, so the table's column order
			// does not matter. A column missing from the table gives IndexOf -1.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDCREATORLANGUAGE)] = m_IDCreatorLanguage;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTSHAREDSTRINGTYPE)] = m_IDProjectSharedStringType;
		}

		/// <summary>
		/// Performs all required operation after successful insert or update
		/// </summary>
		/// <remarks>
		/// This method is used by the base object to finish an insert or update.
		/// It should not be used outside the objects in any other context!
		/// </remarks>
		protected override void UpdateMemberFinished() {}
		#endregion
		#region Refresh
		
		/// <summary>
		/// Lazy loads a value from the DataRow to the member
		/// </summary>
		/// <remarks>
		/// This method is used by the base object to lazy load the members to it's own values
		/// It should not be used outside the objects to lazy load its members
		/// </remarks>
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			// Reading IsValid is the only effect here, and its value is not used.
			bool bool_IsValid = this.IsValid;
		}

		/// <summary>
		/// Frees all lazy load properties or properties with not initial values
		/// </summary>
		/// <param name="recursive">specifies if free shall performed for child objects too</param>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// Child values are unloaded only on a recursive call. This object keeps its own
			// members either way.
			if (recursive && m_ProjectSharedStringValues != null) 
				m_ProjectSharedStringValues.UnloadLazyProperties(true);
		}
		#endregion

        #region Persistance
        #region UpdateWithChildCollections

        /// <summary>
        /// Updates an object with its dependencies
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // An invalid object is skipped entirely and still reports success.
            if (this.IsValid)
            {
                // This object is written before its values, so a new string exists in storage
                // before its children are saved. A failed write stops the method before any child
                // is touched.
                if (this.IsCheckedout || this.IsNew)
				{
					if(!this.Update(throwException))
					{
						return false;
					}
				}

				if ( (m_ProjectSharedStringValues != null) &&	
					 !m_ProjectSharedStringValues.UpdateChilds(recursive, throwException))
					 {
					 return false;
					 }
            }
			return true;
        }

        #endregion
        #endregion

		#region Property Access

		#region ID Property

		/// <summary>
		/// Gets the value of the property.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		#endregion
		#region Parent Property

		/// <summary>
		/// Gets the parent object
		/// </summary>
		public new ProjectSharedStrings Parent
		{
			get	{
				OnAccess();
				return (ProjectSharedStrings) m_Parent;
				}
		}
		
		/// <summary>
		/// Gets the history of the object
		/// </summary>
		public ProjectSharedStringHistories History
		{
            get
            {
                return Root().Factory.CreateProjectSharedStringHistories(Root(), this);
            }
		}
		
		#endregion				
		#region IDProject Property

		/// <summary>
		/// Gets or sets the value for the property IDProject
		/// </summary>
		public System.Guid IDProject
		{
			get
			{
				OnAccess();
				return m_IDProject;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)	
					OnAccess();
				
				if (CanChange(true))
				{
					m_IDProject = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Gets a reference to the associated Project object
		/// </summary>
		public Project Project
		{
			get
			{
				// An unset project yields null here, while CreatorLanguage and
				// ProjectSharedStringType throw instead.
				OnAccess();
				if (m_IDProject != System.Guid.Empty)
				{
					// The cache is tried first. The database query runs only when the cached
					// object is missing or of another type.
					ITreeBase O = Root().Cache.GetObject(m_IDProject);
					if (O is Project)
						return (Project) O;
					
					Projects objs = Root().Factory.CreateProjects(null, this.IsReadOnly);
					objs.Init(WC_PREFIX + "ID='" + m_IDProject.ToString().ToUpper() + "'");
					return objs[m_IDProject];
				}
				return null;
			}
		}
			
		#endregion
		#region Name Property

		/// <summary>
		/// Gets or sets the value for the property Name
		/// </summary>
		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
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
		
		#endregion
		#region Description Property

		/// <summary>
		/// Gets or sets the value for the property Description
		/// </summary>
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
		
		#endregion		
		#region IDCreatorLanguage and CreatorLanguage Property

		/// <summary>
		/// Gets the value for the property IDCreatorLanguage
		/// </summary>
		public System.Guid CreatorLanguageID
		{
			get
			{
				return m_IDCreatorLanguage;
			}
			internal set
			{
				m_IDCreatorLanguage = value;
			}
		}

		/// <summary>
		/// Gets or sets a reference to the associated ProjectLanguage object
		/// </summary>
		public ProjectLanguage CreatorLanguage
		{
			get
			{
				OnAccess();
				
				if (m_IDCreatorLanguage != System.Guid.Empty)
				{
					ITreeBase O = Root().Cache.GetObject(m_IDCreatorLanguage);
					if (O is ProjectLanguage)
						return (ProjectLanguage) O;
					
					ProjectLanguages objs = Root().Factory.CreateProjectLanguages(null, this.IsReadOnly);
					objs.Init(WC_PREFIX + "ID='" + m_IDCreatorLanguage.ToString().ToUpper() + "'");
					return objs[m_IDCreatorLanguage];
				}
				// An empty language ID is treated as an error rather than returning null.
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "CreatorLanguage");	
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)	
					OnAccess();
				
				if (CanChange(true))
				{
					if (value != null)
					{
						// A language from another Root is rejected, so the stored ID always refers
						// to an object of this tree.
						if (this.Root() == value.Root())
							m_IDCreatorLanguage = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(),this.Root().CosID, value.Root().CosID);
					}
					else 
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("CreatorLanguage");
					
					SetChanged();
				}
			}
		}
		
		#endregion
		#region IDProjectSharedStringType and ProjectSharedStringType Property

		/// <summary>
		/// Gets or sets the enumerated value for the property, here ProjectSharedStringType.
		/// </summary>
		public EProjectSharedStringType ProjectSharedStringTypeEnum
		{
			get
			{
				OnAccess();
				Type idtype = typeof(EProjectSharedStringType);
				System.Reflection.FieldInfo[] idfieldinfos = idtype.GetFields( 
					System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static);
				foreach (System.Reflection.FieldInfo idfieldinfo in idfieldinfos)
				{
					Object[] obattrs = idfieldinfo.GetCustomAttributes(false);
					for(int idattrs=0; idattrs < obattrs.Length; idattrs++)
					{
						if (obattrs[idattrs].GetType() == typeof(EnumMetaIdentificationAttribute))
						{
							// The attribute IDs are compared as text with the upper-case GUID
							// form, so they must be written in that exact format to match.
							// Otherwise the getter falls back to Unknown.
							if (m_IDProjectSharedStringType.ToString().ToUpper() == ((EnumMetaIdentificationAttribute)obattrs[idattrs]).ID )
							{
								// The field is static, so the argument passed to GetValue is
								// ignored.
								return (EProjectSharedStringType) idfieldinfo.GetValue(idfieldinfo);
							}
						}
					}
				}
				return EProjectSharedStringType.Unknown;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)	
					OnAccess();
				
				// Reflection looks up the enum field named by the value, so a numeric value with
				// no named member finds no field and leaves the ID unchanged.
				Type idtype = value.GetType();
				System.Reflection.FieldInfo idfieldinfo = idtype.GetField(value.ToString(), System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static);
				if (CanChange(true) && idfieldinfo != null) 
				{
					Object[] obattrs = idfieldinfo.GetCustomAttributes(false);
					for(int idattrs=0; idattrs < obattrs.Length; idattrs++)
					{
						if (obattrs[idattrs].GetType() == typeof(EnumMetaIdentificationAttribute))
						{
							// The attribute ID must be parseable GUID text, or the Guid
							// constructor throws a FormatException.
							m_IDProjectSharedStringType = new System.Guid(((EnumMetaIdentificationAttribute) obattrs[idattrs]).ID);
							SetChanged();
						}
					}
				}
			}
		}

		/// <summary>
		/// Gets the value for the property IDProjectSharedStringType
		/// </summary>
		public System.Guid ProjectSharedStringTypeID
		{
			get
			{
				return m_IDProjectSharedStringType;
			}
			internal set
			{
				m_IDProjectSharedStringType = value;
			}
		}

		/// <summary>
		/// Gets or sets a reference to the associated ProjectSharedStringType object
		/// </summary>
		public ProjectSharedStringType ProjectSharedStringType
		{
			get
			{
				OnAccess();
				
				if (m_IDProjectSharedStringType != System.Guid.Empty)
				{
					ITreeBase O = Root().Cache.GetObject(m_IDProjectSharedStringType);
					if (O is ProjectSharedStringType)
						return (ProjectSharedStringType) O;
					
					ProjectSharedStringTypes objs = Root().Factory.CreateProjectSharedStringTypes(null, this.IsReadOnly);
					objs.Init(WC_PREFIX + "ID='" + m_IDProjectSharedStringType.ToString().ToUpper() + "'");
					return objs[m_IDProjectSharedStringType];
				}
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ProjectSharedStringType");	
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)	
					OnAccess();
				
				if (CanChange(true))
				{
					if (value != null)
					{
						// As with CreatorLanguage, the type must belong to the same Root, and null
						// is refused.
						if (this.Root() == value.Root())
							m_IDProjectSharedStringType = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(),this.Root().CosID, value.Root().CosID);
					}
					else 
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("ProjectSharedStringType");
					
					SetChanged();
				}
			}
		}
		
		#endregion
		#region ProjectSharedStringValues Property

		/// <summary>
		/// Gets the associated ProjectSharedStringValues collection
		/// </summary>
		public ProjectSharedStringValues ProjectSharedStringValues
		{
			get
			{
				// The collection is created only once this object has an ID. Before that the
				// property returns null. A new object passes false as the second Init argument,
				// since it has no stored rows yet.
				if (m_ProjectSharedStringValues == null && this.Identification() != System.Guid.Empty)
				{
					m_ProjectSharedStringValues = Root().Factory.CreateProjectSharedStringValues(this, IsReadOnly);
					// The parent ID is written upper case to match the form used in all other
					// where clauses here.
					m_ProjectSharedStringValues.Init(WC_PREFIX + "IDProjectSharedString='" +
						this.Identification().ToString().ToUpper() + "'", !this.IsNew);
				}
				return m_ProjectSharedStringValues;
			}
		}

		#endregion

        /// <summary>
        /// Call this method if you changed a project's shared string and you want to 
        /// change the way the string is shown in the TPaint. 
        /// This is useful when the proecte have been requested for paint and then the value is changed.
        /// </summary>
        public void ClearValueCache()
        {
            // Drops both the language-ID and the culture-name entries, so the next GetStringValue
            // call reads from the database again.
            m_stringvalues = null;
        }


        /// <summary>
        /// for making the form localizeable, the strings showed there shall be taken from the project or
        /// model shared strings through this method
        /// </summary>
        /// <param name="language">language witch is chosen in the TArt main menu</param>
        /// <returns>shared string or empty string if there is no language</returns>
        public string GetStringValue(ProjectLanguage language)
        {
            string retval = string.Empty;

			if (language != null)
			{
				retval = GetStringValue(language.ID);
			}

            return retval;
        }

		/// <summary>
		/// Get the shared string value by Language
		/// </summary>
		/// <param name="languageID">ID of ProjectLanguage</param>
		/// <returns>Shared string value</returns>
		public string GetStringValue(System.Guid languageID)
		{
			string retval = string.Empty;

			// The upper-case GUID text is the cache key. It shares m_stringvalues with the
			// culture-name keys of the string overload, so both kinds of key live in one list.
			string IDLanguage = languageID.ToString().ToUpper();

			///
			/// lookup if the cache contains the culture
			/// 
			if (m_stringvalues != null &&
				m_stringvalues.ContainsKey(IDLanguage))
			{
				retval = m_stringvalues[IDLanguage];
				return retval;
			}

			ProjectSharedStringValues values = Root().Factory.CreateProjectSharedStringValues(null, this.IsReadOnly);
			string strwhere = WC_PREFIX + "IDProjectSharedString='" + m_ID.ToString().ToUpper() + "' AND " + WC_PREFIX + "IDProjectLanguage='" + IDLanguage + "'";
			values.Init(strwhere);

			// Only the first matching row is used. When no value exists for this language, the
			// result stays the empty string.
			ProjectSharedStringValue value = values[0];
			if (value != null)
			{
				retval = value.Content;
			}

			if (m_stringvalues == null)
			{
				m_stringvalues = new SortedList<string, string>();
			}
			// The key was just found missing above, so Add cannot hit a duplicate. An empty result
			// is cached too, so a missing value is not queried again until ClearValueCache.
			m_stringvalues.Add(IDLanguage, retval);

			return retval;
		}

		/// <summary>
		/// Gets the shared string value by culture info
		/// </summary>
		/// <param name="cultureInfo">e.g. en-US</param>
		/// <returns>shared string of the project or model - by default english if no encountered culture or no value</returns>
		public string GetStringValue(string cultureInfo)
		{
			string retval = string.Empty;

			///
			/// lookup if the cache contains the culture
			/// 
			if (m_stringvalues != null &&
				m_stringvalues.ContainsKey(cultureInfo))
			{
				retval = m_stringvalues[cultureInfo];
				return retval;
			}

			///
			/// load the string from the database
			/// 
			retval = Root().Data.GetStringValue(Identification().ToString().ToUpper(), cultureInfo);

			if (m_stringvalues == null)
			{
				m_stringvalues = new SortedList<string, string>();
			}
			// Reached only when the key is absent, so Add does not throw for a duplicate. Whatever
			// the database returns, including an empty string, is cached as is.
			m_stringvalues.Add(cultureInfo, retval);


			return retval;
		}

		/// <summary>
		/// Gets the string value for the shared string of the project
		/// </summary>
		/// <returns>shared string for the project of the shared string or string.empty</returns>
		public string GetStringValue()
		{
			string retval = string.Empty;

			///
			/// load the string from the shared string
			/// 
			if (m_IDProject != System.Guid.Empty)
			{
				ITreeBase ibase = Root().Cache.GetObject(m_IDProject);
				if (ibase is Project)
				{
					Project project = (Project)ibase;
					string cultureInfo = string.Empty;
					// If the cached project is not valid, the culture stays empty and the lookup
					// runs with an empty culture name.
					if (project.IsValid)
					{
						cultureInfo = project.SharedStringCulture;
					}
					
					retval = this.GetStringValue(cultureInfo);
					return retval;
				}
				///
				/// Cache is not filled up. Query the project from the database
				/// 
				else
				{
					Projects projectcoll = Root().Factory.CreateProjects(null, this.IsReadOnly);
					projectcoll.Init(WC_PREFIX + "ID='" + m_IDProject.ToString().ToUpper() + "'");
					// If the project row is not found, the method falls through and returns the
					// empty string.
					if (projectcoll.Count > 0)
					{
						Project project = projectcoll[0];
						if (project != null)
						{
							// retval holds the project's culture name here, not the shared string.
							// It is passed on as the culture for the real lookup.
							retval = project.SharedStringCulture;
						}
						return this.GetStringValue(retval);
					}
				}
			}

			return string.Empty;
		}
		#endregion
	}

	/// <summary>
	/// Class		:	ProjectHistories
	/// </summary>
	public class ProjectHistories : DictionaryBase 
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal ProjectHistories() 
		{
			m_diction = this;
		}

		#region Collection access

		/// <summary>
		/// Determines if an item corresponding to the specified key is part of the collection.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		#endregion

		#region Constructor

		/// <summary>
		/// Clears internal values
		/// </summary>
		public void Clear() {}
		
		/// <summary>
		/// Constructs the DataCollection
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			
			// A null Parent keeps any earlier parent instead of clearing it.
			if (Parent != null) m_Parent = Parent;
			
			InitializeCollection();
		}

		/// <summary>
		/// Loads all from ProjectHistories into the collection
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Loading runs only while the collection is empty, so calling Init again does not
			// reload or pick up new history rows.
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}
		
		/// <summary>
		/// Loads all from ProjectHistories into the collection
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// One row is read per stored history entry of the parent's type and upper-case ID.
				// GetMembers needs a non-null parent.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

				ProjectHistory obj;
				foreach (DataRow dr in dt.Rows)
				{
					obj = CreateMember(dr);
					if (obj != null) AddMemberToCollection(obj);
				}
			}
			catch (Exception e)
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(ProjectHistory Obj)
		{
			// Entries are keyed by version number, so two rows with the same StampVersion make Add
			// throw and abort the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		#endregion

		#region Array access

		/// <summary>
		/// Gets an item of the collection by index
		/// </summary>
		public ProjectHistory this[int index]
		{
			// The position is counted along the dictionary's enumeration order, not by version or
			// time, and each call walks from the start. An index out of range yields null.
			get	{
				int count = -1;
				ProjectHistory current = null;
				ProjectHistoriesEnumerator e = this.GetEnumerator();
				while (e.MoveNext()) 
				{
					count++;
					current = e.Current;
					if (count == index) return current;
				}
				return null;
			}
		}

		/// <summary>
		/// Gets a typesafe enumerator for the collection
		/// </summary>
		private ProjectHistoriesEnumerator GetEnumerator() 
		{  
			return new ProjectHistoriesEnumerator(base.GetEnumerator());
		}


		/// <summary>
		/// Gets the item of the collection for the specific id
		/// </summary>
		public ProjectHistory this[System.DateTime Index]
		{
			get
			{ 
				return TimeStamp(Index);
			}
		}
		
		
		/// <summary>
		/// Gets the timestamp of an item of the collection
		/// </summary>
		private ProjectHistory TimeStamp(System.DateTime TimeStamp)
		{
			ProjectHistory obj = null;
			ProjectHistoriesEnumerator e = this.GetEnumerator();
			while (e.MoveNext()) 
			{
				obj = e.Current;
				if (obj != null)
				{
					// The time must match exactly, including ticks. The first match in enumeration
					// order is returned.
					if (obj.StampTime.Equals(TimeStamp)) return obj;
				}
			}
			return null;
		}
		
		/// <summary>
		/// Gets the item of the collection for the specific version id
		/// </summary>
		public ProjectHistory GetHistoryByVersion(int Version)
		{
			ProjectHistory obj = null;
			ProjectHistoriesEnumerator e = this.GetEnumerator();
			while (e.MoveNext()) 
			{
				obj = e.Current;
				// This is a linear scan. Unlike TimeStamp it does not skip null entries.
				if (obj.StampVersion == Version) return obj;
			}
			return null;
		}

		#endregion

		#region GetMemberFromDR

		/// <summary>
		/// Converts the DataRow into an ProjectHistory object and assigned the Root to it
		/// </summary>
		protected internal ProjectHistory CreateMember(DataRow dr)
		{
			ProjectHistory obj = m_Root.Factory.CreateProjectHistory(m_Root, m_Parent);
			// The stamp fields come straight from the history row. No other members are loaded
			// here.
			if (obj != null) obj.RefreshStamp(dr);
			return obj;
		}

		#endregion

		#region Enumerator helper

		/// <summary>
		/// Class		:	ProjectHistoriesEnumerator
		/// </summary>
		public class ProjectHistoriesEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// Constructs an ProjectHistoriesEnumerator
			/// </summary>
			public ProjectHistoriesEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Moves the cursor to the next item
			/// </summary>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Gets the current ProjectHistory item
			/// </summary>
			public ProjectHistory Current 
			{
				get	{
					Object obj = baseEnumerator.Current;
					// The underlying enumerator yields DictionaryEntry pairs, so the value has to
					// be unwrapped before the cast.
					return (ProjectHistory) ((System.Collections.DictionaryEntry) obj).Value;
					}
			}
			
			/// <summary>
			/// Resets the cursor
			/// </summary>
			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}

	/// <summary>
	/// Class		:	ModelViewHistories
	/// </summary>
	public class ModelViewHistories : DictionaryBase 
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal ModelViewHistories() 
		{
			m_diction = this;
		}

		#region Collection access

		/// <summary>
		/// Determines if an item corresponding to the specified key is part of the collection.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		#endregion

		#region Constructor

		/// <summary>
		/// Clears internal values
		/// </summary>
		public void Clear() {}
		
		/// <summary>
		/// Constructs the DataCollection
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			
			// A null Parent keeps any earlier parent, as in ProjectHistories.
			if (Parent != null) m_Parent = Parent;
			
			InitializeCollection();
		}

		/// <summary>
		/// Loads all from ModelViewHistories into the collection
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Loading runs only while the collection is empty, so a later Init does not reload.
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}
		
		/// <summary>
		/// Loads all from ModelViewHistories into the collection
		/// </summary>
		private void GetMembers()
		{
			try
			{
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

				ModelViewHistory obj;
				foreach (DataRow dr in dt.Rows)
				{
					obj = CreateMember(dr);
					if (obj != null) AddMemberToCollection(obj);
				}
			}
			catch (Exception e)
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(ModelViewHistory Obj)
		{
			// Keys are version numbers, and a duplicate StampVersion makes Add throw.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		#endregion

		#region Array access

		/// <summary>
		/// Gets an item of the collection by index
		/// </summary>
		public ModelViewHistory this[int index]
		{
			// Position follows the dictionary's enumeration order, and each call restarts the
			// walk. An index out of range gives null.
			get	{
				int count = -1;
				ModelViewHistory current = null;
				ModelViewHistoriesEnumerator e = this.GetEnumerator();
				while (e.MoveNext()) 
				{
					count++;
					current = e.Current;
					if (count == index) return current;
				}
				return null;
			}
		}

		/// <summary>
		/// Gets a typesafe enumerator for the collection
		/// </summary>
		private ModelViewHistoriesEnumerator GetEnumerator() 
		{  
			return new ModelViewHistoriesEnumerator(base.GetEnumerator());
		}


		/// <summary>
		/// Gets the item of the collection for the specific id
		/// </summary>
		public ModelViewHistory this[System.DateTime Index]
		{
			get
			{ 
				return TimeStamp(Index);
			}
		}
		
		
		/// <summary>
		/// Gets the timestamp of an item of the collection
		/// </summary>
		private ModelViewHistory TimeStamp(System.DateTime TimeStamp)
		{
			ModelViewHistory obj = null;
			ModelViewHistoriesEnumerator e = this.GetEnumerator();
			while (e.MoveNext()) 
			{
				obj = e.Current;
				if (obj != null)
				{
					// Only an exact timestamp match is returned.
					if (obj.StampTime.Equals(TimeStamp)) return obj;
				}
			}
			return null;
		}

		/// <summary>
		/// Gets the item of the collection for the specific version id
		/// </summary>
		public ModelViewHistory GetHistoryByVersion(int Version)
		{
			ModelViewHistory obj = null;
			ModelViewHistoriesEnumerator e = this.GetEnumerator();
			while (e.MoveNext()) 
			{
				obj = e.Current;
				if (obj.StampVersion == Version) return obj;
			}
			return null;
		}

		#endregion

		#region GetMemberFromDR

		/// <summary>
		/// Converts the DataRow into an ModelViewHistory object and assigned the Root to it
		/// </summary>
		protected internal ModelViewHistory CreateMember(DataRow dr)
		{
			ModelViewHistory obj = m_Root.Factory.CreateModelViewHistory(m_Root, m_Parent);
			if (obj != null) obj.RefreshStamp(dr);
			return obj;
		}

		#endregion

		#region Enumerator helper

		/// <summary>
		/// Class		:	ModelViewHistoriesEnumerator
		/// </summary>
		public class ModelViewHistoriesEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// Constructs an ModelViewHistoriesEnumerator
			/// </summary>
			public ModelViewHistoriesEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Moves the cursor to the next item
			/// </summary>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Gets the current ModelViewHistory item
			/// </summary>
			public ModelViewHistory Current 
			{
				get	{
					Object obj = baseEnumerator.Current;
					// DictionaryEntry values are unwrapped to the typed history object.
					return (ModelViewHistory) ((System.Collections.DictionaryEntry) obj).Value;
					}
			}
			
			/// <summary>
			/// Resets the cursor
			/// </summary>
			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}

	/// <summary>
	/// Class		:	ModelUserPermissions
	/// </summary>
	public class ModelUserPermissions : DataCollectionBase
	{
		#region Constructors

		/// <summary>
		/// Constructs an instance of ModelUserPermissions collection
		/// </summary>
		/// <param name="Parent">A reference to the parent object of the collection. If NULL (Nothing) no parent object is assigned</param>
		/// <param name="ReadOnly">True if the collection shall be Readonly</param>
		protected internal ModelUserPermissions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) 
		{
		}
		#endregion

		#region Enumerator access

		/// <summary>
		/// Access to the enumerator of the collection
		/// </summary>
		public new ModelUserPermissionsEnumerator	GetEnumerator() 
		{
				// The timestamp is checked and the members are loaded before enumerating, so the
				// enumerator sees current contents.
				CheckTimeStamp();
				OnAccess();
				return new ModelUserPermissionsEnumerator(base.GetEnumerator());
		}
		#endregion
				
		#region Array access

		/// <summary>
		/// Gets an item of the collection by key
		/// </summary>
		public ModelUserPermission this[System.Guid key]
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				object item = m_diction[key];
				// A missing key returns null unless the Root is set to throw from indexers.
				if (item == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ModelUserPermission) item; 
			}
		}

		/// <summary>
		/// Gets an item of the collection by index
		/// </summary>
		public ModelUserPermission this[int Index]
		{
			get	{
				int count = -1;
				ModelUserPermission current = null;
				// Without an order list, position follows the dictionary's enumeration order.
				if (m_orderlist == null) 
				{
					ModelUserPermissionsEnumerator e = this.GetEnumerator();
					while (e.MoveNext()) 
					{
						count++;
						current = e.Current;
						if (count == Index) return current;
					}
				}
				else 
				{
					// add possibly missing objects to order
					if (Index >= m_orderlist.Count) 
					{
						foreach (DictionaryEntry de in m_diction) 
						{
							DataObjectBase dob = (DataObjectBase)de.Value;
							Guid key = dob.Identification();
							if(!m_orderlist.ContainsValue(key)) 
							{
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
							}
						}
					}

					// now get the object throug out the order list
					if (Index < m_orderlist.Count) 
					{
						Guid key = m_orderlist[Index];
						// Going through the Guid indexer repeats the timestamp check and the
						// missing-key handling.
						return this[key];
					}
				}
				return null;
			}
		}

		#endregion		
		
		#region RummageTrashcan

		/// <summary>
		/// Loads a recyled collection of ModelUserPermissions from database
		/// </summary>
		public ModelUserPermissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is a separate read-only collection with no parent, sharing this
			// collection's Root and where clause.
			ModelUserPermissions objs = new ModelUserPermissions(null, true);
			objs.m_isTrash = true;
			objs.Root(Root());
			objs.m_WhereClause = this.m_WhereClause;

			// Trashed members already known to this collection are reused first. The database is
			// queried only when none are known.
			foreach(DictionaryEntry entry in this.m_trashcan)
			{
				ModelUserPermission o = (ModelUserPermission) entry.Value;
				if (o != null) objs.m_diction.Add(o.Identification(), o);
			}
			if (objs.Count == 0)
			{
				try
				{
					// Loaded trash members are stored back in m_trashcan, so the next call is
					// served from memory.
					objs.Refresh(true);
					foreach(DataObjectBase member in objs)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch(Exception e)
				{
					// A load failure is logged, not thrown. The caller then gets null, the same as
					// for an empty trash can.
					LOG.WriteError(e);
				}
			}
			// An empty trash can returns null, never an empty collection.
			if (objs.Count == 0)
			{
				return null;
			}
			else
			{
				return objs;
			}
		}
		
		#endregion

		#region ICollectionIdentification Members

		/// <summary>
		/// Returns the type of the collection
		/// </summary>
		public override string ObjectType()
		{
			return "ProjectOrModelUserPermission";
		}
		
		/// <summary>
		/// Returns the column that represents the Identification of a collection
		/// </summary>
		/// <remarks>
		/// This method prevents accessing the collection througth 'illegal' hacking.
		/// </remarks>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		/// Sepcifies if this Objekt is a SSO-Object, over that itzs managed in the SSO-Networks
		/// </summary>
		/// <remarks>
		/// Acomplished through a SSO-Handler, SHandler*.dll
		/// </remarks>
		internal override bool IsSsoMember()
		{
			return false;
		}

		/// <summary>
		/// Determines if the collection has a child that may be of another class
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// Determines if the checkout method is allowed to run on this collection type
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return true;
		}

		/// <summary>
		/// Refresh an object with the informations of a datarow
		/// 
		/// create a member of the collection from an dataset row.
		/// If the value of ID (or the datarows key) has a reference
		/// within the cache system the member will be taken from there. If this is not the case
		/// a new instance will be created.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column must hold GUID text, or the Guid constructor throws before any object
			// is created.
			System.Guid ID = new System.Guid(dr[this.IdentificationColumn()].ToString());

			ModelUserPermission obj = Root().Factory.CreateModelUserPermission(ID, this, IsReadOnly);
			// A member that is valid or checked out is not overwritten by the row, so local
			// checked-out edits survive a refresh.
			if (obj != null && !obj.IsValid && !obj.IsCheckedout) 
				obj.Refresh(dr);
			
			try
			{
				// If StampStatus is missing or not numeric, the object is returned without status
				// setup or PostInitialize.
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch(Exception)
			{
				return obj;
			}
			return obj;
		}

		/// <summary>
		/// Creates a new data object of this collection and joins it into the collection
		/// </summary>
		public ModelUserPermission Add()
		{
			// Each call gets a fresh random ID, so repeated calls never collide.
			return this.Add(Guid.NewGuid());
		}
		
		/// <summary>
		/// Creates a new data object of this collection and joins it into the collection for initial use
		/// </summary>
		public ModelUserPermission Add(System.Guid id)
		{
			OnAccess();
			ModelUserPermission obj = null;
			// A read-only collection refuses new members with an exception rather than returning
			// null.
			if (!IsReadOnly)
			{
				obj = Root().Factory.CreateModelUserPermission(id, this, IsReadOnly);
				if (obj != null) 
				{
					obj.InitStatus(EObjectStatus.New, true);
					// The model link is set before PostInitialize and before the member joins the
					// collection. The link is only set when the parent is a Model.
					if (m_Parent is Model) obj.Model = (Model) m_Parent;
					obj.PostInitialize();
					AddMemberToCollection(obj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return obj;
		}
		#endregion

		#region Enumerator helper
		/// <summary>
		/// Class helper for iteratation purposes
		/// </summary>
		public class ModelUserPermissionsEnumerator
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// Constructs an enumerator of the collection
			/// </summary>
			public ModelUserPermissionsEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Moves the cursor to the nect next item in the collection
			/// </summary>
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Gets the current item of the collection
			/// </summary>
			public ModelUserPermission Current 
			{
				get	{
					Object obj = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry pairs, so the value has to be
					// unwrapped before the cast.
					return (ModelUserPermission) ((System.Collections.DictionaryEntry) obj).Value;
					}
			}
			
			/// <summary>
			/// Resets the enumerators cursor
			/// </summary>
			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}
}
