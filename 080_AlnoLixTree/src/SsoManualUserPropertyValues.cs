/*
 * Holds the SsoManualUserPropertyValue members of one SsoManualUser parent and lets callers reach
 * them by Guid key or by position. Key lookups read m_diction. Position lookups walk the
 * enumerator when there is no m_orderlist, and otherwise go through m_orderlist, which first takes
 * in any dictionary members it lacks. RummageTrashcan builds a separate read-only collection from
 * the m_trashcan entries and reloads it when those are empty. CreateMember turns a data row into a
 * member through the root's Factory, and Add creates new members in status New that are tied to
 * the parent's identification.
 */
using System;
using System.Collections;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
    public class SsoManualUserPropertyValues : DataCollectionBase
    {
        protected internal SsoManualUserPropertyValues(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

        /// <summary>
        /// Returns null for a key that yields no member, unless the root's IndexerThrowsException
        /// is set, in which case it throws MemberDoesNotExistOrIsNotAccessibleException instead.
        /// </summary>
        public SsoManualUserPropertyValue this[System.Guid key]
        {
            get
            {
                CheckTimeStamp();
                this.OnAccess();
                object o = m_diction[key];
                if (o == null && this.Root().IndexerThrowsException) { throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key); }
                return (SsoManualUserPropertyValue)o;
            }
        }

        /// <summary>
        /// Zero-based position lookup that returns null when Index is past the last member.
        /// </summary>
        public SsoManualUserPropertyValue this[int Index]
        {
            get
            {
                // Starts at -1 so that the first successful MoveNext makes it 0, matching Index 0.
                int i = -1;
                SsoManualUserPropertyValue h;
                if ( m_orderlist == null )
                {
                    SsoManualUserPropertyValuesEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        i++;
                        h = enumerator.Current;
                        if (i == Index)
                        {
                            return h;
                        }
                    }
                }
                else
                {
                    if (Index >= m_orderlist.Count)
                    {
                        // nicht in der Orderlist -> irgendwie drangaengen.
                        DataObjectBase o;
                        // The new position key is the current Count, so members are numbered
                        // densely after the existing ones. For example, an order list with 2
                        // entries and a dictionary of 3 members gives the missing member key 2.
                        System.Guid id;
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            o = (DataObjectBase)entry.Value;
                            id = o.Identification();
                            // The ContainsValue test keeps ids that are already ordered from being
                            // added twice.
                            if (!m_orderlist.ContainsValue(id))
                                m_orderlist.Add(m_orderlist.Count, o.Identification());
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        System.Guid tempid;
                        tempid = m_orderlist[Index];
                        // Goes back through the Guid indexer, so CheckTimeStamp, OnAccess and the
                        // IndexerThrowsException rule apply here too.
                        return this[tempid];
                    }
                }
                // Reached when Index is out of range in either branch.
                return null;
            }
        }

        /// <summary>
        /// Calls CheckTimeStamp and OnAccess before wrapping the base enumerator in the typed
        /// enumerator below.
        /// </summary>
        public SsoManualUserPropertyValuesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            this.OnAccess();
            return new SsoManualUserPropertyValuesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Returns null rather than an empty collection when nothing is found, so callers must
        /// check for null.
        /// </summary>
        public SsoManualUserPropertyValues RummageTrashcan()
        {
            CheckTimeStamp();
            this.OnAccess();
            SsoManualUserPropertyValues SsoManualUserPropertyValues_trash = new SsoManualUserPropertyValues(null, true);
            // The trash collection has no parent and is read-only. It takes this root and where
            // clause before any Refresh, so a reload runs with them.
            SsoManualUserPropertyValues_trash.m_isTrash = true;
            SsoManualUserPropertyValues_trash.Root(this.Root());
            SsoManualUserPropertyValues_trash.m_WhereClause = m_WhereClause;
            SsoManualUserPropertyValue temp_member;
            foreach (DictionaryEntry entry in m_trashcan)
            {
                temp_member = (SsoManualUserPropertyValue)entry.Value;
                // Null entries in m_trashcan are skipped.
                if (temp_member != null)
                    SsoManualUserPropertyValues_trash.m_diction.Add(temp_member.Identification(), temp_member);
            }
            if (SsoManualUserPropertyValues_trash.Count == 0)
            {
                // Reloads only when the cached trash was empty, and stores each loaded member in
                // m_trashcan by identification so later calls can reuse it. Any exception is
                // logged and the method carries on.
                try
                {
                    SsoManualUserPropertyValues_trash.Refresh(true);
                    foreach (DataObjectBase member in SsoManualUserPropertyValues_trash)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception exp)
                {
                    LOG.WriteError(exp);
                }
            }
            if (SsoManualUserPropertyValues_trash.Count == 0)
                return null;
            return SsoManualUserPropertyValues_trash;
        }

        /// <summary>
        /// The type string differs from the class name and is what exception messages for this
        /// collection carry.
        /// </summary>
        public override string ObjectType() { return "SsoPropertyValue"; }
        internal override string IdentificationColumn() { return "ID"; }
        internal override bool IsSsoMember() { return true; }
        internal override bool MultipleParentType() { return true; }
        internal override bool CheckoutEnabled() { return true; }

        /// <summary>
        /// Casts m_Parent, so it throws InvalidCastException if the parent is not an SsoManualUser.
        /// </summary>
        internal SsoManualUser Parent { get { return (SsoManualUser)m_Parent; } }
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            // The Guid constructor throws FormatException if the ID column does not hold a Guid
            // string.
            Guid tempID = new Guid(dr[IdentificationColumn()].ToString());
            SsoManualUserPropertyValue temp_object = this.Root().Factory.CreateSsoManualUserPropertyValue(tempID, this, IsReadOnly);
            // Row values are applied only to an object that is not valid and not checked out.
            if (temp_object != null && !temp_object.IsValid && !temp_object.IsCheckedout)
                temp_object.Refresh(dr);
            try
            {
                // A missing or unconvertible StampStatus column, or a null temp_object, ends up in
                // the empty catch. The object is then returned without InitStatus or
                // PostInitialize.
                AlnoLix.ServerAPI.Database.EObjectStatus tempStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                temp_object.InitStatus(tempStatus, false);
                temp_object.PostInitialize();
            }
            catch (Exception) { }
            return temp_object;
        }

        public SsoManualUserPropertyValue Add() { return Add(System.Guid.NewGuid()); }
        /// <summary>
        /// Throws CollectionIsReadOnlyException on a read-only collection. Returns null if the
        /// factory yields no object.
        /// </summary>
        public SsoManualUserPropertyValue Add(System.Guid id)
        {
            this.OnAccess();
            SsoManualUserPropertyValue temp_object = null;
            if (!IsReadOnly)
            {
                SsoManualUserPropertyValue temp = this.Root().Factory.CreateSsoManualUserPropertyValue(id, this, IsReadOnly);
                if (temp != null)
                {
                    temp.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    // IDCombAuthObj is set to the parent's identification before PostInitialize
                    // and before the member joins the collection.
                    temp.IDCombAuthObj = m_Parent.Identification();
                    temp.PostInitialize();
                    AddMemberToCollection(temp);
                    temp_object = temp;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return temp_object;
        }

        #region Class Enumerator
        /// <summary>
        /// Assumes the wrapped enumerator yields DictionaryEntry items whose Value is a
        /// SsoManualUserPropertyValue; Current throws InvalidCastException otherwise.
        /// </summary>
        public class SsoManualUserPropertyValuesEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;
            /// <summary>
            /// Initialisierung des Enumerators
            /// </summary>
            public SsoManualUserPropertyValuesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            /// <summary>
            /// Setzt den Enumerator auf das naechste Element
            /// </summary>
            /// <returns>false, falls das naechste Null ist</returns>
            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }
            /// <summary>
            /// Liest das naechste Element und setzt den Enumerator auf das folgende
            /// </summary>
            public SsoManualUserPropertyValue Current
            {
                get
                {
                    object dataobject = this.baseEnumerator.Current;
                    return (SsoManualUserPropertyValue)((DictionaryEntry)dataobject).Value;
                }
            }
            /// <summary>
            /// setzt den Enumerator auf Anfang.
            /// </summary>
            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }
        #endregion
    }
}
