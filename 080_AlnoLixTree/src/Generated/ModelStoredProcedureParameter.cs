// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelStoredProcedureParameter</c> represents a ModelStoredProcedureParameter.
	/// </summary>
	public partial class ModelStoredProcedureParameter : DataObjectBase
	{
		internal const string CLASSNAME = "ModelStoredProcedureParameter";
		internal const string OBJECT_TYPE = "ModelStoredProcedureParameter";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These are the column names of the backing table. DataMembers, UpdateMember and the
		/// Property_ getters use the constants, but RefreshMember repeats the names as literals, so
		/// renaming a column means changing both.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDDATATYPE = "IDDataType";
		internal const string MEMBER_IDMODELSTOREDPROCEDURE = "IDModelStoredProcedure";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ORDINAL = "Ordinal";
		internal const string MEMBER_DIRECTION = "Direction";
		internal const string MEMBER_DEFAULTVALUE = "DefaultValue";

		private Guid m_ID;
		private Guid m_IDDataType;
		private Guid m_IDModelStoredProcedure;
		/// <summary>
		/// A fresh object starts with an empty Name, but Clear and a DBNull column both set it to
		/// null, so code reading Name or IdentificationName must allow null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private int m_Ordinal;
		private int m_Direction;
		private string m_DefaultValue;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDDataType
		{
			get { return MEMBER_IDDATATYPE; }
		}

		public static string Property_IDModelStoredProcedure
		{
			get { return MEMBER_IDMODELSTOREDPROCEDURE; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_Ordinal
		{
			get { return MEMBER_ORDINAL; }
		}

		public static string Property_Direction
		{
			get { return MEMBER_DIRECTION; }
		}

		public static string Property_DefaultValue
		{
			get { return MEMBER_DEFAULTVALUE; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// A new StringCollection is built on each call, listing the eight members in the order
			// UpdateMember writes them. A new member needs an entry here and also in
			// RefreshMember, UpdateMember and Clear.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDDATATYPE, MEMBER_IDMODELSTOREDPROCEDURE, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ORDINAL, MEMBER_DIRECTION, MEMBER_DEFAULTVALUE};
		}

		protected internal ModelStoredProcedureParameter(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Base state is cleared first, then each member except m_ID is reset to its default, so
		/// Identification() and ID return the same Guid after Clear as before.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDDataType = default(Guid);
			m_IDModelStoredProcedure = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_Ordinal = default(int);
			m_Direction = default(int);
			m_DefaultValue = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDDataType = DWConvertion.ToGuid(dr["IDDataType"]);
			this.m_IDModelStoredProcedure = DWConvertion.ToGuid(dr["IDModelStoredProcedure"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			// A DBNull Ordinal or Direction becomes 0. Anything else goes through Convert.ToInt32,
			// so a stored long 3 or the string "3" both give 3, and a value above Int32.MaxValue
			// throws OverflowException.
			this.m_Ordinal = dr["Ordinal"] is DBNull ? 0 : Convert.ToInt32(dr["Ordinal"]);
			this.m_Direction = dr["Direction"] is DBNull ? 0 : Convert.ToInt32(dr["Direction"]);
			this.m_DefaultValue = dr["DefaultValue"] is DBNull ? null : dr["DefaultValue"].ToString();
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value goes to the index of its column in dt. If dt lacks a column, IndexOf
			// returns -1 and the write throws IndexOutOfRangeException, so the table must hold
			// every name from DataMembers.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDDATATYPE)] = m_IDDataType;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELSTOREDPROCEDURE)] = m_IDModelStoredProcedure;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
			arr[dt.Columns.IndexOf(MEMBER_DIRECTION)] = m_Direction;
			arr[dt.Columns.IndexOf(MEMBER_DEFAULTVALUE)] = m_DefaultValue;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Returns false only when the object is valid, checked out or new, and
			// Update(throwException) returns false. An invalid object, or one that is neither
			// checked out nor new, gets true without Update being called.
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

		public ModelStoredProcedureParameters Parent
		{
			get
			{
				OnAccess();
				// The explicit cast gives null when m_Parent is null and throws
				// InvalidCastException if the object was built with a collection of another type.
				return (ModelStoredProcedureParameters)(m_Parent);
			}
		}

		public ModelStoredProcedureParameterHistories History
		{
			get
			{
				// Each read asks the root's factory again, passing the root and this object, so
				// keep the result if it is used more than once.
				return this.Root().Factory.CreateModelStoredProcedureParameterHistories(this.Root(), this);
			}
		}

		public Guid IDDataType
		{
			get
			{
				OnAccess();
				return m_IDDataType;
			}
			set
			{
				// Every setter here follows this pattern: OnAccess runs first only when the root
				// allows it, and when CanChange(true) returns false the value is not stored,
				// SetChanged is not called and no exception is raised.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDDataType = value;
					SetChanged();
				}
			}
		}

		public Guid IDModelStoredProcedure
		{
			get
			{
				OnAccess();
				return m_IDModelStoredProcedure;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelStoredProcedure = value;
					SetChanged();
				}
			}
		}

		public ModelStoredProcedure ModelStoredProcedure
		{
			get
			{
				// Guid.Empty stands for no linked procedure and yields null; unlike the
				// IDModelStoredProcedure getter, this reads the field without calling OnAccess
				// first.
				if (m_IDModelStoredProcedure != System.Guid.Empty)
				{
					// The root's cache is tried first. Only if it holds no ModelStoredProcedure
					// under this Guid is a collection created with a null parent and this object's
					// read-only flag, filtered on the upper-cased ID and indexed by the same Guid.
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelStoredProcedure);
					if (ic is ModelStoredProcedure)
					{
						return (ModelStoredProcedure)ic;
					}
					ModelStoredProcedures parent = this.Root().Factory.CreateModelStoredProcedures(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelStoredProcedure.ToString().ToUpper() + @"'");
					return parent[m_IDModelStoredProcedure];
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
					// Null clears the link to Guid.Empty. An object from another root throws
					// before anything is stored, reporting both roots' CosID; otherwise the linked
					// object's Identification() is kept. SetChanged runs after either assignment.
					if (value == null)
					{
						this.m_IDModelStoredProcedure = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelStoredProcedure = value.Identification();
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

		public int Ordinal
		{
			get
			{
				OnAccess();
				return m_Ordinal;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Ordinal = value;
					SetChanged();
				}
			}
		}

		public int Direction
		{
			get
			{
				OnAccess();
				return m_Direction;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Direction = value;
					SetChanged();
				}
			}
		}

		public string DefaultValue
		{
			get
			{
				OnAccess();
				return m_DefaultValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DefaultValue = value;
					SetChanged();
				}
			}
		}
	}
}
