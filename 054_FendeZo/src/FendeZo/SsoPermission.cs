/*
 * Represents one SSO permission as a COM data object. It holds a name, a description, an XML
 * definition loaded on demand, an optional reference ID for that definition, and a child
 * SsoRolePermissions collection created on first use. The overrides map it to rows: RefreshMember
 * fills the eager fields, LoadLazy fills XMLDefinition, UpdateMember copies every field into a row
 * array and Clear resets them. Setters pass CanChange before SetChanged, and
 * UpdateWithChildCollections saves the object before its role permissions. Culture-specific name
 * and description come from the XML definition and fall back to the plain values.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;
using System.ComponentModel;
using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.CrossUnion;
using AlnoLix.ServerAPI.SSO;
using AlnoLix.ServerAPI.SSO.Conv;
using AlnoLix.ServerAPI.Module;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Error;
using AlnoLix.ServerAPI.Query;
using AlnoLix.ServerAPI.Tagging;
using AlnoLix.ServerAPI.Transformation;
using AlnoLix.ServerAPI.Module.Helper;
using AlnoLix.Tools;

namespace FendeZo
{
	/// <summary>
	/// Permission object for SSO
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("1b943a93-b30d-4218-ad59-57755f45b99b")]
	[ComVisible(true)]
	[Description("Permission object for SSO")]
	public class SsoPermission : DataObjectBase
	{
		internal const string OBJECT_TYPE = "SsoPermission";
		internal const bool OBJECTGROUP_SSO = true;

		/// <summary>
		/// Column names shared by RefreshMember, LoadLazy and UpdateMember.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_XMLDEFINITION = "XMLDefinition";

		internal const string MEMBER_IDXMLDEFINITION = "IDXMLDefinition";

		Guid m_ID;
		string m_Name = string.Empty;
		string m_Description;
		string m_XMLDefinition;
		/// <summary>
		/// True once XMLDefinition has been read from a row or assigned; after that LoadLazy
		/// reloads it only on a refresh.
		/// </summary>
		bool m_Lazy_XMLDefinition;
		/// <summary>
		/// Guid.Empty stands for a null column, both when reading in RefreshMember and when writing
		/// in UpdateMember.
		/// </summary>
		Guid m_IDXMLDefinition;

		// collections

		SsoRolePermissions m_SsoRolePermissions;

		protected internal SsoPermission(DataCollectionBase Parent, 
			bool ReadOnly) : 
				base(Parent, ReadOnly)
		{}

		// base object must implement methods to return basic identification information

		[ComVisible(false)]
		public override Guid Identification()
		{
			return(m_ID);
		}

		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}

        internal override string IdentificationColumn()
        {
            return (MEMBER_ID);
        }

		internal override bool IsSsoMember()
		{
			return (true);
		}

		internal override bool MultipleParentType()
		{
			return (true);		// no sync for this object
		}

		[ComVisible(false)]
		public override string IdentificationName()
		{
			OnAccess();
			return(m_Name);
		}

        internal override void RefreshMember(DataRow dr)
        {
            m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());

            // Name is cast without a DBNull check, unlike Description, so a row with a null Name
            // throws InvalidCastException.
            m_Name = (string)dr[MEMBER_NAME];
            if (dr[MEMBER_DESCRIPTION] is DBNull == false)
                m_Description = (string)dr[MEMBER_DESCRIPTION];
            else
                m_Description = null;
			if (dr[MEMBER_IDXMLDEFINITION] is DBNull == false)
				m_IDXMLDefinition = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDXMLDEFINITION].ToString());
            else
                m_IDXMLDefinition = Guid.Empty;
        }

		[ComVisible(false)]
		public override string ObjectType()
		{
			return(OBJECT_TYPE);
		}

		[ComVisible(false)]
		public static string ObjectName()
		{
			return(OBJECT_TYPE);
		}

		// empty hooks for base-class

		protected override void RefreshCollections()
		{
			// Compares string forms, so an object with an empty ID skips refreshing; a role
			// permission collection that was never created is left to be built on first access.
			if (ID == Guid.Empty.ToString())
				return;

			if (m_SsoRolePermissions != null)
				m_SsoRolePermissions.ForceRefresh();

		}

		protected override bool MakeNameUnique()
		{
			return(false);
		}

        protected internal override void Clear()
        {
            base.Clear();
            m_Name = string.Empty;
            m_Description = null;
            m_XMLDefinition = null;
            m_Lazy_XMLDefinition = false;
            m_IDXMLDefinition = Guid.Empty;

            // Dropping the child collection makes the next SsoRolePermissions access build it
            // again.
            m_SsoRolePermissions = null;
        }

        protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
        {
            // Loads lazy values first so the array receives the stored XMLDefinition rather than
            // an unloaded null.
            if (!LazyLoaded())
                LoadLazyProperties(true);
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
            arr[dt.Columns.IndexOf(MEMBER_XMLDEFINITION)] = m_XMLDefinition;
            if (m_IDXMLDefinition == Guid.Empty)
                arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = System.DBNull.Value;
            else
                arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = m_IDXMLDefinition;
        }

        protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
        {
			//Make sure that the Property IsValid is called to set the m_Valid flag
			// see Base.IsValid
			if (IsValid)
			{
				// Reads the column when not yet loaded or when refresh is true; with the flag set
				// and refresh false, a value the caller assigned is kept.
				if (m_Lazy_XMLDefinition == false || (m_Lazy_XMLDefinition && refresh == true))
				{
					if (dr[MEMBER_XMLDEFINITION] is System.DBNull == false)
						m_XMLDefinition = (string)dr[MEMBER_XMLDEFINITION];
					else
						m_XMLDefinition = null;
					m_Lazy_XMLDefinition = true;
				}
			}
        }

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// An invalid object returns true without saving anything. A failed self update returns
			// false before any child is touched, and with recursive false only the object itself
			// is saved.
			if (IsValid)
			{
				// update object itself if update is needed
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
						return(false);		// update of parent failed
				}

				// update childs if needed
				if (recursive)
				{
					// trigger childs for update
					if (m_SsoRolePermissions != null && 
						m_SsoRolePermissions.UpdateChilds(recursive, throwException) == false)
						return(false);		// updates failed

				}
			}

			return(true);
		}

		// object specific definitions go here

		/// <summary>
		/// read-only ID of the data object
		/// </summary>
		[DispId(50000)]
		[Description("read-only ID of the data object")]
		public string ID
		{
			get
			{
				// The only getter here that skips OnAccess.
				return(m_ID.ToString());
			}
		}

		/// <summary>
		/// Returns the parent object.
		/// </summary>
		[DispId(50001)]
		[Description("Returns the parent object.")]
		public SsoPermissions Parent
		{
			get
			{
				OnAccess();
				return((SsoPermissions)m_Parent);
			}
		}

		/// <summary>
		/// return the SsoPermissionHistories collection
		/// </summary>
		[DispId(50002)]
		[Description("return the SsoPermissionHistories collection")]
		public SsoPermissionHistories History
		{
			get
			{
				try
				{
					// A new history collection is built on every access; nothing is cached.
					SsoPermissionHistories obj =
						new SsoPermissionHistories(Root);
					obj.Init(this);
					return(obj);
				}
				catch(Exception e)
				{
					throw(new COMTreeException(e));
				}
			}
		}
		

		[DispId(110)]
		[Description("Name of the SSO Permission")]
		public string Name
		{
			get
			{
				OnAccess();
				return(m_Name);
			}
			set
			{
				// When CanChange returns false the value is dropped without an error, as in the
				// other setters.
				if (CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
		}
		[DispId(120)]
		[Description("Description of the SSO permission")]
		public string Description
		{
			get
			{
				OnAccess();
				return(m_Description);
			}
			set
			{
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}

		[DispId(130)]
		[Description("XML document containing the language specific display names and the value range")]
		public string XMLDefinition
		{
			get
			{
				try
				{
					// After the access check, the lazy load runs only when neither this field's
					// flag nor the base's lazy state shows it loaded.
					OnAccess();

					// refresh the data of the property
					if (!m_Lazy_XMLDefinition && !LazyLoaded())
						LoadLazyProperties(true);

					// lazy properties
					return(m_XMLDefinition);
				}
				catch(Exception e)
				{
					throw(new COMTreeException(e));
				}
			}
			set
			{
				if (CanChange(true))
				{
					m_XMLDefinition = value;
					// Setting the flag keeps a later LoadLazy without refresh from replacing the
					// assigned value.
					m_Lazy_XMLDefinition = true;
					SetChanged();
				}
			}
		}

		[DispId(140)]
		[Description("Referenced ID of the XML definition")]
		public string IDXMLDefinition
        {
			get
			{
				OnAccess();
				return(m_IDXMLDefinition.ToString());
			}
			set
			{
				if (CanChange(true))
				{
					// A malformed or null string throws from the Guid constructor; this setter has
					// no try block, so that exception is not wrapped as COMTreeException.
					m_IDXMLDefinition = new Guid(value);
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns the main SsoRolePermissions collection.
		/// </summary>
		[DispId(114400)]
		[Description("Returns the main SsoRolePermissions collection.")]
		public SsoRolePermissions SsoRolePermissions
		{
			get
			{
				try
				{
					if (m_SsoRolePermissions == null)
					{
						// An object with an empty ID gets null; otherwise the collection is
						// created once, filtered on IDPerm equal to the upper-case ID, and reused
						// until Clear.
						if (Identification() != Guid.Empty)
						{
							m_SsoRolePermissions = Root.Factory.
								CreateSsoRolePermissions(this, IsReadOnly);
							m_SsoRolePermissions.Init(WC_PREFIX + "IDPerm='" + 
								Identification().ToString().ToUpper() + "'");
						}
					}
					return(m_SsoRolePermissions);
				}
				catch(Exception e)
				{
					throw(new COMTreeException(e));
				}
			}
		}

		[DispId(50100)]
		[Description("Return the culture specific name of the object.")]
		public string NameByCulture(string Culture)
		{
			// Reading XMLDefinition may trigger the lazy load; a null result from PermissionXML
			// falls back to Name.
			string XMLdef = PermissionXML.Name(XMLDefinition, Culture);
			if (XMLdef == null)
				XMLdef = Name;
			return XMLdef;
		}

		[DispId(50101)]
		[Description("Return the culture specific description of the object.")]
		public string DescriptionByCulture(string Culture)
		{
			// Same pattern: a null from PermissionXML falls back to Description, which may itself
			// be null.
			string FDesc = PermissionXML.Description(XMLDefinition, Culture);

			if (FDesc == null)
				FDesc = Description;
			return FDesc;
		}
	}
}
