// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ProjectSharedMedia</c> represents a ProjectSharedMedia.
	/// </summary>
	public partial class ProjectSharedMedia : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text; ObjectName returns the first and
		/// ObjectType the second.
		/// </summary>
		internal const string CLASSNAME = "ProjectSharedMedia";
		internal const string OBJECT_TYPE = "ProjectSharedMedia";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Each MEMBER_ constant is a column name; DataMembers lists all ten and UpdateMember uses
		/// them to find column positions in the table being written.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECT = "IDProject";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDPROJECTMEDIATYPE = "IDProjectMediaType";
		internal const string MEMBER_MEDIASTREAM = "MediaStream";
		internal const string MEMBER_FILENAME = "Filename";
		internal const string MEMBER_IDPROJECTCONTENT = "IDProjectContent";
		internal const string MEMBER_PROJECTCONTENTSTATE = "ProjectContentState";
		internal const string MEMBER_PROJECTMEDIATYPEID = "ProjectMediaTypeID";

		private Guid m_ID;
		private Guid m_IDProject;
		/// <summary>
		/// Name starts as an empty string on a newly constructed object.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private Guid m_IDProjectMediaType;
		/// <summary>
		/// The raw media bytes; RefreshMember and the setter store the array reference as given.
		/// </summary>
		private byte[] m_MediaStream;
		private string m_Filename;
		private Guid m_IDProjectContent;
		private int m_ProjectContentState;
		/// <summary>
		/// A second media type Guid kept apart from m_IDProjectMediaType; unlike that field it has
		/// no property that resolves it to a ProjectMediaType object.
		/// </summary>
		private Guid m_ProjectMediaTypeID;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProject
		{
			get { return MEMBER_IDPROJECT; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_IDProjectMediaType
		{
			get { return MEMBER_IDPROJECTMEDIATYPE; }
		}

		public static string Property_MediaStream
		{
			get { return MEMBER_MEDIASTREAM; }
		}

		public static string Property_Filename
		{
			get { return MEMBER_FILENAME; }
		}

		public static string Property_IDProjectContent
		{
			get { return MEMBER_IDPROJECTCONTENT; }
		}

		public static string Property_ProjectContentState
		{
			get { return MEMBER_PROJECTCONTENTSTATE; }
		}

		public static string Property_ProjectMediaTypeID
		{
			get { return MEMBER_PROJECTMEDIATYPEID; }
		}

		/// <summary>
		/// A new StringCollection is built on every call, so a caller may change the result without
		/// affecting later calls.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECT, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_IDPROJECTMEDIATYPE, MEMBER_MEDIASTREAM, MEMBER_FILENAME, MEMBER_IDPROJECTCONTENT, MEMBER_PROJECTCONTENTSTATE, MEMBER_PROJECTMEDIATYPEID};
		}

		protected internal ProjectSharedMedia(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		/// <summary>
		/// Returns m_ID directly, without calling OnAccess as the data getters do.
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

		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// The display name is the Name member, read after OnAccess; it can be null.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return CLASSNAME;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// base.Clear runs first, then every member except m_ID goes back to its type default, so
		/// the object keeps its identity while its data is emptied; Name becomes null here, not the
		/// empty string it starts with.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProject = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_IDProjectMediaType = default(Guid);
			m_MediaStream = default(byte[]);
			m_Filename = default(string);
			m_IDProjectContent = default(Guid);
			m_ProjectContentState = default(int);
			m_ProjectMediaTypeID = default(Guid);
		}

		/// <summary>
		/// Copies one row into the fields by column name; Guid columns go through
		/// DWConvertion.ToGuid, DBNull strings and bytes become null and a DBNull
		/// ProjectContentState becomes 0.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_IDProjectMediaType = DWConvertion.ToGuid(dr["IDProjectMediaType"]);
			// The cast expects the column to hold a byte array; any other non-null type throws
			// InvalidCastException.
			this.m_MediaStream = dr["MediaStream"] is DBNull ? null : (byte[])dr["MediaStream"];
			this.m_Filename = dr["Filename"] is DBNull ? null : dr["Filename"].ToString();
			this.m_IDProjectContent = DWConvertion.ToGuid(dr["IDProjectContent"]);
			this.m_ProjectContentState = dr["ProjectContentState"] is DBNull ? 0 : Convert.ToInt32(dr["ProjectContentState"]);
			this.m_ProjectMediaTypeID = DWConvertion.ToGuid(dr["ProjectMediaTypeID"]);
		}

		/// <summary>
		/// Writes each field into the row array at its column's position; the table must contain
		/// all ten columns, because IndexOf returns -1 for a missing one and arr[-1] throws
		/// IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTMEDIATYPE)] = m_IDProjectMediaType;
			arr[dt.Columns.IndexOf(MEMBER_MEDIASTREAM)] = m_MediaStream;
			arr[dt.Columns.IndexOf(MEMBER_FILENAME)] = m_Filename;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCONTENT)] = m_IDProjectContent;
			arr[dt.Columns.IndexOf(MEMBER_PROJECTCONTENTSTATE)] = m_ProjectContentState;
			arr[dt.Columns.IndexOf(MEMBER_PROJECTMEDIATYPEID)] = m_ProjectMediaTypeID;
		}

		/// <summary>
		/// Only this object is written; Update runs only when IsValid holds and the object is
		/// checked out or new, and false comes back only when that Update fails, so an invalid
		/// object, or one neither checked out nor new, reports true without writing.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					if (!(Update(throwException)))
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// ID reads m_ID without OnAccess, matching Identification().
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ProjectSharedMedias Parent
		{
			get
			{
				OnAccess();
				return (ProjectSharedMedias)(m_Parent);
			}
		}

		/// <summary>
		/// The property keeps no reference of its own; every read goes back to the factory with the
		/// root and this object.
		/// </summary>
		public ProjectSharedMediaHistories History
		{
			get
			{
				return this.Root().Factory.CreateProjectSharedMediaHistories(this.Root(), this);
			}
		}

		public Guid IDProject
		{
			get
			{
				OnAccess();
				return m_IDProject;
			}
			set
			{
				// When the root's AllowSetterToRefreshMember is set, OnAccess runs before the
				// change, as a getter would; otherwise the value is written without it.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// If CanChange(true) returns false the new value is dropped without an error and
				// SetChanged is not called.
				if ((CanChange(true)))
				{
					this.m_IDProject = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolves m_IDProject to a Project: an empty Guid gives null, an object already in the
		/// root's cache is returned as is, and otherwise a Projects collection with no parent is
		/// initialised with a filter on the upper-cased ID and indexed by the Guid.
		/// </summary>
		public Project Project
		{
			get
			{
				// The field is read directly here, without the OnAccess that the IDProject getter
				// makes.
				if (m_IDProject != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProject);
					// The is test also passes over a cached object of another type under the same
					// Guid, which then falls through to the collection lookup.
					if (ic is Project)
					{
						return (Project)ic;
					}
					Projects parent = this.Root().Factory.CreateProjects(null, this.IsReadOnly);
					// The filter text is WC_PREFIX followed by ID='<GUID>', with the Guid in its
					// upper-case hyphenated form.
					parent.Init(WC_PREFIX + @"ID='" + m_IDProject.ToString().ToUpper() + @"'");
					return parent[m_IDProject];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// Setting null clears the link by storing Guid.Empty, which the getter then
					// turns back into null.
					if (value == null)
					{
						this.m_IDProject = System.Guid.Empty;
					}
					else
					{
						// An object from another Root is refused with an exception naming both
						// roots' CosID values, and the field is left unchanged.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProject = value.Identification();
					}
					SetChanged();
				}
			}
		}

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
				if ((CanChange(true)))
				{
					this.m_Name = value;
					SetChanged();
				}
			}
		}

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
				if ((CanChange(true)))
				{
					this.m_Description = value;
					SetChanged();
				}
			}
		}

		public Guid IDProjectMediaType
		{
			get
			{
				OnAccess();
				return m_IDProjectMediaType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectMediaType = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The same lookup as Project, against the cache and then a ProjectMediaTypes collection;
		/// the setter likewise stores Guid.Empty for null and rejects another Root.
		/// </summary>
		public ProjectMediaType ProjectMediaType
		{
			get
			{
				if (m_IDProjectMediaType != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectMediaType);
					if (ic is ProjectMediaType)
					{
						return (ProjectMediaType)ic;
					}
					ProjectMediaTypes parent = this.Root().Factory.CreateProjectMediaTypes(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectMediaType.ToString().ToUpper() + @"'");
					return parent[m_IDProjectMediaType];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDProjectMediaType = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectMediaType = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public byte[] MediaStream
		{
			get
			{
				OnAccess();
				return m_MediaStream;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_MediaStream = value;
					SetChanged();
				}
			}
		}

		public string Filename
		{
			get
			{
				OnAccess();
				return m_Filename;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Filename = value;
					SetChanged();
				}
			}
		}

		public Guid IDProjectContent
		{
			get
			{
				OnAccess();
				return m_IDProjectContent;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectContent = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// ProjectContent follows the same cache-then-collection resolution on m_IDProjectContent.
		/// </summary>
		public ProjectContent ProjectContent
		{
			get
			{
				if (m_IDProjectContent != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectContent);
					if (ic is ProjectContent)
					{
						return (ProjectContent)ic;
					}
					ProjectContents parent = this.Root().Factory.CreateProjectContents(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectContent.ToString().ToUpper() + @"'");
					return parent[m_IDProjectContent];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDProjectContent = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectContent = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// ProjectContentState is a plain int; a DBNull column loads as 0, the same value Clear
		/// gives it.
		/// </summary>
		public int ProjectContentState
		{
			get
			{
				OnAccess();
				return m_ProjectContentState;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ProjectContentState = value;
					SetChanged();
				}
			}
		}

		public Guid ProjectMediaTypeID
		{
			get
			{
				OnAccess();
				return m_ProjectMediaTypeID;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ProjectMediaTypeID = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null until the object has a non-empty identity; otherwise a collection is made
		/// with this object as parent and initialised with rows whose IDProjectSharedMedia equals
		/// the upper-cased ID, passing !IsNew so a new object's collection gets false.
		/// </summary>
		public ReportingPOVLayoutMedias ReportingPOVLayoutMedias
		{
			get
			{
				ReportingPOVLayoutMedias collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingPOVLayoutMedias(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProjectSharedMedia='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
