// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelRuleParameter</c> represents a ModelRuleParameter.
	/// </summary>
	public partial class ModelRuleParameter : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE carry the same text. ObjectType is the value a history
		/// collection passes to its query along with the parent's upper-cased ID.
		/// </summary>
		internal const string CLASSNAME = "ModelRuleParameter";
		internal const string OBJECT_TYPE = "ModelRuleParameter";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These four names feed DataMembers, UpdateMember and the Property_ accessors.
		/// RefreshMember repeats them as literals, so a renamed column must change in both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELRULE = "IDModelRule";
		internal const string MEMBER_IDMODELSQLLIST = "IDModelSQLList";
		internal const string MEMBER_ORDINAL = "Ordinal";

		/// <summary>
		/// m_ID is the identity that Identification and ID return, and Clear keeps it.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDModelRule;
		private Guid m_IDModelSQLList;
		private int m_Ordinal;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDModelRule
		{
			get { return MEMBER_IDMODELRULE; }
		}

		public static string Property_IDModelSQLList
		{
			get { return MEMBER_IDMODELSQLLIST; }
		}

		public static string Property_Ordinal
		{
			get { return MEMBER_ORDINAL; }
		}

		/// <summary>
		/// A fresh collection is built on each call, in the order ID, IDModelRule, IDModelSQLList,
		/// Ordinal.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODELRULE, MEMBER_IDMODELSQLLIST, MEMBER_ORDINAL};
		}

		protected internal ModelRuleParameter(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		/// <summary>
		/// Returns m_ID directly, without the OnAccess call that IdentificationName and the member
		/// getters make first.
		/// </summary>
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
		/// With no name column, the ID's text serves as the name. Guid.ToString gives lower-case
		/// hex with hyphens, unlike the upper-case form used in the lookup filters.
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
		/// base.Clear runs first, then the three data members return to Guid.Empty and 0, while
		/// m_ID stays.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModelRule = default(Guid);
			m_IDModelSQLList = default(Guid);
			m_Ordinal = default(int);
		}

		/// <summary>
		/// A DBNull Ordinal becomes 0, and the Guid columns go through DWConvertion.ToGuid. A
		/// column missing from the row makes the indexer throw ArgumentException.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModelRule = DWConvertion.ToGuid(dr["IDModelRule"]);
			this.m_IDModelSQLList = DWConvertion.ToGuid(dr["IDModelSQLList"]);
			this.m_Ordinal = dr["Ordinal"] is DBNull ? 0 : Convert.ToInt32(dr["Ordinal"]);
		}

		/// <summary>
		/// Values are placed by column position in dt. A missing column gives IndexOf -1, and the
		/// assignment throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELRULE)] = m_IDModelRule;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELSQLLIST)] = m_IDModelSQLList;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
		}

		/// <summary>
		/// Update runs only for a valid object that is checked out or new, and false comes only
		/// from a failed Update. For example, a valid object that is neither checked out nor new
		/// returns true without writing.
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
		/// The cast requires m_Parent to be a ModelRuleParameters; another type there throws
		/// InvalidCastException.
		/// </summary>
		public ModelRuleParameters Parent
		{
			get
			{
				OnAccess();
				return (ModelRuleParameters)(m_Parent);
			}
		}

		/// <summary>
		/// A new history collection is requested from the factory on each read.
		/// </summary>
		public ModelRuleParameterHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelRuleParameterHistories(this.Root(), this);
			}
		}

		public Guid IDModelRule
		{
			get
			{
				OnAccess();
				return m_IDModelRule;
			}
			set
			{
				// OnAccess runs only when the Root allows it. The value is stored and SetChanged
				// called only when CanChange(true) agrees; otherwise the assignment is silently
				// dropped.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelRule = value;
					SetChanged();
				}
			}
		}

		public ModelRule ModelRule
		{
			// The getter reads m_IDModelRule without OnAccess. Guid.Empty yields null. Otherwise a
			// cached ModelRule is returned, and failing that a parentless ModelRules collection is
			// loaded with a filter on the upper-cased ID and indexed by it.
			get
			{
				if (m_IDModelRule != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelRule);
					if (ic is ModelRule)
					{
						return (ModelRule)ic;
					}
					ModelRules parent = this.Root().Factory.CreateModelRules(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelRule.ToString().ToUpper() + @"'");
					return parent[m_IDModelRule];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Null clears the link to Guid.Empty. A ModelRule from another Root throws
				// InconsistentMemberPropertyException with both CosIDs, but only after CanChange
				// has passed.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDModelRule = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelRule = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDModelSQLList
		{
			get
			{
				OnAccess();
				return m_IDModelSQLList;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelSQLList = value;
					SetChanged();
				}
			}
		}

		public ModelSQLList ModelSQLList
		{
			// This follows the same cache-then-collection lookup as ModelRule, against
			// ModelSQLLists.
			get
			{
				if (m_IDModelSQLList != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelSQLList);
					if (ic is ModelSQLList)
					{
						return (ModelSQLList)ic;
					}
					ModelSQLLists parent = this.Root().Factory.CreateModelSQLLists(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelSQLList.ToString().ToUpper() + @"'");
					return parent[m_IDModelSQLList];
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
					if (value == null)
					{
						this.m_IDModelSQLList = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelSQLList = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Ordinal has no range check in the setter and loads as 0 from DBNull.
		/// </summary>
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
	}
}
