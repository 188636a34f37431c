/*
 * Typed collection of projects over DataCollectionBase, with lookup by GUID, by position and by
 * case-insensitive name, plus creation of new projects and access to the trashcan. Members arrive
 * through CreateMember for data rows or Add for new GUIDs. Reads go through the indexers or
 * GetEnumerator, which call CheckTimeStamp and OnAccess first.
 */
using System;
using System.Data;
using System.Collections;
using System.ComponentModel;

namespace AlnoLix.Tree
{
    public class Projects : DataCollectionBase
	{
		protected internal Projects(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}

        /// <summary>
        /// An unknown key returns null unless the root's IndexerThrowsException flag is set, in
        /// which case it throws.
        /// </summary>
        public Project this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                object member = m_diction[key];
                if (member == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }

                return (Project)member;
            }
        }

        /// <summary>
        /// Positional lookup works as in ProjectUserSettings. Past the end of an order list,
        /// unlisted dictionary members are appended before the key is read, and a position that is
        /// still out of range gives null.
        /// </summary>
        public Project this[int Index]
        {
            get
            {
                int aktindex = -1;
                Project elem = null;

                if (m_orderlist == null)
                {
                    ProjectsEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        aktindex++;
                        elem = enumerator.Current;
                        if (aktindex == Index)
                        {
                            return elem;
                        }
                    }
                }
                else
                {
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry de in m_diction)
                        {
                            DataObjectBase member = (DataObjectBase)de.Value;
                            Guid id = member.Identification();
                            if (!m_orderlist.ContainsValue(id))
                            {
                                m_orderlist.Add(m_orderlist.Count, member.Identification());
                            }
                        }
                    }

                    if (Index < m_orderlist.Count)
                    {
                        Guid key = m_orderlist[Index];
                        return this[key];
                    }
                }

                return null;
            }
        }

        public ProjectsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ProjectsEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Reuses non-null cached trashcan entries, or refreshes a detached read-only copy when
        /// there are none. Errors are logged and swallowed, and an empty result returns null.
        /// </summary>
        public Projects RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            Projects trash = new Projects(null, true);
            trash.m_isTrash = true;
            trash.Root(Root());
            trash.m_WhereClause = m_WhereClause;
            foreach (DictionaryEntry de in m_trashcan)
            {
                Project bo = (Project)de.Value;
                if (bo != null)
                {
                    trash.m_diction.Add(bo.Identification(), bo);
                }
            }
            if (trash.Count == 0)
            {
                try
                {
                    trash.Refresh(true);
                    foreach (DataObjectBase member in trash)
                    {
                        m_trashcan[member.Identification()] = member;  
                    }
                }
                catch (Exception exp)
                {
                    AlnoLix.Tools.Log.LOG.WriteError(exp);
                }
            }
            if (trash.Count == 0)
            {
                return null;
            }
            return trash;
        }

		/// <summary>
		/// Name lookup that returns null when nothing matches, unless the root's
		/// IndexerThrowsException flag is set.
		/// </summary>
		public Project this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				Project val = null;
				val = Name(memberName);
				if (val == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				}
				return val;
			}
		}
		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}
		/// <summary>
		/// Linear scan comparing upper-cased names, so "alpha" matches a project named "ALPHA".
		/// When several names differ only in case, the first one enumerated wins. Members with a
		/// null Name are skipped, and a null argument returns null without scanning.
		/// </summary>
		private Project Name(string membername)
		{
			if (membername == null)
			{
				return null;
			}
			Project val = null;
			ProjectsEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
			{
				val = enumerator.Current;
				if (val != null && val.Name != null && val.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return val;
				}
			}
			return null;
		}

        public override string ObjectType()
        {
            return "Project";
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
        /// The ID column must parse as a GUID. A project is refreshed from the row only when it is
        /// neither valid nor checked out. Errors while applying StampStatus are swallowed, so the
        /// member is still returned.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            Project res = this.Root().Factory.CreateProject(id, this, IsReadOnly);
            if (res != null && !res.IsValid && !res.IsCheckedout)
            {
                res.Refresh(dr);
            }
            try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus stampStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                res.InitStatus(stampStatus, false);
                res.PostInitialize();
            }
            catch (Exception)
            {
            }
            return res;
        }

        public Project Add()
        {
            return (Add(Guid.NewGuid()));
        }

        /// <summary>
        /// Unlike ProjectUserSettings.Add, no parent ID is written to the new project; it is only
        /// marked New, post-initialised and added. Read-only collections throw, and a null factory
        /// result returns null.
        /// </summary>
        public Project Add(Guid id)
        {
            OnAccess();
            Project res = null;
            if (!IsReadOnly)
            {
                Project obj = this.Root().Factory.CreateProject(id, this, IsReadOnly);
                if (obj != null)
                {
                    obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    obj.PostInitialize();
                    AddMemberToCollection(obj);
                    res = obj;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(this.ObjectType());
            }
            return res;
        }
            
        
        /// <summary>
        /// Exposes the Project values of the base dictionary enumerator. Read Current only after
        /// MoveNext has returned true.
        /// </summary>
        public class ProjectsEnumerator
        {
            private IEnumerator baseEnumerator;

            public ProjectsEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public Project Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    return (Project)((DictionaryEntry)current).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
	}
}
