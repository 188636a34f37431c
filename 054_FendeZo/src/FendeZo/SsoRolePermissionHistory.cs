using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Runtime.InteropServices;
using System.ComponentModel;
using AlnoLix.ServerAPI.Database;

namespace FendeZo
{
    #region SsoRolePermissionHistory

    /// <summary>
    /// Undocumented.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual),Guid("44198e13-58ce-4e8a-83d8-715b316edfef")]
    [DescriptionAttribute("SsoRolePermissionHistory containing an old version of SsoRolePermission ")]
    [ComVisible(true)]
    public class SsoRolePermissionHistory : HistoryBase
    {
        // Property backing store
        private Guid m_ID;
        private Guid m_IDPerm;
        private Guid m_IDRole;



        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="root"></param>
        /// <param name="Parent"></param>
        // with internal access
        internal SsoRolePermissionHistory (Root root, DataObjectBase Parent) : base(root, Parent){}

        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <param name="dr"></param>
        // with internal access
        internal override void RefreshMember(DataRow dr)
        {
            // Column names for this history type; RefreshMember is called only by
            // HistoryBase.GetMembers.
            m_ID                    = DWConvertion.ToGuid(dr["ID"]);
            m_IDPerm                = DWConvertion.ToGuid(dr["IDPerm"]);
            m_IDRole                = DWConvertion.ToGuid(dr["IDRole"]);
        }

        /// <summary>
        /// ID of the object
        /// </summary>
        public string ID
        {
            [DispId(100)]
            [Description("ID of the object")]
            get
            {
                try
                {
                    // Loads on first access; if no row was found the value stays Guid.Empty.
                    if(!this.Loaded) GetMembers();
                    return m_ID.ToString();
                }
                catch(Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }
        /// <summary>
        /// Referenced ID of the permission
        /// </summary>
        public string IDPerm
        {
            [DispId(110)]
            [Description("Referenced ID of the permission")]
            get
            {
                try
                {
                    if(!this.Loaded) GetMembers();
                    return m_IDPerm.ToString();
                }
                catch(Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }
        /// <summary>
        /// Referenced ID of the role
        /// </summary>
        public string IDRole
        {
            [DispId(120)]
            [Description("Referenced ID of the role")]
            get
            {
                try
                {
                    if(!this.Loaded) GetMembers();
                    return m_IDRole.ToString();
                }
                catch(Exception ex)
                {
                    throw new COMTreeException(ex);
                }
            }
        }
    }
    #endregion



    /// <summary>
    /// The collection object for data type SsoPropertyDefinition
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual),Guid("c7831c96-e910-4799-86c0-7c1df8e6bee1")]
    [ComVisible(true)]
    [DescriptionAttribute("The collection object for data type SsoPropertyDefinition")]
    public class SsoPropertyDefinitions : DataCollectionBase
    {
        #region contructor
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="Parent"></param>
        /// <param name="ReadOnly"></param>
        //with protected access or global scope
        protected internal SsoPropertyDefinitions(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly) { }
        #endregion
        // this enumerator is used in other methods to support faster enumeration
        internal SsoPropertyDefinitionsEnumerator GetStrongEnumerator()
        {
            // Each strong enumeration first applies cache timestamps and pending refreshes, so
            // enumeration reflects the latest data.
            CheckTimeStamp();
            OnAccess();
            return new SsoPropertyDefinitionsEnumerator(this.m_Collection.Values.GetEnumerator());
        }

        /// <summary>
        /// Returns a SsoPropertyDefinition object by key.
        /// the function returns an exception if the key does not exist.
        /// </summary>
        /// <param name="key"></param>
        /// <returns></returns>
        // with public access
        [Description("Returns a SsoPropertyDefinition object by key. the function returns an exception if the key does not exist.")]
        [DispId(50000)]
        public SsoPropertyDefinition ItemByGuid(string key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                // A non-Guid key throws FormatException, reported like any other error as
                // COMTreeException.
                object Obj = m_Collection[new Guid(key)];
                if (Obj == null)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (SsoPropertyDefinition)Obj;
            }
            catch(Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        //internal with strong typed key
        internal SsoPropertyDefinition ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                object Obj = m_Collection[key];
                if (Obj == null)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (SsoPropertyDefinition)Obj;
            }
            catch(Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }
        /// <summary>
        /// Returns a SsoPropertyDefinition object by numeric index.
        /// The function returns null if no SsoPropertyDefinition object with the given index was found.
        /// </summary>
        ///<param name="Index"></param>
        /// <returns></returns>
        [DispId(50001)]
        [Description("Returns a SsoPropertyDefinition object by numeric index. The function returns null if no SsoPropertyDefinition object with the given index was found.")]
        public SsoPropertyDefinition Item(int Index)
        {
            try
            {
                // Walks the Hashtable order; indexes are only stable while the collection is not
                // changed or refreshed. Negative or too-large indexes return null.
                int i = -1;
                SsoPropertyDefinition value = null;
                SsoPropertyDefinitionsEnumerator enumerator = GetStrongEnumerator();
                while (enumerator.MoveNext())
                {
                    i++;
                    value = enumerator.Current;
                    if (i == Index)
                        return value;
                }
                return null;
            }
            catch(Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }
        /// <summary>
        /// Returns a SsoPropertyDefinition object selected by the name of a property.
        /// the function throws an exception if no SsoPropertyDefinitions are available.
        /// </summary>
        /// <param name="memberName"></param>
        /// <returns></returns>
        // with public access
        [Description("Returns a SsoPropertyDefinition by name. Returns an exception if no SsoPropertyDefinition object with name memberName was found.")]
        [DispId(50002)]
        public SsoPropertyDefinition ItemByName(string memberName)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                SsoPropertyDefinition Obj = this.Name(memberName);
                if (Obj == null)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                return Obj;
            }
            catch(Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Tests if the member with the name is contained in this collection.
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        // with public access
        [DispId(50003)]
        [Description("Tests if the member with the name is contained in this collection.")]
        public bool ContainsName(string name)
        {
            // Unlike ItemByName, this does not call CheckTimeStamp and OnAccess directly, but Name
            // reaches them through GetStrongEnumerator.
            return !(Name(name) == null);
        }

        // this function requieres that properties in collection are uppercase!
        private SsoPropertyDefinition Name(string membername)
        {
            if (membername == null)
                return null;

            SsoPropertyDefinition i = null;
            SsoPropertyDefinitionsEnumerator enumerator = GetStrongEnumerator();
            while (enumerator.MoveNext())
            {
                i = enumerator.Current;
                // Comparison is case-insensitive by upper-casing both names with the current
                // culture; the first match in Hashtable order wins.
                if (i != null && i.Name != null &&
                    i.Name.ToUpper().Equals(membername.ToUpper()))
                    return i;
            }
            return null;
        }

        /// <summary>
        /// Returns the deleted SsoPropertyDefinitions which were moved to the trashcan.
        /// A checkin empties the trashcan.
        /// </summary>
        /// <returns></returns>
        // with public access
        [Description("Returns the deleted SsoPropertyDefinitions which were moved to the trashcan. A checkin empties the trashcan.")]
        [DispId(50005)]
        public SsoPropertyDefinitions Trashcan()
        {
            try
            {
                this.CheckTimeStamp();
                OnAccess();

                // A detached read-only view with no parent; its members are the same objects as in
                // the trashcan, not copies.
                SsoPropertyDefinitions Obj = new SsoPropertyDefinitions(null,true);
                Obj.m_isTrash = true;
                Obj.SetRoot(Root);
                foreach(DictionaryEntry dict in m_trashcan)
                {
                    SsoPropertyDefinition val = (SsoPropertyDefinition)dict.Value;
                    if (val != null)
                        Obj.m_Collection.Add(val.Identification (), val);
                }
                // An empty trashcan is reread from the database, which finds deletions made in an
                // earlier session.
                if (Obj.Count == 0)
                {
                    // if none are available, try a reread from DB
                    try
                    {
                        Obj.Refresh(true);

                        foreach(DataObjectBase bas in Obj)
                        {
                            // Objects found by the reread are stored into this collection's
                            // trashcan so later Undelete calls can find them.
                            m_trashcan[bas.Identification ()] = bas;
                        }
                    }
                    catch (Exception ex)
                    {
                        // Reread failures are only logged; the caller then gets null.
                        Log.LOG.WriteError(ex);
                    }
                }
                // Callers get null rather than an empty collection.
                if (Obj.Count == 0)
                    return null;
                else
                    return Obj;
            }
            catch(Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }
        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <returns></returns>
        [ComVisible(false)]
        public override string ObjectType()
        {
            return "SsoPropertyDefinition";
        }
        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <returns></returns>
        // with internal access
        internal override string IdentificationColumn()
        {
            return "ID";
        }
        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <returns></returns>
        // with internal access
        internal override bool IsSsoMember()
        {
            return true;
        }
        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <returns></returns>
        // with internal access
        internal override bool MultipleParentType()
        {
            return true;
        }
        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <returns></returns>
        // with internal access
        internal override bool CheckoutEnabled()
        {
            return true;
        }
        internal SsoPropertyDefinitionSet Parent
        {
            get {return (SsoPropertyDefinitionSet)m_Parent;}
        }
        #region Collection override functions

        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <param name="dr"></param>
        /// <returns></returns>
        // with protected internal access
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // A value that is not a Guid throws here before any object is created.
            Guid guid = new Guid(dr[IdentificationColumn()].ToString());
            SsoPropertyDefinition Obj;
            Obj = Root.Factory.CreateSsoPropertyDefinition(guid, this, IsReadOnly);
                if (Obj != null)
                {
                    // Checked-out valid objects keep their local state instead of being
                    // overwritten by the database row.
                    if (!Obj.IsValid || !Obj.IsCheckedout)
                        Obj.Refresh(dr);
                }
            // Status initialisation failures, including a missing StampStatus column or a null
            // object, are ignored and the object is returned as is.
            try
            {
                EObjectStatus StampStatus = 
                    (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                Obj.InitStatus(StampStatus, false);
                Obj.PostInitialize();
            }
            catch (Exception)
            {
            }
            return Obj;
        }
        /// <summary>
        /// Create a new SsoPropertyDefinition object and add it to the collection
        /// </summary>
        /// <returns></returns>
        // with public access
        [Description("Create a new SsoPropertyDefinition object and add it to the collection")]
        [DispId(50010)]
        public SsoPropertyDefinition Add()
        {
            try
            {
                OnAccess();
                SsoPropertyDefinition newMember = null;
                if(!IsReadOnly)
                {
                    // New members get a fresh Guid; they are inserted into the database only at
                    // checkin.
                    Guid guid = Guid.NewGuid();
                    SsoPropertyDefinition Obj = Root.Factory.CreateSsoPropertyDefinition(guid, this, IsReadOnly);
                    if(Obj!=null)
                    {
                        Obj.InitStatus(EObjectStatus.New,true);    // object will be inserted on checkin
                        // Needs a non-null parent; the detached trashcan views are read-only and
                        // never reach this line.
                        Obj.IDSsoPropertyDefinitionSet = m_Parent.Identification(); // derive parent link here
                        Obj.PostInitialize();
                        AddMemberToCollection(Obj);
                        newMember = Obj;
                    }
                }
                else
                {
                    throw new CollectionIsReadOnlyException(ObjectType());
                }
                return newMember;
            }
            catch(Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }
        #endregion

        #region Strongly Typed Enumeration
        /// <summary>
        /// Typed wrapper over the Hashtable value enumerator; it is invalidated by any change to
        /// the collection.
        /// </summary>
        internal class SsoPropertyDefinitionsEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public SsoPropertyDefinitionsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public SsoPropertyDefinition Current
            {
                get
                {
                    object Obj = this.baseEnumerator.Current;
                    return (SsoPropertyDefinition)Obj;
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }
        #endregion
    }
}
