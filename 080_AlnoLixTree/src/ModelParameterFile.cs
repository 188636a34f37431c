using System;
using System.Collections.Specialized;
using System.Data;
using System.ComponentModel;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Replication;

namespace AlnoLix.Tree
{
	/// <summary>
	/// ORM object for 'ModelParameterFile'
	/// </summary>
	/// <remarks> Read more about the TORVODEX Developer Workbench programming model for generated code in the manual
	/// <para>* Set a member variable value     myObject.Name = "a new name";</para>
	/// <para>* Get a member variable value     string a = myObject.Name;</para>
	/// <para>* Managing new object             Root myRoot = new Root(myPath);</para>
	/// <para>*                                 Project myLOB = myRoot.Factory.CreateProject();</para>
	/// <para>*                                 myLOB.Name = a;  ....  myLOB.Update();</para>
	/// <para>*                                 myLOB.History;   [open history if any]</para>
	/// <para>* Access related collections       myLOB.ModelElements;</para>
	/// <para>* Destroying the object           myLOB.Destroy();</para>
	/// <para>* Undestroying the object         myLOB.UnDestroy();</para>
	/// <para>* Using paging in list            myLOB.ModelElements.Init(0, 100, "ID" );</para>
	/// <para>* Level                            1 - (0-Abstract, 1-General, 2-Direct, 3-Exact)</para>
	/// </remarks>
	public class ModelParameterFile:DataObjectBase
	{
		#region Constants
		/// <summary>
		/// Holds the type and column names shared by the DataRow mapping and the Property_
		/// accessors; renaming a column means changing it here.
		/// </summary>
		internal const string CLASSNAME					= "ModelParameterFile";
		internal const string OBJECT_TYPE				= "ModelParameterFile";
		internal const bool   OBJECTGROUP_SSO			= false;

		internal const string MEMBER_ID					= "ID";
		internal const string MEMBER_IDMODEL			= "IDModel";
		internal const string MEMBER_NAME				= "Name";
		internal const string MEMBER_DESCRIPTION		= "Description";
		internal const string MEMBER_IDPROJECTCOMMAND		= "IDProjectCommand";
		internal const string MEMBER_USEEXTERNALFILE		= "UseExternalFile";
		internal const string MEMBER_EXTERNALFILENAME		= "ExternalFilename";
		#endregion

		#region Internal member variables
		private System.Guid m_ID;

		private System.Guid m_IDModel;

		private string m_Name;

		private string m_Description;

		private System.Guid m_IDProjectCommand;

		private bool m_UseExternalFile;

		private string m_ExternalFilename;

		#endregion

		#region Constant member properties
		public static string Property_ID{ get{ return MEMBER_ID;}}
		public static string Property_IDModel{ get{ return MEMBER_IDMODEL;}}
		public static string Property_Name{ get{ return MEMBER_NAME;}}
		public static string Property_Description{ get{ return MEMBER_DESCRIPTION;}}
		public static string Property_IDProjectCommand{ get{ return MEMBER_IDPROJECTCOMMAND;}}
		public static string Property_UseExternalFile{ get{ return MEMBER_USEEXTERNALFILE;}}
		public static string Property_ExternalFilename{ get{ return MEMBER_EXTERNALFILENAME;}}
		#endregion

		#region Implementation of abstract member methods

		/// <summary>
		/// Lists the persisted columns; it must match the fields handled in RefreshMember and
		/// UpdateMember.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection
			{
				MEMBER_ID,
				MEMBER_IDMODEL,
				MEMBER_NAME,
				MEMBER_DESCRIPTION,
				MEMBER_IDPROJECTCOMMAND,
				MEMBER_USEEXTERNALFILE,
				MEMBER_EXTERNALFILENAME
			};
		}
		#endregion

		#region Constructors
		protected internal ModelParameterFile(AlnoLix.Tree.DataCollectionBase Parent, bool ReadOnly)
			:base(Parent, ReadOnly)
		{
			// Name starts empty rather than null, and Clear restores the same default.
			m_Name = string.Empty;
		}
		#endregion

		#region unique object identification implementation

		public override Guid Identification() { return this.m_ID; }


		internal override void Identification(Guid ID) { m_ID = ID; }


		internal override string IdentificationColumn() { return MEMBER_ID; }


		internal override bool IsSsoMember() { return ModelParameterFile.OBJECTGROUP_SSO; }


		internal override bool MultipleParentType()	{ return true; }
		#endregion

		#region Instance Methods
		/// <summary>
		/// Goes through OnAccess so the name is loaded before it is returned.
		/// </summary>
		public override string IdentificationName() { this.OnAccess(); return m_Name; } 



		/// <summary> Answers the type of this object, same as calling the static call </summary>
		public override string ObjectType() { return AlnoLix.Tree.ModelParameterFile.ObjectName() ; } 


		/// <summary> Answers the name of this object </summary>
		public static string ObjectName() { return "ModelParameterFile"; } 


		/// <summary> This methods is not used </summary>
		protected override void RefreshCollections()
		{
			// Only returns early; this type has no child collections to reload.
			if(this.ID == (System.Guid.Empty)){return;}
		}


		/// <summary> This methods is not used </summary>
		protected override bool MakeNameUnique() { return false; }


		protected internal override void Clear()
		{
				base.Clear();
				this.m_IDModel = (System.Guid.Empty);
				m_Name = string.Empty;
				m_Description = null;
				this.m_IDProjectCommand = (System.Guid.Empty);
				this.m_UseExternalFile = false;
				m_ExternalFilename = null;
		}


		/// <summary>
		/// All columns are loaded at once, which is why LoadLazy and FreeUnchangedLazyProperties do
		/// nothing.
		/// </summary>
		internal override bool SupportLazyLoading() { return false; }

		/// <summary> Updates the internal member with the data from the parameter
		/// DataRow. Handles DBNull columns
		/// </summary>
		/// <param name="dr">Containing the data</param>		
		internal override void RefreshMember( System.Data.DataRow dr)
		{
			// Name has no DBNull check, so a null Name column makes the cast throw.
			this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			this.m_IDModel = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDMODEL].ToString());
			m_Name = (string) dr[MEMBER_NAME];
			if(!(dr[MEMBER_DESCRIPTION] is System.DBNull)) {m_Description = (string) dr[MEMBER_DESCRIPTION];}
			else { m_Description = null;}
			// A DBNull IDProjectCommand becomes Guid.Empty, and UpdateMember writes Guid.Empty
			// back as DBNull, so the two stay symmetric.
			if(!(dr[MEMBER_IDPROJECTCOMMAND] is System.DBNull)) {this.m_IDProjectCommand = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDPROJECTCOMMAND].ToString());}
			else { this.m_IDProjectCommand = (System.Guid.Empty);}
			this.m_UseExternalFile = AlnoLix.Tools.DWConvertion.ToBoolean(dr[MEMBER_USEEXTERNALFILE]);
			if(!(dr[MEMBER_EXTERNALFILENAME] is System.DBNull)) {m_ExternalFilename = (string) dr[MEMBER_EXTERNALFILENAME];}
			else { m_ExternalFilename = null;}
		}


		/// <summary> Updates the DataRow with the internal members values </summary>
		/// <param name="dt">DataTable to search for the correct datarow</param>
		/// <param name="arr">Object array containing the DataRow object values</param>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// Each value goes to the slot found by column name, so the order of columns in the
			// table does not matter.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = this.m_IDModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
			if(this.m_IDProjectCommand == (System.Guid.Empty)){arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = System.DBNull.Value;} else arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = this.m_IDProjectCommand;
			arr[dt.Columns.IndexOf(MEMBER_USEEXTERNALFILE)] = this.m_UseExternalFile;
			arr[dt.Columns.IndexOf(MEMBER_EXTERNALFILENAME)] = this.m_ExternalFilename;
		}


		protected override void UpdateMemberFinished()
		{
		}



		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if(!this.IsValid){return;}
		}


		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}


		/// <summary>
		/// Only saves when the object is valid and either checked out or new; it returns false only
		/// if Update fails.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if(this.IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					if(!this.Update(throwException)) return false;
				}
				
			}
			return true;
		}
		#endregion

		#region Access to parent collection
		/// <summary> Get the unique Identification (ID) for this object </summary>
		public System.Guid ID
		{
			get{ return m_ID; } 
		}


		/// <summary> Get the collection wherein this object belongs</summary>
		public ModelParameterFiles Parent
		{
			get { this.OnAccess(); return (ModelParameterFiles) this.m_Parent;}
		}
		#endregion

		#region Access to history object

		/// <summary>
		/// A new history collection is built from the factory on every read; keep the result
		/// instead of reading this again.
		/// </summary>
		public ModelParameterFileHistories History
		{
			get 
			{
				return Root().Factory.CreateModelParameterFileHistories(Root(), this);
			}
		}

		#endregion


		#region Editable Properties
		/// <summary> Set/Get on value for IDModel as System.Guid</summary>
		/// <exception cref="cMandatoryPropertyHasNoValueException">Is thrown if there is no value before Update() is called</exception>
		/// <exception cref="PropertyHasNoValueException">Is thrown if a value is fetched but there is none</exception>
		public System.Guid IDModel
		{
			get{ this.OnAccess();  return m_IDModel; }

			set
			{
				// The setter loads the object first only when the root allows it; CanChange
				// decides whether the value is stored and marked changed.
				if(this.Root().AllowSetterToRefreshMember) this.OnAccess(); 
				if(this.CanChange(true))
				{
					m_IDModel = value;
					this.SetChanged();
				}
			}
		}


		/// <summary> Get the object Model-Guid points to. Returns Null if no object exists </summary>
		public AlnoLix.Tree.Model Model
		{
			get
			{
				this.OnAccess(); 
				// Tries the root cache first, then queries the Models collection filtered by the
				// upper-case ID; Guid.Empty gives null.
				if(m_IDModel != System.Guid.Empty)
				{
					//Try from cache tree hereafter
					ITreeBase obj = this.Root().Cache.GetObject(this.m_IDModel);
					if(obj is AlnoLix.Tree.Model)
						return (AlnoLix.Tree.Model) obj;

					AlnoLix.Tree.Models col = this.Root().Factory.CreateModels(null, this.IsReadOnly);
					// The GUID is put straight into the filter text in upper case.
					col.Init(WC_PREFIX + "ID='" + this.m_IDModel.ToString().ToUpper() + "'");
					return col[m_IDModel] ;
				}
				return null;
			}

		}

		/// <summary> Set/Get on value for 'Name' as System.String</summary>
		/// <exception cref="cReadOnlyObjectException">Is thrown if property Name is set, but the object itself is read-only in effect</exception>
		/// <exception cref="MemberIsReadOnlyException">Is thrown if property Name is set, but this member is READ-ONLY</exception>
		/// <exception cref="PropertyHasNoValueException">Is thrown if a value is fetched but there is none</exception>
		public string Name
		{
			get
			{
				this.OnAccess(); 
				return m_Name; 
			}

			set
			{
				if(this.Root().AllowSetterToRefreshMember) this.OnAccess();
				if(this.CanChange(true))
				{
					m_Name = value;
					this.SetChanged();
				}
			}
		}

		/// <summary> Set/Get on value for 'Description' as System.String</summary>
		/// <exception cref="cReadOnlyObjectException">Is thrown if property Description is set, but the object itself is read-only in effect</exception>
		/// <exception cref="MemberIsReadOnlyException">Is thrown if property Description is set, but this member is READ-ONLY</exception>
		/// <exception cref="PropertyHasNoValueException">Is thrown if a value is fetched but there is none</exception>
		public string Description
		{
			get
			{
				this.OnAccess(); 
				return m_Description; 
			}

			set
			{
				if(this.Root().AllowSetterToRefreshMember) this.OnAccess();
				if(this.CanChange(true))
				{
					m_Description = value;
					this.SetChanged();
				}
			}
		}

		/// <summary> Get/Set the object Guid</summary>
		public System.Guid ProjectCommandID
		{
			// Reads the raw field without OnAccess, so on an object not yet loaded it can return
			// Guid.Empty.
			get{ return this.m_IDProjectCommand;  }
			internal set
			{
				this.m_IDProjectCommand = value;
			}
		}

		/// <summary> Set/Get on value for IDProjectCommand as System.Guid</summary>
		/// <exception cref="cMandatoryPropertyHasNoValueException">Is thrown if there is no value before Update() is called</exception>
		/// <exception cref="PropertyHasNoValueException">Is thrown if a value is fetched but there is none</exception>
		public AlnoLix.Tree.ProjectCommand ProjectCommand
		{
			get
			{
				this.OnAccess(); 
				if(this.m_IDProjectCommand != System.Guid.Empty)
				{
					//Try from cache tree hereafter
					ITreeBase obj = this.Root().Cache.GetObject(this.m_IDProjectCommand);
					if(obj is AlnoLix.Tree.ProjectCommand)
						return (AlnoLix.Tree.ProjectCommand) obj;

					AlnoLix.Tree.ProjectCommands col = this.Root().Factory.CreateProjectCommands(null, this.IsReadOnly);
					col.Init(WC_PREFIX + "ID='" + this.m_IDProjectCommand.ToString().ToUpper() + "'");
					return col[m_IDProjectCommand] ;
				}
				return null;
			}

			set
			{
				if(this.Root().AllowSetterToRefreshMember) this.OnAccess();
				if(this.CanChange(true))
				{
					if(value != null)
					{
						// An object from another root is not linked; the reference is cleared to
						// Guid.Empty, but the object is still marked changed.
						if(this.Root() == value.Root())
						{
							m_IDProjectCommand = value.Identification();
						}
						else
						{
							this.m_IDProjectCommand = (System.Guid.Empty);
						}				   
					}
					else
					{
						this.m_IDProjectCommand = (System.Guid.Empty);
					}
					this.SetChanged();
				}
			}
		}

		/// <summary> Set/Get on value for 'UseExternalFile' as System.Boolean</summary>
		/// <exception cref="cReadOnlyObjectException">Is thrown if property UseExternalFile is set, but the object itself is read-only in effect</exception>
		/// <exception cref="MemberIsReadOnlyException">Is thrown if property UseExternalFile is set, but this member is READ-ONLY</exception>
		/// <exception cref="PropertyHasNoValueException">Is thrown if a value is fetched but there is none</exception>
		public bool UseExternalFile
		{
			get
			{
				this.OnAccess(); 
				return m_UseExternalFile; 
			}

			set
			{
				if(this.Root().AllowSetterToRefreshMember) this.OnAccess();
				if(this.CanChange(true))
					{
					m_UseExternalFile = value;
					this.SetChanged();
				}
			}
		}

		/// <summary> Set/Get on value for 'ExternalFilename' as System.String</summary>
		/// <exception cref="cReadOnlyObjectException">Is thrown if property ExternalFilename is set, but the object itself is read-only in effect</exception>
		/// <exception cref="MemberIsReadOnlyException">Is thrown if property ExternalFilename is set, but this member is READ-ONLY</exception>
		/// <exception cref="PropertyHasNoValueException">Is thrown if a value is fetched but there is none</exception>
		public string ExternalFilename
		{
			get
			{
				this.OnAccess(); 
				return m_ExternalFilename; 
			}

			set
			{
				if(this.Root().AllowSetterToRefreshMember) this.OnAccess();
				if(this.CanChange(true))
				{
					m_ExternalFilename = value;
					this.SetChanged();
				}
			}
		}

		#endregion
	}
}	// AlnoLix.Tree
