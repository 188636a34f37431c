/*
 * Manages the ProjectRoleAuthorizationObject members of a parent as a COM-visible collection keyed
 * by Guid. Reads go through GetStrongEnumerator or the Guid indexer after CheckTimeStamp and
 * OnAccess. Public entry points convert every exception into COMTreeException. New members come
 * from Add, and loaded ones come from CreateMember, which fills them from a DataRow. Deleted
 * members are served by Trashcan as a detached read-only collection that shares this one's Root.
 */
using System;
using System.Runtime.InteropServices;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using CosTreeGate_NetServerAPI;

namespace FendeZo {
    [Guid("00d59754-8dde-4a42-a890-33cc6e3f8491")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [System.ComponentModel.Description("The collection object for data type ProjectRoleAuthorizationObject")]
    [ComVisible(true)]
    public class ProjectRoleAuthorizationObjects : DataCollectionBase {
        protected internal ProjectRoleAuthorizationObjects(DataObjectBase Parent, Boolean ReadOnly) : base(Parent, ReadOnly) {
        }

        /// <summary>
        /// Performs the timestamp and access checks once up front, then returns a typed view over
        /// the live values of m_Collection; Item uses it to count positions.
        /// </summary>
        internal ProjectRoleAuthorizationObjectsEnumerator GetStrongEnumerator() {
            CheckTimeStamp();
            OnAccess();
            return new ProjectRoleAuthorizationObjectsEnumerator( m_Collection.Values.GetEnumerator() );
        }


        /// <summary>
        /// Converts the string to a Guid first, so a badly formed key fails inside the try and
        /// surfaces as COMTreeException.
        /// </summary>
        [ System.ComponentModel.Description("Returns a ProjectRoleAuthorizationObject object by key. the function returns an exception if the key does not exist."),
        System.Runtime.InteropServices.DispId(50000)]
		public ProjectRoleAuthorizationObject ItemByGuid(string key) {
			try{
				CheckTimeStamp();
				OnAccess();
				object l_ = m_Collection[new Guid(key)];

				// A null result for the key is reported as
				// MemberDoesNotExistOrIsNotAccessibleException with this collection's type string.
				if (l_ == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);

				return (ProjectRoleAuthorizationObject)l_;
			}
			catch (Exception ex) {
				throw new COMTreeException(ex);
			}
		}

        /// <summary>
        /// Internal overload taking a Guid directly; ProjectRoleAuthorizationObject-style lookups
        /// on other collections follow this same pattern.
        /// </summary>
        internal ProjectRoleAuthorizationObject ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                object l_ = m_Collection[key];

                if (l_ == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

                return (ProjectRoleAuthorizationObject)l_;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Walks the members from a counter starting at -1, so Index 0 returns the first member in
        /// enumeration order and Index 1 returns the second.
        /// </summary>
        [ System.ComponentModel.Description("Returns a ProjectRoleAuthorizationObject object by numeric index. The function returns null if no ProjectRoleAuthorizationObject object with the given index was found."),
        System.Runtime.InteropServices.DispId(50001)]
		public ProjectRoleAuthorizationObject Item(int Index) {
            try
            {
                Int32 l_index = -1;
                ProjectRoleAuthorizationObject restObj = null;
                ProjectRoleAuthorizationObjectsEnumerator enumer = GetStrongEnumerator();
                while (enumer.MoveNext())
                {
                    l_index += 1;
                    restObj = enumer.Current;
                    if (l_index == Index)
                    {
                        return restObj;
                    }
                }

                // Any Index that the walk never reaches, whether negative or at least the member
                // count, lands here and yields null.
                return null;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }


        /// <summary>
        /// Collects deleted members into a new trash collection, or returns null when there are
        /// none.
        /// </summary>
        [ System.ComponentModel.Description("Returns the deleted ProjectRoleAuthorizationObjects which were moved to the trashcan. A checkin empties the trashcan."),
        System.Runtime.InteropServices.DispId(50005)]
        public ProjectRoleAuthorizationObjects Trashcan()
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                ProjectRoleAuthorizationObjects trash = new ProjectRoleAuthorizationObjects(null, true);
                // Because the trash collection has no parent object, it is marked as trash and
                // receives Root explicitly.
                trash.m_isTrash = true;
                trash.SetRoot(Root);

                foreach (System.Collections.DictionaryEntry entry in m_trashcan)
                {
                    ProjectRoleAuthorizationObject roleAuthorizationObject = (ProjectRoleAuthorizationObject)entry.Value;
                    if (roleAuthorizationObject != null)
                    {
                        trash.m_Collection.Add(roleAuthorizationObject.Identification(), roleAuthorizationObject);
                    }
                }

                // An empty in-memory trashcan triggers Refresh(true) on the copy; each object it
                // loads is cached in m_trashcan under its Identification, so later calls skip the
                // reload.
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
                        // Load errors are logged and not thrown, so the caller sees null as if
                        // nothing had been deleted.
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
            // Type string passed to exceptions raised by this collection.
            return "ModelRoleAuthorizationObject";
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
        /// Turns a database row into a member by reading the ID column as a Guid and asking the
        /// factory for that object.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid l_id = new Guid(dr[IdentificationColumn()].ToString());
            ProjectRoleAuthorizationObject l_o = Root.Factory.CreateProjectRoleAuthorizationObject(l_id, this, IsReadOnly);
            if (l_o != null)
            {
                // Valid, checked-out objects are left untouched so pending local changes are not
                // overwritten by the row.
                if ((l_o.IsValid == false) || (l_o.IsCheckedout == false))
                {
                    l_o.Refresh(dr);
                }
            }

            try
            {
                // Status comes from the StampStatus column; any exception while converting it or
                // initialising the object is ignored, leaving the current status in place.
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
        /// Adds a member with a new Guid and status New; on a read-only collection it throws
        /// CollectionIsReadOnlyException, wrapped in COMTreeException.
        /// </summary>
        [ System.ComponentModel.Description("Create a new ProjectRoleAuthorizationObject object and add it to the collection"),
        System.Runtime.InteropServices.DispId(50010)]
        public ProjectRoleAuthorizationObject Add() {
            try {
                OnAccess();
                ProjectRoleAuthorizationObject l_o = null;
                if (!IsReadOnly) {
                    Guid l_guid = System.Guid.NewGuid();
                    l_o = Root.Factory.CreateProjectRoleAuthorizationObject(l_guid, this, IsReadOnly);
                    if (l_o != null) {
                        l_o.InitStatus(EObjectStatus.New, true);
                        // The role link is filled in only when the parent is exactly a ProjectRole
                        // instance, compared by runtime type rather than by assignability.
                        if (m_Parent.GetType() == typeof (ProjectRole)) l_o.ProjectRole = (ProjectRole) m_Parent;

                                          // PostInitialize comes before AddMemberToCollection, so
                                          // the member is complete before it becomes visible in
                                          // the collection.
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
        /// Thin typed wrapper: MoveNext and Reset pass through, and Current casts to
        /// ProjectRoleAuthorizationObject.
        /// </summary>
        internal class ProjectRoleAuthorizationObjectsEnumerator {
            private System.Collections.IEnumerator baseEnumerator;

            public ProjectRoleAuthorizationObjectsEnumerator(System.Collections.IEnumerator baseEnum) {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ProjectRoleAuthorizationObject Current {
                get {
                    object o = baseEnumerator.Current;
                    return (ProjectRoleAuthorizationObject)o;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
