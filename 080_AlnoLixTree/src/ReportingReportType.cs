/*
 * Models one reporting report type record with an ID, a name, an optional description and an
 * integer enum value. These are read from and written to a row using the column names in the
 * MEMBER_ constants. The Name, Description and Enum getters call OnAccess before returning. Their
 * setters change a field only when CanChange allows it, and then mark the object changed.
 * UpdateWithChildCollections writes the record when it is new or checked out. The static GetEnumID
 * maps an EReportingReportType value to a Guid through an attribute on the enum field.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using System.Reflection;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.ApplicationCommon;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    public class ReportingReportType : DataObjectBase
    {
        internal const String CLASSNAME = "ReportingReportType";
        internal const String OBJECT_TYPE = "ReportingReportType";
        internal const Boolean OBJECTGROUP_SSO = false;
        internal const String MEMBER_ID = "ID";
        internal const String MEMBER_NAME = "Name";
        internal const String MEMBER_DESCRIPTION = "Description";
        internal const String MEMBER_ENUM = "Enum";
    
        public static String Property_ID { get { return MEMBER_ID; } }
        public static String Property_Name { get { return MEMBER_NAME; } }
        public static String Property_Description { get { return MEMBER_DESCRIPTION; } }
        public static String Property_Enum { get { return MEMBER_ENUM; } }

        /// <summary>
        /// Lists the four column names this type maps; they match the constants used by
        /// RefreshMember and UpdateMember.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            return new StringCollection{
                    MEMBER_ID, 
                    MEMBER_NAME, 
                    MEMBER_DESCRIPTION, 
                    MEMBER_ENUM
                };
        }
        #region Atributos

        Guid m_ID;
        String m_Name = String.Empty;
        String m_Description;
        Int32 m_Enum;


        #endregion

        protected internal ReportingReportType(DataCollectionBase Parent, Boolean ReadOnly)
            : base(Parent, ReadOnly)
        {
            
        }

        #region Fill
        public override Guid Identification()
        {
            return m_ID;
        }

        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }

        internal override String IdentificationColumn()
        {
            return MEMBER_ID;
        }

        internal override Boolean IsSsoMember()
        {
            return OBJECTGROUP_SSO;
        }
        
        internal override Boolean MultipleParentType()
        {
            return true;
        }

        public override String IdentificationName()
        {
            OnAccess();
            return m_Name;
        }

        public override String ObjectType()
        {
            return OBJECT_TYPE;
        }

        public static String ObjectName()
        {
            return OBJECT_TYPE;
        }

        #endregion

        #region metodos
        protected override void RefreshCollections()
        {
            if (ID == Guid.Empty)
            {
            
            }
        }

        protected override Boolean MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// Name is reset to an empty string rather than null, Description to null and Enum to 0.
        /// This method leaves m_ID unchanged.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_Name = String.Empty;

            m_Description = null;

            m_Enum = 0;

        }

        #endregion
        
        #region métodos SQL

        internal override Boolean SupportLazyLoading()
        {
            return false;
        }

        /// <summary>
        /// Name is cast directly, so a DBNull in that column throws. A DBNull description becomes
        /// null. The ID goes through its string form into DWConvertion.ToGuid.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_Name = (String)dr[MEMBER_NAME];
            if (!(dr[MEMBER_DESCRIPTION] is DBNull))
                m_Description = (String)dr[MEMBER_DESCRIPTION];
            else m_Description = null;

            m_Enum = Convert.ToInt32(dr[MEMBER_ENUM]);
        }

        /// <summary>
        /// Each value goes into the array slot of its column, so the table must contain all four
        /// columns.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref Object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;

            arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;

            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;

            arr[dt.Columns.IndexOf(MEMBER_ENUM)] = m_Enum;
        }

        protected override void UpdateMemberFinished()
        {
        }

        protected override void LoadLazy(DataRow dr, Boolean refresh)
        {
            if (!IsValid)
            {
            
            }
        }

        protected override void FreeUnchangedLazyProperties(Boolean recursive)
        {
        }
        
        /// <summary>
        /// Writes only a valid object that is checked out or new. It returns false only when Update
        /// fails, and this type has no child collections to follow.
        /// </summary>
        internal override Boolean UpdateWithChildCollections(Boolean recursive, Boolean throwException)
        {
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
            }

            return true;
        }
        #endregion 

        #region members

        public Guid ID
        {
            // Unlike the other getters, this one skips OnAccess.
            get { return m_ID; }
        }

        public ReportingReportTypes Parent
        {
            get
            {
                OnAccess();
                return (ReportingReportTypes)m_Parent;
            }
        }

        public String Name 
        {

            get
            {
                OnAccess();
                return m_Name;
            }

            // When the root allows it, OnAccess runs first, as in the getters. If CanChange
            // returns false, the assignment is dropped and no change is flagged.
            set
            {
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

        public String Description 
        {

            get
            {
                OnAccess();
                return m_Description;
            }

            // Same optional refresh and guarded change as the Name setter.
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

        public Int32 Enum
        {

            get
            {
                OnAccess();
                return m_Enum;
            }

            // Same optional refresh and guarded change as the Name setter.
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
        /// Recupera o ID equivalente ao enum
        /// </summary>
        public static Guid GetEnumID(EReportingReportType enumKey)
        {

            // Guid.Empty is the result whenever no ID attribute is found.
            Guid enumid = Guid.Empty;

            // Obtém o objetos tipo Type do Enum
            Type type = enumKey.GetType();

            // Obtém o campo/valor do Enum
            FieldInfo fieldInfo = type.GetField(enumKey.ToString(), BindingFlags.Static | BindingFlags.Public);

            // GetField finds nothing for a value with no named member of its own, such as an
            // undefined number, and the method then returns Guid.Empty.
            if (fieldInfo != null)
            {

                // Pesquisa no array pelo a propriedade 'ID'
                Object[] objs = fieldInfo.GetCustomAttributes(false);
                for (Int32 i = 0; i < objs.Length; i++)
                {

                    // The type test is exact, so a subclass of EnumMetaIdentificationAttribute
                    // does not match. The first matching attribute's ID string is parsed as the
                    // Guid.
                    if (objs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                    {
                        enumid = new Guid(((EnumMetaIdentificationAttribute)objs[i]).ID);
                        break;
                    }
                }

            }
            return enumid;
        }

        #endregion



    }
}
