// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingPOVLayoutMedia</c> represents a ReportingPOVLayoutMedia.
	/// </summary>
	public partial class ReportingPOVLayoutMedia : DataObjectBase
	{
		/// <summary>
		/// ObjectType returns OBJECT_TYPE and ObjectName returns CLASSNAME, both the same text.
		/// </summary>
		internal const string CLASSNAME = "ReportingPOVLayoutMedia";
		internal const string OBJECT_TYPE = "ReportingPOVLayoutMedia";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// This object holds only link columns: its own ID and the IDs of a ProjectSharedMedia and
		/// a ReportingPOVLayout.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTSHAREDMEDIA = "IDProjectSharedMedia";
		internal const string MEMBER_IDREPORTINGPOVLAYOUT = "IDReportingPOVLayout";

		private Guid m_ID;
		private Guid m_IDProjectSharedMedia;
		private Guid m_IDReportingPOVLayout;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProjectSharedMedia
		{
			get { return MEMBER_IDPROJECTSHAREDMEDIA; }
		}

		public static string Property_IDReportingPOVLayout
		{
			get { return MEMBER_IDREPORTINGPOVLAYOUT; }
		}

		/// <summary>
		/// The three columns listed here are the same three that RefreshMember reads by literal
		/// name and UpdateMember writes by index.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECTSHAREDMEDIA, MEMBER_IDREPORTINGPOVLAYOUT};
		}

		protected internal ReportingPOVLayoutMedia(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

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
		/// With no name column, the default lower-case Guid string serves, after an OnAccess call.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_ID.ToString();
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
		/// Resets both link IDs to Guid.Empty after base.Clear; m_ID is not touched here.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectSharedMedia = default(Guid);
			m_IDReportingPOVLayout = default(Guid);
		}

		/// <summary>
		/// Each Guid column passes through DWConvertion.ToGuid; a missing column name makes the
		/// DataRow indexer throw.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProjectSharedMedia = DWConvertion.ToGuid(dr["IDProjectSharedMedia"]);
			this.m_IDReportingPOVLayout = DWConvertion.ToGuid(dr["IDReportingPOVLayout"]);
		}

		/// <summary>
		/// A column missing from dt yields index -1 and the write throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTSHAREDMEDIA)] = m_IDProjectSharedMedia;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGPOVLAYOUT)] = m_IDReportingPOVLayout;
		}

		/// <summary>
		/// Only a valid object that is checked out or new reaches Update; other cases return true
		/// unsaved.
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

		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// The cast to ReportingPOVLayoutMedias throws if m_Parent holds another collection type.
		/// </summary>
		public ReportingPOVLayoutMedias Parent
		{
			get
			{
				OnAccess();
				return (ReportingPOVLayoutMedias)(m_Parent);
			}
		}

		public Guid IDProjectSharedMedia
		{
			get
			{
				OnAccess();
				return m_IDProjectSharedMedia;
			}
			// OnAccess runs before the write only when the Root allows setters to refresh, and a
			// value refused by CanChange(true) is dropped without error.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectSharedMedia = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The getter skips OnAccess: Guid.Empty returns null, a cached ProjectSharedMedia is
		/// returned directly, and otherwise a ProjectSharedMedias collection filtered on the
		/// upper-cased ID is built and indexed by it.
		/// </summary>
		public ProjectSharedMedia ProjectSharedMedia
		{
			get
			{
				if (m_IDProjectSharedMedia != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectSharedMedia);
					if (ic is ProjectSharedMedia)
					{
						return (ProjectSharedMedia)ic;
					}
					ProjectSharedMedias parent = this.Root().Factory.CreateProjectSharedMedias(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectSharedMedia.ToString().ToUpper() + @"'");
					return parent[m_IDProjectSharedMedia];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Null unlinks by storing Guid.Empty; a media from another Root throws
				// InconsistentMemberPropertyException carrying both CosIDs.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDProjectSharedMedia = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectSharedMedia = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDReportingPOVLayout
		{
			get
			{
				OnAccess();
				return m_IDReportingPOVLayout;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingPOVLayout = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolved like ProjectSharedMedia, from the cache or else a ReportingPOVLayouts
		/// collection filtered on m_IDReportingPOVLayout.
		/// </summary>
		public ReportingPOVLayout ReportingPOVLayout
		{
			get
			{
				if (m_IDReportingPOVLayout != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingPOVLayout);
					if (ic is ReportingPOVLayout)
					{
						return (ReportingPOVLayout)ic;
					}
					ReportingPOVLayouts parent = this.Root().Factory.CreateReportingPOVLayouts(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingPOVLayout.ToString().ToUpper() + @"'");
					return parent[m_IDReportingPOVLayout];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// The same Root rule applies; the link keeps a copy of the layout's
				// Identification, not a reference to the layout object.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDReportingPOVLayout = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingPOVLayout = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
