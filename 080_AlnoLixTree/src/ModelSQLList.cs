using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools.Log ;
using AlnoLix.ServerAPI.Database ;
using AlnoLix.Tools;
using AlnoLix.Tools.Aliases ;

namespace AlnoLix.Tree
{
	/// <summary>
	///
	/// This is the generated code based class representing instances of the ModelSQLList
	/// business object. This code is based upon the code generation framework provided
	/// with the NObjects .NET Object/Relational mapping framework available at 
	/// http://www.nobjects.com/ 
	/// 
	/// The code generated is customized to all the container and ownership 
	/// rules you defined in the DataWiz schema and it is highly strongly typed.
	///
	/// You cannot (and should not) directly create instances of this class. You 
	/// can only get instances of this class by accessing the appropriate grouping 
	/// properties of the business objects.
	/// 
	/// This class/object handles creation of, retrieval of and (persistent) storage
	/// of ModelSQLList data.
	/// 
	/// 
	/// You have to enable 'Lazy Loading' for this property to get exported. Click 'Help' for 
	/// more detailed information 
	/// (<see href="ms-help://DataWiz.NET/BaseClasses/ModelSQLList.htm#Lazy_Loading_link">Help</see>). 
	/// 
	/// Documentation for this business object:
	/// 
	/// SQL Calculaion list referent to a model
	/// </summary>
	/// <seealso cref="ModelSQLLists"/>
	public class ModelSQLList : DataObjectBase
	{
		// constants
		// internal constants for class and tablename, SSO and member names
		internal const string CLASSNAME = "ModelSQLList" ;
		internal const string OBJECT_TYPE = "ModelSQLList" ;
		internal const bool OBJECTGROUP_SSO = false ;
		//property names for navigation and sort columns.
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODEL = "IDModel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDPROJECTCOMMAND = "IDProjectCommand";

		// private class member variables
		private Guid m_ID;
		private Guid m_IDModel;
		private string m_Description;
		private Guid m_IDProjectCommand;

		//Property name for Constraint

		public static string Property_ID
		{
			get { return MEMBER_ID; }	
		}
		public static string Property_IDModel
		{
			get { return MEMBER_IDMODEL; }	
		}			
		public static string Property_Name
		{
			get { return MEMBER_NAME; }	
		}			
		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }	
		}			
		public static string Property_IDProjectCommand
		{
			get { return MEMBER_IDPROJECTCOMMAND; }	
		}		
		
		/// <summary>
		/// Lists the persisted column names; it must stay in step with RefreshMember and
		/// UpdateMember.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			return new StringCollection() {
				MEMBER_ID,
				MEMBER_IDMODEL,
				MEMBER_NAME,
				MEMBER_DESCRIPTION,
				MEMBER_IDPROJECTCOMMAND
			};
		}		
		/// <summary>
		/// Starts as an empty string rather than null; Clear sets it back to the same value.
		/// </summary>
		private string m_Name = String.Empty ;
		/// <summary>
		/// This constructor is used by the DataWiz framework internals to create new instances of this
		/// class and is called from within the appropriate ModelSQLLists object. 
		/// </summary>
		/// <param name="Parent"></param>
		/// <param name="ReadOnly"></param>
		protected internal ModelSQLList(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) 
		{
		}			
		/// <summary>
		/// This public method is used to get the identification (the object identifier part) of 
		/// this object. For internal use only.
		/// </summary>	
		/// <returns> The identification of this object 
		/// </returns>
		public override Guid Identification() 
		{
			return m_ID;			
		}
		
		/// <summary>
		/// This internal method is used internally to set the identification (the object identifier part) of 
		/// this object. For internal use only.
		/// </summary>	
		/// <param name="ID">The new identification for this object.</param>
		internal override void Identification(Guid ID)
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

		/// <summary>
		/// Use this method to get the display name of this object instance.
		/// 
		///</summary>
		/// <returns>The object instance name</returns>
		public override string IdentificationName() 
		{
			// Unlike the ID property, the name goes through the access check, which throws for an
			// invalid object.
			OnAccess(); // throws exception if object is invalid
			return m_Name;
		}
		
		/// <summary>
		/// This method is a short version of ObjectType call 
		/// <see cref="ObjectName"/>
		/// </summary>
		/// <returns>name of the class</returns>
		public override string ObjectType() 
		{
			return CLASSNAME ;
		}

		/// <summary>
		/// Call this static method to get the class name as a string.
		///  
		/// This method can be used 'anonymously' e.g without a current instance.
		/// </summary>
		/// <returns>Class name as a string</returns>
		public static string ObjectName() 
		{
			return 	CLASSNAME ;			
		}

		protected override void RefreshCollections() 
		{
		}

		/// <summary>
		/// Returning false means names are never made unique automatically, so duplicates inside a
		/// model are possible and lookup by name returns the first match.
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}

		protected internal override void Clear()
		{			
			// Clears the base state first, then the fields; the ID is kept so the object stays
			// keyed in its collection.
			base.Clear();  
			m_IDModel = System.Guid.Empty ;		
			m_Name = String.Empty ;		
			m_Description = null ;		
			m_IDProjectCommand = System.Guid.Empty ;		
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Do NOT call refresh from the outside. Also DO NOT override, please! Or at least
		/// make sure you know what you do if you really have to.
		/// </summary>
		/// <param name="dr">The datarow which where filled in by calling a retrieve method of the business object data layer for this business object</param>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// Required columns are read without a DBNull check; a null Name makes the cast throw.
			m_ID =  DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDModel =  DWConvertion.ToGuid(dr[MEMBER_IDMODEL].ToString());
			m_Name =  (string)(dr[MEMBER_NAME]);
			if (dr[MEMBER_DESCRIPTION] is System.DBNull)
			{
				m_Description = null ;
			}
			else
			{
				m_Description =  (string)(dr[MEMBER_DESCRIPTION]);
			}
			if (dr[MEMBER_IDPROJECTCOMMAND] is System.DBNull)
			{
				// A null column becomes Guid.Empty; UpdateMember writes Guid.Empty back as DBNull,
				// so the two directions round-trip.
				m_IDProjectCommand = System.Guid.Empty ;
			}
			else
			{
				m_IDProjectCommand =  DWConvertion.ToGuid(dr[MEMBER_IDPROJECTCOMMAND].ToString());
			}
		}
		
		///Never call this method by yourself. Unless you want to save your businnes object persistent.
		/// This method is used by saveobject; to save the state of your business object
		/// in the underlaying database system.
		/// The builtin security does not allow to write to tables of objects that are SSO
		/// (because SSO objects are persistent in the database security tables)
		protected override void UpdateMember(DataTable dt, ref object[] arr) 
		{
                        arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;                        
                        arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;                        
                        arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;                        
                        // A null Description is written as null, not DBNull.Value, unlike
                        // IDProjectCommand below.
                        arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;                        
			if (m_IDProjectCommand == System.Guid.Empty)
			{			
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = System.DBNull.Value;
			}
			else
			{		
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = m_IDProjectCommand;
			}
		}	
		
		protected override void UpdateMemberFinished()
		{
		}

		/// <summary>
		/// Do NOT call LoadLazy functions from the outside. Also DO NOT override, please! Or at least
		/// make sure you know what you do if you really have to.
		/// </summary>
		/// <param name="dr"> dr specifies the properties of the ModelSQLList object to load if null the properties specified by the <see>DBDefaults.select</see>  
		/// are loaded from the dbTable of the ModelSQLList object
		/// dr and refresh are used to reload object again, a normal refertrieve will fill lazy load properties but won't reload already filled lazy load properties 
		/// </param>
		/// <param name="refresh"> refresh specifies if the ModelSQLList object has to be reloaded new from the database (refresh = true )
		/// or only the properties that aren't already loaded (refresh = false)
		/// <br> set to true causes refresh in case of reload a collection or referenced object where the member is already loaded</br>
		/// </param>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			// There are no lazy properties, so this returns whether or not the object is valid.
			if (!IsValid) return ;			
		}

		protected override void FreeUnchangedLazyProperties( bool recursive )
		{
		}		

		internal override bool UpdateWithChildCollections( bool recursive, bool throwException )
		{			
			bool success = true;
			if (IsValid)
			{				
				// Only checked-out or new members are written; the rest count as a success with no
				// database call.
				if (IsCheckedout || IsNew)
				{
					success = Update(throwException);
					if (!success) 
					return false;
				}
			}
			return true;
		}				
		/// <summary>
		/// Object identifier, a GUID
		/// Constraints: Primary Key	/// 
		/// </summary>
		public Guid ID
		{
			get
			{				
				// Reads the field with no access check, so it works on an invalid object too.
				return m_ID;				
			}			
		}
		/// <summary>
		/// The property Parent (Interface ITreeBase) provides access to the 
		/// instance of the parent object of this ModelSQLList. If you have made sure that the 
		/// parent type of the instance is of type ModelSQLLists you may also choose 
		/// the model accessor methods property to get access to the instance. The Parent
		/// property may return an invalid object if this object has not been 
		/// initialized properly.
		/// </summary>
		public ModelSQLLists Parent
		{
			get
			{
				OnAccess();
				return (ModelSQLLists)m_Parent;				
			}			
		}
		/// <summary>
		/// Returns a collection of non-deleted past versions (History of changes) for this object from
		/// the history container.
		/// 
		/// You may call the Refresh() method of the returned history object collection
		/// to fill it with members.
		/// </summary>
		/// <returns>A collection of past versions from current history container for this object</returns>
		public ModelSQLListHistories History
		{
			get
			{
				// Builds a new history collection on each read; cache the result if it is used
				// more than once.
				return Root().Factory.CreateModelSQLListHistories(Root(), this);	
			}
		}		
		/// <summary>
		/// Logical Object Reference to Model
		/// 
		/// Constraints: Required	/// 
		/// </summary>
		public Guid IDModel 
		{
			get
			{				
				OnAccess();
				return m_IDModel;								
			}
			set
			{				
				// The access check runs before the change only when the root allows setters to
				// refresh the member.
				if ( Root().AllowSetterToRefreshMember )
				{
					OnAccess();						
				}
				if (CanChange( true ))
				{
					m_IDModel = value;
					SetChanged();
				}				
			}			
		}
		/// <summary>
		/// Object Reference to Model
		/// 
		/// You may also use the direct accessor method IDModel to get the value 
		/// </summary>	
		public Model Model 
		{
			get
			{				
				// Looks in the object cache first and queries the database only when that id is
				// not a cached Model.
				if (m_IDModel!=Guid.Empty)
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDModel);
					if (obj is Model) 
					{
						return (Model)obj;
					} 
					Models objects = Root().Factory.CreateModels(null, IsReadOnly);
					// The where clause embeds the upper-cased Guid text, which holds only hex
					// digits and dashes.
					objects.Init( WC_PREFIX + "ID='" + m_IDModel.ToString().ToUpper() + "'" );
					return objects[m_IDModel];
				}
				return null ;
			}			
		}		
		/// <summary>
		/// Nomi sakhtari
		/// 
		/// Constraints: Required	/// 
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
				if ( Root().AllowSetterToRefreshMember )
				{
					OnAccess();						
				}
				if (CanChange( true ))
				{
					m_Name = value;
					SetChanged();
				}				
			}			
		}
		/// <summary>
		/// Description
		/// 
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
				if ( Root().AllowSetterToRefreshMember )
				{
					OnAccess();						
				}
				if (CanChange( true ))
				{
					m_Description = value;
					SetChanged();
				}				
			}			
		}
		/// <summary>
		/// Logical Object Reference to ProjectCommand
		/// 
		/// You may also use the direct accessor method ProjectCommand to get the value 
		/// </summary>
		public Guid ProjectCommandID
		{
			get
			{				
				// Reads the field with no access check, and the setter skips CanChange and
				// SetChanged, so changes made through it are not marked for saving.
				return m_IDProjectCommand;								
			}
			internal set
			{				
				m_IDProjectCommand = value;
				
			}			
		}
		/// <summary>
		/// A method that provides access to the referenced instance of ProjectCommand.
		/// 
		/// You may also use the direct accessor method ProjectCommandID to get the value. 
		/// The property provides access to a full featured instance
		/// of ProjectCommand that is resolved through the object cache. That 
		/// means that you always only have at maximum one instance of 
		/// ProjectCommand for every ProjectCommand object. This ensures data
		/// accuracy and improves performance because a data refresh at one of 
		/// the instances is always reflected at the other location where this
		/// instance is being referenced.
		/// Note that you may return an invalid object if this reference cannot 
		/// be resolved because it does not refer to an existing instance.
		/// </summary>
		public ProjectCommand ProjectCommand
		{
			get
			{
				OnAccess();
				if (m_IDProjectCommand!=Guid.Empty)
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDProjectCommand);
					if (obj is ProjectCommand) 
					{
						return (ProjectCommand)obj;
					} 
					ProjectCommands objects = Root().Factory.CreateProjectCommands(null, IsReadOnly);
					objects.Init( WC_PREFIX + "ID='" + m_IDProjectCommand.ToString().ToUpper() + "'" );
					return objects[m_IDProjectCommand];
				}
				return null ;
			}
			set
			{				
				if ( Root().AllowSetterToRefreshMember )
				{
					OnAccess();						
				}
				if (CanChange( true ))
				{
					if ( value != null ) 
					{
						// A command from another root cannot be referenced, so the link is cleared
						// instead; this still marks the object as changed.
						if ( Root() == value.Root() ) 
						{
							m_IDProjectCommand = value.Identification();
						}
						else
						{
							m_IDProjectCommand = System.Guid.Empty ;
						}
					}
					else
					{
						m_IDProjectCommand = System.Guid.Empty ;
					}
					SetChanged();					
				}				
			}			
		}
	}
}
