// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingBookReportAction</c> represents a ReportingBookReportAction.
	/// </summary>
	public partial class ReportingBookReportAction : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text; ObjectName returns the first and
		/// ObjectType the second, so both report this type under one name.
		/// </summary>
		internal const string CLASSNAME = "ReportingBookReportAction";
		internal const string OBJECT_TYPE = "ReportingBookReportAction";
		/// <summary>
		/// Because this is false, IsSsoMember reports this type as not an SSO member.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These column names are shared by DataMembers, UpdateMember and the Property_ accessors,
		/// while RefreshMember reads the same names as literals, so a renamed column must be
		/// changed in both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTINGBOOK = "IDReportingBook";
		internal const string MEMBER_IDREPORTINGREPORT = "IDReportingReport";
		internal const string MEMBER_XMLACTION = "XMLAction";
		internal const string MEMBER_IDXMLACTIONDEFINITION = "IDXMLActionDefinition";

		/// <summary>
		/// The getters run OnAccess before reading these fields, except ID, which returns m_ID
		/// directly.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDReportingBook;
		private Guid m_IDReportingReport;
		private string m_XMLAction;
		private Guid m_IDXMLActionDefinition;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDReportingBook
		{
			get { return MEMBER_IDREPORTINGBOOK; }
		}

		public static string Property_IDReportingReport
		{
			get { return MEMBER_IDREPORTINGREPORT; }
		}

		public static string Property_XMLAction
		{
			get { return MEMBER_XMLACTION; }
		}

		public static string Property_IDXMLActionDefinition
		{
			get { return MEMBER_IDXMLACTIONDEFINITION; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// A new StringCollection is built on each call, so a caller that changes the result
			// does not change what later calls return.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPORTINGBOOK, MEMBER_IDREPORTINGREPORT, MEMBER_XMLACTION, MEMBER_IDXMLACTIONDEFINITION};
		}

		protected internal ReportingBookReportAction(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification(System.Guid ID)
		{
			// ID has no public setter, so this internal overload is the way the key returned by
			// Identification() gets set.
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
		/// This type has no name column, so the identification name is the ID's string form.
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

		protected internal override void Clear()
		{
			// Every field but m_ID is reset after the base class clears, so the object keeps its
			// identity.
			base.Clear();
			m_IDReportingBook = default(Guid);
			m_IDReportingReport = default(Guid);
			m_XMLAction = default(string);
			m_IDXMLActionDefinition = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			// Guid columns go through DWConvertion.ToGuid, while XMLAction maps DBNull to null and
			// any other value to its string form.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReportingBook = DWConvertion.ToGuid(dr["IDReportingBook"]);
			this.m_IDReportingReport = DWConvertion.ToGuid(dr["IDReportingReport"]);
			this.m_XMLAction = dr["XMLAction"] is DBNull ? null : dr["XMLAction"].ToString();
			this.m_IDXMLActionDefinition = DWConvertion.ToGuid(dr["IDXMLActionDefinition"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value is written at the index of its column in dt, found by name, so the array
			// follows the table's column order rather than the field order; a column missing from
			// dt gives IndexOf -1 and the assignment throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGBOOK)] = m_IDReportingBook;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGREPORT)] = m_IDReportingReport;
			arr[dt.Columns.IndexOf(MEMBER_XMLACTION)] = m_XMLAction;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLACTIONDEFINITION)] = m_IDXMLActionDefinition;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// False comes back only when Update fails for a valid object that is checked out or
			// new; in every other case nothing is written and the result is true.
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

		public ReportingBookReportActions Parent
		{
			get
			{
				OnAccess();
				// Parent is the collection this object was created in, cast to
				// ReportingBookReportActions.
				return (ReportingBookReportActions)(m_Parent);
			}
		}

		public ReportingBookReportActionHistories History
		{
			get
			{
				// Each read goes through the factory with this Root and this object; nothing is
				// kept in this object between reads.
				return this.Root().Factory.CreateReportingBookReportActionHistories(this.Root(), this);
			}
		}

		public Guid IDReportingBook
		{
			get
			{
				OnAccess();
				return m_IDReportingBook;
			}
			set
			{
				// Setters run OnAccess only when the Root allows it, then store the value and mark
				// the object changed only if CanChange(true) agrees; otherwise the field stays as
				// it was.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingBook = value;
					SetChanged();
				}
			}
		}

		public ReportingBook ReportingBook
		{
			get
			{
				// Resolution runs in order: an empty ID gives null, a ReportingBook found in the
				// Root cache is returned as is, and otherwise a ReportingBooks collection with
				// this object's read-only setting is loaded with a where clause on the upper-cased
				// ID and then indexed by that ID.
				if (m_IDReportingBook != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingBook);
					if (ic is ReportingBook)
					{
						return (ReportingBook)ic;
					}
					ReportingBooks parent = this.Root().Factory.CreateReportingBooks(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingBook.ToString().ToUpper() + @"'");
					return parent[m_IDReportingBook];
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
					// Null unlinks by storing Guid.Empty, so the getter then returns null.
					if (value == null)
					{
						this.m_IDReportingBook = System.Guid.Empty;
					}
					else
					{
						// An object from another Root is refused with an exception carrying both
						// Roots' CosID values.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingBook = value.Identification();
					}
					SetChanged();
				}
			}
		}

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

		public ReportingReport ReportingReport
		{
			get
			{
				// Same resolution as ReportingBook: empty ID, then the Root cache, then a
				// ReportingReports collection filtered on the upper-cased ID.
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

		/// <summary>
		/// XMLAction is stored as plain text; nothing here parses or checks its content.
		/// </summary>
		public string XMLAction
		{
			get
			{
				OnAccess();
				return m_XMLAction;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XMLAction = value;
					SetChanged();
				}
			}
		}

		public Guid IDXMLActionDefinition
		{
			get
			{
				OnAccess();
				return m_IDXMLActionDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDXMLActionDefinition = value;
					SetChanged();
				}
			}
		}
	}
}
