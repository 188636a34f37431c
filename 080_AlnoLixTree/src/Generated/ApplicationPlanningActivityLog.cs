// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ApplicationPlanningActivityLog</c> represents a ApplicationPlanningActivityLog.
	/// </summary>
	public partial class ApplicationPlanningActivityLog : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text, read through ObjectName() and ObjectType()
		/// respectively.
		/// </summary>
		internal const string CLASSNAME = "ApplicationPlanningActivityLog";
		internal const string OBJECT_TYPE = "ApplicationPlanningActivityLog";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// DataMembers and UpdateMember use these names, while RefreshMember repeats them as
		/// literals, so a rename must change both.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDAPPLICATIONPLANNING = "IDApplicationPlanning";

		private Guid m_ID;
		private Guid m_IDApplicationPlanning;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDApplicationPlanning
		{
			get { return MEMBER_IDAPPLICATIONPLANNING; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// A new collection is built per call, in the order ID, IDApplicationPlanning.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDAPPLICATIONPLANNING};
		}

		protected internal ApplicationPlanningActivityLog(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// With no name column, the display name is the key in Guid text form. OnAccess is
			// still called first, although ID itself never calls it.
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

		protected internal override void Clear()
		{
			// Only the link field is reset. m_ID keeps its value.
			base.Clear();
			m_IDApplicationPlanning = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			// DWConvertion.ToGuid turns each column value into a Guid.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDApplicationPlanning = DWConvertion.ToGuid(dr["IDApplicationPlanning"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// dt must contain both columns, because IndexOf returns -1 for a missing one and the
			// write then throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONPLANNING)] = m_IDApplicationPlanning;
		}

		/// <summary>
		/// Returns false only when the object is valid, checked out or new, and
		/// Update(throwException) fails. Otherwise it returns true.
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
				// Read without OnAccess, unlike IDApplicationPlanning.
				return m_ID;
			}
		}

		public ApplicationPlanningActivityLogs Parent
		{
			get
			{
				OnAccess();
				return (ApplicationPlanningActivityLogs)(m_Parent);
			}
		}

		public Guid IDApplicationPlanning
		{
			get
			{
				OnAccess();
				return m_IDApplicationPlanning;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Any Guid is stored, with no root check and no lookup.
				if ((CanChange(true)))
				{
					this.m_IDApplicationPlanning = value;
					SetChanged();
				}
			}
		}

		public ApplicationPlanning ApplicationPlanning
		{
			get
			{
				// An empty key returns null at once.
				if (m_IDApplicationPlanning != System.Guid.Empty)
				{
					// A cached ApplicationPlanning is returned directly. Otherwise a parentless
					// ApplicationPlannings collection is filtered on the upper-case ID and indexed
					// by the key.
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDApplicationPlanning);
					if (ic is ApplicationPlanning)
					{
						return (ApplicationPlanning)ic;
					}
					ApplicationPlannings parent = this.Root().Factory.CreateApplicationPlannings(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDApplicationPlanning.ToString().ToUpper() + @"'");
					return parent[m_IDApplicationPlanning];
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
					// Null stores Guid.Empty, so the getter returns null afterwards.
					if (value == null)
					{
						this.m_IDApplicationPlanning = System.Guid.Empty;
					}
					else
					{
						// A planning from another root throws before m_IDApplicationPlanning
						// changes.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDApplicationPlanning = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
