using System;
using AlnoLix.Tools;
using AlnoLix.Tools.XmlNodes;
using AlnoLix.ServerAPI.MD;
using System.Data;
using AlnoLix.ServerAPI.Database;
using System.Collections.Specialized;
namespace AlnoLix.Tree{ 
	/// <summary>
	/// ModelDimensionAttributeTableStep class.
	/// </summary>
	public class ModelDimensionAttributeTableStep : DataObjectBase
	{
		#region Constants
		internal const string CLASSNAME="ModelDimensionAttributeTableStep";
		internal const string OBJECT_TYPE="ModelDimensionAttributeTableStep";
		internal const bool OBJECTGROUP_SSO = false;
		
		internal const string MEMBER_ID="ID";
		internal const string MEMBER_ORDINAL="Ordinal";
		internal const string MEMBER_IDMODELDIMENSIONATTRIBUTTABLE="IDModelDimensionAttributTable";
		internal const string MEMBER_IDPROJECTCOMMAND="IDProjectCommand";
		internal const string MEMBER_MDXCUBE="MDXCube";
		internal const string MEMBER_MDXDIMENSION="MDXDimension";
		internal const string MEMBER_MDXHIERARCHY="MDXHierarchy";
		internal const string MEMBER_MDXPROPERTY="MDXProperty";
		internal const string MEMBER_MDXATTRIBUTEMAP="MDXAttributeMap";
		internal const string MEMBER_MDXELEMENTSOURCE="MDXElementSource";
		#endregion
		#region Private member variables
		/// <summary>
		/// Field values mirror the columns listed in DataMembers one for one.
		/// </summary>
		private System.Guid m_ID;
		private int m_Ordinal;
		private System.Guid m_IDModelDimensionAttributTable;
		private System.Guid m_IDProjectCommand;
		private string m_MDXCube;
		private string m_MDXDimension;
		private string m_MDXHierarchy;
		private string m_MDXProperty;
		private string m_MDXAttributeMap;
		/// <summary>
		/// Nullable integer wrapper; SetNull maps to DBNull on save.
		/// </summary>
		private IntValue m_MDXElementSource=new AlnoLix.Tree.IntValue(AlnoLix.Tree.IntValue.DefaultValue,false);

		#endregion
		/// <summary> Property <c>Property_ID</c> represents the underlaying column "ID" in the table ModelDimensionAttributeTableStep</summary>
		public static string Property_ID{get{return MEMBER_ID;}}
		/// <summary> Property <c>Property_Ordinal</c> represents the underlaying column "Ordinal" in the table ModelDimensionAttributeTableStep</summary>
		public static string Property_Ordinal{get{return MEMBER_ORDINAL;}}
		/// <summary> Property <c>Property_IDModelDimensionAttributTable</c> represents the underlaying column "IDModelDimensionAttributTable" in the table ModelDimensionAttributeTableStep</summary>
		public static string Property_IDModelDimensionAttributTable{get{return MEMBER_IDMODELDIMENSIONATTRIBUTTABLE;}}
		/// <summary> Property <c>Property_IDProjectCommand</c> represents the underlaying column "IDProjectCommand" in the table ModelDimensionAttributeTableStep</summary>
		public static string Property_IDProjectCommand{get{return MEMBER_IDPROJECTCOMMAND;}}
		/// <summary> Property <c>Property_MDXCube</c> represents the underlaying column "MDXCube" in the table ModelDimensionAttributeTableStep</summary>
		public static string Property_MDXCube{get{return MEMBER_MDXCUBE;}}
		/// <summary> Property <c>Property_MDXDimension</c> represents the underlaying column "MDXDimension" in the table ModelDimensionAttributeTableStep</summary>
		public static string Property_MDXDimension{get{return MEMBER_MDXDIMENSION;}}
		/// <summary> Property <c>Property_MDXHierarchy</c> represents the underlaying column "MDXHierarchy" in the table ModelDimensionAttributeTableStep</summary>
		public static string Property_MDXHierarchy{get{return MEMBER_MDXHIERARCHY;}}
		/// <summary> Property <c>Property_MDXProperty</c> represents the underlaying column "MDXProperty" in the table ModelDimensionAttributeTableStep</summary>
		public static string Property_MDXProperty{get{return MEMBER_MDXPROPERTY;}}
		/// <summary> Property <c>Property_MDXAttributeMap</c> represents the underlaying column "MDXAttributeMap" in the table ModelDimensionAttributeTableStep</summary>
		public static string Property_MDXAttributeMap{get{return MEMBER_MDXATTRIBUTEMAP;}}
		/// <summary> Property <c>Property_MDXElementSource</c> represents the underlaying column "MDXElementSource" in the table ModelDimensionAttributeTableStep</summary>
		public static string Property_MDXElementSource{get{return MEMBER_MDXELEMENTSOURCE;}}
		#region DataObjectBase basemembers
		/// <summary>
		/// Column list for this object; UpdateMember and RefreshMember must address the same names.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			StringCollection retval=new StringCollection();
			retval.Add(MEMBER_ID);
			retval.Add(MEMBER_ORDINAL);
			retval.Add(MEMBER_IDMODELDIMENSIONATTRIBUTTABLE);
			retval.Add(MEMBER_IDPROJECTCOMMAND);
			retval.Add(MEMBER_MDXCUBE);
			retval.Add(MEMBER_MDXDIMENSION);
			retval.Add(MEMBER_MDXHIERARCHY);
			retval.Add(MEMBER_MDXPROPERTY);
			retval.Add(MEMBER_MDXATTRIBUTEMAP);
			retval.Add(MEMBER_MDXELEMENTSOURCE);
			return retval;
		}
		#endregion
		#region Constructors
		/// <summary>ModelDimensionAttributeTableStep constructor </summary>
		protected internal ModelDimensionAttributeTableStep(DataCollectionBase Parent,bool ReadOnly) : base(Parent,ReadOnly){}
		#endregion
		#region Abstract members

		/// <summary>
		///  Returns the ModelDimensionAttributeTableStep id. 
		/// </summary>
		public override System.Guid Identification()
		{
			// Set only from the ID column or through the internal setter; there is no public
			// setter.
			return m_ID;
		}

		//Used by top of tree funcs
		internal override void Identification(System.Guid ID){m_ID=ID;}
		//-----------------
		internal override string IdentificationColumn(){return ModelDimensionAttributeTableStep.MEMBER_ID;}
		internal override bool IsSsoMember(){return ModelDimensionAttributeTableStep.OBJECTGROUP_SSO;}
		/// <summary>
		/// Returning true lets this type hang under more than one kind of parent collection.
		/// </summary>
		internal override bool MultipleParentType(){return true;}
		/// <summary>
		/// ModelDimensionAttributeTableStep has no <c>Name</c> property. Will return String.Empty.
		/// </summary>
		public override string IdentificationName(){return String.Empty;}

		//---------------------------------------
		 /// <summary>
		 ///  Returns ModelDimensionAttributeTableStep class name
		 /// </summary>
		 public override string ObjectType()
		 {
			 return ModelDimensionAttributeTableStep.OBJECT_TYPE;
		 }
		 /// <summary>
		 ///  Returns ModelDimensionAttributeTableStep class name
		 /// </summary>
		 public static string ObjectName()
		 {
			 return ModelDimensionAttributeTableStep.OBJECT_TYPE;
		 }

		/// <summary>
		/// Refreshes all the children <see cref="ITreeBase"/> collections. 
		/// </summary>
		protected override void RefreshCollections(){
		}
		/// <summary>
		/// This Object have no <c>Name</c> property so it is not supported
		/// </summary>
		protected override bool MakeNameUnique(){
			// With no name there is nothing to make unique.
			return false;
		}

		//----------------------------------

		/// <summary>
		/// Clears all properties and children.
		/// </summary>
		protected internal override void Clear()
		{	
			// Base state is cleared before the fields; m_ID is kept, so the object stays
			// addressable.
			base.Clear();
			m_Ordinal=0;
			m_IDModelDimensionAttributTable=System.Guid.Empty;
			m_IDProjectCommand=System.Guid.Empty;
			m_MDXCube=null;
			m_MDXDimension=null;
			m_MDXHierarchy=null;
			m_MDXProperty=null;
			m_MDXAttributeMap=null;
			m_MDXElementSource.SetNull();
		}
		/// <summary>
		/// Overrided by children supporting LazyLoading
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// Refreshes all properties.
		/// </summary>
		/// <param name="dr"><see cref="DataRow"/></param>
		internal override void RefreshMember(DataRow dr)
		{
			// ID, Ordinal and the table link are read without DBNull checks, so those columns are
			// expected to be non-null.
			m_ID=DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_Ordinal=Convert.ToInt32(dr[MEMBER_ORDINAL]);
			m_IDModelDimensionAttributTable=DWConvertion.ToGuid(dr[MEMBER_IDMODELDIMENSIONATTRIBUTTABLE].ToString());
			// A DBNull project command becomes Guid.Empty, the in-memory marker for no link.
			if(!(dr[MEMBER_IDPROJECTCOMMAND] is System.DBNull)){
				m_IDProjectCommand=DWConvertion.ToGuid(dr[MEMBER_IDPROJECTCOMMAND].ToString());
			}else{
				m_IDProjectCommand=System.Guid.Empty;
			}
			// Text columns keep DBNull as a C# null.
			if(!(dr[MEMBER_MDXCUBE] is System.DBNull))
				m_MDXCube=(string)dr[MEMBER_MDXCUBE];
			else
				m_MDXCube=null;
			if(!(dr[MEMBER_MDXDIMENSION] is System.DBNull))
				m_MDXDimension=(string)dr[MEMBER_MDXDIMENSION];
			else
				m_MDXDimension=null;
			if(!(dr[MEMBER_MDXHIERARCHY] is System.DBNull))
				m_MDXHierarchy=(string)dr[MEMBER_MDXHIERARCHY];
			else
				m_MDXHierarchy=null;
			if(!(dr[MEMBER_MDXPROPERTY] is System.DBNull))
				m_MDXProperty=(string)dr[MEMBER_MDXPROPERTY];
			else
				m_MDXProperty=null;
			if(!(dr[MEMBER_MDXATTRIBUTEMAP] is System.DBNull))
				m_MDXAttributeMap=(string)dr[MEMBER_MDXATTRIBUTEMAP];
			else
				m_MDXAttributeMap=null;
			// A DBNull element source is kept as null, not 0.
			if(!(dr[MEMBER_MDXELEMENTSOURCE]is System.DBNull))
				m_MDXElementSource.Value=Convert.ToInt32(dr[MEMBER_MDXELEMENTSOURCE]);
			else	
				m_MDXElementSource.SetNull();
		}
		/// <summary>
		/// Updates database.
		/// </summary>
		/// <param name="dt"></param>
		/// <param name="arr"></param>
		protected override void UpdateMember(DataTable dt,ref object[] arr)
		{
			// Column positions are looked up by name, so the order of dt's columns does not
			// matter.
			arr[dt.Columns.IndexOf(MEMBER_ID)]=m_ID;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)]=m_Ordinal;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELDIMENSIONATTRIBUTTABLE)]=m_IDModelDimensionAttributTable;
			// Guid.Empty is written back as DBNull, the reverse of the load mapping.
			if(m_IDProjectCommand==System.Guid.Empty)			
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)]=System.DBNull.Value;
			else
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)]=m_IDProjectCommand;
			// A null string is stored as-is in the row array rather than as DBNull.Value.
			arr[dt.Columns.IndexOf(MEMBER_MDXCUBE)]=m_MDXCube;
			arr[dt.Columns.IndexOf(MEMBER_MDXDIMENSION)]=m_MDXDimension;
			arr[dt.Columns.IndexOf(MEMBER_MDXHIERARCHY)]=m_MDXHierarchy;
			arr[dt.Columns.IndexOf(MEMBER_MDXPROPERTY)]=m_MDXProperty;
			arr[dt.Columns.IndexOf(MEMBER_MDXATTRIBUTEMAP)]=m_MDXAttributeMap;
			if(m_MDXElementSource.Null)
				arr[dt.Columns.IndexOf(MEMBER_MDXELEMENTSOURCE)]=System.DBNull.Value;
			else
				arr[dt.Columns.IndexOf(MEMBER_MDXELEMENTSOURCE)]=m_MDXElementSource.Value;
		}

		/// <summary>
		/// This metod is called when object has been successfully updated
		/// Note that collections cannot be updated here because of "PostInitialize". New collection is created in "PostInitialize".
		/// </summary>
		protected override void UpdateMemberFinished()
		{
		}

		/// <summary>
		/// Lazy loading event
		/// </summary>
		/// <param name="dr"><see cref="DataRow"/></param>
		/// <param name="refresh">True is refresh called</param>
		protected override void LoadLazy(DataRow dr,bool refresh)
		{
			if(IsValid){}
		}
		/// <summary>
		/// This function is not supported
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		//---------------------------------------
		internal override bool UpdateWithChildCollections(bool recursive,bool throwException)
		{
			// Only checked-out or new objects are written; any other state counts as success
			// without a write.
			if(IsValid)
				if((IsCheckedout)||(IsNew))
					if(!Update(throwException))
						return false;
			return true;
		}
		#endregion
		#region Public Properties
		/// <summary> Property <c>ID</c> represents the field "ID" in the table ModelDimensionAttributeTableStep</summary>

		public System.Guid ID{get{return m_ID;}}
	
		/// <summary> To get a reference to the parent <see cref="ModelDimensionAttributeTableSteps"/></summary>
		public ModelDimensionAttributeTableSteps Parent {
			get{
				OnAccess();
				return (ModelDimensionAttributeTableSteps)m_Parent;
			}
		}

		/// <summary> To get a <see cref="ModelDimensionAttributeTableStepHistories"/> of all the history/timestamp object refrences</summary>
		public ModelDimensionAttributeTableStepHistories History
		{
			get
			{
				// A new histories collection is built on every access, which costs a database read
				// each time.
				return this.Root().Factory.CreateModelDimensionAttributeTableStepHistories(this.Root(),this);
			}
		}
		/// <summary> Property <c>Ordinal</c> represents the field "Ordinal" in table ModelDimensionAttributeTableStep</summary>
		public int Ordinal{
			get{
				OnAccess();
				return m_Ordinal;
			}
			set{
				// Setters refresh first only when the root allows it; otherwise a lazy object may
				// be changed before it is loaded.
				if(this.Root().AllowSetterToRefreshMember){OnAccess();}			
				// A refused change leaves the value unchanged and does not mark the object as
				// changed.
				if(CanChange(true))
				{
					m_Ordinal=value;SetChanged();
				}
			}
		}
        /// <summary> Property <c>IDModelDimensionAttributTable</c> represents the field "IDModelDimensionAttributTable" in table ModelDimensionAttributeTableStep</summary>
		public System.Guid IDModelDimensionAttributTable{
			get{
				OnAccess();
				return m_IDModelDimensionAttributTable;
			}
			set{
				if(this.Root().AllowSetterToRefreshMember){OnAccess();}			
				if(CanChange(true))
				{
					m_IDModelDimensionAttributTable=value;SetChanged();
				}
			}
		}
		/// <summary>
		/// Retrieves the parent <see cref="ModelDimensionAttributeTable"/>. Could return null.
		/// </summary>
		public ModelDimensionAttributeTable ModelDimensionAttributTable
		{
			get{
				if(m_IDModelDimensionAttributTable!=System.Guid.Empty){
					// The root cache is checked first; on a miss the table is loaded with a query
					// on its id.
					ITreeBase tmpObj=Root().Cache.GetObject(m_IDModelDimensionAttributTable);
					if(tmpObj is ModelDimensionAttributeTable)return (ModelDimensionAttributeTable)tmpObj;
						ModelDimensionAttributeTables col =Root().Factory.CreateModelDimensionAttributeTables(null,this.IsReadOnly);
						// The id is upper-cased in the filter to match how ids are written in
						// other queries.
						col.Init(AlnoLix.Tree.DataObjectBase.WC_PREFIX + ModelDimensionAttributeTable.MEMBER_ID + "='" + m_IDModelDimensionAttributTable.ToString().ToUpper()+ "'");
						// The Guid indexer can throw when the root is set to throw on a missing
						// member.
						return col[m_IDModelDimensionAttributTable];
				}
				else
				return null;
			}
		}
        /// <summary> Property <c>IDProjectCommand</c> represents the field "IDProjectCommand" in table ModelDimensionAttributeTableStep</summary>
		public System.Guid ProjectCommandID {
			// Unlike the other getters this does not call OnAccess, so it can return Guid.Empty on
			// an object that has not been loaded.
			get{
				return m_IDProjectCommand;
			}
			// Internal setter that skips CanChange and SetChanged, so the change is not flagged
			// for saving.
			internal set{
				m_IDProjectCommand=value;
			}
		}
		/// <summary>
		/// Handles the ProjectCommand property that refers to the parent reference object
		/// Will make reference to itself if the objects root equals this objects root else it will be Guid.Empty
		/// </summary>
		public ProjectCommand ProjectCommand {
			get{
					OnAccess();
					if(m_IDProjectCommand!=System.Guid.Empty){
						ITreeBase tmpObj=Root().Cache.GetObject(m_IDProjectCommand);
						if(tmpObj is ProjectCommand)return (ProjectCommand)tmpObj;
						ProjectCommands col =Root().Factory.CreateProjectCommands(null,this.IsReadOnly);
						col.Init(AlnoLix.Tree.DataObjectBase.WC_PREFIX + ProjectCommand.MEMBER_ID + "='" + m_IDProjectCommand.ToString().ToUpper()+ "'");
						return col[m_IDProjectCommand];
					}
					else
						return null;
				}
			
			set{
				if(this.Root().AllowSetterToRefreshMember){OnAccess();}			

				if(CanChange(true))
				{
					if(value!=null){
					//if object is not created in this link tree set it to empty as it then links to a "unknown" object
					if(this.Root()==value.Root())
						m_IDProjectCommand=value.Identification();
					else
						m_IDProjectCommand=System.Guid.Empty;
				}
				else
					m_IDProjectCommand=System.Guid.Empty;
					// Marks the object changed even when the link was cleared.
					SetChanged();
				}
			}
		}
        /// <summary> Property <c>MDXCube</c> represents the field "MDXCube" in table ModelDimensionAttributeTableStep</summary>
		public string MDXCube{
			get{
				OnAccess();
				return m_MDXCube;
			}
			set{
				if(this.Root().AllowSetterToRefreshMember){OnAccess();}			
				if(CanChange(true))
				{
					m_MDXCube=value;SetChanged();
				}
			}
		}
        /// <summary> Property <c>MDXDimension</c> represents the field "MDXDimension" in table ModelDimensionAttributeTableStep</summary>
		public string MDXDimension{
			get{
				OnAccess();
				return m_MDXDimension;
			}
			set{
				if(this.Root().AllowSetterToRefreshMember){OnAccess();}			
				if(CanChange(true))
				{
					m_MDXDimension=value;SetChanged();
				}
			}
		}
        /// <summary> Property <c>MDXHierarchy</c> represents the field "MDXHierarchy" in table ModelDimensionAttributeTableStep</summary>
		public string MDXHierarchy{
			get{
				OnAccess();
				return m_MDXHierarchy;
			}
			set{
				if(this.Root().AllowSetterToRefreshMember){OnAccess();}			
				if(CanChange(true))
				{
					m_MDXHierarchy=value;SetChanged();
				}
			}
		}
        /// <summary> Property <c>MDXProperty</c> represents the field "MDXProperty" in table ModelDimensionAttributeTableStep</summary>
		public string MDXProperty{
			get{
				OnAccess();
				return m_MDXProperty;
			}
			set{
				if(this.Root().AllowSetterToRefreshMember){OnAccess();}			
				if(CanChange(true))
				{
					m_MDXProperty=value;SetChanged();
				}
			}
		}
        /// <summary> Property <c>MDXAttributeMap</c> represents the field "MDXAttributeMap" in table ModelDimensionAttributeTableStep</summary>
		public string MDXAttributeMap{
			get{
				OnAccess();
				return m_MDXAttributeMap;
			}
			set{
				if(this.Root().AllowSetterToRefreshMember){OnAccess();}			
				if(CanChange(true))
				{
					m_MDXAttributeMap=value;SetChanged();
				}
			}
		}
        /// <summary> Property <c>MDXElementSource</c> represents the field "MDXElementSource" in table ModelDimensionAttributeTableStep</summary>
		public IntValue MDXElementSource{
			get{
				OnAccess();
				return m_MDXElementSource;
			}
			set{
				if(this.Root().AllowSetterToRefreshMember){OnAccess();}			
				if(CanChange(true))
				{
					// The wrapper instance is replaced, not copied, so later changes to the passed
					// object show up here.
					m_MDXElementSource=value;SetChanged();
				}
			}
		}
		#endregion
	}

}
