// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ApplicationPlanningDefinition</c> represents a ApplicationPlanningDefinition.
	/// </summary>
	public partial class ApplicationPlanningDefinition : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text here.
		/// </summary>
		internal const string CLASSNAME = "ApplicationPlanningDefinition";
		internal const string OBJECT_TYPE = "ApplicationPlanningDefinition";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These six names drive DataMembers and UpdateMember. RefreshMember repeats them as
		/// literals.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDAPPLICATIONPLANNING = "IDApplicationPlanning";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_XML = "XML";
		internal const string MEMBER_IDXMLDEFINITION = "IDXMLDefinition";

		private Guid m_ID;
		private Guid m_IDApplicationPlanning;
		/// <summary>
		/// Name starts as an empty string, while Description and XML start as null. Clear and a
		/// DBNull column set all three to null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private string m_XML;
		private Guid m_IDXMLDefinition;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDApplicationPlanning
		{
			get { return MEMBER_IDAPPLICATIONPLANNING; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_XML
		{
			get { return MEMBER_XML; }
		}

		public static string Property_IDXMLDefinition
		{
			get { return MEMBER_IDXMLDEFINITION; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// A new collection is built per call, listing all six columns in declaration order.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDAPPLICATIONPLANNING, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_XML, MEMBER_IDXMLDEFINITION};
		}

		protected internal ApplicationPlanningDefinition(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// The display name is the Name field, which may be null.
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
			// Resets every data member except m_ID, which keeps its value.
			base.Clear();
			m_IDApplicationPlanning = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_XML = default(string);
			m_IDXMLDefinition = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDApplicationPlanning = DWConvertion.ToGuid(dr["IDApplicationPlanning"]);
			// Each of the three text columns turns DBNull into null, not an empty string.
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_XML = dr["XML"] is DBNull ? null : dr["XML"].ToString();
			this.m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// dt must contain all six columns, because a missing one gives index -1 and the write
			// throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONPLANNING)] = m_IDApplicationPlanning;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_XML)] = m_XML;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = m_IDXMLDefinition;
		}

		/// <summary>
		/// Returns false only when a valid object that is checked out or new fails
		/// Update(throwException). Every other case returns true.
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
				// Read without OnAccess, unlike the other properties.
				return m_ID;
			}
		}

		public ApplicationPlanningDefinitions Parent
		{
			get
			{
				OnAccess();
				// The explicit cast throws if the parent is another type. Null passes through
				// unchanged.
				return (ApplicationPlanningDefinitions)(m_Parent);
			}
		}

		public ApplicationPlanningDefinitionHistories History
		{
			get
			{
				// Each read creates a new history collection from the factory, passing the root
				// and this object.
				return this.Root().Factory.CreateApplicationPlanningDefinitionHistories(this.Root(), this);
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
				// The Guid setter stores any value, with no root check. Use the
				// ApplicationPlanning setter for that check.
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
				// An empty key returns null without a lookup.
				if (m_IDApplicationPlanning != System.Guid.Empty)
				{
					// The cache is tried first. A miss, or an object of another type, leads to a
					// query.
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDApplicationPlanning);
					if (ic is ApplicationPlanning)
					{
						return (ApplicationPlanning)ic;
					}
					// The query is a parentless collection filtered on ID with the key in upper
					// case, then indexed by the key.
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
					if (value == null)
					{
						// Null unlinks by storing Guid.Empty.
						this.m_IDApplicationPlanning = System.Guid.Empty;
					}
					else
					{
						// A planning from another root throws before the key changes, so the old
						// link remains.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDApplicationPlanning = value.Identification();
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
					// When CanChange(true) is false, the value is dropped and SetChanged is
					// skipped.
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

		public string XML
		{
			get
			{
				OnAccess();
				return m_XML;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					// The XML text is stored as given. Nothing in this class parses or checks it.
					this.m_XML = value;
					SetChanged();
				}
			}
		}

		public Guid IDXMLDefinition
		{
			get
			{
				OnAccess();
				return m_IDXMLDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					// Stored as a plain Guid. This class has no property that resolves it to an
					// object.
					this.m_IDXMLDefinition = value;
					SetChanged();
				}
			}
		}
	}
}
