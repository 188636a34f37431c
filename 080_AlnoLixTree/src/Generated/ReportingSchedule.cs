// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingSchedule</c> represents a ReportingSchedule.
	/// </summary>
	public partial class ReportingSchedule : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text. ObjectName returns the first without an
		/// instance, and ObjectType returns the second from an instance.
		/// </summary>
		internal const string CLASSNAME = "ReportingSchedule";
		internal const string OBJECT_TYPE = "ReportingSchedule";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These strings double as column names. RefreshMember reads the same literals and
		/// UpdateMember looks columns up by these constants, so both sides must change together.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTING = "IDReporting";
		internal const string MEMBER_IDREPORTINGBOOK = "IDReportingBook";

		private Guid m_ID;
		private Guid m_IDReporting;
		private Guid m_IDReportingBook;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDReporting
		{
			get { return MEMBER_IDREPORTING; }
		}

		public static string Property_IDReportingBook
		{
			get { return MEMBER_IDREPORTINGBOOK; }
		}

		/// <summary>
		/// Builds a new StringCollection on every call, so callers may edit the result freely.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPORTING, MEMBER_IDREPORTINGBOOK};
		}

		protected internal ReportingSchedule(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Internal way to assign the key. The public ID property has no setter.
		/// </summary>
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
		/// Calls OnAccess and returns the key as text in the Guid's default lowercase hyphenated
		/// form. Identification and ID skip OnAccess.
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
		/// base.Clear runs first, then both foreign keys go back to Guid.Empty. m_ID is not reset
		/// here.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDReporting = default(Guid);
			m_IDReportingBook = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReporting = DWConvertion.ToGuid(dr["IDReporting"]);
			this.m_IDReportingBook = DWConvertion.ToGuid(dr["IDReportingBook"]);
		}

		/// <summary>
		/// Places each field at its column's position in arr. If dt has no column of that name,
		/// IndexOf gives -1 and the assignment throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTING)] = m_IDReporting;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGBOOK)] = m_IDReportingBook;
		}

		/// <summary>
		/// Saves only a valid object that is checked out or new; any other object returns true
		/// without saving. false comes only from a failed Update, and ReportingScheduleActivitys is
		/// not saved by this override.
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

		public ReportingSchedules Parent
		{
			get
			{
				OnAccess();
				return (ReportingSchedules)(m_Parent);
			}
		}

		/// <summary>
		/// Every read goes back to the factory with Root and this object, rather than holding a
		/// collection in this object.
		/// </summary>
		public ReportingScheduleHistories History
		{
			get
			{
				return this.Root().Factory.CreateReportingScheduleHistories(this.Root(), this);
			}
		}

		public Guid IDReporting
		{
			get
			{
				OnAccess();
				return m_IDReporting;
			}
			set
			{
				// When Root allows it, OnAccess runs before the write. A refusal from
				// CanChange(true) drops the value without an error; otherwise SetChanged marks the
				// object.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReporting = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Guid.Empty gives null. A Reporting already in the Root cache is returned; otherwise a
		/// parentless Reportings, read-only like this object, is loaded with an ID filter and
		/// indexed by the Guid.
		/// </summary>
		public Reporting Reporting
		{
			get
			{
				if (m_IDReporting != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReporting);
					if (ic is Reporting)
					{
						return (Reporting)ic;
					}
					Reportings parent = this.Root().Factory.CreateReportings(null, this.IsReadOnly);
					// The Guid is upper-cased, so the filter reads
					// ID='3F2504E0-4F89-11D3-9A0C-0305E82C3301' rather than the lowercase ToString
					// form.
					parent.Init(WC_PREFIX + @"ID='" + m_IDReporting.ToString().ToUpper() + @"'");
					return parent[m_IDReporting];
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
					// A null value clears the key to Guid.Empty, after which the Reporting getter
					// returns null.
					if (value == null)
					{
						this.m_IDReporting = System.Guid.Empty;
					}
					else
					{
						// Only a Reporting from this object's Root is accepted. Any other Root
						// throws before the key changes.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReporting = value.Identification();
					}
					SetChanged();
				}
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

		/// <summary>
		/// Same lookup as Reporting, applied to m_IDReportingBook and the ReportingBooks
		/// collection. A cached object of another type falls through to the query.
		/// </summary>
		public ReportingBook ReportingBook
		{
			get
			{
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
					if (value == null)
					{
						this.m_IDReportingBook = System.Guid.Empty;
					}
					else
					{
						// A book from another Root throws before m_IDReportingBook or the changed
						// state is touched.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingBook = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while Identification is Guid.Empty. Otherwise each read builds a fresh
		/// collection with this schedule as parent, filtered on IDReportingSchedule, and passes
		/// !IsNew, which is false for a schedule not yet saved.
		/// </summary>
		public ReportingScheduleActivitys ReportingScheduleActivitys
		{
			get
			{
				ReportingScheduleActivitys collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingScheduleActivitys(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingSchedule='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
