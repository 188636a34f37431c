// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelAttribute</c> represents a ModelAttribute.
	/// </summary>
	public partial class ModelAttribute : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE are what ObjectName and ObjectType return; OBJECTGROUP_SSO
		/// makes IsSsoMember return false.
		/// </summary>
		internal const string CLASSNAME = "ModelAttribute";
		internal const string OBJECT_TYPE = "ModelAttribute";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These seven names are the columns for DataMembers, IdentificationColumn and
		/// UpdateMember; RefreshMember reads the same columns by literal name.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODEL = "IDModel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_DEFAULTVALUE = "DefaultValue";
		internal const string MEMBER_ONLYOFFLINE = "OnlyOffline";
		internal const string MEMBER_ISNUMERIC = "IsNumeric";

		private Guid m_ID;
		private Guid m_IDModel;
		private string m_Name = "";
		private string m_Description;
		private string m_DefaultValue;
		/// <summary>
		/// These flags are false on a new object, after Clear, and when the column holds NULL.
		/// </summary>
		private bool m_OnlyOffline;
		private bool m_IsNumeric;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDModel
		{
			get { return MEMBER_IDMODEL; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_DefaultValue
		{
			get { return MEMBER_DEFAULTVALUE; }
		}

		public static string Property_OnlyOffline
		{
			get { return MEMBER_ONLYOFFLINE; }
		}

		public static string Property_IsNumeric
		{
			get { return MEMBER_ISNUMERIC; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODEL, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_DEFAULTVALUE, MEMBER_ONLYOFFLINE, MEMBER_ISNUMERIC};
		}

		protected internal ModelAttribute(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// All members except m_ID are reset: IDModel to Guid.Empty, the three strings to null and
		/// both flags to false.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModel = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_DefaultValue = default(string);
			m_OnlyOffline = default(bool);
			m_IsNumeric = default(bool);
		}

		/// <summary>
		/// Strings keep null for NULL columns, while the two flags fall back to false.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_DefaultValue = dr["DefaultValue"] is DBNull ? null : dr["DefaultValue"].ToString();
			// The DBNull check comes before DWConvertion.ToBoolean, so a NULL flag never reaches
			// the conversion and reads as false.
			this.m_OnlyOffline = dr["OnlyOffline"] is DBNull ? false : DWConvertion.ToBoolean(dr["OnlyOffline"]);
			this.m_IsNumeric = dr["IsNumeric"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsNumeric"]);
		}

		/// <summary>
		/// Writes all seven members into the slots named by the table's columns; any missing column
		/// yields index -1 and an exception.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_DEFAULTVALUE)] = m_DefaultValue;
			arr[dt.Columns.IndexOf(MEMBER_ONLYOFFLINE)] = m_OnlyOffline;
			arr[dt.Columns.IndexOf(MEMBER_ISNUMERIC)] = m_IsNumeric;
		}

		/// <summary>
		/// A valid object that is checked out or new is saved through Update; in any other state
		/// this returns true with nothing saved.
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

		public ModelAttributes Parent
		{
			get
			{
				OnAccess();
				return (ModelAttributes)(m_Parent);
			}
		}

		/// <summary>
		/// Every read creates a new history collection for this attribute through the root's
		/// factory.
		/// </summary>
		public ModelAttributeHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelAttributeHistories(this.Root(), this);
			}
		}

		public Guid IDModel
		{
			get
			{
				OnAccess();
				return m_IDModel;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModel = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// An empty IDModel gives null; otherwise a cached Model is used if present, else a Models
		/// collection filtered by the uppercase ID is loaded and indexed by that ID.
		/// </summary>
		public Model Model
		{
			get
			{
				if (m_IDModel != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModel);
					if (ic is Model)
					{
						return (Model)ic;
					}
					// The fallback collection has a null parent and takes this attribute's
					// read-only flag.
					Models parent = this.Root().Factory.CreateModels(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModel.ToString().ToUpper() + @"'");
					return parent[m_IDModel];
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
						this.m_IDModel = System.Guid.Empty;
					}
					else
					{
						// Linking to a model from another root throws, and m_IDModel stays
						// unchanged.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModel = value.Identification();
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

		public string DefaultValue
		{
			get
			{
				OnAccess();
				return m_DefaultValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DefaultValue = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// OnAccess runs before the read; the setter calls it only when the root allows, and stores
		/// the flag only if CanChange(true) succeeds.
		/// </summary>
		public bool OnlyOffline
		{
			get
			{
				OnAccess();
				return m_OnlyOffline;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_OnlyOffline = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Same rules as OnlyOffline: a NULL column reads as false, and a refused change is neither
		/// stored nor marked.
		/// </summary>
		public bool IsNumeric
		{
			get
			{
				OnAccess();
				return m_IsNumeric;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsNumeric = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Null while this attribute has no ID; otherwise a new collection filtered by
		/// IDModelAttribute, not IDModel, is built on each read.
		/// </summary>
		public ModelAttributeTableMaps ModelAttributeTableMaps
		{
			get
			{
				ModelAttributeTableMaps collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelAttributeTableMaps(this, this.IsReadOnly);
					// Filter example: an ID of ab12cd34-5e6f-7a8b-9c0d-1e2f3a4b5c6d gives
					// IDModelAttribute='AB12CD34-5E6F-7A8B-9C0D-1E2F3A4B5C6D', and the second
					// argument is false for a new attribute.
					collection.Init(WC_PREFIX + @"IDModelAttribute='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Same pattern keyed on IDModelAttribute; each read calls the factory and Init again, so
		/// callers should keep the result instead of reading the property repeatedly.
		/// </summary>
		public ModelMemberAttributeValues ModelMemberAttributeValues
		{
			get
			{
				ModelMemberAttributeValues collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelMemberAttributeValues(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModelAttribute='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
