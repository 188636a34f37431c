/*
 * Holds the SSO user-role objects under one parent and exposes them to COM clients by Guid key, by
 * position, and through a separate trashcan view. Each lookup first calls CheckTimeStamp and
 * OnAccess, which may reload the members from the SSO data source. CreateMember builds objects
 * from database rows through the root's factory. Add creates new objects that are inserted on
 * checkin. Trashcan wraps deleted members in a second, read-only instance whose Refresh reads
 * deleted checked-out rows. The nested enumerator casts the Hashtable values to SsoCustomUserRole.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;
using System.Security.Permissions;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;
using AlnoLix.Tools;

namespace FendeZo
{
    /// <summary>
    /// The collection object for data type SsoCustomUserRole
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual),
    Guid("6c734b03-a902-4323-9304-da7325eb364a")]
    [DescriptionAttribute("The collection object for data type SsoCustomUserRole"),
    ComVisible(true)]
    public class SsoCustomUserRoles : DataCollectionBase
    {
        #region constructors
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="Parent"></param>
        /// <param name="ReadOnly"></param>
        //with protected access or global scope
        protected internal SsoCustomUserRoles(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
        #endregion

        // this enumerator is used in other methods to support faster enumeration
        internal SsoCustomUserRolesEnumerator GetStrongEnumerator()
        {
            // CheckTimeStamp may call Refresh(false) when the cache reports this object type
            // changed after m_TimeStamp. OnAccess then refreshes if the collection was marked out
            // of date.
            CheckTimeStamp();
            OnAccess();
            // Wraps the live Hashtable values, so adding or removing members while it is in use
            // invalidates it.
            return new SsoCustomUserRolesEnumerator(this.m_Collection.Values.GetEnumerator());
        }

        /// <summary>
        /// Returns a SsoCustomUserRole object by key.
        /// the function returns an exception if the key does not exist.
        /// </summary>
        /// <param name="key"></param>
        /// <returns></returns>
        // with public access
        [Description("Returns a SsoCustomUserRole object by key. the function returns an exception if the key does not exist.")]
        [DispId(50000)]
        public SsoCustomUserRole ItemByGuid(string key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                // A malformed or null key string makes the Guid constructor throw. That error and
                // the missing-member exception are both rethrown wrapped in COMTreeException.
                object Obj = m_Collection[new Guid(key)];
                if (Obj == null)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (SsoCustomUserRole)Obj;
            }
            catch(Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }
        //internal with strong typed key
        internal SsoCustomUserRole ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                object Obj = m_Collection[key];
                if (Obj == null)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (SsoCustomUserRole)Obj;
            }
            catch(Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }
        /// <summary>
        /// Returns a SsoCustomUserRole object by numeric index.
        /// The function returns null if no SsoCustomUserRole object with the given index was found.
        /// </summary>
        ///<param name="Index"></param>
        /// <returns></returns>
        [DispId(50001),
        Description("Returns a SsoCustomUserRole object by numeric index. The function returns null if no SsoCustomUserRole object with the given index was found.")]
        public SsoCustomUserRole Item(int Index)
        {
            try
            {
                // Position follows Hashtable enumeration order, not insertion order. With three
                // members, Index 2 returns the third one enumerated, while Index 3 or -1 returns
                // null.
                int i = -1;
                SsoCustomUserRole value = null;
                SsoCustomUserRolesEnumerator enumerator = GetStrongEnumerator();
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
        /// Returns the deleted SsoCustomUserRoles which were moved to the trashcan.
        /// A checkin empties the trashcan.
        /// </summary>
        /// <returns></returns>
        // with public access
        [DispId(50005),
        Description("Returns the deleted SsoCustomUserRoles which were moved to the trashcan. A checkin empties the trashcan.")]
        public SsoCustomUserRoles Trashcan()
        {
            try
            {
                this.CheckTimeStamp();
                OnAccess();

                // This is a read-only copy with a null parent, so Add on it throws before touching
                // the parent. Setting m_isTrash makes its Refresh select deleted checked-out rows
                // and makes CheckTimeStamp skip refreshing it.
                SsoCustomUserRoles Obj = new SsoCustomUserRoles(null, true);
                Obj.m_isTrash = true;
                Obj.SetRoot(Root);
                foreach(DictionaryEntry dict in m_trashcan)
                {
                    SsoCustomUserRole val = (SsoCustomUserRole)dict.Value;
                    if (val != null)
                        Obj.m_Collection.Add(val.Identification (), val);
                }
                // Count runs OnAccess on the new instance, which is not yet out of date, so no
                // refresh happens here.
                if (Obj.Count == 0)
                {
                    // if none are available, try a reread from DB
                    try
                    {
                        // Rows read from the database are copied back into this collection's
                        // trashcan, so the next call finds them without a database read.
                        Obj.Refresh(true);

                        foreach(DataObjectBase bas in Obj)
                        {
                            m_trashcan[bas.Identification ()] = bas;
                        }
                    }
                    catch (Exception ex)
                    {
                        // Read errors are only logged, and the method then returns null as for an
                        // empty trashcan.
                        Log.LOG.WriteError(ex);
                    }
                }
                // Returns null rather than an empty collection.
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
        #region access functions
        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <returns></returns>
        [ComVisible(false)]
        public override string ObjectType()
        {
            // This name is passed as the object type to the server queries and to the
            // missing-member exceptions.
            return "SsoRoleAuthenticationObj";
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
            // Makes the base class query Root.SsoData instead of Root.Data.
            return true;
        }
        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <returns></returns>
        // with internal access
        internal override bool MultipleParentType()
        {
            // With this true, SetTimeStamp records load times and CheckTimeStamp compares them
            // with the cache.
            return true;
        }
        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <returns></returns>
        // with internal access
        internal override bool CheckoutEnabled()
        {
            // With this true, initialization also loads deleted checked-out members, which
            // AddMemberToCollection moves into the trashcan.
            return true;
        }
        internal DataObjectBase Parent
        {
            get {return m_Parent;}
        }
        #endregion
        #region Collection override functions

        /// <summary>
        /// Undocumented.
        /// </summary>
        /// <param name="dr"></param>
        /// <returns></returns>
        // with protected internal access
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column is converted to a string and parsed, so a DBNull or non-Guid value
            // throws here, outside the try block below.
            Guid guid = new Guid(dr[IdentificationColumn()].ToString());
            SsoCustomUserRole Obj;
            Obj = Root.Factory.CreateSsoCustomUserRole(guid, this, IsReadOnly);
                if (Obj != null)
                {
                    // A valid checked-out object is not overwritten from the row.
                    if (!Obj.IsValid || !Obj.IsCheckedout)
                        Obj.Refresh(dr);
                }
            // If the factory returned null, or StampStatus is missing or not numeric, the
            // exception is swallowed. PostInitialize is then skipped, and a null result is ignored
            // by the base class callers.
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
        /// Create a new SsoCustomUserRole object and add it to the collection
        /// </summary>
        /// <returns></returns>
        // with public access
        [Description("Create a new SsoCustomUserRole object and add it to the collection")]
        [DispId(50010)]
        public SsoCustomUserRole Add()
        {
            try
            {
                // Refreshes an out-of-date collection before the new member is added, so the
                // refresh cannot drop it.
                OnAccess();
                SsoCustomUserRole newMember = null;
                if (!IsReadOnly)
                {
                    Guid guid = Guid.NewGuid();
                    SsoCustomUserRole Obj = Root.Factory.CreateSsoCustomUserRole(guid, this, IsReadOnly);
                    if (Obj != null)
                    {
                        Obj.InitStatus(EObjectStatus.New,true);    // object will be inserted on checkin
                        // Exact type comparison: a subclass of SsoCustomUser or SsoRole as parent
                        // sets neither link.
                        if (m_Parent.GetType() == typeof(SsoCustomUser))
                            Obj.SsoCustomUser           = (SsoCustomUser)m_Parent;
                        if (m_Parent.GetType() == typeof(SsoRole))
                            Obj.SsoRole           = (SsoRole)m_Parent;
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
        /// Gives typed access to the Hashtable values. Current throws InvalidCastException if a
        /// value is not a SsoCustomUserRole.
        /// </summary>
        internal class SsoCustomUserRolesEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public SsoCustomUserRolesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public SsoCustomUserRole Current
            {
                get
                {
                    object Obj = this.baseEnumerator.Current;
                    return (SsoCustomUserRole)Obj;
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
