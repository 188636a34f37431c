// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>VisualFrameworkRoleSetting</c> represents a VisualFrameworkRoleSetting.
	/// </summary>
	public partial class VisualFrameworkRoleSetting : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text, so ObjectName and ObjectType return equal
		/// strings.
		/// </summary>
		internal const string CLASSNAME = "VisualFrameworkRoleSetting";
		internal const string OBJECT_TYPE = "VisualFrameworkRoleSetting";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDSETTING = "IDSetting";
		internal const string MEMBER_VALUE = "Value";

		private Guid m_ID;
		private Guid m_IDRole;
		private Guid m_IDSetting;
		/// <summary>
		/// There is no initializer, so a new object reports a null Value until it is set or a row
		/// is read.
		/// </summary>
		private string m_Value;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDRole
		{
			get { return MEMBER_IDROLE; }
		}

		public static string Property_IDSetting
		{
			get { return MEMBER_IDSETTING; }
		}

		public static string Property_Value
		{
			get { return MEMBER_VALUE; }
		}

		/// <summary>
		/// Builds a new collection on every call, in the order ID, IDRole, IDSetting, Value.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDROLE, MEMBER_IDSETTING, MEMBER_VALUE};
		}

		protected internal VisualFrameworkRoleSetting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// There is no name column, so the key's string form serves as the display name.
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
		/// Resets every field except m_ID. Value goes back to null.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDRole = default(Guid);
			m_IDSetting = default(Guid);
			m_Value = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			this.m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]);
			// DBNull becomes null. Any other value is stored through ToString, so a non-text
			// column would arrive as its text form.
			this.m_Value = dr["Value"] is DBNull ? null : dr["Value"].ToString();
		}

		/// <summary>
		/// Every MEMBER_ column must be present in dt, because IndexOf returns -1 for a missing
		/// name and the write would then throw.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
		}

		/// <summary>
		/// Writes this object alone, and only when it is valid and checked out or new. A failed
		/// Update returns false; every other path returns true.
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

		public VisualFrameworkRoleSettings Parent
		{
			get
			{
				OnAccess();
				return (VisualFrameworkRoleSettings)(m_Parent);
			}
		}

		/// <summary>
		/// Each read creates a new history collection from the factory.
		/// </summary>
		public VisualFrameworkRoleSettingHistories History
		{
			get
			{
				return this.Root().Factory.CreateVisualFrameworkRoleSettingHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// IDRole is exposed only as a raw Guid here. Unlike IDSetting, no object-valued property
		/// resolves it in this class.
		/// </summary>
		public Guid IDRole
		{
			get
			{
				OnAccess();
				return m_IDRole;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDRole = value;
					SetChanged();
				}
			}
		}

		public Guid IDSetting
		{
			get
			{
				OnAccess();
				return m_IDSetting;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDSetting = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// An empty key gives null, and a cached Setting is returned directly. Otherwise a Settings
		/// collection filtered on the upper-case key is loaded, and the entry for that key is
		/// returned.
		/// </summary>
		public Setting Setting
		{
			get
			{
				if (m_IDSetting != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDSetting);
					if (ic is Setting)
					{
						return (Setting)ic;
					}
					Settings parent = this.Root().Factory.CreateSettings(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDSetting.ToString().ToUpper() + @"'");
					return parent[m_IDSetting];
				}
				return null;
			}
			// Assigning null clears IDSetting. A Setting from a different root throws before any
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
						this.m_IDSetting = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDSetting = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public string Value
		{
			get
			{
				OnAccess();
				return m_Value;
			}
			// Null is accepted and stored as is. RefreshMember also produces null for a DBNull
			// column.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Value = value;
					SetChanged();
				}
			}
		}
	}
}
