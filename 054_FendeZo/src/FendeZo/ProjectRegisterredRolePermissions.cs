/*
 * Holds a COM-visible, Guid-keyed collection of ProjectRegisterredRolePermission members on top of
 * DataCollectionBase. Every lookup runs CheckTimeStamp and OnAccess before reading m_Collection,
 * and public calls wrap any failure in COMTreeException. Members come either from database rows
 * through CreateMember or from Add, which mints a new Guid and marks the object New. Trashcan
 * builds a separate read-only collection from m_trashcan and loads deleted rows from the store
 * when nothing is cached.
 */
using System;
using System.Runtime.InteropServices;
using System.Data;
using FendeZo;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using CosTreeGate_NetServerAPI;

namespace FendeZo {
    [Guid("2c99e3ca-f02b-495f-9c70-774ff2d4f74f")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [System.ComponentModel.Description("The collection object for data type ProjectRegisterredRolePermission")]
    [ComVisible(true)]
    public class ProjectRegisterredRolePermissions : DataCollectionBase {
        protected internal ProjectRegisterredRolePermissions(DataObjectBase Parent, Boolean ReadOnly) : base(Parent, ReadOnly) {
        }

        internal ProjectRegisterredRolePermissionsEnumerator GetStrongEnumerator() {
            CheckTimeStamp();
            OnAccess();
            return new ProjectRegisterredRolePermissionsEnumerator( m_Collection.Values.GetEnumerator() );
        }


        /// <summary>
        /// Parses key as a Guid, so a malformed or null string throws inside the try and reaches
        /// the caller as a COMTreeException, just like a missing member.
        /// </summary>
        [ System.ComponentModel.Description("Returns a ProjectRegisterredRolePermission object by key. the function returns an exception if the key does not exist."),
        System.Runtime.InteropServices.DispId(50000)]
		public ProjectRegisterredRolePermission ItemByGuid(string key) {
			try{
				CheckTimeStamp();
				OnAccess();
				object l_ = m_Collection[new Guid(key)];

				// A null lookup result becomes MemberDoesNotExistOrIsNotAccessibleException,
				// carrying the type string and the key as given.
				if (l_ == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);

				return (ProjectRegisterredRolePermission)l_;
			}
			catch (Exception ex) {
				throw new COMTreeException(ex);
			}
		}

        /// <summary>
        /// Does the same lookup for callers inside the assembly that already hold a Guid, so no
        /// string parsing is needed.
        /// </summary>
        internal ProjectRegisterredRolePermission ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                object l_ = m_Collection[key];

                if (l_ == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

                return (ProjectRegisterredRolePermission)l_;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Resolves a position by counting through the enumeration order of m_Collection.Values;
        /// for Index 2 the counter goes -1, 0, 1, 2, and the third member is returned.
        /// </summary>
        [ System.ComponentModel.Description("Returns a ProjectRegisterredRolePermission object by numeric index. The function returns null if no ProjectRegisterredRolePermission object with the given index was found."),
        System.Runtime.InteropServices.DispId(50001)]
		public ProjectRegisterredRolePermission Item(int Index) {
            try
            {
                Int32 l_index = -1;
                ProjectRegisterredRolePermission restObj = null;
                ProjectRegisterredRolePermissionsEnumerator enumer = GetStrongEnumerator();
                while (enumer.MoveNext())
                {
                    l_index += 1;
                    restObj = enumer.Current;
                    if (l_index == Index)
                    {
                        return restObj;
                    }
                }

                // Reached for a negative Index and for any Index not below the member count, so
                // out-of-range input gives null rather than an exception.
                return null;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
		}



        /// <summary>
        /// Returns the members deleted from this collection as a new read-only collection, or null
        /// when there are none.
        /// </summary>
        [ System.ComponentModel.Description("Returns the deleted ProjectRegisterredRolePermissions which were moved to the trashcan. A checkin empties the trashcan."),
        System.Runtime.InteropServices.DispId(50005)]
        public ProjectRegisterredRolePermissions Trashcan()
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                ProjectRegisterredRolePermissions trash = new ProjectRegisterredRolePermissions(null, true);
                // The copy has no parent, so it is flagged as trash and given this collection's
                // Root directly.
                trash.m_isTrash = true;
                trash.SetRoot(Root);

                foreach (System.Collections.DictionaryEntry entry in m_trashcan)
                {
                    ProjectRegisterredRolePermission rolePermission = (ProjectRegisterredRolePermission)entry.Value;
                    if (rolePermission != null)
                    {
                        trash.m_Collection.Add(rolePermission.Identification(), rolePermission);
                    }
                }

                // When nothing is cached, the copy loads itself with Refresh(true), and each
                // loaded object is stored back into m_trashcan so the next call finds it in
                // memory.
                if (trash.Count == 0)
                {
                    try
                    {
                        trash.Refresh(true);
                        foreach (DataObjectBase obj in trash)
                        {
                            m_trashcan[obj.Identification()] = obj;
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failed load is only logged, and the call then returns null just as it
                        // does for an empty trashcan.
                        LOG.WriteError(ex);
                    }
                }

                if (trash.Count > 0) return trash;

                return null;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
		}


		#region CREATOR_PROPS
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public override String ObjectType() {
            return "RegisterredModelRolePermission";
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

        /// <summary>
        /// Builds a member from a database row: the ID column gives the Guid, and the factory
        /// supplies the object for it.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid l_id = new Guid(dr[IdentificationColumn()].ToString());
            ProjectRegisterredRolePermission l_o = Root.Factory.CreateProjectRegisterredRolePermission(l_id, this, IsReadOnly);
            if (l_o != null)
            {
                // The row overwrites the object's fields unless the object is both valid and
                // checked out, so local edits on a checked-out object survive a reload.
                if ((l_o.IsValid == false) || (l_o.IsCheckedout == false))
                {
                    l_o.Refresh(dr);  
                }
            }

            try
            {
                // StampStatus is read as an integer and cast to EObjectStatus; any failure here,
                // including a missing column, is swallowed and the member keeps the status it
                // already had.
                EObjectStatus l_stat_ = (EObjectStatus)(Convert.ToInt32(dr["StampStatus"]));
                l_o.InitStatus(l_stat_, false);
                l_o.PostInitialize();
            }
            catch (Exception)
            { }

            return l_o;
        }
		#endregion

		#region CREATOR
		
        
        /// <summary>
        /// Creates a member with a fresh Guid, marks it New and adds it. A read-only collection,
        /// such as one returned by Trashcan, instead throws CollectionIsReadOnlyException wrapped
        /// in COMTreeException.
        /// </summary>
        [ System.ComponentModel.Description("Create a new ProjectRegisterredRolePermission object and add it to the collection"),
        System.Runtime.InteropServices.DispId(50010)]
        public ProjectRegisterredRolePermission Add() {
            try {
                OnAccess();
                ProjectRegisterredRolePermission l_o = null;
                if (!IsReadOnly) {
                    Guid l_guid = System.Guid.NewGuid();
                    l_o = Root.Factory.CreateProjectRegisterredRolePermission(l_guid, this, IsReadOnly);
                    if (l_o != null) {
                        l_o.InitStatus(EObjectStatus.New, true);
                        // The back-reference is set only when the parent's exact runtime type is
                        // ProjectRolePermission; a derived type fails this equality test.
                        if (m_Parent.GetType() == typeof (ProjectRolePermission)) l_o.ProjectRolePermission = (ProjectRolePermission) m_Parent;

                                          l_o.PostInitialize();
                        AddMemberToCollection(l_o);
                        return l_o;
                    }
                } else throw new CollectionIsReadOnlyException(ObjectType());

                return null;
            }
            catch (Exception ex) {
                throw new COMTreeException(ex);
            }
        }
		#endregion

        /// <summary>
        /// Forwards MoveNext and Reset to the underlying enumerator and casts Current to
        /// ProjectRegisterredRolePermission.
        /// </summary>
        internal class ProjectRegisterredRolePermissionsEnumerator {
            private System.Collections.IEnumerator baseEnumerator;

            public ProjectRegisterredRolePermissionsEnumerator(System.Collections.IEnumerator baseEnum) {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ProjectRegisterredRolePermission Current {
                get {
                    object o = baseEnumerator.Current;
                    return (ProjectRegisterredRolePermission)o;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
