/*
 * Holds one stored row that links a project or model, an optional authorization object and a
 * setting to a string value, and plugs it into the DataObjectBase load and save cycle.
 * RefreshMember copies a DataRow into the private fields, and UpdateMember writes those fields
 * back into a row array by column name. A NULL authorization object column becomes Guid.Empty on
 * the way in, and Guid.Empty becomes DBNull on the way out. Public getters call OnAccess before
 * reading. Setters only store a value when CanChange allows it, then call SetChanged. The
 * reference properties turn stored Guids into objects through the root cache first, then through a
 * one-row collection filtered on ID.
 */
using AlnoLix.ServerAPI.Database;
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ProjectUserSetting : DataObjectBase
	{
		#region ProjectUserSetting const members

		internal const string CLASSNAME = "ProjectUserSetting";
		/// <summary>
		/// ObjectType and ObjectName return this text rather than CLASSNAME, so the object type
		/// differs from the class name.
		/// </summary>
		internal const string OBJECT_TYPE = "ProjectOrModelUserSetting";
		internal const bool OBJECTGROUP_SSO = false;
	
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
		internal const string MEMBER_IDSETTING = "IDSetting";
		internal const string MEMBER_VALUE = "Value";
		
		/// <summary>
		/// These static getters expose the column names so callers can build filters or look up
		/// columns without the internal constants.
		/// </summary>
		public static string Property_ID { get {return MEMBER_ID;  }}
		public static string Property_IDProjectOrModel { get {return MEMBER_IDPROJECTORMODEL;  }}
		public static string Property_IDAuthorizationObject { get {return MEMBER_IDAUTHORIZATIONOBJECT;  }}
		public static string Property_IDSetting { get {return MEMBER_IDSETTING;  }}
		public static string Property_Value { get {return MEMBER_VALUE;  }}
		
		#endregion

		#region ProjectUserSetting internal variables

		private Guid m_ID;
		private Guid m_IDProjectOrModel;
		private Guid m_IDAuthorizationObject;
		private Guid m_IDSetting;
		private String m_Value;
		
		#endregion
		
		#region constructor methods
		/// <summary>
		/// Lists the five columns this object reads and writes. A new column has to be added here,
		/// in RefreshMember and in UpdateMember together.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			return new StringCollection
			{
				MEMBER_ID,
				MEMBER_IDPROJECTORMODEL,
				MEMBER_IDAUTHORIZATIONOBJECT,
				MEMBER_IDSETTING,
				MEMBER_VALUE
			};
		}

		protected internal ProjectUserSetting(DataCollectionBase Parent, Boolean ReadOnly)
			: base(Parent,ReadOnly)
		{}

		#endregion

		#region ProjectUserSetting Control
		/// <summary>
		/// m_ID is set only by RefreshMember or the internal Identification(Guid) overload; no
		/// public setter changes it.
		/// </summary>
		public override Guid Identification()
		{
			return m_ID;
		}
		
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
		/// The row has no name column, so an empty string is returned, and MakeNameUnique returns
		/// false to match.
		/// </summary>
		public override String IdentificationName()
		{
			return string.Empty;
		}
	
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
			if (!(ID == Guid.Empty))
			{	
				
				
			}
		}

		protected override Boolean MakeNameUnique()
		{
            return false;
		}

		/// <summary>
		/// m_ID is left untouched after the base clear, so the object keeps its identity while its
		/// data fields go back to empty values.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();

			m_IDProjectOrModel= Guid.Empty;
			m_IDAuthorizationObject= Guid.Empty;
			m_IDSetting= Guid.Empty;
			m_Value= null;
		}
		#endregion

		#region Refresh methods	
		internal override Boolean SupportLazyLoading()
		{
			return false;
		}
		
		/// <summary>
		/// ID, project and setting columns are converted with no DBNull check, so those columns
		/// must hold values. IDAuthorizationObject and Value may be NULL; they become Guid.Empty
		/// and null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			// Refresh all normal data values
			m_ID= DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProjectOrModel= DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
			if (!(dr[MEMBER_IDAUTHORIZATIONOBJECT] is DBNull))
			{
				m_IDAuthorizationObject= DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			}
			else
			{
				m_IDAuthorizationObject= Guid.Empty;
			}
			m_IDSetting= DWConvertion.ToGuid(dr[MEMBER_IDSETTING].ToString());
			if (!(dr[MEMBER_VALUE] is DBNull))
			{
				m_Value= (String)dr[MEMBER_VALUE];
			}
			else
			{
				m_Value= null;
			}
		}

		/// <summary>
		/// Each value goes into arr at its column's index in dt, so arr must be sized to
		/// dt.Columns. For example, an empty authorization Guid is written as DBNull, which
		/// RefreshMember reads back as Guid.Empty, so the round trip keeps the NULL.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)]= m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)]= m_IDProjectOrModel;
			if (m_IDAuthorizationObject==Guid.Empty)
			{
				arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)]= DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)]= m_IDAuthorizationObject;
			}
			arr[dt.Columns.IndexOf(MEMBER_IDSETTING)]= m_IDSetting;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)]= m_Value;
		}

		protected override void UpdateMemberFinished()
		{
		}

		#endregion
		
		#region Lazy관련 집합객체들의 Refresh 메서드드

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid)
			{
			}
		}
		
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}

		#endregion
		
		/// <summary>
		/// Writes only when the object is valid and either checked out or new. The recursive flag
		/// has no effect because there are no child collections. An invalid or unchanged object
		/// counts as success, so false comes only from a failed Update.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (! Update(throwException))
						return false;
				}
			}
			return true;
		}
	
		#region Parent

		#region ProjectUserSetting Property
		public ProjectUserSettings Parent
		{
			get
			{
				OnAccess();

				return (ProjectUserSettings)m_Parent;
			}
		}
		#endregion
		#endregion
	
		#region ProjectUserSetting Property
	
		/// <summary>
		/// Each read builds a new history collection through the factory; keep the result if it is
		/// needed more than once.
		/// </summary>
		public ProjectUserSettingHistories History
		{
			get
            {
                return Root().Factory.CreateProjectUserSettingHistories(Root(), this);
			}
		}
	
		#endregion
		
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}
	
		public Guid IDProjectOrModel
		{
			get
			{
				OnAccess();
				return m_IDProjectOrModel;
			}
			// When the root allows it, the member is loaded first. If CanChange refuses, the new
			// value is dropped without an error.
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();

				if (CanChange())
				{
					m_IDProjectOrModel= value;
					SetChanged();
				}
			}
		}
	
		#region IDProjectOrModel member
		/// <summary>
		/// Unlike the IDProjectOrModel getter, this does not call OnAccess before reading the
		/// stored Guid. A cache hit is returned as it is; otherwise a Projects collection is
		/// initialised with an ID filter on the upper-case Guid and indexed by the same Guid. An
		/// empty Guid gives null.
		/// </summary>
		public Project ProjectOrModel
		{
			get
			{
				if (!(m_IDProjectOrModel == Guid.Empty))
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDProjectOrModel);
					if (obj is Project)
					{
						return (Project)obj;
					}
					else
					{
						Projects coll = Root().Factory.CreateProjects(null, IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");
						return coll[m_IDProjectOrModel];
					}
				}

				return null;
			}
		}
		#endregion
	
		/// <summary>
		/// The internal setter assigns the field directly, without CanChange or SetChanged, so the
		/// object is not marked changed.
		/// </summary>
		public Guid AuthorizationObjectID
		{
			get
			{
				return m_IDAuthorizationObject;
			}
			internal set
			{
			    m_IDAuthorizationObject = value;
			}
		}
	
		#region IDAuthorizationObject member
		public AuthorizationObject AuthorizationObject
		{
			get
			{
				OnAccess();

				if (!(m_IDAuthorizationObject == Guid.Empty))
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDAuthorizationObject);
					if (obj is AuthorizationObject)
					{
						return (AuthorizationObject)obj;
					}
					else
					{
						AuthorizationObjects coll = Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");
						return coll[m_IDAuthorizationObject];
					}
				}
				
				return null;
			}
			// A null value, or an object from a different Root, clears the link to Guid.Empty
			// instead of throwing. SetChanged runs in every case that CanChange allows.
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();

				if (CanChange())
				{
					if (!(value == null))
					{
						if (Root().Equals(value.Root()))
						{
							m_IDAuthorizationObject = value.Identification();
						}
						else
						{
							m_IDAuthorizationObject = Guid.Empty;
						}
					}
					else
					{
						m_IDAuthorizationObject= Guid.Empty;
					}
					
					SetChanged();
				}
			}
		}
		#endregion
	
		public Guid SettingID
		{
			get
			{
				return m_IDSetting;
			}
			internal set
			{
                m_IDSetting = value;
			}
		}
	
		#region IDSetting member
		/// <summary>
		/// The setting link is required. The getter throws EmptyMemberPropertyException when no
		/// Guid is stored, and the setter throws on null or on an object from another Root, whereas
		/// AuthorizationObject quietly clears.
		/// </summary>
		public Setting Setting
		{
			get
			{
				OnAccess();

				if (!(m_IDSetting == Guid.Empty))
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDSetting);
					if (obj is Setting)
					{
						return (Setting)obj;
					}
					else
					{
						Settings coll = Root().Factory.CreateSettings(null, IsReadOnly);
						coll.Init(WC_PREFIX + "ID='" + m_IDSetting.ToString().ToUpper() + "'");
						return coll[m_IDSetting];
					}
				}
                throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Setting");
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();

				if (CanChange())
				{
					if (!(value == null))
					{
						if (Root().Equals(value.Root()))
						{
							m_IDSetting = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
								ObjectType(),Root().CosID,value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Setting");
					}
					
					SetChanged();
				}
			}
		}
		#endregion
	
		/// <summary>
		/// Null is accepted and stored; UpdateMember passes it to the row as it is.
		/// </summary>
		public String Value
		{
			get
			{
				OnAccess();
				return m_Value;
			}
			set
			{
				if (Root().AllowSetterToRefreshMember)
					OnAccess();

				if (CanChange())
				{
					m_Value= value;

					SetChanged();
				}
			}
		}
	}
}
