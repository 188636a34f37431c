// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>VisualFrameworkStatusBarItemAction</c> represents a VisualFrameworkStatusBarItemAction.
	/// </summary>
	public partial class VisualFrameworkStatusBarItemAction : DataObjectBase
	{
		/// <summary>
		/// ObjectType and ObjectName both return this text.
		/// </summary>
		internal const string CLASSNAME = "VisualFrameworkStatusBarItemAction";
		internal const string OBJECT_TYPE = "VisualFrameworkStatusBarItemAction";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORKSTATUSBARITEM = "IDVisualFrameworkStatusBarItem";

		private Guid m_ID;
		/// <summary>
		/// This key links the action to its status bar item. It is the same column that the item's
		/// action collection filters on.
		/// </summary>
		private Guid m_IDVisualFrameworkStatusBarItem;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDVisualFrameworkStatusBarItem
		{
			get { return MEMBER_IDVISUALFRAMEWORKSTATUSBARITEM; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Builds a new collection on every call with just the two columns, ID first.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDVISUALFRAMEWORKSTATUSBARITEM};
		}

		protected internal VisualFrameworkStatusBarItemAction(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// There is no name column, so the key's string form is returned after OnAccess.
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
		/// Only the link to the status bar item is reset. m_ID is kept.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDVisualFrameworkStatusBarItem = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDVisualFrameworkStatusBarItem = DWConvertion.ToGuid(dr["IDVisualFrameworkStatusBarItem"]);
		}

		/// <summary>
		/// Both columns must exist in dt. A missing name makes IndexOf return -1, and the write
		/// then throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORKSTATUSBARITEM)] = m_IDVisualFrameworkStatusBarItem;
		}

		/// <summary>
		/// Saves this object only when it is valid and checked out or new. The result is false only
		/// when Update fails.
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
		/// Casts the collection this object was constructed with. The resolved status bar item is a
		/// separate property.
		/// </summary>
		public VisualFrameworkStatusBarItemActions Parent
		{
			get
			{
				OnAccess();
				return (VisualFrameworkStatusBarItemActions)(m_Parent);
			}
		}

		/// <summary>
		/// Each read creates a new history collection from the factory.
		/// </summary>
		public VisualFrameworkStatusBarItemActionHistories History
		{
			get
			{
				return this.Root().Factory.CreateVisualFrameworkStatusBarItemActionHistories(this.Root(), this);
			}
		}

		public Guid IDVisualFrameworkStatusBarItem
		{
			get
			{
				OnAccess();
				return m_IDVisualFrameworkStatusBarItem;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDVisualFrameworkStatusBarItem = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// An empty key gives null, and a cached item is returned directly. Otherwise a
		/// VisualFrameworkStatusBarItems collection filtered on the upper-case key is loaded and
		/// indexed by it, taking this object's IsReadOnly flag.
		/// </summary>
		public VisualFrameworkStatusBarItem VisualFrameworkStatusBarItem
		{
			get
			{
				if (m_IDVisualFrameworkStatusBarItem != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDVisualFrameworkStatusBarItem);
					if (ic is VisualFrameworkStatusBarItem)
					{
						return (VisualFrameworkStatusBarItem)ic;
					}
					VisualFrameworkStatusBarItems parent = this.Root().Factory.CreateVisualFrameworkStatusBarItems(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDVisualFrameworkStatusBarItem.ToString().ToUpper() + @"'");
					return parent[m_IDVisualFrameworkStatusBarItem];
				}
				return null;
			}
			// Null clears the link to Guid.Empty. An item from another root throws before any
			// field changes.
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
						this.m_IDVisualFrameworkStatusBarItem = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDVisualFrameworkStatusBarItem = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
