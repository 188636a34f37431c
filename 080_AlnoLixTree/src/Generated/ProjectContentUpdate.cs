// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ProjectContentUpdate</c> represents a ProjectContentUpdate.
	/// </summary>
	public partial class ProjectContentUpdate : DataObjectBase
	{
		/// <summary>
		/// Both name constants hold the same text, returned by ObjectType and ObjectName.
		/// </summary>
		internal const string CLASSNAME = "ProjectContentUpdate";
		internal const string OBJECT_TYPE = "ProjectContentUpdate";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTCONTENT = "IDProjectContent";

		/// <summary>
		/// Holds only this row's own ID and the link to the owning ProjectContent.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDProjectContent;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProjectContent
		{
			get { return MEMBER_IDPROJECTCONTENT; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECTCONTENT};
		}

		protected internal ProjectContentUpdate(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// There is no name column, so the ID's text form serves as the display name after
		/// OnAccess.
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
		/// Only the link is reset; m_ID stays, so identity survives clearing.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectContent = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProjectContent = DWConvertion.ToGuid(dr["IDProjectContent"]);
		}

		/// <summary>
		/// dt must contain both columns, because a missing one makes IndexOf return -1 and the
		/// array write throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCONTENT)] = m_IDProjectContent;
		}

		/// <summary>
		/// Saves only when the object is valid and either checked out or new. It returns false only
		/// when Update fails, and true in every other case.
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

		public ProjectContentUpdates Parent
		{
			get
			{
				OnAccess();
				return (ProjectContentUpdates)(m_Parent);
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
				// OnAccess runs first only when the root allows it. When CanChange(true) refuses,
				// the new value is ignored without an error.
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

		public ProjectContent ProjectContent
		{
			get
			{
				// An empty link gives null. Otherwise the cached object is used when it is a
				// ProjectContent. If not, a ProjectContents collection without a parent is loaded
				// with a filter on the upper-cased ID and indexed by it.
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
					// Null stores Guid.Empty. A value from another root throws before anything is
					// stored, so m_IDProjectContent stays unchanged in that case.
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
	}
}
