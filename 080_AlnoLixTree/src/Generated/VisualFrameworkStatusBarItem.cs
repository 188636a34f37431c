// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>VisualFrameworkStatusBarItem</c> represents a VisualFrameworkStatusBarItem.
	/// </summary>
	public partial class VisualFrameworkStatusBarItem : DataObjectBase
	{
		/// <summary>
		/// ObjectType and ObjectName both return this same text.
		/// </summary>
		internal const string CLASSNAME = "VisualFrameworkStatusBarItem";
		internal const string OBJECT_TYPE = "VisualFrameworkStatusBarItem";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_IDVISUALFRAMEWORK = "IDVisualFramework";

		private Guid m_ID;
		/// <summary>
		/// A new object starts with the empty string, but Clear and a DBNull column both set it to
		/// null, so either can be seen.
		/// </summary>
		private string m_Name = "";
		private Guid m_IDVisualFramework;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_IDVisualFramework
		{
			get { return MEMBER_IDVISUALFRAMEWORK; }
		}

		/// <summary>
		/// Builds a new collection on every call, listing the three columns with ID first.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_IDVISUALFRAMEWORK};
		}

		protected internal VisualFrameworkStatusBarItem(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// The display name is the Name field rather than the key, so it may be null or empty.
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
		/// Resets Name and IDVisualFramework. m_ID is left unchanged.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_Name = default(string);
			m_IDVisualFramework = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_IDVisualFramework = DWConvertion.ToGuid(dr["IDVisualFramework"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORK)] = m_IDVisualFramework;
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

		public VisualFrameworkStatusBarItems Parent
		{
			get
			{
				OnAccess();
				return (VisualFrameworkStatusBarItems)(m_Parent);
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
			// InconsistentMemberPropertyException; otherwise its Identification is stored and
			// SetChanged is called.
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

		/// <summary>
		/// Returns null while this object has no key yet. Otherwise each read builds a new action
		/// collection owned by this object, filtered on IDVisualFrameworkStatusBarItem equal to the
		/// upper-case key. The second Init argument is true only when the object is not new.
		/// </summary>
		public VisualFrameworkStatusBarItemActions VisualFrameworkStatusBarItemActions
		{
			get
			{
				VisualFrameworkStatusBarItemActions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateVisualFrameworkStatusBarItemActions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDVisualFrameworkStatusBarItem='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
