using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
namespace AlnoLix.Tree
{
	/// <summary>
	/// ModelView class.<br />
	/// Table name: STR_ModelView
	/// </summary>
	[Serializable]
    public class ModelView : DataObjectBase
    {
		/// <summary>Name of the class</summary>
		internal const string CLASSNAME = "ModelView";

		/// <summary>Type of the object in the DB2 table</summary>
		internal const string OBJECT_TYPE = "ModelView";

		/// <summary>Determines whether if the class is a member of the SingleSignOn class group of not.
		/// If not then the business layer of this object will manage the identifications of the object.</summary>
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>Name of ID member</summary>
		internal const string MEMBER_ID = "ID";

		/// <summary>Name of IDModel member</summary>
		internal const string MEMBER_IDMODEL = "IDModel";

		/// <summary>Name of Name member</summary>
		internal const string MEMBER_NAME = "Name";

		/// <summary>Name of Description member</summary>
		internal const string MEMBER_DESCRIPTION = "Description";

		/// <summary>Name of IDProjectCommand member</summary>
		internal const string MEMBER_IDPROJECTCOMMAND = "IDProjectCommand";

		/// <summary>ID member</summary>
		private Guid m_ID;

		/// <summary>IDModel member</summary>
		private Guid m_IDModel;

		/// <summary>Name member</summary>
		private string m_Name = string.Empty;

		/// <summary>Description member</summary>
		private string m_Description;

		/// <summary>IDProjectCommand member</summary>
		private Guid m_IDProjectCommand;


		// - Property Name Methods

		/// <summary>
		///<P>Returns the name of ID member.</P>
		/// </summary>
		public static string Property_ID 
		{
			get 
			{
				return ModelView.MEMBER_ID;
			}
         
		}
  
		/// <summary>
		///<P>Returns the name of IDModel member.</P>
		/// </summary>
		public static string Property_IDModel 
		{
			get 
			{
				return ModelView.MEMBER_IDMODEL;
			}
         
		}
  
		/// <summary>
		///<P>Returns the name of Name member.</P>
		/// </summary>
		public static string Property_Name 
		{
			get 
			{
				return ModelView.MEMBER_NAME;
			}
         
		}
  
		/// <summary>
		///<P>Returns the name of Description member.</P>
		/// </summary>
		public static string Property_Description 
		{
			get 
			{
				return ModelView.MEMBER_DESCRIPTION;
			}
         
		}
  
		/// <summary>
		///<P>Returns the name of IDProjectCommand member.</P>
		/// </summary>
		public static string Property_IDProjectCommand 
		{
			get 
			{
				return ModelView.MEMBER_IDPROJECTCOMMAND;
			}
         
		}


		/// <summary>Returns the list of memeber names in the current object.</summary>
		/// <returns>List of member names as a StringCollection.</returns>
		internal override StringCollection DataMembers()
		{
			return new StringCollection { MEMBER_ID, MEMBER_IDMODEL, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_IDPROJECTCOMMAND };
		}

		#region Initialization

		protected internal ModelView(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}

		#endregion

		#region Identification

        public override Guid Identification() 
        {
			return this.m_ID; 
		}

		internal override void Identification(Guid ID) 
		{ 
			m_ID = ID; 
		}

		internal override string IdentificationColumn() 
		{ 
			return "ID"; 
		}

		internal override bool IsSsoMember()
		{
			return false;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		public override string IdentificationName()
		{
			OnAccess();
			return m_Name; 
		}

		public override string ObjectType()
		{
			return "ModelView";
		}

		public static string ObjectName()
		{
			return "ModelView";
		}



		/// <summary>
		/// Has no child collections to reload. The empty body keeps the base override satisfied.
		/// </summary>
		protected override void RefreshCollections()
		{
			if (ID != Guid.Empty)
			{

			}
		}

		protected override bool MakeNameUnique() { return false; }

		protected internal override void Clear()
		{
			base.Clear();
			this.m_IDModel = Guid.Empty;
			this.m_Name = string.Empty;
			this.m_Description = null;
			this.m_IDProjectCommand = Guid.Empty;
		}

		#endregion
		#region Initializing from DB

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Name is cast directly, so a DBNull Name throws an InvalidCastException. Description and
		/// IDProjectCommand accept DBNull and map to null and Guid.Empty.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDModel = DWConvertion.ToGuid(dr[MEMBER_IDMODEL].ToString());
			this.m_Name = (string) dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				this.m_Description = null;
			}
			if (!(dr[MEMBER_IDPROJECTCOMMAND] is DBNull))
			{
                m_IDProjectCommand = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTCOMMAND].ToString());
			}
			else
			{
				this.m_IDProjectCommand = Guid.Empty;
			}

		}
		#endregion
		#region Update to DB

		/// <summary>
		/// Guid.Empty in IDProjectCommand is written as DBNull, mirroring RefreshMember, so "no
		/// command" round-trips as NULL.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = this.m_IDModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
			if (this.m_IDProjectCommand == Guid.Empty)
			{
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = this.m_IDProjectCommand;
			}

		}

		protected override void UpdateMemberFinished()
		{
		}

		#endregion

		#region Lazy Loading

		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (this.IsValid) {}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive) {}

		
		/// <summary>
		/// Has no child collections. Only this object is written, and only when it is checked out
		/// or new.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{

			if (IsValid)
			{
				if(IsCheckedout || IsNew) if(!Update(throwException)) return false;
				
			}
			return true;
		}

		#endregion

		public Guid ID
		{
			get
			{
				return this.m_ID;
			}
		}

		/// <summary>
		/// <P><span>
		///Returns an instance of the collection in which this object is a member</span>
		/// </P>
		/// </summary>
		public ModelViews Parent 
		{
			get 
			{
				OnAccess();
				return (ModelViews)this.m_Parent; 
			}
		}

		/// <summary>
		/// <b>History</b> collection of the current object.
		/// </summary>
		public ModelViewHistories History
		{
			// Each read builds a new history collection through the factory, so cache the result
			// if you read it repeatedly.
			get
			{
				return this.Root().Factory.CreateModelViewHistories(this.Root(), this);
			}
		}
  
  
		/// <summary>
		/// <P>PropertyType : GUID</P>
		/// <P>Default Value : "00000000-0000-0000-0000-000000000000"</P>
		/// </summary>
		public System.Guid IDModel 
		{
			get 
			{
				this.OnAccess();
				return this.m_IDModel;
			}
			set 
			{
				if (Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				}
               
				if (this.CanChange(true))
				{
					m_IDModel = value;
					this.SetChanged();
				}
			}
		}

		/// <summary>
		/// <P><span>
		///Parent Model in which this ModelView is a member</span>
		/// </P>
		/// </summary>
		public Model Model
		{
			// Resolves the Model from the root cache first. On a cache miss it loads it with a
			// where clause on the upper-case ID. Returns null when IDModel is empty. Unlike the
			// other getters, it does not call OnAccess.
			get
			{
				if (this.m_IDModel != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(this.m_IDModel);
					if (obj is Model) 
					{
						return (Model) obj;
					}
					else 
					{
						Models objs = this.Root().Factory.CreateModels(null, this.IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + this.m_IDModel.ToString().ToUpper() + "'");
						return objs[this.m_IDModel];
					}
				}
				else {return null;}
			}
		}
  
		/// <summary>
		/// <P>PropertyType : String</P>
		/// <P>Default Value : ""</P>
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
					m_Name = value;
					this.SetChanged();
				}
			}
		}
  
		/// <summary>
		/// <P>PropertyType : String</P>
		/// <P>Default Value : </P>
		/// </summary>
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
					m_Description = value;
					this.SetChanged();
				}
			}
		}
  
		/// <summary>
		/// <P>PropertyType : GUID</P>
		/// <P>Default Value : </P>
		/// </summary>
		public System.Guid ProjectCommandID
		{
			// Raw foreign key with no OnAccess, CanChange or SetChanged. The internal setter
			// changes the value without marking the object changed.
			get 
			{
				return this.m_IDProjectCommand;
			}
			internal set
			{
				this.m_IDProjectCommand = value;
			}
		}
		/// <summary>
		/// <P>PropertyType : GUID</P>
		/// <P>Default Value : </P>
		/// </summary>
		public ProjectCommand ProjectCommand 
		{
			get 
			{
				this.OnAccess();
				if (this.m_IDProjectCommand != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(this.m_IDProjectCommand);
					if (obj is ProjectCommand) 
					{
						return (ProjectCommand) obj;
					}
					else 
					{
						ProjectCommands objs = this.Root().Factory.CreateProjectCommands(null, this.IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + this.m_IDProjectCommand.ToString().ToUpper() + "'");
						return objs[this.m_IDProjectCommand];
					}
				}
				else
				{
					return null;
				}
			}
			// A command from a different root cannot be linked and clears the reference instead.
			// Null also clears it. Either way the object is marked changed.
			set 
			{
				if (Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				}
               
				if (this.CanChange(true))
				{
					if (value != null)
					{
						if(this.Root() == value.Root()) m_IDProjectCommand = value.Identification();
						else m_IDProjectCommand = Guid.Empty;
					}
					else
					{
						m_IDProjectCommand = Guid.Empty;
					}
					this.SetChanged();
				}
			}
		}
    }
}
