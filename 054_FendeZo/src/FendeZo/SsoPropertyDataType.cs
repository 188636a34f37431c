/*
 * Represents one property data type record with an ID, a name, an optional description and an
 * integer enum value, exposed to COM as a DataObjectBase member. RefreshMember fills the fields
 * from a data row, and UpdateMember writes them back into a row array; both use the MEMBER_
 * constants as column names. Public getters run OnAccess first, and setters change a field only
 * when CanChange(true) allows it, then mark the object with SetChanged. LoadLazy and
 * RefreshCollections do nothing, so refresh and update stop at the object itself.
 */
using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ServerAPIException;
namespace FendeZo
{
    /// <summary>
    /// Data type of the property definition
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Description("Data type of the property definition")]
    [Guid("0cac2af3-b271-4254-b8b6-fb26e43fddf1")]
    [ComVisible(true)] 
    public class SsoPropertyDataType : DataObjectBase
    {
        /// <summary>
        /// Type name answered by ObjectType and ObjectName. The MEMBER_ constants below are the
        /// data row column names.
        /// </summary>
        internal const string OBJECT_TYPE = @"SsoPropertyDataType";
        internal const string MEMBER_ID = @"ID";
        internal const bool OBJECTGROUP_SSO = true;
        internal const string MEMBER_NAME = @"Name";
        internal const string MEMBER_DESCRIPTION = @"Description";
        internal const string MEMBER_ENUM = @"Enum";

        private Guid m_ID;
        /// <summary>
        /// Starts as empty rather than null, and Clear resets it to empty. Description instead uses
        /// null for a missing value.
        /// </summary>
        private string m_Name = string.Empty;
        private string m_Description;
        private int m_Enum;

        protected internal SsoPropertyDataType(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
        [ComVisible(false)]
        public override Guid Identification()
        {
            return this.m_ID;
        }
        /// <summary>
        /// Sets the key directly without marking the object changed.
        /// </summary>
        internal override void Identification(Guid ID)
        {
            this.m_ID = ID; ;
        }
        internal override string IdentificationColumn()
        {
            return SsoPropertyDataType.MEMBER_ID;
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
        public override string IdentificationName()
        {
            OnAccess();

            return this.m_Name;
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            return SsoPropertyDataType.OBJECT_TYPE;
        }

        /// <summary>
        /// Static and hidden with new, so it gives the type name without needing an instance.
        /// </summary>
        [ComVisible(false)]
        public static new string ObjectName()
        {
            return SsoPropertyDataType.OBJECT_TYPE;
        }


        protected override void RefreshCollections()
        {
        }

        /// <summary>
        /// Returning false means this type does not make names unique.
        /// </summary>
        protected override bool MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// Resets name, description and enum after the base reset, and m_ID is not touched here.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            this.m_Name = string.Empty;
            this.m_Description = null; ;
            this.m_Enum = 0; ;
        }

        internal override void RefreshMember(DataRow dr)
        {
            // The ID column is read as text and converted by DWConvertion.ToGuid.
            this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            // Name is cast directly, so a DBNull in this column throws InvalidCastException, while
            // a DBNull description becomes null.
            this.m_Name = ((string)(dr[MEMBER_NAME]));
            if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
                this.m_Description = ((string)(dr[MEMBER_DESCRIPTION]));
            else
                this.m_Description = null; ;
            // Convert.ToInt32 accepts any numeric column type here.
            this.m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]); ;
        }

        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Lazy properties are loaded before writing so the row array receives complete values.
            if (!LazyLoaded())
            {
                LoadLazyProperties(true);
            }
            // Each named column must exist in dt, because IndexOf returns -1 for a missing one and
            // the array write then throws.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
            arr[dt.Columns.IndexOf(MEMBER_ENUM)] = this.m_Enum;
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (IsValid)
            {
            }
        }

        /// <summary>
        /// Saves only when the object is valid and either checked out or new. Every other state
        /// returns true without saving, and false comes back only when Update returns false.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!this.Update(throwException))
                        return false;
                }
               
            }
            return true;
        }

        /// <summary>
        /// read-only ID of the data object
        /// </summary>
        [DispId(50000), Description("read-only ID of the data object")]
        public string ID
        {
            get
            {
                // Returned without OnAccess, as the Guid text in its default hyphenated format.
                return this.m_ID.ToString();
            }
        }

        /// <summary>
        /// Returns the parent object.
        /// </summary>
        [DispId(50001), Description("Returns the parent object.")]
        public SsoPropertyDataTypes Parent
        {
            get
            {
                OnAccess();
                return (SsoPropertyDataTypes)m_Parent;
            }
        }


        /// <summary>
        /// Unique name of the type
        /// </summary>
        [DispId(110), Description("Unique name of the type")]
        public string Name
        {
            get
            {
                OnAccess();
                return this.m_Name;
            }
            set
            {
                // When CanChange(true) refuses, the assignment is silently dropped and the object
                // is not marked changed.
                if (CanChange(true))
                {
                    this.m_Name = value; SetChanged();
                }
            }
        }

        /// <summary>
        /// Description of the data type
        /// </summary>
        [DispId(120), Description("Description of the data type")]
        public string Description
        {
            get
            {
                OnAccess();
                return this.m_Description;
            }
            set
            {
                if (CanChange(true))
                {
                    this.m_Description = value; SetChanged();
                }
            }
        }

        /// <summary>
        /// Unique enum of the type
        /// </summary>
        [DispId(130), Description("Unique enum of the type")]
        public int Enum
        {
            get
            {
                OnAccess();
                return this.m_Enum;
            }
            set
            {
                if (CanChange(true))
                {
                    this.m_Enum = value; SetChanged();
                }
            }
        }

    }
}
