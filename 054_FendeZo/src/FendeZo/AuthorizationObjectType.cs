/*
 * Holds one authorization object type record: ID, Name, Description, Enum, SsoType and Type.
 * RefreshMember copies these from a DataRow, reading a NULL Description or SsoType as null or
 * Guid.Empty. UpdateMember writes them back into a row array by column name. Public getters call
 * OnAccess before reading, and setters change a field only when CanChange(true) allows it, then
 * call SetChanged. UpdateWithChildCollections saves the record through the base Update.
 */
namespace FendeZo
{
    using AlnoLix.Tools;
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Runtime.InteropServices;

    [Description("Type of the authorization objects"), ComVisible(true), Guid("dd246a5e-cd50-4b56-83c4-d90f16fca60f"), ClassInterface(ClassInterfaceType.AutoDual)]
    public class AuthorizationObjectType : DataObjectBase
    {
        /// <summary>
        /// Column names used by RefreshMember and UpdateMember; ID is also the identification
        /// column.
        /// </summary>
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_ENUM = "Enum";
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_SSOTYPE = "SsoType";
        internal const string MEMBER_TYPE = "Type";
        internal const string OBJECT_TYPE = "AuthorizationObjectType";
        /// <summary>
        /// Kept false, in line with IsSsoMember.
        /// </summary>
        internal const bool OBJECTGROUP_SSO = false;
        /// <summary>
        /// Null stands for a database NULL in the Description column.
        /// </summary>
        private string m_Description = null;
        private int m_Enum = 0;
        private Guid m_ID = Guid.Empty;
        private string m_Name = string.Empty;
        /// <summary>
        /// Guid.Empty stands for a NULL SsoType column, both when reading and when writing.
        /// </summary>
        private Guid m_SsoType = Guid.Empty;
        private int m_Type = 0;

        protected internal AuthorizationObjectType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }

        protected internal override void Clear()
        {
            // Every field but m_ID is reset, so the object keeps its identity after Clear.
            base.Clear();
            this.m_Name = string.Empty;
            this.m_Description = null;
            this.m_Enum = 0;
            this.m_SsoType = Guid.Empty;
            this.m_Type = 0;
        }

        [ComVisible(false)]
        public override Guid Identification()
        {
            return this.m_ID;
        }

        [ComVisible(false)]
        public override string IdentificationName()
        {
            this.OnAccess();
            return this.m_Name;
        }

        internal override string IdentificationColumn()
        {
            return "ID";
        }

        internal override void Identification(Guid ID)
        {
            this.m_ID = ID;
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            return "AuthorizationObjectType";
        }

        [ComVisible(false)]
        public static string ObjectName()
        {
            return "AuthorizationObjectType";
        }

        internal override bool IsSsoMember()
        {
            return false;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }

        protected override void RefreshCollections()
        {
            bool flag = this.ID == Guid.Empty.ToString();
        }

        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = DWConvertion.ToGuid(dr["ID"].ToString());
            // Name is cast directly, so a NULL Name column raises an InvalidCastException here.
            // Description and SsoType, by contrast, are checked for DBNull.
            this.m_Name = (string) dr["Name"];
            if (!(dr["Description"] is DBNull))
            {
                this.m_Description = (string) dr["Description"];
            }
            else
            {
                this.m_Description = null;
            }
            // Enum and Type go through Convert.ToInt32, so the column may hold any numeric type
            // the row provides.
            this.m_Enum = Convert.ToInt32(dr["Enum"]);
            if (!(dr["SsoType"] is DBNull))
            {
                this.m_SsoType = DWConvertion.ToGuid(dr["SsoType"].ToString());
            }
            else
            {
                this.m_SsoType = Guid.Empty;
            }
            this.m_Type = Convert.ToInt32(dr["Type"]);
        }

        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Lazy properties are loaded first so the array is never filled from fields that were
            // not read yet.
            if (!base.LazyLoaded())
            {
                this.LoadLazyProperties(true);
            }
            arr[dt.Columns.IndexOf("ID")] = this.m_ID;
            arr[dt.Columns.IndexOf("Name")] = this.m_Name;
            // Description is written as is, so a null field reaches the array as null rather than
            // DBNull.
            arr[dt.Columns.IndexOf("Description")] = this.m_Description;
            arr[dt.Columns.IndexOf("Enum")] = this.m_Enum;
            // An empty SsoType is written as DBNull, mirroring how RefreshMember reads a NULL
            // column back as Guid.Empty.
            if (this.m_SsoType == Guid.Empty)
            {
                arr[dt.Columns.IndexOf("SsoType")] = DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf("SsoType")] = this.m_SsoType;
            }
            arr[dt.Columns.IndexOf("Type")] = this.m_Type;
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            bool flag = this.IsValid;
        }

        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // Returns false only when a valid object that is checked out or new fails to update.
            // Invalid objects, and valid ones that are neither checked out nor new, are skipped
            // and count as success.
            if (base.IsValid && ((base.IsCheckedout || base.IsNew) && !base.Update(throwException)))
            {
                return false;
            }
            return true;
        }

        public string ID
        {
            [Description("read-only ID of the data object"), DispId(0xc350)]
            get
            {
                // Read without OnAccess, unlike the other getters.
                return this.m_ID.ToString();
            }
        }

        public AuthorizationObjectTypes Parent
        {
            [DispId(0xc351), Description("Returns the parent object.")]
            get
            {
                this.OnAccess();
                // The stored parent is cast to AuthorizationObjectTypes; any other parent type
                // would throw InvalidCastException.
                return (AuthorizationObjectTypes) this.m_Parent;
            }
        }

        public string Name
        {
            [Description("Unique name of the authentication object"), DispId(110)]
            get
            {
                this.OnAccess();
                return this.m_Name;
            }
            set
            {
                // When CanChange(true) returns false the assignment is silently skipped and the
                // object stays unchanged.
                if (base.CanChange(true))
                {
                    this.m_Name = value;
                    this.SetChanged();
                }
            }
        }

        public string Description
        {
            [DispId(120), Description("Description of the authentication object")]
            get
            {
                this.OnAccess();
                return this.m_Description;
            }
            set
            {
                if (base.CanChange(true))
                {
                    this.m_Description = value;
                    this.SetChanged();
                }
            }
        }

        public int Enum
        {
            [Description("Unique enum of the authentication object"), DispId(130)]
            get
            {
                this.OnAccess();
                return this.m_Enum;
            }
            set
            {
                if (base.CanChange(true))
                {
                    this.m_Enum = value;
                    this.SetChanged();
                }
            }
        }

        public string SsoType
        {
            [DispId(140), Description("Type of custom SSO, NULL in case of manual")]
            get
            {
                this.OnAccess();
                // With no SsoType set, this returns the string form of Guid.Empty rather than
                // null.
                return this.m_SsoType.ToString();
            }
            set
            {
                if (base.CanChange(true))
                {
                    // The string is parsed with new Guid, so a null or malformed value throws
                    // before any field changes.
                    this.m_SsoType = new Guid(value);
                    this.SetChanged();
                }
            }
        }

        public int Type
        {
            [Description("type of authenticaion type (0)unknown, (1)user, (2)group"), DispId(150)]
            get
            {
                this.OnAccess();
                return this.m_Type;
            }
            set
            {
                if (base.CanChange(true))
                {
                    this.m_Type = value;
                    this.SetChanged();
                }
            }
        }
    }
}
