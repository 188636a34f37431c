/*
 * Represents one data row with an ID, a Name, an optional Description and an integer Enum, as an
 * object in the tree. RefreshMember copies a DataRow into the fields, and UpdateMember writes them
 * back into an object array at the matching column positions of a DataTable. Getters call OnAccess
 * first. Setters change a field only when CanChange allows it, then mark the object changed.
 * GetEnumID maps an EApplicationAccountProperty value to the Guid carried by its
 * EnumMetaIdentificationAttribute.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;

namespace AlnoLix.Tree
{
    public class ApplicationAccountProperty : DataObjectBase
    {
        #region member names
        /// <summary>
        /// Column names in the data row and table. DataMembers and the Property_ accessors hand out
        /// the same strings.
        /// </summary>
        internal const string CLASSNAME = "ApplicationAccountProperty";
        internal const string OBJECT_TYPE = "ApplicationAccountProperty";
        internal const bool OBJECTGROUP_SSO = false;
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_NAME = "Name";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_ENUM = "Enum";
        #endregion

        #region Property Names
        public static string Property_ID { get { return MEMBER_ID; } }
        public static string Property_Name { get { return MEMBER_NAME; } }
        public static string Property_Description { get { return MEMBER_DESCRIPTION; } }
        public static string Property_Enum { get { return MEMBER_ENUM; } }
        #endregion

        internal override StringCollection DataMembers()
        {
            // Returns a new collection on each call, in the order ID, Name, Description, Enum.
            return new StringCollection() { MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ENUM };
        }

        private Guid m_ID;
        /// <summary>
        /// Name starts empty, Description starts null (which RefreshMember uses for a database
        /// null), and Enum starts at 0. Clear returns to these values.
        /// </summary>
        private string m_Name = string.Empty;
        private string m_Description;
        private int m_Enum;

        protected internal ApplicationAccountProperty(DataCollectionBase Parent, bool ReadOnly) :
            base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// The object's identity is m_ID. The internal overload sets it without marking a change.
        /// </summary>
        public override System.Guid Identification() { return m_ID; }
        internal override void Identification(Guid ID) { m_ID = ID; }
        internal override string IdentificationColumn() { return MEMBER_ID; }
        internal override bool IsSsoMember() { return false; }
        internal override bool MultipleParentType() { return true; }
        public override string IdentificationName()
        {
            OnAccess();
            return m_Name;
        }

        public override string ObjectType() { return OBJECT_TYPE; }
        public static string ObjectName() { return OBJECT_TYPE; }

        /// <summary>
        /// Does nothing for this type, whatever ID holds.
        /// </summary>
        protected override void RefreshCollections() { if (ID != Guid.Empty) { } }
        protected override bool MakeNameUnique() { return false; }

        /// <summary>
        /// Resets every field except m_ID, so the object keeps its identity.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_Name = string.Empty;
            m_Description = null;
            m_Enum = 0;
        }
        internal override bool SupportLazyLoading() { return false; }

        /// <summary>
        /// Name is cast straight to string and Enum goes through Convert.ToInt32, so a null in
        /// either column throws an InvalidCastException. Only Description maps a database null to
        /// null.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_Name = (string)dr[MEMBER_NAME];
            if (!(dr[MEMBER_DESCRIPTION] is DBNull))
            {
                m_Description = (string)dr[MEMBER_DESCRIPTION];
            }
            else
            {
                m_Description = null;
            }
            m_Enum = System.Convert.ToInt32(dr[MEMBER_ENUM]);
        }

        /// <summary>
        /// Writes each field at its column's position in dt. A column missing from dt makes IndexOf
        /// return -1, and the write then throws an IndexOutOfRangeException.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
            arr[dt.Columns.IndexOf(MEMBER_ENUM)] = m_Enum;
        }
        protected override void UpdateMemberFinished()
        {
        }
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (IsValid) { }
        }
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
        }
        /// <summary>
        /// Writes only when the object is valid and is checked out or new. Returns false only when
        /// that Update fails, and true when there was nothing to write.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Reads the field without OnAccess.
        /// </summary>
        public Guid ID { get { return m_ID; } }

        public ApplicationAccountPropertys Parent
        {
            get
            {
                OnAccess();
                return ((ApplicationAccountPropertys)(m_Parent));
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
                // The setter refreshes first only if the root allows it. When CanChange returns
                // false the value is dropped and nothing is marked changed; the Description and
                // Enum setters follow the same steps.
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Name = value;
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
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Description = value;
                    SetChanged();
                }
            }
        }

        public int Enum
        {
            get
            {
                OnAccess();
                return m_Enum;
            }
            set
            {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Enum = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Finds the public static field named by the enum value and turns its
        /// EnumMetaIdentificationAttribute ID into a Guid. Guid.Empty comes back when no field has
        /// that name, such as a combined value whose ToString is not a single name, or when the
        /// field has no such attribute.
        /// </summary>
        public static Guid GetEnumID(EApplicationAccountProperty enumKey)
        {
            Guid local = System.Guid.Empty;
            Type enumType = enumKey.GetType();
            System.Reflection.FieldInfo fi = enumType.GetField(enumKey.ToString(), System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static);
            if (fi != null)
            {
                object[] attrs = fi.GetCustomAttributes(false);
                for (int counter = 0; counter < attrs.Length; counter += 1)
                {
                    // Compares the exact type, so a subclass of the attribute is not matched; the
                    // first match wins.
                    if (attrs[counter].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        local = new Guid(((EnumMetaIdentificationAttribute)(attrs[counter])).ID);
                        break;
                    }
                }
            }
            return local;
        }
    }
}
