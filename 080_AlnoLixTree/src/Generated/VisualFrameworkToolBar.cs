// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>VisualFrameworkToolBar</c> represents a VisualFrameworkToolBar.
	/// </summary>
	public partial class VisualFrameworkToolBar : DataObjectBase
	{
		/// <summary>
		/// ObjectType and ObjectName both return this text.
		/// </summary>
		internal const string CLASSNAME = "VisualFrameworkToolBar";
		internal const string OBJECT_TYPE = "VisualFrameworkToolBar";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORK = "IDVisualFramework";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_IDPROJECTSHAREDSTRING = "IDProjectSharedString";
		internal const string MEMBER_IDSHAREDMEDIAICON = "IDSharedMediaIcon";
		internal const string MEMBER_CHILDORDER = "ChildOrder";

		private Guid m_ID;
		private Guid m_IDVisualFramework;
		/// <summary>
		/// A new object starts with the empty string. Clear and a DBNull column both set it to
		/// null.
		/// </summary>
		private string m_Name = "";
		private Guid m_IDProjectSharedString;
		private Guid m_IDSharedMediaIcon;
		/// <summary>
		/// The parent uses this value to order its toolbars. DoubleValue.NullValue stands for a
		/// missing order.
		/// </summary>
		private DoubleValue m_ChildOrder;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDVisualFramework
		{
			get { return MEMBER_IDVISUALFRAMEWORK; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_IDProjectSharedString
		{
			get { return MEMBER_IDPROJECTSHAREDSTRING; }
		}

		public static string Property_IDSharedMediaIcon
		{
			get { return MEMBER_IDSHAREDMEDIAICON; }
		}

		public static string Property_ChildOrder
		{
			get { return MEMBER_CHILDORDER; }
		}

		/// <summary>
		/// Builds a new collection on every call, listing all six columns with ID first.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDVISUALFRAMEWORK, MEMBER_NAME, MEMBER_IDPROJECTSHAREDSTRING, MEMBER_IDSHAREDMEDIAICON, MEMBER_CHILDORDER};
		}

		protected internal VisualFrameworkToolBar(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// The display name is the Name field, which may be null or empty.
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
		/// Resets every field except m_ID. m_ChildOrder gets default(DoubleValue), not the
		/// DoubleValue.NullValue that RefreshMember uses for DBNull.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDVisualFramework = default(Guid);
			m_Name = default(string);
			m_IDProjectSharedString = default(Guid);
			m_IDSharedMediaIcon = default(Guid);
			m_ChildOrder = default(DoubleValue);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDVisualFramework = DWConvertion.ToGuid(dr["IDVisualFramework"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_IDProjectSharedString = DWConvertion.ToGuid(dr["IDProjectSharedString"]);
			this.m_IDSharedMediaIcon = DWConvertion.ToGuid(dr["IDSharedMediaIcon"]);
			this.m_ChildOrder = dr["ChildOrder"] is DBNull ? DoubleValue.NullValue : new DoubleValue(Convert.ToDouble(dr["ChildOrder"]), false);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORK)] = m_IDVisualFramework;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTSHAREDSTRING)] = m_IDProjectSharedString;
			arr[dt.Columns.IndexOf(MEMBER_IDSHAREDMEDIAICON)] = m_IDSharedMediaIcon;
			// This reverses RefreshMember's mapping: a Null value is written back as DBNull.Value.
			// The (object) cast gives both branches of the conditional a common type.
			arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = (m_ChildOrder.Null ? (object)DBNull.Value : m_ChildOrder.Value);
		}

		/// <summary>
		/// Saves this toolbar alone when it is valid and checked out or new. The recursive flag is
		/// not read, so toolbar items are not saved here.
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
		/// Returns the key without calling OnAccess.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public VisualFrameworkToolBars Parent
		{
			get
			{
				OnAccess();
				return (VisualFrameworkToolBars)(m_Parent);
			}
		}

		/// <summary>
		/// Each read creates a new history collection from the factory.
		/// </summary>
		public VisualFrameworkToolBarHistories History
		{
			get
			{
				return this.Root().Factory.CreateVisualFrameworkToolBarHistories(this.Root(), this);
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
				if ((CanChange(true)))
				{
					this.m_IDVisualFramework = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// An empty key gives null. A cached VisualFramework is returned directly; otherwise a
		/// VisualFrameworks collection filtered on the upper-case key is loaded and indexed by it.
		/// </summary>
		public VisualFramework VisualFramework
		{
			get
			{
				if (m_IDVisualFramework != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDVisualFramework);
					if (ic is VisualFramework)
					{
						return (VisualFramework)ic;
					}
					VisualFrameworks parent = this.Root().Factory.CreateVisualFrameworks(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDVisualFramework.ToString().ToUpper() + @"'");
					return parent[m_IDVisualFramework];
				}
				return null;
			}
			// Null clears the key. An object from another root throws
			// InconsistentMemberPropertyException; otherwise its Identification is stored and the
			// change is flagged.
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

		public Guid IDProjectSharedString
		{
			get
			{
				OnAccess();
				return m_IDProjectSharedString;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectSharedString = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Same cache-then-load lookup, for the shared string: an empty key gives null, and on a
		/// cache miss a ProjectSharedStrings collection filtered on the upper-case key is loaded.
		/// </summary>
		public ProjectSharedString ProjectSharedString
		{
			get
			{
				if (m_IDProjectSharedString != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectSharedString);
					if (ic is ProjectSharedString)
					{
						return (ProjectSharedString)ic;
					}
					ProjectSharedStrings parent = this.Root().Factory.CreateProjectSharedStrings(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectSharedString.ToString().ToUpper() + @"'");
					return parent[m_IDProjectSharedString];
				}
				return null;
			}
			// Null clears IDProjectSharedString. A shared string from another root throws before
			// any field changes.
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
						this.m_IDProjectSharedString = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectSharedString = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The icon is exposed only as a raw Guid. No object-valued property resolves it in this
		/// class.
		/// </summary>
		public Guid IDSharedMediaIcon
		{
			get
			{
				OnAccess();
				return m_IDSharedMediaIcon;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDSharedMediaIcon = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The whole DoubleValue is replaced, so a caller can clear the order by assigning
		/// DoubleValue.NullValue.
		/// </summary>
		public DoubleValue ChildOrder
		{
			get
			{
				OnAccess();
				return m_ChildOrder;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ChildOrder = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while the toolbar has no key. Otherwise each read builds a new item
		/// collection owned by this toolbar, filtered on IDVisualFrameworkToolBar equal to the
		/// upper-case key. The second Init argument is true only for toolbars that are not new.
		/// </summary>
		public VisualFrameworkToolBarItems VisualFrameworkToolBarItems
		{
			get
			{
				VisualFrameworkToolBarItems collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateVisualFrameworkToolBarItems(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDVisualFrameworkToolBar='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
