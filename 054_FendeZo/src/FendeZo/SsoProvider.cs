/*
 * Registers an SSO provider assembly: a type GUID, the assembly's path and version, its binary
 * image, an XML parameter block and a binary information block. RefreshMember fills every field
 * except the assembly image from a data row; the image is lazy, read by LoadLazy and tracked by
 * m_Lazy_Assembly. UpdateMember triggers lazy loading first when it has not happened, then copies
 * all seven fields into the row array by column name. Setters apply a value only when
 * CanChange(true) succeeds, and then call SetChanged. History builds a new history collection on
 * every access.
 */
using System;
using System.Reflection;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace FendeZo
{
    [Guid("ee8c3bac-bc51-49f3-84e2-8cecc4c8072b")]
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Description("Object to register custom sso authentication assembly DB interface specific")]
    public class SsoProvider : DataObjectBase
    {
        internal const string OBJECT_TYPE = "SsoProvider";		// Klassen-Kennung in Datenbank
		internal const bool OBJECTGROUP_SSO = true;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_SSOTYPE = "SSOType";
		internal const string MEMBER_PATH = "Path";
		internal const string MEMBER_VERSION = "Version";
		internal const string MEMBER_ASSEMBLY = "Assembly";
		internal const string MEMBER_PARAMETER = "Parameter";
		internal const string MEMBER_INFORMATION = "Information";
		private System.Guid m_ID;
		/// <summary>
		/// Starts as an empty string, not null, so Path can be read before any row is loaded.
		/// </summary>
		private string m_Path = string.Empty;
		private string m_Version = string.Empty;
		private System.Guid m_SSOType;
		/// <summary>
		/// Assembly image; it stays null until LoadLazy reads it or the setter assigns it.
		/// </summary>
		private byte[] m_Assembly;
        /// <summary>
        /// True once m_Assembly holds a loaded or assigned value; it stops a later load from
        /// overwriting the value unless a refresh is requested.
        /// </summary>
        private bool m_Lazy_Assembly;
		/// <summary>
		/// Null stands for DBNull in the Parameter column.
		/// </summary>
		private string m_Parameter;
		private byte[] m_Information;

		protected internal SsoProvider(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly){}


		


		#region internal Type processing
		
		[ComVisible(false)]
		override public System.Guid Identification()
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
			return true;
		}

        internal override bool MultipleParentType()
        {
            return true;
        }

		[ComVisible(false)]
		override public string IdentificationName()
		{
			return string.Empty;
		}

		[ComVisible(false)]
		override public string ObjectType()
		{
			return "SsoProvider";
		}

		[ComVisible(false)]
		public static string ObjectName()
		{
			return "SsoProvider";
		}
		
									
		protected override void RefreshCollections()
		{
		}

		
		protected override bool MakeNameUnique()
		{
			// no unique name check here.
			return false;
		}


		/// <summary>
		/// Resets the type, path, version and parameter; m_Assembly, m_Information and
		/// m_Lazy_Assembly are not touched here.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_SSOType = new System.Guid();
			m_Path = string.Empty;
			m_Version = string.Empty;
			m_Parameter = null;
		}

		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_SSOType = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_SSOTYPE].ToString());
			// A direct cast, so a DBNull cell in Path, Version or Information throws
			// InvalidCastException, whereas Parameter is checked for DBNull first.
			m_Path = (string)dr[MEMBER_PATH];
			m_Version = (string)dr[MEMBER_VERSION];
            if (!(dr[MEMBER_PARAMETER] is System.DBNull))
                m_Parameter = (string)dr[MEMBER_PARAMETER];
            else
                m_Parameter = null;
			m_Information = (byte[])dr[MEMBER_INFORMATION];
		}

		
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
            // When the lazy properties are not yet loaded, they are loaded first so that
            // m_Assembly holds the stored image before it is copied into the array.
            if (!LazyLoaded())
                LoadLazyProperties(true);

			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_SSOTYPE)] = m_SSOType;
			arr[dt.Columns.IndexOf(MEMBER_PATH)] = m_Path;
			arr[dt.Columns.IndexOf(MEMBER_VERSION)] = m_Version;
			arr[dt.Columns.IndexOf(MEMBER_ASSEMBLY)] = m_Assembly;
			arr[dt.Columns.IndexOf(MEMBER_PARAMETER)] = m_Parameter;
			arr[dt.Columns.IndexOf(MEMBER_INFORMATION)] = m_Information;
		}



        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (this.IsValid)
            {
                // Equivalent to !m_Lazy_Assembly || refresh: the first call loads the image; later
                // calls reload it only when refresh is true. For example, flag true with refresh
                // false leaves m_Assembly unchanged.
                if (!m_Lazy_Assembly || (m_Lazy_Assembly && refresh))
                {
                    // A DBNull image becomes null, and the flag is still set, so an empty column
                    // is not read again without a refresh.
                    if (!(dr[MEMBER_ASSEMBLY] is System.DBNull))
                        m_Assembly = (byte[])dr[MEMBER_ASSEMBLY];
                    else
                        m_Assembly = null;
                    m_Lazy_Assembly = true;
                }
            }
        }



		// Try to update the data object if necessary
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (this.IsValid)
			{
				if (this.IsCheckedout || this.IsNew)
				{
					// Update is attempted only for new or checked-out objects; an unchanged object
					// counts as success.
					if (!Update(throwException))
						return false;
				}
			}
			return true;
		}
		#endregion internal Type processing

		#region Public Properties
		/// <summary>read-only ID of the data object
		/// </summary>
		///
		[DispId(50000)]
		[Description("read-only ID of the data object")]
		public string ID
		{
			get
			{
				return m_ID.ToString();
			}
		}


		/// <summary>Returns the parent object.
		/// </summary>
		///
		[DispId(50001)]
		[Description("Returns the parent object.")]
		new public SsoProviders Parent
		{
			get
			{
				OnAccess();
				return (SsoProviders)m_Parent;
			}
		}

		
		/// <summary>return the SsoProviderHistories collection
		/// </summary>
		///
		[DispId(50002)]
		[Description("return the SsoProviderHistories collection")]
		public SsoProviderHistories History
		{
			get
			{
				try
				{
					SsoProviderHistories hists = new SsoProviderHistories(Root);
					hists.Init(this);
					return hists;
				}
				catch (System.Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

													
		
		/// <summary>Internal unique identification of the assembly
		/// </summary>
		///
		[DispId(110)]
		[Description("Internal unique identification of the assembly")]
		public string SSOType
		{
			get
			{
				OnAccess();
				return m_SSOType.ToString();
			}
			set
			{
	            if (this.CanChange(true))
	            {
					// The Guid constructor throws ArgumentNullException for null and
					// FormatException for malformed text; this setter does not wrap either in
					// COMTreeException.
					m_SSOType = new System.Guid(value);
					SetChanged();
				}
			}
		}

		
		/// <summary>Latets fully qualified path of the assembly
		/// </summary>
		///
		[DispId(120)]
		[Description("Latets fully qualified path of the assembly")]
		public string Path
		{
			get
			{
				OnAccess();
				return m_Path;
			}
			set
			{
	            if (this.CanChange(true))
	            {
					m_Path = value;
					SetChanged();
				}
			}
		}

		
		/// <summary>Version information about the assembly
		/// </summary>
		///
		[DispId(130)]
		[Description("Version information about the assembly")]
		public string Version
		{
			get
			{
				OnAccess();
				return m_Version;
			}
			set
			{
	            if (this.CanChange(true))
	            {
					m_Version = value;
					SetChanged();
				}
			}
		}

		
		/// <summary>binary field containing the assembly
		/// </summary>
		///
		[DispId(140)]
		[Description("binary field containing the assembly")]
		public byte[] Assembly
		{
			get
			{
                try
                {
                    OnAccess();
                    // Loads only when neither this field's flag nor the base's lazy state shows it
                    // as loaded, so a value assigned through the setter is returned without a
                    // database read.
                    if (!m_Lazy_Assembly)
                        if (!LazyLoaded())
                            LoadLazyProperties(true);
                    return m_Assembly;
                }
                catch (System.Exception ex)
                {
                    throw new COMTreeException(ex);
                }
			}
			set
			{
	            if (this.CanChange(true))
	            {
					m_Assembly = value;
                    // Marks the image as loaded so that a later get or update keeps the assigned
                    // bytes instead of reloading them from the row.
                    m_Lazy_Assembly = true;
					SetChanged();
				}
			}
		}

		
		/// <summary>XML based parameter block
		/// </summary>
		///
		[DispId(150)]
		[Description("XML based parameter block")]
		public string Parameter
		{
			get
			{
				OnAccess();
				return m_Parameter;
			}
			set
			{
	            if (this.CanChange(true))
	            {
					m_Parameter = value;
					SetChanged();
				}
			}
		}

		
		/// <summary>Stream containing preloaded info of the assembly.
		/// </summary>
		///
		[DispId(160)]
		[Description("Stream containing preloaded info of the assembly.")]
		public byte[] Information
		{
			get
			{
				OnAccess();
				// Loaded with the rest of the row in RefreshMember, so no lazy step is needed
				// here.
				return m_Information;
			}
			set
			{
	            if (this.CanChange(true))
	            {
					m_Information = value;
					SetChanged();
				}
			}
		}
		#endregion Public Properties
    }
}
