/*
 * Represents one step of a model cube as a persisted data object with an ordinal, owning cube and
 * command ids, and three MDX text fields. RefreshMember loads the fields from a data row and
 * UpdateMember writes them back into a row array, using the shared MEMBER_ column-name constants
 * for both directions. Public setters follow one pattern: optionally refresh via OnAccess, check
 * CanChange, assign, then SetChanged. The ModelCube and ProjectCommand properties resolve their
 * ids through the root cache first and fall back to loading a filtered collection.
 */
using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.DWExpression;
using AlnoLix.Tools.Log;
using AlnoLix.Tree.Olap;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

using log = AlnoLix.LogAPI;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for ModelCubeStep.
	/// </summary>
	public class ModelCubeStep  : DataObjectBase
	{
		internal const string CLASSNAME = "ModelCubeStep";
		internal const string OBJECT_TYPE = "ModelCubeStep";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These column names are shared by DataMembers, RefreshMember and UpdateMember, so
		/// renaming one changes all three consistently.
		/// </summary>
		internal const string MEMBER_ID	= "ID";
		internal const string MEMBER_ORDINAL = "Ordinal";
		internal const string MEMBER_IDMODELCUBE = "IDModelCube";
		internal const string MEMBER_IDPROJECTCOMMAND = "IDProjectCommand";
		internal const string MEMBER_MDXELEMENTCOLUMNSOURCE = "MDXElementColumnSource";
		internal const string MEMBER_MDXELEMENTROWSOURCE = "MDXElementRowSource";
		internal const string MEMBER_MDXSLICERMAP = "MDXSlicerMap";
		
		private Guid	m_ID; 					//GUID
		private int	m_Ordinal;
		private Guid	m_IDModelCube;
		private Guid	m_IDProjectCommand;
		private string	m_MDXElementColumnSource;
		private string	m_MDXElementRowSource;
		private string	m_MDXSlicerMap;

		public static string Property_ID 
		{
			get 
			{ 
				return MEMBER_ID;
			}
		}

		public static string Property_Ordinal 
		{
			get 
			{ 
				return MEMBER_ORDINAL;
			}
		}

		public static string Property_IDModelCube 
		{
			get 
			{ 
				return MEMBER_IDMODELCUBE;
			}
		}

		public static string Property_IDProjectCommand 
		{
			get 
			{ 
				return MEMBER_IDPROJECTCOMMAND;
			}
		}

		public static string Property_MDXElementColumnSource 
		{
			get 
			{ 
				return MEMBER_MDXELEMENTCOLUMNSOURCE;
			}
		}

		public static string Property_MDXElementRowSource 
		{
			get 
			{ 
				return MEMBER_MDXELEMENTROWSOURCE;
			}
		}

		public static string Property_MDXSlicerMap 
		{
			get 
			{ 
				return MEMBER_MDXSLICERMAP;
			}
		}

		/// <summary>
		/// Returns a fresh list on each call, holding the seven column names in declaration order.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			StringCollection members = new StringCollection();
			members.Add(MEMBER_ID);
			members.Add(MEMBER_ORDINAL);
			members.Add(MEMBER_IDMODELCUBE);
			members.Add(MEMBER_IDPROJECTCOMMAND);
			members.Add(MEMBER_MDXELEMENTCOLUMNSOURCE);
			members.Add(MEMBER_MDXELEMENTROWSOURCE);
			members.Add(MEMBER_MDXSLICERMAP);
			return members;
		}

		
		protected internal ModelCubeStep (DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		public override Guid Identification ()
		{
			return m_ID;
		}

		internal override void Identification (Guid ID)
		{
			m_ID = ID;
		}

		internal override string IdentificationColumn ()
		{
			return MEMBER_ID;
		}

		internal override bool IsSsoMember ()
		{
			return OBJECTGROUP_SSO;
		}
		
		internal override bool MultipleParentType ()
		{
			return true;
		}
		
		/// <summary>
		/// Returns an empty string, so this object type has no display name column.
		/// </summary>
		public override string IdentificationName()
		{
			return String.Empty;
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		
		public  static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Resets every field except m_ID, so the object keeps its identity after being cleared.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();

			m_Ordinal = 0;
			m_IDModelCube = Guid.Empty;
			m_IDProjectCommand = Guid.Empty;
			m_MDXElementColumnSource = null;
			m_MDXElementRowSource = null;
			m_MDXSlicerMap = null;
		}

		/// <summary>
		/// Lazy loading is turned off, so RefreshMember reads every column at once and LoadLazy has
		/// nothing to load.
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return false;
		}

		/// <summary>
		/// ID and IDModelCube pass through ToString before conversion and are treated as required.
		/// Ordinal uses Convert.ToInt32, so a DBNull there throws. The nullable columns map to
		/// Guid.Empty or null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_Ordinal = Convert.ToInt32(dr[MEMBER_ORDINAL]);
			m_IDModelCube = DWConvertion.ToGuid(dr[MEMBER_IDMODELCUBE].ToString());

			if (!(dr[MEMBER_IDPROJECTCOMMAND] is DBNull))
				m_IDProjectCommand = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTCOMMAND].ToString());
			else
				m_IDProjectCommand = Guid.Empty;

			if (!(dr[MEMBER_MDXELEMENTCOLUMNSOURCE] is DBNull))
				m_MDXElementColumnSource = (string)dr[MEMBER_MDXELEMENTCOLUMNSOURCE];
			else
				m_MDXElementColumnSource = null;

			if (!(dr[MEMBER_MDXELEMENTROWSOURCE] is DBNull))
				m_MDXElementRowSource = (string)dr[MEMBER_MDXELEMENTROWSOURCE];
			else
				m_MDXElementRowSource = null;

			if (!(dr[MEMBER_MDXSLICERMAP] is DBNull))
				m_MDXSlicerMap = (string)dr[MEMBER_MDXSLICERMAP];
			else
				m_MDXSlicerMap = null;
		}

		/// <summary>
		/// An empty IDProjectCommand is written as DBNull, which mirrors RefreshMember's mapping of
		/// DBNull to Guid.Empty, so the value round-trips. The string fields are written as they
		/// stand.
		/// </summary>
		protected override void	UpdateMember(DataTable dt, ref object[] arr)
		{ 
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELCUBE)] = m_IDModelCube;
			if (m_IDProjectCommand == Guid.Empty) 
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = DBNull.Value;
			else 
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCOMMAND)] = m_IDProjectCommand;
			arr[dt.Columns.IndexOf(MEMBER_MDXELEMENTCOLUMNSOURCE)] = m_MDXElementColumnSource;
			arr[dt.Columns.IndexOf(MEMBER_MDXELEMENTROWSOURCE)] = m_MDXElementRowSource;
			arr[dt.Columns.IndexOf(MEMBER_MDXSLICERMAP)] = m_MDXSlicerMap;
		}

		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid)
			{
			}
		}

		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		/// <summary>
		/// Saves only a valid step that is checked out or new, and returns false only when that
		/// Update fails. All other cases return true without writing anything.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
					if (!Update(throwException))
					return false;
			}


			return true;
		}


		// Properties
		public Guid ID
		{
			// Unlike the other getters, this one returns the field without calling OnAccess.
			get 
			{
				return m_ID;
			}
		}

		public new ModelCubeSteps	Parent
		{
			get
			{
				OnAccess();
				return (ModelCubeSteps)m_Parent;
			}
		}

		/// <summary>
		/// Every read asks the factory for a new histories object, so repeated reads do not share
		/// one instance.
		/// </summary>
		public ModelCubeStepHistories History
		{ 
			get 
			{
				return Root().Factory.CreateModelCubeStepHistories(Root(),this);
			}
		}
		
		public int Ordinal
		{
			get
			{
				OnAccess();
				return m_Ordinal;
			}
			// When the root allows it, OnAccess refreshes the member before the write. If
			// CanChange refuses the change, the value is dropped silently without an exception.
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_Ordinal = value; 
					SetChanged();
				}
			}
		}

		public Guid IDModelCube
		{
			get
			{
				OnAccess();
				return m_IDModelCube;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_IDModelCube = value; 
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Does not call OnAccess. It tries the root cache first; on a miss it builds a collection
		/// filtered by WC_PREFIX plus ID='&lt;upper-case guid&gt;' and looks the cube up there. An
		/// empty id returns null.
		/// </summary>
		public ModelCube ModelCube
		{
			get
			{
				if (m_IDModelCube != Guid.Empty)
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDModelCube);
					if (obj is ModelCube)
						return (ModelCube)obj;

					ModelCubes col = Root().Factory.CreateModelCubes(null, IsReadOnly);
					col.Init(WC_PREFIX + MEMBER_ID + @"='" + m_IDModelCube.ToString().ToUpper() + "'");
					return col[m_IDModelCube];
				}
				return null;
			}
		}

		/// <summary>
		/// Reads and writes the raw field with no OnAccess, CanChange or SetChanged, so an internal
		/// assignment does not mark the step as changed.
		/// </summary>
		public Guid ProjectCommandID
		{
			get
			{
				return m_IDProjectCommand;
			}
			internal set
			{
				m_IDProjectCommand = value;
			}
		}

		public ProjectCommand ProjectCommand
		{
			get
			{
				OnAccess();
				if (m_IDProjectCommand != Guid.Empty)
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDProjectCommand);
					if (obj is ProjectCommand)
						return (ProjectCommand)obj;

					ProjectCommands col = Root().Factory.CreateProjectCommands(null, IsReadOnly);
					col.Init(WC_PREFIX + MEMBER_ID + @"='" + m_IDProjectCommand.ToString().ToUpper() + "'");
					return col[m_IDProjectCommand];
				}
				return null;
			}
			// A command from a different root, or null, is stored as Guid.Empty; in both cases the
			// step is still marked changed.
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						if (Root() == value.Root())
							m_IDProjectCommand = value.Identification();
						else
							m_IDProjectCommand = Guid.Empty;
					}
					else
						m_IDProjectCommand = Guid.Empty;
					SetChanged();
				}
			}
		}

		public string MDXElementColumnSource
		{
			get
			{
				OnAccess();
				return m_MDXElementColumnSource;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_MDXElementColumnSource = value; 
					SetChanged();
				}
			}
		}

		public string MDXElementRowSource
		{
			get
			{
				OnAccess();
				return m_MDXElementRowSource;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_MDXElementRowSource = value; 
					SetChanged();
				}
			}
		}

		public string MDXSlicerMap
		{
			get
			{
				OnAccess();
				return m_MDXSlicerMap;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_MDXSlicerMap = value; 
					SetChanged();
				}
			}
		}
	}
}
