/*
 * Manages the ReportingRoleSetting objects that belong to a ReportingRole, held in the base
 * dictionary keyed by Guid. The indexers and the enumerator first call CheckTimeStamp and
 * OnAccess. Add creates a new member in New status linked to the parent's ID, and CreateMember
 * builds members from database rows. RummageTrashcan gathers deleted members into a separate
 * read-only collection with no parent.
 */
using System;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
    public class ReportingRoleSettings : AlnoLix.Tree.DataCollectionBase
    {
        #region Constructors
        protected internal ReportingRoleSettings(DataObjectBase Parent,  bool ReadOnly)
            : base(Parent, ReadOnly)
        {
            
        }
        #endregion

        #region public methods

      
        /// <summary>
        /// A missing key gives null unless the root's IndexerThrowsException is set, in which case
        /// MemberDoesNotExistOrIsNotAccessibleException is thrown.
        /// </summary>
        public ReportingRoleSetting this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                Object val = m_diction[key];
                if (val == null) {
                    if (this.Root().IndexerThrowsException)
                        throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ReportingRoleSetting) val;
              
                
            }
        }

        /// <summary>
        /// Without m_orderlist, this walks the enumeration to the Index-th member. With it, an
        /// index past the list's end first appends the IDs of members not yet listed, under keys
        /// Count, Count+1 and so on. Example: the list holds 2 IDs, there are 3 members, and Index
        /// is 2. The missing ID is added under key 2 and the member is returned through the Guid
        /// indexer. Anything still out of range returns null.
        /// </summary>
        public ReportingRoleSetting this[Int32 Index]
        {
            get
            {
                Int32 i = -1;
                ReportingRoleSetting m = null;
                if(m_orderlist == null) {
                foreach (ReportingRoleSetting o in this) {
                    i++;
                    m = o;
                    if (i == Index)
                        return m;
                }
                } else {
                    if(Index >= m_orderlist.Count) {
                        foreach(DictionaryEntry entry in m_diction) {
                            DataObjectBase member = (DataObjectBase) entry.Value;
                            Guid gid = member.Identification();
                            if(!m_orderlist.ContainsValue(gid)) {
                                m_orderlist.Add(m_orderlist.Count, member.Identification());
                            }
                        }
                    }
                    if (Index < m_orderlist.Count) {
                        Guid gid = m_orderlist[Index];
                        return this[gid];
                    }
                }
                return null;
            }
        }
       
        public ReportingRoleSettingsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ReportingRoleSettingsEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Starts from the cached trashcan entries. Only when none are cached does it refresh from
        /// the store with the same where clause and copy the results back into m_trashcan. Load
        /// errors are logged, not thrown, and an empty result is returned as null instead of an
        /// empty collection.
        /// </summary>
        public ReportingRoleSettings RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            ReportingRoleSettings objects = new ReportingRoleSettings(null, true);
            objects.m_isTrash = true;
            objects.Root( this.Root());
            objects.m_WhereClause = this.m_WhereClause;
            foreach (Object o in m_trashcan)
            {
                ReportingRoleSetting obj = (ReportingRoleSetting)((DictionaryEntry)o).Value;
                if (obj != null)
                    objects.m_diction.Add(obj.Identification(), obj);
            }
            if (objects.Count == 0)
            {
                try
                {
                    objects.Refresh(true);
                    foreach (DataObjectBase obj in objects)
                        m_trashcan[obj.Identification()] = obj;
                }
                catch (Exception ex)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(ex);
                }
            }
            if(objects.Count == 0)
                return null;
            return objects;
        }
        #endregion

        #region private methods
        public override string ObjectType()
        {
            return "ProjectOrModelRoleSetting";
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
        #endregion

        #region public properties
      
        /// <summary>
        /// Unlike the Guid indexer, this reads m_Parent without calling OnAccess or CheckTimeStamp
        /// first.
        /// </summary>
        internal ReportingRole Parent
        {
            get{ return (ReportingRole)m_Parent;}
        }
      #endregion

        #region factory
        /// <summary>
        /// The row's ID text must parse as a Guid, or the Guid constructor throws. The row
        /// overwrites the member only when the member is neither valid nor checked out, so edits on
        /// a checked-out object survive. A missing or bad StampStatus is swallowed, and
        /// PostInitialize is then skipped.
        /// </summary>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            Guid createguid = new Guid(dr[IdentificationColumn()].ToString());
            ReportingRoleSetting createdObj = Root().Factory.CreateReportingRoleSetting(createguid, this, IsReadOnly);
            if (createdObj != null && !createdObj.IsValid && !createdObj.IsCheckedout)
                createdObj.Refresh(dr); 
            
            try
            {
                EObjectStatus stat = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
                createdObj.InitStatus(stat, false);
                createdObj.PostInitialize();
            }
            catch (Exception)
            {
                //do nothing
            }
            return createdObj;
        }

        public ReportingRoleSetting Add()
        {
            return this.Add(Guid.NewGuid());
        }

        /// <summary>
        /// A read-only collection throws CollectionIsReadOnlyException. Otherwise the member is
        /// marked New, its IDRole is set from the parent's identification, and it is
        /// post-initialized before it joins the collection. If the factory returns null, the result
        /// is null.
        /// </summary>
        public ReportingRoleSetting Add(Guid id)
        {
            OnAccess();
            ReportingRoleSetting retVal = null;
            
            if (!this.IsReadOnly)
            {
                ReportingRoleSetting createdObject = this.Root().Factory.CreateReportingRoleSetting(id, this, this.IsReadOnly);
                if (createdObject != null)
                {
                    createdObject.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    createdObject.IDRole = this.m_Parent.Identification();
                    createdObject.PostInitialize(); 
               
                    this.AddMemberToCollection(createdObject);
                    
                    retVal = createdObject;
                }
            }
            else
                throw new CollectionIsReadOnlyException(this.ObjectType());
            return retVal;
        }

        public class ReportingRoleSettingsEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public ReportingRoleSettingsEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ReportingRoleSetting Current
            {
                get
                {
                    Object current = baseEnumerator.Current;
                    return (ReportingRoleSetting)((DictionaryEntry)current).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion
    }
}
