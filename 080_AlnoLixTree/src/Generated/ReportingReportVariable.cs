// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingReportVariable</c> represents a ReportingReportVariable.
	/// </summary>
	public partial class ReportingReportVariable : DataObjectBase
	{
		/// <summary>
		/// ObjectType and ObjectName return these names, and IsSsoMember returns false.
		/// </summary>
		internal const string CLASSNAME = "ReportingReportVariable";
		internal const string OBJECT_TYPE = "ReportingReportVariable";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// UpdateMember, DataMembers and the Property_ accessors use these column names.
		/// RefreshMember repeats them as literals, so the two must stay in step.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTINGREPORT = "IDReportingReport";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_PERSISTENCY = "Persistency";

		private Guid m_ID;
		private Guid m_IDReportingReport;
		/// <summary>
		/// A new object starts with an empty name, but Clear sets it to null and so does a DBNull
		/// column. IdentificationName can therefore return either "" or null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private int m_Persistency;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDReportingReport
		{
			get { return MEMBER_IDREPORTINGREPORT; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_Persistency
		{
			get { return MEMBER_PERSISTENCY; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPORTINGREPORT, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_PERSISTENCY};
		}

		protected internal ReportingReportVariable(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// The variable's Name serves as its display name, read after OnAccess.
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
		/// m_ID is kept. The name becomes null, not the "" it starts with, and Persistency becomes
		/// 0.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDReportingReport = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_Persistency = default(int);
		}

		/// <summary>
		/// DBNull in Name or Description gives null, and DBNull in Persistency gives 0. Other
		/// Persistency values go through Convert.ToInt32, which rounds fractional values half to
		/// even, so 2.5 becomes 2.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReportingReport = DWConvertion.ToGuid(dr["IDReportingReport"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_Persistency = dr["Persistency"] is DBNull ? 0 : Convert.ToInt32(dr["Persistency"]);
		}

		/// <summary>
		/// The table must hold all five columns, because a missing one gives index -1 and the write
		/// throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGREPORT)] = m_IDReportingReport;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_PERSISTENCY)] = m_Persistency;
		}

		/// <summary>
		/// Writes only this object, and only when it is valid and either checked out or new. It
		/// returns false just when Update fails.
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
		/// Returns m_ID directly, without OnAccess.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ReportingReportVariables Parent
		{
			get
			{
				OnAccess();
				return (ReportingReportVariables)(m_Parent);
			}
		}

		/// <summary>
		/// A new history collection is created on every read, parented to this variable.
		/// </summary>
		public ReportingReportVariableHistories History
		{
			get
			{
				return this.Root().Factory.CreateReportingReportVariableHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// The value is stored and marked changed only if CanChange(true) passes. Otherwise it is
		/// silently ignored.
		/// </summary>
		public Guid IDReportingReport
		{
			get
			{
				OnAccess();
				return m_IDReportingReport;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingReport = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Guid.Empty returns null. A cached ReportingReport is used when present. Otherwise a
		/// parentless ReportingReports with this read-only flag is loaded by the upper-cased ID and
		/// indexed with it.
		/// </summary>
		public ReportingReport ReportingReport
		{
			get
			{
				if (m_IDReportingReport != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingReport);
					if (ic is ReportingReport)
					{
						return (ReportingReport)ic;
					}
					ReportingReports parent = this.Root().Factory.CreateReportingReports(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingReport.ToString().ToUpper() + @"'");
					return parent[m_IDReportingReport];
				}
				return null;
			}
			// Null stores Guid.Empty. A report from another Root throws
			// InconsistentMemberPropertyException, and nothing is stored.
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
						this.m_IDReportingReport = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingReport = value.Identification();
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

		/// <summary>
		/// Stored as any int, and 0 is also the value for a database null and after Clear.
		/// </summary>
		public int Persistency
		{
			get
			{
				OnAccess();
				return m_Persistency;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Persistency = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while the ID is empty. Otherwise every read builds a new collection
		/// parented to this variable, filtered on IDReportingReportVariable equal to the
		/// upper-cased ID. The second Init argument is false for a new object.
		/// </summary>
		public ReportingReportVariableVars ReportingReportVariableVars
		{
			get
			{
				ReportingReportVariableVars collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingReportVariableVars(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingReportVariable='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
