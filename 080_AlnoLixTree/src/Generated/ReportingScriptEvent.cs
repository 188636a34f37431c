// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingScriptEvent</c> represents a ReportingScriptEvent.
	/// </summary>
	public partial class ReportingScriptEvent : DataObjectBase
	{
		internal const string CLASSNAME = "ReportingScriptEvent";
		internal const string OBJECT_TYPE = "ReportingScriptEvent";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";

		/// <summary>
		/// This is the only stored member; it serves as the key and, through IdentificationName,
		/// also as the name.
		/// </summary>
		private Guid m_ID;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID};
		}

		protected internal ReportingScriptEvent(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// There is no name column, so the name is the Guid in its default hyphenated lower-case
		/// text. The collection's name lookup upper-cases both sides, so a Guid string in either
		/// case finds the event.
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
		/// The type has no fields of its own besides m_ID, which is kept, so only base state is
		/// reset.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
		}

		/// <summary>
		/// Same rule as ReportingScript: only a valid object that is checked out or new is written,
		/// and recursive is not read.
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
		/// Explicit cast: a non-null parent of another collection type throws InvalidCastException.
		/// </summary>
		public ReportingScriptEvents Parent
		{
			get
			{
				OnAccess();
				return (ReportingScriptEvents)(m_Parent);
			}
		}

		/// <summary>
		/// Builds a new ReportingScripts collection on every read, filtered on
		/// IDReportingScriptEvent equal to the upper-cased id, with !IsNew as the second argument.
		/// It is null while the id is Guid.Empty.
		/// </summary>
		public ReportingScripts ReportingScripts
		{
			get
			{
				ReportingScripts collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingScripts(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingScriptEvent='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
