// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>VisualFrameworkUserPermission</c> represents a VisualFrameworkUserPermission.
	/// </summary>
	public partial class VisualFrameworkUserPermission : DataObjectBase
	{
		internal const string CLASSNAME = "VisualFrameworkUserPermission";
		/// <summary>
		/// ObjectType returns this value, which differs from CLASSNAME, so ObjectType and
		/// ObjectName give different strings for this class.
		/// </summary>
		internal const string OBJECT_TYPE = "ProjectOrModelUserPermission";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORK = "IDVisualFramework";

		private Guid m_ID;
		private Guid m_IDVisualFramework;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDVisualFramework
		{
			get { return MEMBER_IDVISUALFRAMEWORK; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDVISUALFRAMEWORK};
		}

		protected internal VisualFrameworkUserPermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// The ID stands in for a name, since this type keeps no name column; Guid.ToString gives
		/// the lower-case hyphenated form.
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
		/// Only m_IDVisualFramework is reset here; m_ID is left as base.Clear leaves it.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDVisualFramework = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDVisualFramework = DWConvertion.ToGuid(dr["IDVisualFramework"]);
		}

		/// <summary>
		/// Each value goes to the slot of its column name; a column missing from dt makes IndexOf
		/// return -1, and the assignment then throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORK)] = m_IDVisualFramework;
		}

		/// <summary>
		/// Saves only a valid object that is checked out or new. Every other case returns true
		/// without saving, and false comes only from a failed Update.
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

		public VisualFrameworkUserPermissions Parent
		{
			get
			{
				OnAccess();
				return (VisualFrameworkUserPermissions)(m_Parent);
			}
		}

		public Guid IDVisualFramework
		{
			get
			{
				OnAccess();
				return m_IDVisualFramework;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// When CanChange(true) is false, the new value is dropped without error and
				// SetChanged is not called.
				if ((CanChange(true)))
				{
					this.m_IDVisualFramework = value;
					SetChanged();
				}
			}
		}

		public VisualFramework VisualFramework
		{
			get
			{
				// Guid.Empty means no reference and yields null. Otherwise the Root cache is tried
				// first; on a miss, a parentless VisualFrameworks collection with this object's
				// read-only flag is loaded with a filter on the id and then indexed by it.
				if (m_IDVisualFramework != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDVisualFramework);
					if (ic is VisualFramework)
					{
						return (VisualFramework)ic;
					}
					VisualFrameworks parent = this.Root().Factory.CreateVisualFrameworks(null, this.IsReadOnly);
					// The id goes into the filter in upper case:
					// 1b4e28ba-2fa1-11d2-883f-0016d3cca427 becomes
					// ID='1B4E28BA-2FA1-11D2-883F-0016D3CCA427' after WC_PREFIX.
					parent.Init(WC_PREFIX + @"ID='" + m_IDVisualFramework.ToString().ToUpper() + @"'");
					return parent[m_IDVisualFramework];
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
					// Null clears the link to Guid.Empty. A value from another Root throws
					// InconsistentMemberPropertyException carrying both CosID values, and only the
					// target's id is stored.
					if (value == null)
					{
						this.m_IDVisualFramework = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDVisualFramework = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
