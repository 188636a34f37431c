// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelReplicationItem</c> represents a ModelReplicationItem.
	/// </summary>
	public partial class ModelReplicationItem : DataObjectBase
	{
		/// <summary>
		/// ObjectName returns CLASSNAME and ObjectType returns OBJECT_TYPE; here both are the class
		/// name. ObjectType is also the type key that the history collections of this tree pass to
		/// SelectHistoryIDs.
		/// </summary>
		internal const string CLASSNAME = "ModelReplicationItem";
		internal const string OBJECT_TYPE = "ModelReplicationItem";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// UpdateMember finds its columns through these MEMBER_ names, but RefreshMember spells the
		/// same names as literals, so renaming a column means changing both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELREPLICATION = "IDModelReplication";
		internal const string MEMBER_IDREPLICATIONITEMTYPE = "IDReplicationItemType";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ORDINAL = "Ordinal";
		internal const string MEMBER_OPERATION = "Operation";

		private Guid m_ID;
		private Guid m_IDModelReplication;
		private Guid m_IDReplicationItemType;
		/// <summary>
		/// Only m_Name starts as an empty string. Clear and a DBNull Name column both set it to
		/// null, so Name and IdentificationName can still return null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private int m_Ordinal;
		private string m_Operation;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDModelReplication
		{
			get { return MEMBER_IDMODELREPLICATION; }
		}

		public static string Property_IDReplicationItemType
		{
			get { return MEMBER_IDREPLICATIONITEMTYPE; }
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

		public static string Property_Operation
		{
			get { return MEMBER_OPERATION; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// A new collection is built on each call, listing the seven columns in the same order
			// as the fields and UpdateMember.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODELREPLICATION, MEMBER_IDREPLICATIONITEMTYPE, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ORDINAL, MEMBER_OPERATION};
		}

		protected internal ModelReplicationItem(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// The name is read after OnAccess, the same way the Name getter reads it.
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

		protected internal override void Clear()
		{
			// Base state is cleared first. m_ID is not reset, so the object keeps its identity
			// after Clear while every other field goes back to its default.
			base.Clear();
			m_IDModelReplication = default(Guid);
			m_IDReplicationItemType = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_Ordinal = default(int);
			m_Operation = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			// Guid columns go through DWConvertion.ToGuid. A DBNull text column becomes null and a
			// DBNull Ordinal becomes 0, so a stored Ordinal of 0 and a missing one read back the
			// same.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModelReplication = DWConvertion.ToGuid(dr["IDModelReplication"]);
			this.m_IDReplicationItemType = DWConvertion.ToGuid(dr["IDReplicationItemType"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_Ordinal = dr["Ordinal"] is DBNull ? 0 : Convert.ToInt32(dr["Ordinal"]);
			this.m_Operation = dr["Operation"] is DBNull ? null : dr["Operation"].ToString();
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value is written at its column's position in dt. DataColumnCollection.IndexOf
			// returns -1 for an absent column and the array write then throws, so dt must hold all
			// seven columns.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELREPLICATION)] = m_IDModelReplication;
			arr[dt.Columns.IndexOf(MEMBER_IDREPLICATIONITEMTYPE)] = m_IDReplicationItemType;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
			arr[dt.Columns.IndexOf(MEMBER_OPERATION)] = m_Operation;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// The object is written only when it is valid and is either checked out or new. True
			// is also returned when nothing was written, so a false result means only that Update
			// failed.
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
			// Unlike the other getters, ID does not call OnAccess first.
			get
			{
				return m_ID;
			}
		}

		public ModelReplicationItems Parent
		{
			get
			{
				OnAccess();
				// m_Parent is cast to ModelReplicationItems; a parent of any other collection type
				// makes the cast throw InvalidCastException.
				return (ModelReplicationItems)(m_Parent);
			}
		}

		public Guid IDModelReplication
		{
			get
			{
				OnAccess();
				return m_IDModelReplication;
			}
			set
			{
				// Setters call OnAccess only when the Root allows it. The value is stored and
				// SetChanged is called only when CanChange(true) returns true; otherwise the
				// assignment is dropped without an exception. The other setters of this class
				// follow the same steps.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelReplication = value;
					SetChanged();
				}
			}
		}

		public ModelReplication ModelReplication
		{
			get
			{
				// An empty ID gives null. Otherwise the Root cache is tried first; if the cache
				// has nothing or holds another type, a new parentless ModelReplications collection
				// is loaded with a filter on the upper-cased ID text and indexed by that ID. This
				// getter does not call OnAccess.
				if (m_IDModelReplication != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelReplication);
					if (ic is ModelReplication)
					{
						return (ModelReplication)ic;
					}
					ModelReplications parent = this.Root().Factory.CreateModelReplications(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelReplication.ToString().ToUpper() + @"'");
					return parent[m_IDModelReplication];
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
					// Null clears the link to Guid.Empty. An object from a different Root throws
					// InconsistentMemberPropertyException carrying both CosID values. In every
					// other case only the object's ID is stored.
					if (value == null)
					{
						this.m_IDModelReplication = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelReplication = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDReplicationItemType
		{
			get
			{
				OnAccess();
				return m_IDReplicationItemType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReplicationItemType = value;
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
					// Any int is accepted; there is no range check on Ordinal.
					this.m_Ordinal = value;
					SetChanged();
				}
			}
		}

		public string Operation
		{
			get
			{
				OnAccess();
				return m_Operation;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Operation = value;
					SetChanged();
				}
			}
		}
	}
}
