// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingScript</c> represents a ReportingScript.
	/// </summary>
	public partial class ReportingScript : DataObjectBase
	{
		/// <summary>
		/// ObjectName returns CLASSNAME and ObjectType returns OBJECT_TYPE; the two hold the same
		/// text.
		/// </summary>
		internal const string CLASSNAME = "ReportingScript";
		internal const string OBJECT_TYPE = "ReportingScript";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These are the column names that DataMembers lists, that UpdateMember finds with IndexOf
		/// and that the Property_ accessors return. RefreshMember spells the same names as
		/// literals, so a rename must change both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTING = "IDReporting";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDREPORTINGSCRIPTLANGUAGE = "IDReportingScriptLanguage";
		internal const string MEMBER_IDREPORTINGSCRIPTEVENT = "IDReportingScriptEvent";
		internal const string MEMBER_SCRIPT = "Script";

		private Guid m_ID;
		private Guid m_IDReporting;
		/// <summary>
		/// Starts as an empty string, so IdentificationName gives "" for a fresh object. Clear and
		/// a DBNull Name column both set it to null instead.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private Guid m_IDReportingScriptLanguage;
		private Guid m_IDReportingScriptEvent;
		private string m_Script;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDReporting
		{
			get { return MEMBER_IDREPORTING; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_IDReportingScriptLanguage
		{
			get { return MEMBER_IDREPORTINGSCRIPTLANGUAGE; }
		}

		public static string Property_IDReportingScriptEvent
		{
			get { return MEMBER_IDREPORTINGSCRIPTEVENT; }
		}

		public static string Property_Script
		{
			get { return MEMBER_SCRIPT; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Lists all seven members in declaration order, with ID first.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPORTING, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_IDREPORTINGSCRIPTLANGUAGE, MEMBER_IDREPORTINGSCRIPTEVENT, MEMBER_SCRIPT};
		}

		protected internal ReportingScript(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		/// <summary>
		/// This getter and the internal setter below read and write m_ID directly, without calling
		/// OnAccess.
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
		/// Unlike Identification, this calls OnAccess before it returns the name.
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
		/// m_ID is left alone, so the object keeps its identity after Clear while every other
		/// member goes back to its default, which is null or Guid.Empty.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDReporting = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_IDReportingScriptLanguage = default(Guid);
			m_IDReportingScriptEvent = default(Guid);
			m_Script = default(string);
		}

		/// <summary>
		/// Guid columns go through DWConvertion.ToGuid. String columns map DBNull to null and any
		/// other value to its ToString text.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReporting = DWConvertion.ToGuid(dr["IDReporting"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_IDReportingScriptLanguage = DWConvertion.ToGuid(dr["IDReportingScriptLanguage"]);
			this.m_IDReportingScriptEvent = DWConvertion.ToGuid(dr["IDReportingScriptEvent"]);
			this.m_Script = dr["Script"] is DBNull ? null : dr["Script"].ToString();
		}

		/// <summary>
		/// Each value goes into the slot that IndexOf finds for its column name. If a column is
		/// absent, IndexOf returns -1 and the assignment throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTING)] = m_IDReporting;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGSCRIPTLANGUAGE)] = m_IDReportingScriptLanguage;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGSCRIPTEVENT)] = m_IDReportingScriptEvent;
			arr[dt.Columns.IndexOf(MEMBER_SCRIPT)] = m_Script;
		}

		/// <summary>
		/// Writes only this object; the recursive flag is not read. A valid object that is checked
		/// out or new is passed to Update, and false comes back only when Update reports failure.
		/// In every other case, invalid objects included, the result is true.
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
		/// Returns m_ID without calling OnAccess, unlike the other getters.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// The explicit cast throws InvalidCastException when m_Parent is a non-null collection of
		/// another type.
		/// </summary>
		public ReportingScripts Parent
		{
			get
			{
				OnAccess();
				return (ReportingScripts)(m_Parent);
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
				// The setter reloads through OnAccess only when the Root allows it. The value is
				// stored and marked changed only when CanChange(true) returns true; otherwise it
				// is dropped. The same steps guard every setter below.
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

		public Reporting Reporting
		{
			get
			{
				// Guid.Empty means no reference and gives null. The getter does not call OnAccess,
				// so it works from the id held in memory.
				if (m_IDReporting != System.Guid.Empty)
				{
					// The Root cache is tried first. A cached entry of another type is ignored,
					// and the lookup falls through to the database.
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReporting);
					if (ic is Reporting)
					{
						return (Reporting)ic;
					}
					// A Reportings collection with no parent and this object's read-only flag is
					// loaded with a one-row filter. For id 0f8fad5b-d9cb-469f-a165-70867728950e
					// the clause ends in ID='0F8FAD5B-D9CB-469F-A165-70867728950E', and the Guid
					// indexer then picks that member.
					Reportings parent = this.Root().Factory.CreateReportings(null, this.IsReadOnly);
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
					// A null value clears the reference to Guid.Empty. A non-null value from
					// another Root throws before anything is changed.
					if (value == null)
					{
						this.m_IDReporting = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReporting = value.Identification();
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

		public Guid IDReportingScriptLanguage
		{
			get
			{
				OnAccess();
				return m_IDReportingScriptLanguage;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingScriptLanguage = value;
					SetChanged();
				}
			}
		}

		public ReportingScriptLanguage ReportingScriptLanguage
		{
			get
			{
				// Same cache-then-query lookup as Reporting, here for the script language id.
				if (m_IDReportingScriptLanguage != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingScriptLanguage);
					if (ic is ReportingScriptLanguage)
					{
						return (ReportingScriptLanguage)ic;
					}
					ReportingScriptLanguages parent = this.Root().Factory.CreateReportingScriptLanguages(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingScriptLanguage.ToString().ToUpper() + @"'");
					return parent[m_IDReportingScriptLanguage];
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
						this.m_IDReportingScriptLanguage = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingScriptLanguage = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDReportingScriptEvent
		{
			get
			{
				OnAccess();
				return m_IDReportingScriptEvent;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingScriptEvent = value;
					SetChanged();
				}
			}
		}

		public ReportingScriptEvent ReportingScriptEvent
		{
			get
			{
				// Same cache-then-query lookup as Reporting, here for the script event id.
				if (m_IDReportingScriptEvent != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingScriptEvent);
					if (ic is ReportingScriptEvent)
					{
						return (ReportingScriptEvent)ic;
					}
					ReportingScriptEvents parent = this.Root().Factory.CreateReportingScriptEvents(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingScriptEvent.ToString().ToUpper() + @"'");
					return parent[m_IDReportingScriptEvent];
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
						this.m_IDReportingScriptEvent = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingScriptEvent = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public string Script
		{
			get
			{
				OnAccess();
				return m_Script;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Script = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Builds a new collection on every read, filtered on IDReportingScript equal to this
		/// object's upper-cased id. It is null while the id is Guid.Empty.
		/// </summary>
		public ReportingReportScripts ReportingReportScripts
		{
			get
			{
				ReportingReportScripts collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingReportScripts(this, this.IsReadOnly);
					// The second argument is !IsNew, so it is false for a script that has not been
					// saved yet.
					collection.Init(WC_PREFIX + @"IDReportingScript='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
