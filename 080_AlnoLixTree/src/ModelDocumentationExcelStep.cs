using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Base object for ModelDocumentationExcelStep Data Object.
	/// </summary>
	public class ModelDocumentationExcelStep : DataObjectBase
	{

		#region Class Constants
		/// <summary>
		/// CLASSNAME, OBJECT_TYPE, ObjectType() and ObjectName() all carry the same literal; keep
		/// them in step when renaming.
		/// </summary>
		internal const string CLASSNAME = "ModelDocumentationExcelStep";
		internal const string OBJECT_TYPE = "ModelDocumentationExcelStep";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELDOCUMENTATIONEXCEL = "IDModelDocumentationExcel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_RANGE = "Range";
		internal const string MEMBER_GROUPLEVEL = "GroupLevel";
		internal const string MEMBER_PAGEBREAKLEVEL = "PageBreakLevel";
		internal const string MEMBER_HASHEADER = "HasHeader";
		internal const string MEMBER_CONVERTTOVALUE = "ConvertToValue";
		internal const string MEMBER_IDPROJECTCOMMAND = "IDProjectCommand";
		#endregion

		#region Class Properties
		// Properties are just like strongly typed constants
		/// <summary>
		/// ID. PrimaryKey member
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}
		/// <summary>
		/// IDModelDocumentationExcel
		/// </summary>
		public static string Property_IDModelDocumentationExcel
		{
			get { return MEMBER_IDMODELDOCUMENTATIONEXCEL; }
		}
		/// <summary>
		/// Name
		/// </summary>
		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}
		/// <summary>
		/// Description
		/// </summary>
		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}
		/// <summary>
		/// Range
		/// </summary>
		public static string Property_Range
		{
			get { return MEMBER_RANGE; }
		}
		/// <summary>
		/// GroupLevel
		/// </summary>
		public static string Property_GroupLevel
		{
			get { return MEMBER_GROUPLEVEL; }
		}
		/// <summary>
		/// PageBreakLevel
		/// </summary>
		public static string Property_PageBreakLevel
		{
			get { return MEMBER_PAGEBREAKLEVEL; }
		}
		/// <summary>
		/// HasHeader
		/// </summary>
		public static string Property_HasHeader
		{
			get { return MEMBER_HASHEADER; }
		}
		/// <summary>
		/// ConvertToValue
		/// </summary>
		public static string Property_ConvertToValue
		{
			get { return MEMBER_CONVERTTOVALUE; }
		}
		/// <summary>
		/// IDProjectCommand
		/// </summary>
		public static string Property_IDProjectCommand
		{
			get { return MEMBER_IDPROJECTCOMMAND; }
		}
		#endregion

		#region DataMembers
		/// <summary>
		/// Column names that make up one database row for this object; every name here must also be
		/// read in RefreshMember and written in UpdateMember.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			StringCollection retValue = new StringCollection();

			// Add all datamembers to collection
			retValue.Add(MEMBER_ID);
			retValue.Add(MEMBER_IDMODELDOCUMENTATIONEXCEL);
			retValue.Add(MEMBER_NAME);
			retValue.Add(MEMBER_DESCRIPTION);
			retValue.Add(MEMBER_RANGE);
			retValue.Add(MEMBER_GROUPLEVEL);
			retValue.Add(MEMBER_PAGEBREAKLEVEL);
			retValue.Add(MEMBER_HASHEADER);
			retValue.Add(MEMBER_CONVERTTOVALUE);
			retValue.Add(MEMBER_IDPROJECTCOMMAND);
			
			return retValue;
		}
		#endregion

		#region Members
		// Declaration of member variable
		private System.Guid m_ID;
		/// <summary>
		/// Empty Guid stands for "no excel parent set"; the ModelDocumentationExcel getter returns
		/// null in that case.
		/// </summary>
		private System.Guid m_IDModelDocumentationExcel;
		private string m_Name = string.Empty;
		private string m_Description;
		private string m_Range;
		/// <summary>
		/// Starts null; Clear and RefreshMember keep it null until a database value is read.
		/// </summary>
		private IntValue m_GroupLevel = new IntValue(IntValue.DefaultValue,false);
		private string m_PageBreakLevel;
		private bool m_HasHeader;
		private bool m_ConvertToValue;
		/// <summary>
		/// Empty Guid is stored as DBNull by UpdateMember and read back as Empty from DBNull, so
		/// Empty and NULL mean the same here.
		/// </summary>
		private System.Guid m_IDProjectCommand;
		#endregion

		#region Base Constructor
		// Constructor
		/// <summary>
		/// ModelDocumentationExcelStep Constructor
		/// DO NOT USE THIS TO CREATE A NEW ModelDocumentationExcelStep.
		///  Use method CreateModelDocumentationExcelStep() from Advance object instead.
		/// </summary>
		protected internal ModelDocumentationExcelStep(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
			
		}
		#endregion

		#region BaseOverride
		/// <summary>
		/// Returns ID (Guid)
		/// </summary>
		public override System.Guid Identification()
		{
			return m_ID;
		}
		
		internal override void Identification(System.Guid ID)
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

		// multiple parent allowed
		internal override bool MultipleParentType()
		{
			// Returns true, so this object may hang under more than one parent type; Parent only
			// casts to ModelDocumentationExcelSteps and fails for any other collection type.
			return true;
		}
		
		/// <summary>
		/// Returns Name
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}
		
		/// <summary>
		/// Returns ObjectType name
		/// </summary>
		public override string ObjectType()
		{
			return "ModelDocumentationExcelStep";
		}
		
		/// <summary>
		/// Returns "ModelDocumentationExcelStep"
		/// </summary>
		public static string ObjectName()
		{
			return "ModelDocumentationExcelStep";
		}
		
		/// <summary>
		/// Called by Refresh() to refresh child collections
		/// </summary>
		protected override void RefreshCollections()
		{
			// Overwrite if needed
			if (ID != System.Guid.Empty)
			{
			}
		}
		
		/// <summary>
		/// Make object name as unique if needed
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		
		/// <summary>
		/// Called by base.Clear() to set all members to their default value
		/// </summary>
		protected internal override void Clear()
		{
			// The base must reset first so the members below are not overwritten by base defaults
			// afterwards.
			base.Clear();  // MUST CALL BASE.CLEAR() FIRST

			// Clear all the values
			m_IDModelDocumentationExcel = System.Guid.Empty;
			m_Name = string.Empty;
			m_Description = null;
			m_Range = null;
			m_GroupLevel.SetNull();
			m_PageBreakLevel = null;
			m_HasHeader = false;
			m_ConvertToValue = false;
			m_IDProjectCommand = System.Guid.Empty;
				
		}
		#endregion

		#region BaseImplement
		internal override bool SupportLazyLoading()
		{			
			// Overwrite if object support Lazy Loading
			return false;
		}

		/// <summary>
		/// Database values assignment to members.
		/// Called by Refresh(DataRow dr)
		/// <param name="dr">DataRow contain values</param>
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// Name, HasHeader and ConvertToValue are read without a DBNull check, so those columns
			// must never be NULL in a row passed here; the cast of Name would throw otherwise.
			m_ID = dr[MEMBER_ID].ToString().ToGuid();
			m_IDModelDocumentationExcel = dr[MEMBER_IDMODELDOCUMENTATIONEXCEL].ToString().ToGuid();
			m_Name = (string) dr[MEMBER_NAME];
			if(!(dr[MEMBER_DESCRIPTION] is System.DBNull))
				m_Description = (string) dr[MEMBER_DESCRIPTION];
			else
				m_Description = null;
			if(!(dr[MEMBER_RANGE] is System.DBNull))
				m_Range = (string) dr[MEMBER_RANGE];
			else
				m_Range = null;
			if(!(dr[MEMBER_GROUPLEVEL] is System.DBNull))
				m_GroupLevel.Value = Convert.ToInt32(dr[MEMBER_GROUPLEVEL]);
			else
				m_GroupLevel.SetNull();
			if(!(dr[MEMBER_PAGEBREAKLEVEL] is System.DBNull))
				m_PageBreakLevel = (string) dr[MEMBER_PAGEBREAKLEVEL];
			else
				m_PageBreakLevel = null;
			m_HasHeader = dr[MEMBER_HASHEADER].ToBoolean();
			m_ConvertToValue = dr[MEMBER_CONVERTTOVALUE].ToBoolean();
			if(!(dr[MEMBER_IDPROJECTCOMMAND] is System.DBNull))
				m_IDProjectCommand = dr[MEMBER_IDPROJECTCOMMAND].ToString().ToGuid();
			else
				m_IDProjectCommand = System.Guid.Empty;

		}
		
		/// <summary>
		/// DataRow value assignment from members.
		/// Called by Update().
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// Each value is placed by column name, so the array order follows the table layout and
			// not the order of DataMembers.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELDOCUMENTATIONEXCEL)] = m_IDModelDocumentationExcel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			// Null strings are assigned as null rather than DBNull; the nullable string columns
			// rely on the row handling null.
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_RANGE)] = m_Range;
			if(m_GroupLevel.Null)
				arr[dt.Columns.IndexOf(MEMBER_GROUPLEVEL)] = System.DBNull.Value;
			else
				arr[dt.Columns.IndexOf(MEMBER_GROUPLEVEL)] = m_GroupLevel.Value;
			arr[dt.Columns.IndexOf(MEMBER_PAGEBREAKLEVEL)] = m_PageBreakLevel;
			arr[dt.Columns.IndexOf(MEMBER_HASHEADER)] = m_HasHeader;
			arr[dt.Columns.IndexOf(MEMBER_CONVERTTOVALUE)] = m_ConvertToValue;
			if(m_IDProjectCommand != System.Guid.Empty)
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = m_IDProjectCommand;
			else
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = System.DBNull.Value;
		}
		
		/// <summary>
		/// Called after Update() completed
		/// </summary>
		protected override void UpdateMemberFinished()
		{			
		}

		/// <summary>
		/// Only called when support LazyLoading
		/// </summary>
		protected override void LoadLazy(System.Data.DataRow dr,bool refresh)
		{
			if(!IsValid) return;
		}

		/// <summary>
		/// Only called when support LazyLoading
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		
		/// <summary>
		/// Has no child collections, so only this object is saved; an unchanged, non-new object
		/// returns true without touching the database.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// reload as valid/new data object need to be saved
			if(IsValid)
			{
				// Update this object as it has changed
				if(IsCheckedout || IsNew)
				{
					if(!this.Update(throwException)) return false;
				}
			}

			return true;
		}
		#endregion

		#region Properties
		/// <summary>
		/// ID
		/// Data Type = System.Guid
		/// </summary>
		public System.Guid ID
		{
			get
			{
				// This member is the ObjectID
				return m_ID;
			}
		}
		
		/// <summary>
		/// Parent
		/// Type ModelDocumentationExcelSteps
		/// </summary>
		public ModelDocumentationExcelSteps Parent
		{
			get
			{
				OnAccess();
				
                // Throws InvalidCastException when the owning collection is not a
                // ModelDocumentationExcelSteps.
                return (ModelDocumentationExcelSteps)m_Parent;
				
			}
		}
		
		/// <summary>
		/// History Objcet
		/// Type ModelDocumentationExcelStepHistories
		/// </summary>
		public ModelDocumentationExcelStepHistories History
		{
			get
			{
				// Builds a fresh history collection on every access; callers that read it
				// repeatedly should keep the result.
				return Root().Factory.CreateModelDocumentationExcelStepHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// IDModelDocumentationExcel
		/// Data Type = System.Guid
		/// </summary>
		public System.Guid IDModelDocumentationExcel
		{
			get
			{
				OnAccess();
				return m_IDModelDocumentationExcel;
			}
			set
			{
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					m_IDModelDocumentationExcel = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// ModelDocumentationExcel parent object. Only valid if ModelDocumentationExcelStep instance created outside of object hierarchy. 
		/// GUID instance referenced by member ModelDocumentationExcel. Retrieved when reference to ModelDocumentationExcel is needed.
		/// <para>Type is ModelDocumentationExcel</para>
		/// </summary>
		public ModelDocumentationExcel ModelDocumentationExcel
		{
			get
			{
				// Unlike ProjectCommand, this getter does not call OnAccess, so it uses whatever
				// ID is currently loaded.
				if(m_IDModelDocumentationExcel != System.Guid.Empty)
				{
					// The cache is tried first; only on a miss is a one-row collection loaded by
					// ID from the database.
					ITreeBase obj = this.Root().Cache.GetObject(m_IDModelDocumentationExcel);
					if(obj is ModelDocumentationExcel) return (ModelDocumentationExcel)obj;
					ModelDocumentationExcels objs = this.Root().Factory.CreateModelDocumentationExcels(null, IsReadOnly);
					// The ID is written upper-case into the filter text; it comes from a Guid, so
					// no other text can enter the clause.
					objs.Init(WC_PREFIX + "ID='" + m_IDModelDocumentationExcel.ToString().ToUpper() + "'");
					return objs[m_IDModelDocumentationExcel];
				}
				else
				{
					return null;
				}
			}
		}

		/// <summary>
		/// Name
		/// Data Type = System.String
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
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Description
		/// Data Type = System.String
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
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Range
		/// Data Type = System.String
		/// </summary>
		public string Range
		{
			get
			{
				OnAccess();
				return m_Range;
			}
			set
			{
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					m_Range = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// GroupLevel
		/// Data Type = AlnoLix.Tree.IntValue
		/// </summary>
		public IntValue GroupLevel
		{
			get
			{
				OnAccess();
				return m_GroupLevel;
			}
			set
			{
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					m_GroupLevel = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// PageBreakLevel
		/// Data Type = System.String
		/// </summary>
		public string PageBreakLevel
		{
			get
			{
				OnAccess();
				return m_PageBreakLevel;
			}
			set
			{
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					m_PageBreakLevel = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// HasHeader
		/// Data Type = System.Boolean
		/// </summary>
		public bool HasHeader
		{
			get
			{
				OnAccess();
				return m_HasHeader;
			}
			set
			{
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					m_HasHeader = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// ConvertToValue
		/// Data Type = System.Boolean
		/// </summary>
		public bool ConvertToValue
		{
			get
			{
				OnAccess();
				return m_ConvertToValue;
			}
			set
			{
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					m_ConvertToValue = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Internal member. No access control.
		/// </summary>
		public System.Guid ProjectCommandID
		{
			// Bypasses OnAccess and CanChange, so reads may see an unloaded value and writes do
			// not mark the object changed.
			get{return m_IDProjectCommand;}
			internal set{m_IDProjectCommand = value;}
		}

		/// <summary>
		/// ProjectCommand parent object. Only valid if ModelDocumentationExcelStep instance created outside of object hierarchy. 
		/// GUID instance referenced by member ProjectCommand. Retrieved when reference to ProjectCommand is needed.
		/// <para>Type is ProjectCommand</para>
		/// </summary>
		public ProjectCommand ProjectCommand
		{
			get
			{
				OnAccess();
				if(m_IDProjectCommand != System.Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDProjectCommand);
					if(obj is ProjectCommand) return (ProjectCommand)obj;
					ProjectCommands objs = this.Root().Factory.CreateProjectCommands(null, IsReadOnly);
					objs.Init(WC_PREFIX + "ID='" + m_IDProjectCommand.ToString().ToUpper() + "'");
					return objs[m_IDProjectCommand];
				}
				else
				{
					return null;
				}
			}
			set
			{
				// if AllowSetterToRefreshMember we will overwrites all members with results from EDI indexer
				if(Root().AllowSetterToRefreshMember) OnAccess();

				if(CanChange(true))
				{
					if(value != null)
					{
						// A command from another root is silently dropped to Empty instead of
						// raising, unlike ModelCubeRule, which throws.
						if(this.Root() == value.Root())
							m_IDProjectCommand = value.Identification();
						else
							m_IDProjectCommand = System.Guid.Empty;
					}
					else
					{
						// set back to null
						m_IDProjectCommand = System.Guid.Empty;
					}
					SetChanged();
				}
			}
		}
		#endregion
	}
}
