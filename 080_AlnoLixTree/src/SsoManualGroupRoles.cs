using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{

    /// <summary>
    /// Contains all used SsoRoleAuthenticationObj sorted by SsoRoleAuthenticationObj.ID (Hashtable).
    /// </summary>
    public class SsoManualGroupRoles : DataCollectionBase
    {

        /// <summary>
        /// Contains an enumerator for SsoManualGroupRoles.
        /// </summary>
        public class SsoManualGroupRolesEnumerator
        {
            private IEnumerator baseEnumerator;

            /// <summary>
            /// Constructor needed for enumerator of SsoManualGroupRoles (FOR INTERNAL USE).
            /// </summary>
            /// <param name="baseEnum">the internal enumerator</param>
            /// <returns></returns>
            public SsoManualGroupRolesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary>
            /// To move to next entry, if possible.
            /// </summary>
            /// <returns>true on success; false if end is reached</returns>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary>
            /// Provides the current entry.
            /// </summary>
            /// <returns>the current SsoManualGroupRole</returns>
            public SsoManualGroupRole Current
            {
                get
                {
                    DictionaryEntry entry = (DictionaryEntry)baseEnumerator.Current;
                    return (SsoManualGroupRole)(entry.Value);
                }
            }

            /// <summary>
            /// Rests the enumeration to its starting position.
            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }


        protected internal SsoManualGroupRoles(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Accesses an SsoManualGroupRole by its ID.
        /// </summary>
        /// <param name="key">the ID of this SsoManualGroupRole</param>
        /// <returns>the SsoManualGroupRole obj</returns>
        public SsoManualGroupRole this[Guid key]
        {
            get
            {
                // The timestamp check and access hook run before the lookup so the dictionary
                // reflects current data.
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                // A missing ID yields null unless the root is set to throw, so callers must handle
                // both behaviours.
                if (obj == null && this.Root().IndexerThrowsException)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return ((SsoManualGroupRole)obj);
            }
        }

        /// <summary>
        /// Accesses an SsoManualGroupRole by its position
        /// </summary>
        /// <param name="Index"></param>
        /// <returns></returns>
        public SsoManualGroupRole this[int Index]
        {
            get
            {
                int i = -1;
                SsoManualGroupRole obj = null;
                // Without an order list, position follows the hashtable's enumeration order, which
                // is not stable across inserts.
                if (this.m_orderlist == null)
                {
                    SsoManualGroupRolesEnumerator enumerator = this.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        i++;
                        obj = enumerator.Current;
                        if (i == Index)
                            return obj;
                    }
                }
                else
                {
                    // Asking past the known end first appends IDs of members not yet listed, in
                    // dictionary order, then retries the lookup.
                    if (Index >= this.m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in this.m_diction)
                        {
                            DataObjectBase dataObj = (DataObjectBase)entry.Value;
                            Guid id = dataObj.Identification();
                            if (!this.m_orderlist.ContainsValue(id))
                                this.m_orderlist.Add(this.m_orderlist.Count, dataObj.Identification());
                        }
                    }
                    // An index still out of range after the refill falls through and returns null
                    // rather than throwing.
                    if (Index < this.m_orderlist.Count)
                    {
                        Guid objId = this.m_orderlist[Index];
                        return this[objId];
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// Creates an iterator to loop through the SsoRoleAuthenticationObj in this collection.
        /// </summary>
        /// <returns>an SsoManualGroupRolesEnumerator object</returns>
        public SsoManualGroupRolesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new SsoManualGroupRolesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Creates an empty memberarray-collection and fills it with all recently deleted SsoManualGroupRoles of this collection, including the child collections.
        /// </summary>
        /// <returns>the memberarray-collection with all recently deleted SsoManualGroupRoles of this collection, including child collections, or null if there are not any</returns>
        public SsoManualGroupRoles RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // The trash view is a read-only collection with no parent but the same root and filter
            // as this one.
            SsoManualGroupRoles delCol = new SsoManualGroupRoles(null, true);
            delCol.m_isTrash = true;
            delCol.Root(this.Root());
            delCol.m_WhereClause = m_WhereClause;

            foreach (DictionaryEntry entry in m_trashcan)
            {
                SsoManualGroupRole delObj = (SsoManualGroupRole)(entry.Value);
                if (delObj != null)
                    delCol.m_diction.Add(delObj.Identification(), delObj);
            }
            // Only when the cached trash is empty is the database asked; fetched entries are then
            // cached in the trash bin for later calls.
            if (delCol.Count == 0)
            {
                try
                {
                    delCol.Refresh(true);
                    foreach (DataObjectBase obj in delCol)
                        m_trashcan[obj.Identification()] = obj;
                }
                catch (Exception ex)
                {
                    // A failed trash load is logged and swallowed, so the caller sees null exactly
                    // as for an empty trash.
                    AlnoLix.Tools.Log.LOG.WriteError(ex);
                }
            }
            if (delCol.Count == 0)
                return null;
            else
                return delCol;
        }

        /// <summary>
        /// Returns the name of this class (DataObject.SsoManualGroupRoles).<b><u>The returned type will be language independent by using DWResource</u></b>
        /// </summary>
        /// <returns>The type of this class (DataObject.SsoManualGroupRoles)</returns>
        public override string ObjectType()
        {
            return "SsoRoleAuthenticationObj";
        }


        /// <summary>
        /// Returns the name of the column that provides the ID for the Objects of this Collection. (FOR INTERNAL USE).
        /// </summary>
        /// <returns>Name of the ID column</returns>
        internal override string IdentificationColumn()
        {
            return "ID";
        }

        /// <summary>
        /// Returns information, if the collection is of a SSO type (FOR INTERNAL USE).
        /// </summary>
        /// <returns>true for SSO</returns>
        internal override bool IsSsoMember()
        {
            return true;
        }

        /// <summary>
        /// Returns information, if the collection is of a Multiple-Parent type (FOR INTERNAL USE).
        /// </summary>
        /// <returns>true for Multiple-Parent type</returns>
        internal override bool MultipleParentType()
        {
            return true;
        }


        /// <summary>
        /// returns if objects in this Collection support Checkout (FOR INTERNAL USE)
        /// </summary>
        /// <returns>true, if Checkout is supported</returns>
        internal override bool CheckoutEnabled()
        {
            return true;
        }


        /// <summary>
        /// Gets the parent-DataObject of this DataCollection (FOR INTERNAL USE).
        /// </summary>
        /// <returns>the parent DataObject</returns>
        internal DataObjectBase Parent
        {
            get
            {
                return m_Parent;
            }
        }

        /// <summary>
        /// Creates an SsoManualGroupRole object from a DataRow, sets its initial status and returns the object (FOR INTERNAL USE).
        /// </summary>
        /// <param name="dr">the DataRow (DB)</param>
        /// <returns></returns>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column must hold a Guid string; a malformed value throws before any object is
            // made.
            Guid ID = new Guid(dr[this.IdentificationColumn()].ToString());
            SsoManualGroupRole newObj = this.Root().Factory.CreateSsoManualGroupRole(ID, this, IsReadOnly);
            // An object the factory already holds that is valid or checked out keeps its current
            // data and is not overwritten by the row.
            if (newObj != null && !newObj.IsValid && !newObj.IsCheckedout)
                newObj.Refresh(dr);
            try
            {
                // A missing or non-numeric StampStatus skips status init and post-initialize
                // silently; the object is still returned.
                EObjectStatus stampStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                newObj.InitStatus(stampStatus, false);
                newObj.PostInitialize();
            }
            catch (Exception)
            { }
            return newObj;
        }

        /// <summary>
        /// The Add-Method to add a new SsoRoleAuthenticationObj to this collection. A new and unic ID is generated..
        /// </summary>
        /// <returns>the new SsoRoleAuthenticationObj</returns>
        public SsoManualGroupRole Add()
        {
            return Add(Guid.NewGuid());
        }

        /// <summary>
        /// The Add-Method to add a new SsoRoleAuthenticationObj to this collection. The given ID is used for the new object.
        /// </summary>
        /// <returns>the new SsoRoleAuthenticationObj</returns>
        public SsoManualGroupRole Add(Guid id)
        {
            OnAccess();
            SsoManualGroupRole newentry = null;
            // Read-only collections throw instead of adding.
            if (!IsReadOnly)
            {
                SsoManualGroupRole newObj = this.Root().Factory.CreateSsoManualGroupRole(id, this, IsReadOnly);
                if (newObj != null)
                {
                    newObj.InitStatus(EObjectStatus.New, true);
                    // The parent may be either a group or a role; the matching link is set from it
                    // so the new entry starts attached to its owner.
                    if (m_Parent is SsoManualGroup)
                        newObj.SsoManualGroup = (SsoManualGroup)m_Parent;
                    if (m_Parent is SsoRole)
                        newObj.SsoRole = (SsoRole)m_Parent;
                    newObj.PostInitialize();
                    AddMemberToCollection(newObj);
                    newentry = newObj;
                }
            }
            else
                throw new CollectionIsReadOnlyException(this.ObjectType());
            return newentry;
        }
    }
}
