// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelReplicationItemParameter</c> represents a ModelReplicationItemParameter.
	/// </summary>
	public partial class ModelReplicationItemParameter : DataObjectBase
	{
		/// <summary>
		/// ObjectType and ObjectName both return the class name here. ObjectType is the type key a
		/// history collection passes to SelectHistoryIDs, together with this object's upper-cased
		/// ID.
		/// </summary>
		internal const string CLASSNAME = "ModelReplicationItemParameter";
		internal const string OBJECT_TYPE = "ModelReplicationItemParameter";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPLICATIONITEM = "IDReplicationItem";
		internal const string MEMBER_ORDINAL = "Ordinal";
		internal const string MEMBER_VALUE = "Value";

		private Guid m_ID;
		private Guid m_IDReplicationItem;
		private int m_Ordinal;
		/// <summary>
		/// m_Value has no initializer, so Value is null on a new object until it is set or
		/// refreshed.
		/// </summary>
		private string m_Value;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDReplicationItem
		{
			get { return MEMBER_IDREPLICATIONITEM; }
		}

		public static string Property_Ordinal
		{
			get { return MEMBER_ORDINAL; }
		}

		public static string Property_Value
		{
			get { return MEMBER_VALUE; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// A new collection with the four columns is built on each call, in the same order that
			// UpdateMember writes them.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPLICATIONITEM, MEMBER_ORDINAL, MEMBER_VALUE};
		}

		protected internal ModelReplicationItemParameter(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// This class has no name column, so the text of the ID serves as its identification
			// name.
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

		protected internal override void Clear()
		{
			base.Clear();
			// m_ID survives Clear; the other three fields go back to an empty Guid, 0 and null.
			m_IDReplicationItem = default(Guid);
			m_Ordinal = default(int);
			m_Value = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReplicationItem = DWConvertion.ToGuid(dr["IDReplicationItem"]);
			// A DBNull Ordinal reads as 0 and a DBNull Value reads as null.
			this.m_Ordinal = dr["Ordinal"] is DBNull ? 0 : Convert.ToInt32(dr["Ordinal"]);
			this.m_Value = dr["Value"] is DBNull ? null : dr["Value"].ToString();
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// dt must contain all four columns: IndexOf returns -1 for an absent one and the array
			// write then throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPLICATIONITEM)] = m_IDReplicationItem;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// True is returned whenever nothing needs writing, either because the object is
			// invalid or because it is neither checked out nor new. False comes only from a failed
			// Update.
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

		public ModelReplicationItemParameters Parent
		{
			get
			{
				OnAccess();
				// The cast throws InvalidCastException if the parent is another kind of
				// collection.
				return (ModelReplicationItemParameters)(m_Parent);
			}
		}

		public ModelReplicationItemParameterHistories History
		{
			get
			{
				// Each read asks the factory for a fresh histories collection built from this
				// object and its Root; nothing is cached on the parameter.
				return this.Root().Factory.CreateModelReplicationItemParameterHistories(this.Root(), this);
			}
		}

		public Guid IDReplicationItem
		{
			get
			{
				OnAccess();
				return m_IDReplicationItem;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// IDReplicationItem is a raw ID. It has no object property and no Root check,
				// unlike ModelReplication on ModelReplicationItem.
				if ((CanChange(true)))
				{
					this.m_IDReplicationItem = value;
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

		public string Value
		{
			get
			{
				OnAccess();
				return m_Value;
			}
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
