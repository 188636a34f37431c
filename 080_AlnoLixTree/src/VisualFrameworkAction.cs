using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// *** Auto generated class. Do not edit. ***
    /// </summary>
    public class VisualFrameworkAction : DataObjectBase
    {
        internal const string CLASSNAME = "VisualFrameworkAction";
        internal const string OBJECT_TYPE = "VisualFrameworkAction";
        internal const bool OBJECTGROUP_SSO = false;

        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDVISUALFRAMEWORKSUBSYSTEM = "IDVisualFrameworkSubSystem";
        internal const string MEMBER_ACTION = "Action";
        internal const string MEMBER_DESCRIPTION = "Description";
        internal const string MEMBER_NAME = "Name";

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public static string Property_ID
        {
            get { return MEMBER_ID; }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public static string Property_IDVisualFrameworkSubSystem
        {
            get { return MEMBER_IDVISUALFRAMEWORKSUBSYSTEM; }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public static string Property_Action
        {
            get { return MEMBER_ACTION; }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public static string Property_Description
        {
            get { return MEMBER_DESCRIPTION; }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public static string Property_Name
        {
            get { return MEMBER_NAME; }
        }



        #region Base Members
        internal override StringCollection DataMembers()
        {
            return new StringCollection()
            {MEMBER_ID, MEMBER_IDVISUALFRAMEWORKSUBSYSTEM, MEMBER_ACTION, MEMBER_DESCRIPTION, MEMBER_NAME,
            };
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected internal VisualFrameworkAction(DataCollectionBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {

        }


        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public override Guid Identification()
        {
            return m_ID;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override bool IsSsoMember()
        {
            return OBJECTGROUP_SSO;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public override string IdentificationName()
        {
            OnAccess();
            return m_Name;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override void RefreshCollections()
        {
            if (ID.Equals(Guid.Empty))
            {
                // All data is read from the database, with exception of the ID.
                return;
            }

            // Collections
            if (m_VisualFrameworkIconSubsystemLinks != null)
            {
                m_VisualFrameworkIconSubsystemLinks.ForceRefresh();
            }
        } // of RefreshCollections() 

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override bool MakeNameUnique()
        {
            return false;
        }
        #endregion


        #region Local Members
        private Guid m_ID = Guid.Empty;
        private Guid m_IDVisualFrameworkSubSystem = Guid.Empty;
        private int m_Action;
        private string m_Description;
        private string m_Name = string.Empty;

        private VisualFrameworkIconSubsystemLinks m_VisualFrameworkIconSubsystemLinks = null;

        /// <summary>
        /// *** Auto generated method. Do not edit. ***
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();

            m_IDVisualFrameworkSubSystem = Guid.Empty;
            m_Action = 0;
            m_Description = null;
            m_Name = string.Empty;

            // Own collections
            m_VisualFrameworkIconSubsystemLinks = null;

        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override bool SupportLazyLoading()
        {
            return false;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDVisualFrameworkSubSystem = DWConvertion.ToGuid(dr[MEMBER_IDVISUALFRAMEWORKSUBSYSTEM].ToString());
            m_Action = Convert.ToInt32(dr[MEMBER_ACTION]);
            if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
            {
                m_Description = (string)dr[MEMBER_DESCRIPTION];
            }
            else
            {
                m_Description = null;
            }
            m_Name = (string)dr[MEMBER_NAME];
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORKSUBSYSTEM)] = m_IDVisualFrameworkSubSystem;
            arr[dt.Columns.IndexOf(MEMBER_ACTION)] = m_Action;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override void UpdateMemberFinished()
        {
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override void LoadLazy(DataRow dr, bool refresh)
        {            
            if (!this.IsValid)
            {
            }
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            if (recursive)
            {
                if (m_VisualFrameworkIconSubsystemLinks != null)
                    m_VisualFrameworkIconSubsystemLinks.UnloadLazyProperties(true);
            }
           
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                if (IsCheckedout || IsNew)
                {
                    if (!Update(throwException))
                        return false;

                }

                if (recursive)
                {
                    if (m_VisualFrameworkIconSubsystemLinks != null)
                    {
                        if (!m_VisualFrameworkIconSubsystemLinks.UpdateChilds(recursive, throwException))
                            return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public VisualFrameworkActionHistories History
        {
            get {
                return Root().Factory.CreateVisualFrameworkActionHistories(Root(), this);
            }
        }

        #endregion
        #region custom members
        #endregion

        #region Properties

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public Guid ID
        {
            get { return m_ID; }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public VisualFrameworkActions Parent
        {
            get {
                OnAccess();
                return ((VisualFrameworkActions)m_Parent);
            }
        }

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public Guid IDVisualFrameworkSubSystem
        {
            get {
                OnAccess();
                return m_IDVisualFrameworkSubSystem;
            }
            set {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_IDVisualFrameworkSubSystem = value;
                    SetChanged();
                }
            }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public VisualFrameworkSubSystem VisualFrameworkSubSystem
        {
            get {
                if (!m_IDVisualFrameworkSubSystem.Equals(Guid.Empty))
                {
                    ITreeBase o = Root().Cache.GetObject(m_IDVisualFrameworkSubSystem);
                    if (o is VisualFrameworkSubSystem) return (VisualFrameworkSubSystem)o;

                    VisualFrameworkSubSystems objectColl = Root().Factory.CreateVisualFrameworkSubSystems(null, IsReadOnly);
                    objectColl.Init(WC_PREFIX + "ID='" + m_IDVisualFrameworkSubSystem.ToString().ToUpper() + "'");
                    return objectColl[m_IDVisualFrameworkSubSystem];
                }
                else
                {
                    return null;
                }
            }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public int Action
        {
            get {
                OnAccess();
                return m_Action;
            }
            set {
                if (Root().AllowSetterToRefreshMember)
                {
                    OnAccess();
                }
                if (CanChange(true))
                {
                    m_Action = value;
                    SetChanged();
                }
            }
        }
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public string Description
        {
            get {
                OnAccess();
                return m_Description;
            }
            set {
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
        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public string Name
        {
            get {
                OnAccess();
                return m_Name;
            }
            set {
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

        /// <summary>
        /// *** Auto generated class. Do not edit. ***
        /// </summary>
        public VisualFrameworkIconSubsystemLinks VisualFrameworkIconSubsystemLinks
        {
            get {
                if (m_VisualFrameworkIconSubsystemLinks == null && !Identification().Equals(Guid.Empty))
                {
                    m_VisualFrameworkIconSubsystemLinks = Root().Factory.CreateVisualFrameworkIconSubsystemLinks(this, IsReadOnly);
                    m_VisualFrameworkIconSubsystemLinks.Init(WC_PREFIX + "IDVisualFrameworkAction='" + Identification().ToString().ToUpper() + "'", !IsNew);
                }
                return m_VisualFrameworkIconSubsystemLinks;
            }
        }
        #endregion


    }
}
