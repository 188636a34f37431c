/*
 * Maps one row that links a visual framework action to a menu item, using three Guid columns.
 * RefreshMember copies a DataRow into the fields, and UpdateMember writes them back into an object
 * array at each column's index. The two navigation properties look up the referenced object in the
 * root cache first, and otherwise load a one-row collection filtered by ID. Their setters store
 * only the target's identification, after checking that it belongs to the same root. The object
 * has no child collections and no lazy properties.
 */
using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.SharedServer;

namespace AlnoLix.Tree
{
	public class VisualFrameworkMenuItemAction : DataObjectBase
	{
		/// <summary>
		/// The MEMBER_ constants are the column names used by DataMembers, RefreshMember and
		/// UpdateMember alike, so renaming one changes all three.
		/// </summary>
		internal const string CLASSNAME = "VisualFrameworkMenuItemAction";
		internal const string OBJECT_TYPE = "VisualFrameworkMenuItemAction";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORKACTION = "IDVisualFrameworkAction";
		internal const string MEMBER_IDVISUALFRAMEWORKMENUITEM = "IDVisualFrameworkMenuItem";

		public static string Property_ID { get { return VisualFrameworkMenuItemAction.MEMBER_ID; } }
		public static string Property_IDVisualFrameworkAction { get { return VisualFrameworkMenuItemAction.MEMBER_IDVISUALFRAMEWORKACTION; } }
		public static string Property_IDVisualFrameworkMenuItem { get { return VisualFrameworkMenuItemAction.MEMBER_IDVISUALFRAMEWORKMENUITEM; } }

		/// <summary>
		/// Builds a new StringCollection on every call.
		/// </summary>
		internal override StringCollection DataMembers() { return new StringCollection() { MEMBER_ID, MEMBER_IDVISUALFRAMEWORKACTION, MEMBER_IDVISUALFRAMEWORKMENUITEM }; }

		private System.Guid m_ID;
		private System.Guid m_IDVisualFrameworkAction;
		private System.Guid m_IDVisualFrameworkMenuItem;

		protected internal VisualFrameworkMenuItemAction(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

		public override System.Guid Identification() { return m_ID; }
		internal override void Identification(System.Guid ID) { m_ID = ID; }
		internal override string IdentificationColumn() { return VisualFrameworkMenuItemAction.MEMBER_ID; }
		internal override bool IsSsoMember() { return OBJECTGROUP_SSO; }
		internal override bool MultipleParentType() { return true; }
		/// <summary>
		/// Returns an empty string, since this object has no name column.
		/// </summary>
		public override string IdentificationName()
		{
			return string.Empty;
		}
		public override string ObjectType() { return OBJECT_TYPE; }
		public static string ObjectName() { return OBJECT_TYPE; }

		/// <summary>
		/// There are no child collections, so there is nothing to refresh apart from the early
		/// return for an empty ID.
		/// </summary>
		protected override void RefreshCollections()
		{
			if (this.ID == System.Guid.Empty)
				return;
		}
		protected override bool MakeNameUnique() { return false; }
		/// <summary>
		/// Resets only the two reference ids; m_ID is not touched here.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDVisualFrameworkAction = System.Guid.Empty;
			m_IDVisualFrameworkMenuItem = System.Guid.Empty;
		}
		internal override bool SupportLazyLoading() { return false; }
		/// <summary>
		/// None of the three columns is checked for DBNull. Each value goes through ToString and
		/// then DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[VisualFrameworkMenuItemAction.MEMBER_ID].ToString());
			m_IDVisualFrameworkAction = DWConvertion.ToGuid(dr[VisualFrameworkMenuItemAction.MEMBER_IDVISUALFRAMEWORKACTION].ToString());
			m_IDVisualFrameworkMenuItem = DWConvertion.ToGuid(dr[VisualFrameworkMenuItemAction.MEMBER_IDVISUALFRAMEWORKMENUITEM].ToString());
		}

		/// <summary>
		/// IndexOf returns -1 for a column the table lacks, which makes the array write throw
		/// IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(VisualFrameworkMenuItemAction.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(VisualFrameworkMenuItemAction.MEMBER_IDVISUALFRAMEWORKACTION)] = m_IDVisualFrameworkAction;
			arr[dt.Columns.IndexOf(VisualFrameworkMenuItemAction.MEMBER_IDVISUALFRAMEWORKMENUITEM)] = m_IDVisualFrameworkMenuItem;
		}

		protected override void UpdateMemberFinished()
		{
			{}
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!this.IsValid)
				return;
		}
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			{}
		}
		/// <summary>
		/// With no children, only this object's own row is written, and only when it is checked out
		/// or new. An invalid object, or one that is neither checked out nor new, returns true
		/// without writing.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (this.IsValid)
			{
				if (this.IsCheckedout || this.IsNew)
				{
					if (!this.Update(throwException))
						return false;
				}
			}
			return true;
		}

		/// <summary>
		/// Unlike the other getters, neither ID nor VisualFrameworkActionID calls OnAccess.
		/// </summary>
		public System.Guid ID { get { return m_ID; } }

		public VisualFrameworkMenuItemActions Parent { get { this.OnAccess(); return (VisualFrameworkMenuItemActions)m_Parent; } }
		/// <summary>
		/// Asks the factory for a new history collection on each access.
		/// </summary>
		public VisualFrameworkMenuItemActionHistories History { get { return this.Root().Factory.CreateVisualFrameworkMenuItemActionHistories(this.Root(), this); } }
		public Guid VisualFrameworkActionID
		{
			get { return m_IDVisualFrameworkAction; }
			// The internal setter bypasses CanChange and SetChanged, so the change is not marked.
			internal set { m_IDVisualFrameworkAction = value; }
		}
		/// <summary>
		/// Throws EmptyMemberPropertyException when no action id is set. Otherwise it returns the
		/// cached object or the result of the Guid indexer, which may be null or may throw
		/// depending on IndexerThrowsException.
		/// </summary>
		public AlnoLix.Tree.VisualFrameworkAction VisualFrameworkAction
		{
			get
			{
				if (m_IDVisualFrameworkAction != System.Guid.Empty)
				{
					ITreeBase cached = this.Root().Cache.GetObject(m_IDVisualFrameworkAction);
					if (cached is AlnoLix.Tree.VisualFrameworkAction) return (AlnoLix.Tree.VisualFrameworkAction)cached;
					AlnoLix.Tree.VisualFrameworkActions __VisualFrameworkAction = this.Root().Factory.CreateVisualFrameworkActions(null, this.IsReadOnly);
					// The where clause compares ID with the upper-case Guid string, for example
					// ID='0A1B...'.
					__VisualFrameworkAction.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDVisualFrameworkAction.ToString().ToUpper() + "'");
					return __VisualFrameworkAction[m_IDVisualFrameworkAction];
				}
                throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "VisualFrameworkAction");
			}
			set
			{
				// If CanChange returns false, the assigned value is silently ignored.
				if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
				if (this.CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDVisualFrameworkAction = value.Identification();
						}
						else
						{
							// A target from a different root is rejected and identified by both
							// roots' CosID.
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{ 
						// Null cannot be assigned, so the link can only be pointed elsewhere, not
						// cleared, through this setter.
						throw new DWCoreEmptyArgumentException("VisualFrameworkAction");
					}
					this.SetChanged();
				}
			}
		}

		public Guid VisualFrameworkMenuItemID
		{
			get { return m_IDVisualFrameworkMenuItem; }
			internal set { m_IDVisualFrameworkMenuItem = value; }
		}
		/// <summary>
		/// Resolves the menu item the same way as VisualFrameworkAction: the cache first, then a
		/// one-row collection filtered by ID. It throws EmptyMemberPropertyException when no id is
		/// set.
		/// </summary>
		public AlnoLix.Tree.VisualFrameworkMenuItem VisualFrameworkMenuItem
		{
			get
			{
				if (m_IDVisualFrameworkMenuItem != System.Guid.Empty)
				{
					ITreeBase cached = this.Root().Cache.GetObject(m_IDVisualFrameworkMenuItem);
					if (cached is AlnoLix.Tree.VisualFrameworkMenuItem) return (AlnoLix.Tree.VisualFrameworkMenuItem)cached;
					AlnoLix.Tree.VisualFrameworkMenuItems __VisualFrameworkMenuItem = this.Root().Factory.CreateVisualFrameworkMenuItems(null, this.IsReadOnly);
					__VisualFrameworkMenuItem.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDVisualFrameworkMenuItem.ToString().ToUpper() + "'");
					return __VisualFrameworkMenuItem[m_IDVisualFrameworkMenuItem];
				}
                throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "VisualFrameworkMenuItem");
			}
			set
			{
				// Follows the same rules as the action setter: it checks CanChange, rejects null
				// and foreign roots, and then calls SetChanged.
				if (this.Root().AllowSetterToRefreshMember) this.OnAccess();
				if (this.CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDVisualFrameworkMenuItem = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{ 
						throw new DWCoreEmptyArgumentException("VisualFrameworkMenuItem");
					}
					this.SetChanged();
				}
			}
		}

	} // end class
} // end namespace AlnoLix.Tree
