using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.DataCompress;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Class description code used for code generation.
    /// </summary>
    ///
    public class DatabaseAuthenticationType : DataObjectBase
    {
        internal const string CLASSNAME = "DatabaseAuthenticationType";
        internal const string OBJECT_TYPE = "DatabaseAuthenticationType";
        internal const bool OBJECTGROUP_SSO = false;

        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_ENUM = "Enum";

        /// <summary>
        /// Gets the name of the 'ID' member when used in functions like the 'Get'-method.
        /// </summary>
        ///
        /// <remarks>
        /// Wrapper for accessing interface.
        /// </remarks>
        ///
        public static string Property_ID
        {
            get
            {
                return MEMBER_ID;
            }
        }

        /// <summary>
        /// Gets the name of the 'Name' member when used in functions like the 'Get'-method.
        /// </summary>
        ///
        /// <remarks>
        /// Wrapper for accessing interface.
        /// </remarks>
        ///
        public static string Property_Name
        {
            get
            {
                return MEMBER_NAME;
            }
        }

        /// <summary>
        /// Gets the name of the 'Description' member when used in functions like the 'Get'-method.
        /// </summary>
        ///
        /// <remarks>
        /// Wrapper for accessing interface.
        /// </remarks>
        ///
        public static string Property_Description
        {
            get
            {
                return MEMBER_DESCRIPTION;
            }
        }

        /// <summary>
        /// Gets the name of the 'Enum' member when used in functions like the 'Get'-method.
        /// </summary>
        ///
        /// <remarks>
        /// Wrapper for accessing interface.
        /// </remarks>
        ///
        public static string Property_Enum
        {
            get
            {
                return MEMBER_ENUM;
            }
        }

        /// <summary>
        /// The order of these names matches the column names used by RefreshMember and
        /// UpdateMember.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            return new StringCollection
            {
                MEMBER_ID,
                MEMBER_NAME,
                MEMBER_DESCRIPTION,
                MEMBER_ENUM
            };
        }

        private Guid m_ID; // Private data member for AlnoLix.Tree.DatabaseAuthenticationType.ID
        private string m_Name = string.Empty; // Private data member for AlnoLix.Tree.DatabaseAuthenticationType.Name
        private string m_Description; // Private data member for AlnoLix.Tree.DatabaseAuthenticationType.Description
        private int m_Enum; // Private data member for AlnoLix.Tree.DatabaseAuthenticationType.Enum

        /// <summary>
        /// Constructor used when instancing an object of the class 'DatabaseAuthenticationType'.
        /// </summary>
        ///
        protected internal DatabaseAuthenticationType(DataCollectionBase Parent, bool ReadOnly) :
            base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Returns the unique identification.
        /// </summary>
        ///
        /// <value>
        /// Type <see cref="Guid" />.
        /// </value>
        ///
        public override Guid Identification()
        {
            return m_ID;
        }

        /// <summary>
        /// Method to set unique identification.
        /// </summary>
        ///
        /// <param name="ID">
        /// A parameter of type <see cref="Guid" /> is mandatory.
        /// </param>
        internal override void Identification(Guid ID)
        {
            m_ID = ID;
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

        public override string IdentificationName()
        {
            OnAccess();
            // Uses the name as the display identity; the name is not forced to be unique, since
            // MakeNameUnique returns false.
            return m_Name;
        }

        //
        // Override a method in <see cref="DataObjectBase" /> to add a value to it.
        //
        public override string ObjectType()
        {
            return "DatabaseAuthenticationType";
        }

        //
        // Add a value to it.
        //
        public static string ObjectName()
        {
            return "DatabaseAuthenticationType";
        }

        //
        // Refresh the subcollections of the object.
        //
        protected override void RefreshCollections()
        {
        }

        protected override bool MakeNameUnique()
        {
            return false;
        }

        protected internal override void Clear()
        {
            base.Clear();
            // Reset to the same defaults as the field initializers: an empty name, a null
            // description and an Enum of 0.
            this.m_Name = string.Empty;
            this.m_Description = null;
            this.m_Enum = 0;
        }

        internal override bool SupportLazyLoading()
        {
            return false;
        }

        //
        // Refreshes all the members of the object
        //
        internal override void RefreshMember(DataRow dr)
        {
            this.m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            this.m_Name = ((string)(dr[MEMBER_NAME]));
            // Description is the only nullable column; DBNull becomes a null string.
            if (!(dr[MEMBER_DESCRIPTION] is DBNull))
            {
                this.m_Description = ((string)(dr[MEMBER_DESCRIPTION]));
            }
            else
            {
                this.m_Description = null;
            }
            // Convert accepts any numeric column type; a DBNull here throws an exception.
            this.m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]);
        }

        //
        // Update the members of the object
        //
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
            // A null description is placed in the array as null; how that is written to the column
            // depends on the caller.
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
            arr[dt.Columns.IndexOf(MEMBER_ENUM)] = this.m_Enum;
        }

        protected override void UpdateMemberFinished()
        {
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
        }

        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }

        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // Only valid objects that are new or checked out are saved; anything else counts as
            // success without a server call.
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    // When throwException is false, a failed update is reported only through the
                    // false return.
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Gets unique identificator for this object. (This will not cause any load operation.)
        /// </summary>
        ///
        public Guid ID
        {
            get
            {
                // Reads the field directly, so it never triggers a load or a stale check.
                return this.m_ID;
            }
        }

        /// <summary>
        /// Gets this collection object that your object is part of.
        /// </summary>
        ///
        public DatabaseAuthenticationTypes Parent
        {
            get
            {
                OnAccess();
                return (DatabaseAuthenticationTypes)m_Parent;
            }
        }

        /// <summary>
        /// The member variable accessor for member 'Name'.
        /// </summary>
        ///
        /// <param>
        /// 'null' is an invalid input string.
        /// </param>
        ///
        /// <exception cref="ValueExceedsFieldSizeException"></exception>
        ///
        /// <exception cref="DuplicatedNameException">
        /// You are not allowed to use a name already used by another business class.
        /// </exception>
        ///
        public string Name
        {
            get
            {
                OnAccess();
                return this.m_Name;
            }
            set
            {
                // Refreshing first lets CanChange and the stored value be based on current data
                // before the new value is written.
                if (Root().AllowSetterToRefreshMember)
                {
                    //	Refresh member
                    OnAccess();
                }
                // When CanChange refuses, the assignment is silently dropped and the object is not
                // marked as changed.
                if (CanChange(true))
                {
                    this.m_Name = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// The member variable accessor for member 'Description'.
        /// </summary>
        ///
        /// <param>
        /// 'null' is an invalid input string.
        /// </param>
        ///
        /// <exception cref="ValueExceedsFieldSizeException"></exception>
        ///
        /// <exception cref="OperationAbortedException">An invalid value has been specified.</exception>
        ///
        public string Description
        {
            get
            {
                OnAccess();
                return this.m_Description;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    //	Refresh member
                    OnAccess();
                }
                if (CanChange(true))
                {
                    this.m_Description = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// The member variable accessor for member 'Enum'.
        /// </summary>
        ///
        /// <exception cref="OperationAbortedException">An invalid value has been specified.</exception>
        ///
        public int Enum
        {
            get
            {
                OnAccess();
                return this.m_Enum;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    //	Refresh member
                    OnAccess();
                }
                if (CanChange(true))
                {
                    this.m_Enum = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Helper method to get the 'ID' value of a present enumerator.
        /// </summary>
        ///
        /// <returns>
        /// Returns an empty guid if no ID is defined, i.e. the enumeration doesn't match.
        /// </returns>
        ///
        public static Guid GetEnumID(EDatabaseAuthenticationType enumKey)
        {
            // Guid.Empty is returned when the enum value has no matching public static field or no
            // EnumMetaIdentificationAttribute.
            Guid sId = Guid.Empty;
            Type enumType = enumKey.GetType();
            // Combined flag values produce a ToString that names no single field, so they end up
            // returning Guid.Empty.
            System.Reflection.FieldInfo fieldInfo = enumType.GetField(enumKey.ToString(),
                System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);

            if (fieldInfo != null)
            {
                object[] arrAttributes = fieldInfo.GetCustomAttributes(false);
                for (int i = 0; i < arrAttributes.Length; i++)
                {
                    // Compares the exact type, so attributes derived from
                    // EnumMetaIdentificationAttribute are ignored; the first match wins.
                    if (arrAttributes[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        // Throws a FormatException if the attribute's ID is not a valid Guid
                        // string.
                        sId = new Guid(((EnumMetaIdentificationAttribute)arrAttributes[i]).ID);
                        break;
                    }
                }
            }

            return sId;
        }
    }
}
