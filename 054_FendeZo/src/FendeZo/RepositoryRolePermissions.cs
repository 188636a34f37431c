/*
 * Exposes, through COM, a collection of RepositoryRolePermission members keyed by Guid, built on
 * DataCollectionBase, which keeps the live members in m_Collection and the deleted ones in
 * m_trashcan. Every public lookup first calls CheckTimeStamp and OnAccess, then reads
 * m_Collection, and wraps any failure in COMTreeException, including its own not-found exception.
 * CreateMember turns rows into members: it gets each object from the Root factory, then sets its
 * status and calls PostInitialize. Add follows the same factory, status and PostInitialize path
 * for a fresh Guid. Trashcan returns a separate read-only view of the deleted members, loading
 * them once if none are cached.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using AlnoLix.Tools.Log;
using System.Data;
using AlnoLix.Tools;

namespace FendeZo
{
    #region RepositoryRolePermissions

    /// <summary>
    /// The collection object for data type RepositoryRolePermission
    /// </summary>
    [ComVisibleAttribute(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [System.ComponentModel.Description("The collection object for data type RepositoryRolePermission")]
    [GuidAttribute("82eaa11b-044d-4961-9d65-bfd20ce5acda")]
    public class RepositoryRolePermissions : DataCollectionBase
    {
        protected internal RepositoryRolePermissions(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Typed enumerator over the current members. The time-stamp check and access hook run once
        /// here, before enumeration starts.
        /// </summary>
        internal RepositoryRolePermissionsEnumerator GetStrongEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new RepositoryRolePermissionsEnumerator(m_Collection.Values.GetEnumerator());
        }

        #region Item(id)

        /// <summary>
        /// Returns a RepositoryRolePermission object by key. the function returns an exception if the key does not exist.
        /// </summary>
        [DispId(50000)]
        [System.ComponentModel.Description("Returns a RepositoryRolePermission object by key. the function returns an exception if the key does not exist.")]
        public RepositoryRolePermission ItemByGuid(string key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();

                // A null key, or one that is not a valid Guid string, makes the Guid constructor
                // throw. Like the missing-member case below, the caller sees it wrapped in
                // COMTreeException.
                object o = m_Collection[new Guid(key)];

                if (o == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }

                return (RepositoryRolePermission)o;

            }
            catch (Exception exp)
            {
                throw new COMTreeException(exp);
            }
        }
        /// <summary>
        /// Same lookup as the string overload but takes the Guid directly, so no parsing can fail.
        /// It still wraps every error, including a missing key, in COMTreeException.
        /// </summary>
        internal RepositoryRolePermission ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();

                object o = m_Collection[key];

                if (o == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }

                return (RepositoryRolePermission)o;

            }
            catch (Exception exp)
            {
                throw new COMTreeException(exp);
            }
        }
        #endregion

        #region Item(Index)

        /// <summary>
        /// Returns a RepositoryRolePermission object by numeric index. The function returns null if no RepositoryRolePermission object with the given index was found.
        /// </summary>
        [DispId(50001)]
        [System.ComponentModel.Description("Returns a RepositoryRolePermission object by numeric index. The function returns null if no RepositoryRolePermission object with the given index was found.")]
        public RepositoryRolePermission Item(int Index)
        {
            try
            {
                // Walks the members in the order the underlying collection enumerates them,
                // counting from zero, so Index 2 returns the third member visited. A negative
                // Index, or one at or beyond the count, runs the loop to the end and returns null.
                int index = -1;
                RepositoryRolePermission obj = null;
                RepositoryRolePermissionsEnumerator iter = this.GetStrongEnumerator();

                while (iter.MoveNext())
                {
                    index++;
                    obj = iter.Current;
                    if (index == Index)
                        return obj;
                }

                return null;

            }
            catch (Exception exp)
            {
                throw new COMTreeException(exp);
            }
        }
        #endregion

        #region Trashcan
        /// <summary>
        /// Returns the deleted RepositoryRolePermissions which were moved to the trashcan. A checkin empties the trashcan.
        /// </summary>
        [DispId(50005)]
        [System.ComponentModel.Description("Returns the deleted RepositoryRolePermissions which were moved to the trashcan. A checkin empties the trashcan.")]
        public RepositoryRolePermissions Trashcan()
        {
            try
            {
                CheckTimeStamp();
                OnAccess();

                // The trash view has no parent, is read-only and is flagged as trash. It shares
                // this collection's Root, so it uses the same factory and data access.
                RepositoryRolePermissions colTrashcan = new RepositoryRolePermissions(null, true);
                colTrashcan.m_isTrash = true;
                colTrashcan.SetRoot(this.Root);


                foreach (DictionaryEntry item in this.m_trashcan)
                {
                    RepositoryRolePermission obj = (RepositoryRolePermission)item.Value;

                    if (obj != null)
                    {
                        // Copies the cached deleted members keyed by their Guid, skipping null
                        // entries in the cache.
                        colTrashcan.m_Collection.Add(obj.Identification(), obj);
                    }
                }

                // With nothing cached, the trash view refreshes itself and writes every member it
                // loads back into this collection's m_trashcan, so the next call is served from
                // the cache. A failing refresh is logged and otherwise ignored, leaving the view
                // empty.
                if (colTrashcan.Count == 0)
                {
                    try
                    {
                        colTrashcan.Refresh(true);
                        foreach (DataObjectBase item in colTrashcan)
                        {
                            m_trashcan[item.Identification()] = item;
                        }
                    }
                    catch (Exception exp)
                    {
                        AlnoLix.Tools.Log.LOG.WriteError(exp);
                    }
                }

                // An empty trashcan is reported as null rather than as an empty collection, so COM
                // callers must test for null.
                if (colTrashcan.Count == 0)
                {
                    return null;
                }
                else
                {
                    return colTrashcan;
                }
            }
            catch (Exception exp)
            {
                throw new COMTreeException(exp);
            }
        }

        #endregion
        #region implementation abstract methods

        [ComVisible(false)]
        public override string ObjectType()
        {
            return "RepositoryRolePermission";
        }


        internal override string IdentificationColumn()
        {
            return "ID";
        }


        internal override bool IsSsoMember()
        {
            return false;
        }


        internal override bool MultipleParentType()
        {
            return true;
        }

        internal override bool CheckoutEnabled()
        {
            return true;
        }


        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column must hold a Guid string; anything else throws here, before the factory
            // is reached.
            Guid id = new Guid(dr[this.IdentificationColumn()].ToString());

            RepositoryRolePermission mem = this.Root.Factory.CreateRepositoryRolePermission(id, this, IsReadOnly);

            if (mem != null)
            {
                // A member that is valid and checked out keeps its in-memory state. Only an
                // invalid or not checked-out member is overwritten from the row.
                if (!mem.IsValid || !mem.IsCheckedout)
                {
                    mem.Refresh(dr);
                }
            }

            try
            {
                // The status is read from the StampStatus column as an integer and cast to
                // EObjectStatus. Any exception in this block is swallowed, including a missing
                // column or a null member, and the member is then returned without status or
                // PostInitialize.
                AlnoLix.ServerAPI.Database.EObjectStatus statType = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                mem.InitStatus(statType, false);

                mem.PostInitialize();  // need to be called as last method in order to give the object "live" 
            }
            catch (Exception)
            {
            }
            return mem;
        }

        #endregion

        #region Add

        /// <summary>
        /// Create a new RepositoryRolePermission object and add it to the collection
        /// </summary>
        [DispId(50010)]
        [System.ComponentModel.Description("Create a new RepositoryRolePermission object and add it to the collection")]
        public RepositoryRolePermission Add()
        {
            try
            {
                OnAccess();
                RepositoryRolePermission mem = null;
                // A read-only collection refuses to create members and throws
                // CollectionIsReadOnlyException, which the catch below wraps like every other
                // error.
                if (!IsReadOnly)
                {
                    Guid id = Guid.NewGuid();
                    mem = this.Root.Factory.CreateRepositoryRolePermission(id, this, IsReadOnly);

                    if (mem != null)
                    {

                        mem.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                        // The back-reference is set only when the parent's runtime type is exactly
                        // RepositoryRole. A subclass or any other parent leaves RepositoryRole
                        // unset.
                        if (this.m_Parent.GetType() == typeof(RepositoryRole))
                        {
                            mem.RepositoryRole = (RepositoryRole)this.m_Parent;
                        }

                        mem.PostInitialize();  // need to be called as last method in order to give the object "live" 

                        AddMemberToCollection(mem);
                    }
                }
                else
                {
                    throw new CollectionIsReadOnlyException(ObjectType());
                }


                // If the factory returns null, nothing is added and null is returned.
                return mem;
            }
            catch (Exception exp)
            {
                throw new COMTreeException(exp);
            }
        }
        #endregion
        /// <summary>
        /// Thin typed wrapper over the values enumerator. Current casts each value to
        /// RepositoryRolePermission and throws InvalidCastException for anything else.
        /// </summary>
        internal class RepositoryRolePermissionsEnumerator
        {
            private IEnumerator baseEnumerator;
            public RepositoryRolePermissionsEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }
            public RepositoryRolePermission Current
            {
                get { object obj = this.baseEnumerator.Current; return (RepositoryRolePermission)obj; }
            }
            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }

    }
    #endregion
}
