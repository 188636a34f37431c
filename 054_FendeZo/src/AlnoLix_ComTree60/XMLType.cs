/*
 * A COM-visible data object that describes an XML type by name, version and optional description,
 * with two text columns, XSD and DefaultXML, loaded lazily. RefreshMember fills the columns read
 * at once, and LoadLazy fills each lazy column when its m_Lazy_* flag is unset or when refresh is
 * true. The lazy getters call LoadLazyProperties only when neither the flag nor LazyLoaded()
 * reports the data as present. The setters go through CanChange and SetChanged. UpdateMember
 * forces a lazy load, if needed, before it copies all six columns into the row array.
 */
using System;
using System.Data;
using System.DirectoryServices;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO.Compression;
using System.Xml;
using System.Xml.Schema;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Connect;
using AlnoLix.ServerAPI.Security;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools;
using AlnoLix.SSOAuthentication;
using AlnoLix.Resource;
using AlnoLix.Replication;

namespace AlnoLix_ComTree60
{
    [ClassInterface(ClassInterfaceType.AutoDual), ComVisible(true),
    Guid("ab1767bd-d077-4d48-a27f-7ef5b0b51920"),
    DescriptionAttribute("Type of xml with xsd to check")
    ]
    public class XMLType : DataObjectBase
    {

        // member variables

        #region Constants

        internal const string OBJECT_TYPE = "XMLType";
        internal const bool OBJECTGROUP_SSO = false;
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_VERSION = "Version";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_XSD = "XSD";
        internal const string MEMBER_DEFAULTXML = "DefaultXML";
        #endregion

        private Guid m_ID = new Guid();
        private string m_Name = string.Empty;
        private string m_Version = string.Empty;
        /// <summary>
        /// Description and DefaultXML start as null, while Name, Version and XSD start as empty
        /// strings.
        /// </summary>
        private string m_Description = null;
        private string m_XSD = string.Empty;
        /// <summary>
        /// Each m_Lazy_* flag records whether its column has been loaded or set, and the getters
        /// and LoadLazy test it.
        /// </summary>
        private bool m_Lazy_XSD = false;
        private string m_DefaultXML = null;
        private bool m_Lazy_DefaultXML = false;


        #region OTHER IMPLEMENTATION

        protected internal XMLType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        [ComVisible(false)]
        public override System.Guid Identification()
        {
            return this.m_ID;
        }

        internal override void Identification(Guid ID)
        {
            this.m_ID = ID;
        }

        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }

        internal override bool IsSsoMember()
        {
            return false;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// OnAccess runs before the name is returned, as in the Name getter.
        /// </summary>
        [ComVisible(false)]
        public override string IdentificationName()
        {
            this.OnAccess();
            return this.m_Name;
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }

        [ComVisible(false)]
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }

        protected override void RefreshCollections()
        {
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// Resets the text members to their starting values and keeps m_ID. The lazy flags are left
        /// unchanged.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            this.m_Name = string.Empty;
            this.m_Version = string.Empty;
            this.m_Description = null;
            this.m_XSD = string.Empty;
            this.m_DefaultXML = null;
        }

        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            // Name and Version are cast directly, so DBNull in either throws. Only Description
            // allows DBNull.
            this.m_Name = (string)dr[MEMBER_NAME];
            this.m_Version = (string)dr[MEMBER_VERSION];
            if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
            {
                this.m_Description = (string)dr[MEMBER_DESCRIPTION];
            }
            else
            {
                this.m_Description = null;
            }
        }

        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // The lazy columns must be present before the save, otherwise XSD and DefaultXML would
            // be written with whatever the fields hold.
            if (!this.LazyLoaded())
            {
                LoadLazyProperties(true);
            }
            // Each value goes into the slot of its column name. A missing column gives index -1
            // and throws.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
            arr[dt.Columns.IndexOf(MEMBER_VERSION)] = this.m_Version;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
            arr[dt.Columns.IndexOf(MEMBER_XSD)] = this.m_XSD;
            arr[dt.Columns.IndexOf(MEMBER_DEFAULTXML)] = this.m_DefaultXML;
        }


        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (this.IsValid)
            {
                // The condition reduces to "flag unset or refresh requested". Flag false loads,
                // flag true with refresh false skips, and flag true with refresh true reloads.
                if (!this.m_Lazy_XSD || (this.m_Lazy_XSD && refresh != false))
                {
                    if (!(dr[MEMBER_XSD] is System.DBNull))
                    {
                        this.m_XSD = (string)dr[MEMBER_XSD];
                    }
                    else
                    {
                        // DBNull gives null here, although the field starts as an empty string, so
                        // the getter can return either.
                        this.m_XSD = null;
                    }


                    // Setting the flag makes later getter calls skip loading.
                    this.m_Lazy_XSD = true;
                }

                if (!this.m_Lazy_DefaultXML || (this.m_Lazy_DefaultXML && refresh != false))
                {
                    if (!(dr[MEMBER_DEFAULTXML] is System.DBNull))
                    {
                        this.m_DefaultXML = (string)dr[MEMBER_DEFAULTXML];
                    }
                    else
                    {
                        this.m_DefaultXML = null;
                    }


                    this.m_Lazy_DefaultXML = true;
                }
            }
        }


        /// <summary>
        /// Returns false only when Update fails. Objects that are invalid, or neither checked out
        /// nor new, are skipped and count as success.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (this.IsValid)
            {
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!this.Update(throwException))
                        return false;
                }
            }

            return true;
        }
        #endregion

        #region PROPERTYS

        [DispId(50000),
        DescriptionAttribute("read-only ID of the data object")
        ]
        public string ID
        {
            get
            {

                // Unlike the other properties, ID does not call OnAccess.
                return this.m_ID.ToString();
            }
        }

        [DispId(50001),
        DescriptionAttribute("Returns the parent object.")
        ]
        public XMLTypes Parent
        {
            get
            {
                this.OnAccess();

                return ((XMLTypes)this.m_Parent);
            }
        }



        [DispId(50002),
        DescriptionAttribute("return the XMLTypeHistories collection")
        ]
        public XMLTypeHistories History
        {
            get
            {
                try
                {
                    // Every read builds a new history collection for this object.
                    XMLTypeHistories c = new XMLTypeHistories(this.Root);

                    c.Init(this);
                    return c;
                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }

        }


        [DispId(110),
        DescriptionAttribute("name of the XML type, unique together with version")
        ]
        public string Name
        {
            get
            {

                OnAccess();
                return this.m_Name;
            }
            set
            {
                // The new value is stored and marked changed only when CanChange(true) returns
                // true. Any value is accepted, including null.
                if (this.CanChange(true))
                {

                    this.m_Name = value;

                    SetChanged();
                }

            }
        }


        [DispId(120),
        DescriptionAttribute("version information ")
        ]
        public string Version
        {
            get
            {

                OnAccess();
                return this.m_Version;
            }
            set
            {
                if (this.CanChange(true))
                {

                    this.m_Version = value;

                    SetChanged();
                }

            }
        }


        [DispId(130),
        DescriptionAttribute("Description of the XML type")
        ]
        public string Description
        {
            get
            {

                OnAccess();
                return this.m_Description;
            }
            set
            {
                if (this.CanChange(true))
                {

                    this.m_Description = value;

                    SetChanged();
                }

            }
        }


        [DispId(140),
        DescriptionAttribute("The XSD definition to check the XML structure")
        ]
        public string XSD
        {
            get
            {
                try
                {
                    this.OnAccess();
                    // A load runs only if this column has not been loaded or set and LazyLoaded()
                    // reports false.
                    if (!this.m_Lazy_XSD && !this.LazyLoaded())
                    {
                        LoadLazyProperties(true);
                    }

                    return this.m_XSD;

                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
            set
            {
                if (this.CanChange(true))
                {

                    this.m_XSD = value;
                    // Setting the value also sets the flag, so the getter returns the new value
                    // without triggering a load.
                    this.m_Lazy_XSD = true;

                    SetChanged();
                }

            }
        }


        [DispId(150),
        DescriptionAttribute("Default Xml value")
        ]
        public string DefaultXML
        {
            get
            {
                try
                {
                    this.OnAccess();
                    // Same rule as XSD: a load runs only when neither the flag nor LazyLoaded()
                    // shows the data as present.
                    if (!this.m_Lazy_DefaultXML && !this.LazyLoaded())
                    {
                        LoadLazyProperties(true);
                    }

                    return this.m_DefaultXML;

                }
                catch (Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
            set
            {
                if (this.CanChange(true))
                {

                    this.m_DefaultXML = value;
                    // As with XSD, the flag is set so later reads return this value without a
                    // load.
                    this.m_Lazy_DefaultXML = true;

                    SetChanged();
                }

            }
        }

        #endregion


    }
}
