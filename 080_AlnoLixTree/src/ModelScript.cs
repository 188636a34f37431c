using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerConnect;
using AlnoLix.ServerAPI.Module;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    public class ModelScript : DataObjectBase
	{
		#region FINALS

		/// <summary>
		/// CLASSNAME and OBJECT_TYPE share one value; ObjectType and ObjectName both return
		/// OBJECT_TYPE.
		/// </summary>
		internal const string CLASSNAME		= "ModelScript"; 
		internal const string OBJECT_TYPE	= "ModelScript"; 
		internal const bool OBJECTGROUP_SSO = false;
		
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODEL = "IDModel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_SCRIPT = "Script";
		internal const string MEMBER_ISSUBMAIN = "IsSubMain";

		#endregion

		#region MEMBERS
		private Guid		m_ID =			Guid.Empty;
		private Guid		m_IDModel =			Guid.Empty;
		private string		m_Name =			string.Empty;
		private string		m_Description =	null;
		private string		m_Script =	null;
		
		/// <summary>
		/// Set once Script holds loaded or assigned text; while false the getter loads it from the
		/// database.
		/// </summary>
		private bool		m_Lazy_Script =			false;
		/// <summary>
		/// Marks a Script value set by the caller, which keeps FreeUnchangedLazyProperties from
		/// discarding it before it is saved.
		/// </summary>
		private bool		m_Changed_Script =		false;

		private bool		m_IsSubMain =			false;

		// sub collections:
		private ModelScriptParameters				m_ModelScriptParameters = null;

		#endregion

		#region SCHEMA

		/// <summary>
		/// @INTERFACE
		/// ModelScript member property name "ID".
		/// </summary>
		public static string Property_ID { get{return MEMBER_ID;} }
		
		/// <summary>
		/// @INTERFACE
		/// ModelScript member property name "IDModel".
		/// </summary>
		public static string Property_IDModel { get{return MEMBER_IDMODEL;} }
		
		/// <summary>
		/// @INTERFACE
		/// ModelScript member property name "Name".
		/// </summary>
		public static string Property_Name { get{return MEMBER_NAME;} }
		
		/// <summary>
		/// @INTERFACE
		/// ModelScript member property name "Description".
		/// </summary>
		public static string Property_Description { get{return MEMBER_DESCRIPTION;} }
		
		/// <summary>
		/// @INTERFACE
		/// ModelScript member property name "Script".
		/// </summary>
		public static string Property_Script { get{return MEMBER_SCRIPT;} }
		
		/// <summary>
		/// @INTERFACE
		/// ModelScript member property name "IsSubMain".
		/// </summary>
		public static string Property_IsSubMain { get{return MEMBER_ISSUBMAIN;} }

		/// <summary>
		/// Column names read in RefreshMember and written in UpdateMember; Script is listed
		/// although RefreshMember leaves it to LoadLazy.
		/// </summary>
		internal override StringCollection DataMembers() 
		{
			return new StringCollection() {
				MEMBER_ID,
				MEMBER_IDMODEL,
				MEMBER_NAME,
				MEMBER_DESCRIPTION,
				MEMBER_SCRIPT,
				MEMBER_ISSUBMAIN 
			};
		}		
		#endregion
		
		#region CREATION

		/// <summary>
		/// @INTERFACE
		/// Default creator of a ModelScript object.
		/// </summary>
		protected internal ModelScript(DataCollectionBase Parent,bool ReadOnly) : base(Parent,ReadOnly) 
		{
		}
		#endregion

		#region INTERFACE METHODS

		/// <summary>
		/// @INTERFACE
		/// Returns the unique identification of a ModelScript object.
		/// </summary>
		/// <returns>
		/// Identification of a ModelScript object.
		/// </returns>
		public override Guid Identification() 
		{
			return m_ID; 
		}

		/// <summary>
		/// @DRIVER
		/// Sets the ID of the object.
		/// </summary>
		/// <returns>
		/// Identification of a ModelScript object.
		/// </returns>
		internal override void Identification(Guid ID) 
		{
			m_ID = ID; 
		}

		/// <summary>
		/// @INTERFACE
		/// Returns the unique identification property name of a 
		/// ModelScript object. Is used for filter statements.
		/// <pre>
		/// WhereClause of a ModelScripts collection object:
		/// ID = 'b08971ae-cbdc-4df2-b79d-9e033491a0ac'
		/// </pre>
		/// <c>IdentificationColumn</c> returns:
		/// ID
		/// </summary>
		/// <returns>
		/// Identification of a ModelScript object.
		/// </returns>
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

		/// <summary>
		/// @INTERFACE
		/// Returns a string that represents the internal name of the object.
		/// In this case the value of the property Name.
		/// </summary>
		/// <returns>
		/// Name property value.
		/// </returns>
		public override string  IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		/// <summary>
		/// @INTERFACE
		/// Returns the type of of a ModelScript object.
		/// </summary>
		/// <returns>
		/// String with object type identifier.
		/// </returns>
		public override string ObjectType() 
		{
			return OBJECT_TYPE; 
		}

		/// <summary>
		/// @INTERFACE
		/// Returns the (SSO-) name, required for SSO access, not for this object.
		/// </summary>
		/// <returns>
		/// String with object type identifier.
		/// </returns>
		public static string ObjectName() 
		{
			return OBJECT_TYPE; 
		}
 
		/// <summary>
		/// @INTERFACE
		/// Method to force the collections to refresh. The collections
		/// will be refreshed from the database when they are accessed next time.
		/// <br></br>
		/// [Note: The object must be in a valid state when calling this method.]
		/// </summary>
		/// <param name="Recursive">
		/// if true child collections will refresh recursively.
		/// </param>
		/// <exception cref="WrongObjectStateException">
		/// Thrown if the object not Valid.
		/// </exception>
		protected override void RefreshCollections()
		{
			// An object with no ID has no child rows to reload, so nothing is marked for refresh.
			if(this.ID == Guid.Empty)
				return; 

			// A parameters collection that was never created is built fresh on next access, so
			// only an existing one needs the refresh flag.
			if(m_ModelScriptParameters != null) {
				m_ModelScriptParameters.ForceRefresh();
			}
		}

		/// <summary>
		/// @INTERFACE 
		/// This object alwaus has a name.
		/// Check in members for additional MAKE_UNIQUE handlings.
		/// </summary>
		/// <returns>
		/// True if the object has a name, false otherwise.
		/// </returns>
		protected override bool MakeNameUnique()
		{
			return false; 
		}

		/// <summary>
		/// @INTERFACE
		/// Clear all member properties. Reset in new state.
		/// </summary>
		protected internal override void Clear() 
		{
			// The base class resets shared state first; m_ID is not cleared here.
			base.Clear();

			//super:

			m_IDModel =	Guid.Empty;
			m_Name =		string.Empty;
			m_Description =	null;
			m_Script =	null;
			m_IsSubMain =			false;

			//sub collections:

			m_ModelScriptParameters =	null;
		}

		/// <summary>
		/// @INTERFACE
		/// Check if this object supports lazy loading. Overwrite in
		/// objects with properties eligible for lazy loading.
		/// </summary>
		/// <returns>Boolean</returns>
		internal override bool SupportLazyLoading()
		{
			return true; 
		}
		#endregion
		
		#region IMPLEMENTATION

		/// <summary>
		/// @DRIVER
		/// Method to refresh the object from a given database row.
		/// </summary>
		/// <exception cref="DBGenericException">
		/// Thrown if an unexpected database error occurs.
		/// </exception>
		internal override void RefreshMember(DataRow dr) 
		{
			//part with guid			
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDModel = DWConvertion.ToGuid(dr[MEMBER_IDMODEL].ToString());
			
			// A direct cast, so a DBNull name throws InvalidCastException, while Description
			// accepts DBNull as null.
			m_Name = (string)dr[MEMBER_NAME];

			if(!(dr[MEMBER_DESCRIPTION] is DBNull)) 
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else 
			{
				m_Description = null;
			}

			m_IsSubMain = DWConvertion.ToBoolean(dr[MEMBER_ISSUBMAIN]);
		}
		/// <summary>
		/// @DRIVER
		/// Method that assigns member properties to the object array.
		/// </summary>
		/// <exception cref="DWCoreEmptyArgumentException">
		/// Thrown if a required property is not set.
		/// </exception>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// force lazy loading to have the element loaded for updates
			//
			if(!m_Lazy_Script && !LazyLoaded())
			{
				// Script must be loaded before the row array is filled, otherwise an unloaded null
				// would be written over the stored text.
				LoadLazyProperties(true);
			}

			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;			
			arr[dt.Columns.IndexOf(MEMBER_SCRIPT)] = m_Script;			
			arr[dt.Columns.IndexOf(MEMBER_ISSUBMAIN)] = m_IsSubMain;
		}
		
		/// <summary>
		/// Once saved, the script counts as unchanged and may be freed again.
		/// </summary>
		protected override void UpdateMemberFinished()
		{
			//lazy and changed-flags will be reset
			m_Changed_Script = false;
		}
		
		/// <summary>
		/// @DRIVER
		/// Implementation of abstract method LazyLoadProperties of 
		/// DataObjectBase. 
		/// <br/>
		/// If refresh is forced the object refreshes data of having 
		/// loaded lazy properties, if false it will not refresh already
		/// lazy loaded properties.
		/// </summary>
		/// <param name="refresh">
		/// True if refresh is forced.
		/// </param>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if(IsValid)
			{
				// Loads when not yet loaded, or reloads when refresh is true; without a refresh a
				// loaded value, even a changed one, is kept.
				if(!m_Lazy_Script 
					|| (m_Lazy_Script && refresh != false))
				{
					if(!(dr[MEMBER_SCRIPT] is DBNull)) 
					{
						m_Script = (string)dr[MEMBER_SCRIPT];
					}
					else 
					{
						m_Script = null;
					}
					m_Lazy_Script =			true;
					m_Changed_Script =		false;
				}
			}
		}

		/// <summary>
		/// @DRIVER
		/// Implementation of abstract method FreeUnchangedLazyProperties.
		/// Sets LazyLoaded properties to not loaded for non-Change'ed
		/// properties.
		/// </summary>
		/// <param name="recursive">
		/// True if method is to be called recursively.
		/// </param>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{

			// Only an unchanged script is dropped, so pending edits survive an unload.
			if(m_Lazy_Script && !m_Changed_Script)
			{
				m_Lazy_Script =	false;
				m_Script =	null;
			}
			
			if(recursive)
			{
				//loop sub collections:
				if(m_ModelScriptParameters != null)
				{
					m_ModelScriptParameters.UnloadLazyProperties(recursive);
				}
			}
		}
		
		/// <summary>
		/// @DRIVER
		/// Updates the object and also saves all child collections.
		/// </summary>
		/// <param name="recursive">
		/// True if recursively saving.
		/// </param>
		/// <param name="throwException">
		/// True if to throw expection on error.
		/// </param>
		/// <exception cref="DBGenericException">
		/// Thrown on database error. Only if throwException==true.
		/// False is returned otherwise
		/// </exception>
		internal override bool UpdateWithChildCollections(bool recursive,bool throwException)
		{
			//do updates of all child collections even if this object
			//is not modified:
		    if(IsValid)
			{
				// The object itself is saved only when checked out or new, but child collections
				// are still saved when it is not.
				if(IsCheckedout 
					|| IsNew)
				{
					if (!this.Update(throwException))
					{
						return false;
					}
				}
			
				//loop sub collections:
				if(recursive
					&& m_ModelScriptParameters != null)
				{
					// The first child failure stops the save and returns false; earlier saves are
					// not rolled back.
					if(!m_ModelScriptParameters.UpdateChilds(recursive,throwException))
					{
						return false;
					}
				}
			}
			return true;
		}
		#endregion
		
		#region PROPERTIES

		/// <summary>
		/// @INTERFACE
		/// Getter accessor for ModelScript Property 'ID'
		/// </summary>
		public Guid ID
		{
			get 
			{
				//propeties don't trigger onAccess
				return m_ID;
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Accessor for reference object parent collection.
		/// </summary>
		public ModelScripts Parent
		{
			get
			{
				OnAccess();
			    return (ModelScripts)m_Parent;
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Accessor for referenced parent object.
		/// </summary>
		public ModelScriptHistories History
		{
			get
			{
			    // A new history collection comes from the factory on each read; none is cached on
			    // this object.
			    return this.Root().Factory.CreateModelScriptHistories(this.Root(), this);
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Getter/Setter for ModelScript Property 'IDModel'.
		/// <br></br>
		/// The setter will throw a <c>PropertyIsNotChangeableException</c>
		/// if the user has no write rights for this property.
		/// </summary>
		/// <exception cref="PropertyIsNotChangeableException">
		/// Thrown if the user has no write access to this property.
		/// </exception>
		public Guid IDModel
		{
			get 
			{
				OnAccess();

			    return m_IDModel;
			}
			set 
			{
					// Setters refresh the object first only when the root allows it; otherwise the
					// new value is written over possibly stale state.
					if (this.Root().AllowSetterToRefreshMember)
					{
						OnAccess();
					}

					// CanChange(true) is expected to throw if the value cannot be changed, so a
					// false result leaves the value untouched.
					if (CanChange(true))
					{
						m_IDModel = value; 
						SetChanged();
					}
			}
		}
		
		/// <sUmmary>
		/// @INTERFACE
		/// Accessor for reference object Model
		/// idRef = IDModel
		/// </sUmmary>
		public Model Model 
		{
			get 
			{
				if(m_IDModel != Guid.Empty)
				{
					// The root cache is tried first; a database query by ID runs only on a cache
					// miss.
					ITreeBase obj = this.Root().Cache.GetObject(m_IDModel);
					if(obj is Model)
						return (Model)obj;

					Models colM = this.Root().Factory.CreateModels(null,IsReadOnly);
					// The ID is upper-cased in the filter, matching the form used in other where
					// clauses here.
					colM.Init(WC_PREFIX + "ID='" + m_IDModel.ToString().ToUpper() + "'");

					return colM[m_IDModel];
				}
				return null;
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Getter/Setter for ModelScript Property 'Name'.
		/// <br></br>
		/// The setter will throw a <c>PropertyIsNotChangeableException</c>
		/// if the user has no write rights for this property.
		/// </summary>
		/// <exception cref="PropertyIsNotChangeableException">
		/// Thrown if the user has no write access to this property.
		/// </exception>
		public string Name
		{
			get 
			{
				OnAccess();

			    return m_Name;
			}
			set 
			{
					if (this.Root().AllowSetterToRefreshMember)
					{
						OnAccess();
					}

					if (CanChange(true))
					{
						m_Name = value; 
						SetChanged(); 
					}
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Getter/Setter for ModelScript Property 'Description'.
		/// <br></br>
		/// The setter will throw a <c>PropertyIsNotChangeableException</c>
		/// if the user has no write rights for this property.
		/// </summary>
		/// <exception cref="PropertyIsNotChangeableException">
		/// Thrown if the user has no write access to this property.
		/// </exception>
		public string Description
		{
			get 
			{
				OnAccess();

			    return m_Description;
			}
			set 
			{
					if (this.Root().AllowSetterToRefreshMember)
					{
						OnAccess();
					}

					if (CanChange(true))
					{
						m_Description = value; 
						SetChanged();
					}
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Getter/Setter for ModelScript Property 'Script'.
		/// <br></br>
		/// The setter will throw a <c>PropertyIsNotChangeableException</c>
		/// if the user has no write rights for this property.
		/// </summary>
		/// <exception cref="PropertyIsNotChangeableException">
		/// Thrown if the user has no write access to this property.
		/// </exception>
		public string Script
		{
			get 
			{
				OnAccess();

				// The database is hit only on the first read; an assigned value sets m_Lazy_Script
				// and so is never overwritten here.
				if (!m_Lazy_Script && !LazyLoaded()) 
				{
					LoadLazyProperties(true);
				}

			    return m_Script;
			}
			set 
			{
					if (this.Root().AllowSetterToRefreshMember)
					{
						OnAccess();
					}

					if (CanChange(true))
					{
						// Marking both loaded and changed keeps the value from being reloaded or
						// freed before it is saved.
						m_Script =			value; 
						m_Lazy_Script =		true; 
						m_Changed_Script =	true;
						SetChanged();
					}
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Getter/Setter for ModelScript Property 'IsSubMain'.
		/// <br></br>
		/// The setter will throw a <c>PropertyIsNotChangeableException</c>
		/// if the user has no write rights for this property.
		/// </summary>
		/// <exception cref="PropertyIsNotChangeableException">
		/// Thrown if the user has no write access to this property.
		/// </exception>
		public bool IsSubMain
		{
			get 
			{
				OnAccess();

			    return m_IsSubMain;
			}
			set 
			{
					if (this.Root().AllowSetterToRefreshMember)
					{
						OnAccess();
					}

					if (CanChange(true))
					{
						m_IsSubMain = value; 
						SetChanged();
					}
			}
		}

		/// <summary>
		/// @INTERFACE
		/// Accessor for sub collection ModelScriptParameters.
		/// </summary>
		public ModelScriptParameters ModelScriptParameters
		{
			get
			{
				//create collection by demand
				if(this.m_ModelScriptParameters == null 
					&& !this.Identification().Equals(Guid.Empty))
				{
					// Created only once the object has an ID, so a script without an ID returns
					// null here.
					m_ModelScriptParameters = this.Root().Factory.CreateModelScriptParameters(this,IsReadOnly);
					// The second argument is true unless the object is new, since a new script has
					// no stored parameters yet.
					m_ModelScriptParameters.Init(WC_PREFIX + "IDModelScript='" 
						+ this.Identification().ToString().ToUpper() + "'",IsNew != true);
				}
				return m_ModelScriptParameters;
			}
		}
		#endregion    
    }
} // namespace
