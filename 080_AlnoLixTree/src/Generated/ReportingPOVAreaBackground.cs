// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingPOVAreaBackground</c> represents a ReportingPOVAreaBackground.
	/// </summary>
	public partial class ReportingPOVAreaBackground : DataObjectBase
	{
		/// <summary>
		/// ObjectType returns OBJECT_TYPE and ObjectName returns CLASSNAME; both hold the same
		/// text.
		/// </summary>
		internal const string CLASSNAME = "ReportingPOVAreaBackground";
		internal const string OBJECT_TYPE = "ReportingPOVAreaBackground";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTING = "IDReporting";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_STREAM = "Stream";

		private Guid m_ID;
		private Guid m_IDReporting;
		/// <summary>
		/// m_Name starts as an empty string for a new object, but Clear and a DBNull Name column
		/// both set it to null, so IdentificationName can return null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		/// <summary>
		/// The byte array is kept by reference: RefreshMember stores the array taken from the row
		/// and the getter and setter pass that same array, so changing its bytes elsewhere alters
		/// the held data without SetChanged.
		/// </summary>
		private byte[] m_Stream;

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

		public static string Property_Stream
		{
			get { return MEMBER_STREAM; }
		}

		/// <summary>
		/// Lists the five columns; RefreshMember, UpdateMember and Clear must be kept in step with
		/// it when a member is added.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPORTING, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_STREAM};
		}

		protected internal ReportingPOVAreaBackground(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// This object identifies itself by Name, read after OnAccess.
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
		/// This override resets everything except m_ID, and leaves m_Name null rather than the
		/// empty-string initial value.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDReporting = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_Stream = default(byte[]);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReporting = DWConvertion.ToGuid(dr["IDReporting"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			// A non-null Stream column is cast straight to byte[], so a column holding any other
			// type throws InvalidCastException here.
			this.m_Stream = dr["Stream"] is DBNull ? null : (byte[])dr["Stream"];
		}

		/// <summary>
		/// Writes by column index; a column name missing from dt gives IndexOf -1 and the write
		/// throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTING)] = m_IDReporting;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_STREAM)] = m_Stream;
		}

		/// <summary>
		/// Saves only when valid and checked out or new; otherwise it returns true without saving.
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

		public ReportingPOVAreaBackgrounds Parent
		{
			get
			{
				OnAccess();
				return (ReportingPOVAreaBackgrounds)(m_Parent);
			}
		}

		public Guid IDReporting
		{
			get
			{
				OnAccess();
				return m_IDReporting;
			}
			// A write first calls OnAccess only when the Root allows it, then takes effect only if
			// CanChange(true) agrees; a refused value is dropped silently.
			set
			{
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
		/// Returns null for Guid.Empty, the cached Reporting if the cache holds one under that ID,
		/// and otherwise looks it up through a new Reportings collection filtered on the
		/// upper-cased ID.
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
				// Null stores Guid.Empty; a Reporting from another Root throws
				// InconsistentMemberPropertyException with both CosIDs, and the field is left as
				// it was.
				if (CanChange(true))
				{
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

		public byte[] Stream
		{
			get
			{
				OnAccess();
				return m_Stream;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Stream = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Yields null while this object's ID is Guid.Empty; otherwise builds a child
		/// ReportingFolders collection filtered on IDReportingPOVAreaBackground, passing !IsNew so
		/// an unsaved object passes false.
		/// </summary>
		public ReportingFolders ReportingFolders
		{
			get
			{
				ReportingFolders collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingFolders(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingPOVAreaBackground='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
