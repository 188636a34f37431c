/*
 * Exposes a COM-visible collection of Alea objects held in the inherited m_Collection. It offers
 * lookup by Guid, by zero-based position and by case-insensitive name, creation of new members,
 * and a view of deleted members. Lookups run CheckTimeStamp and OnAccess before touching members.
 * Most public methods wrap any failure in COMTreeException for COM callers. Members are produced
 * by Root.Factory.CreateAlea, either from a DataRow in CreateMember or fresh in Add, with this
 * collection as their parent. The nested AleasEnumerator gives Alea-typed iteration over
 * m_Collection.Values for the scanning lookups.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ServerAPIException;

namespace FendeZo
{
	/// <summary>
	/// The collection object for data type Alea
	/// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]  
    [Description("The collection object for data type Alea")]
    [Guid("ff839934-dbfc-4743-ad25-32e8bcd1ae09")]  
    [ComVisible(true)]  

    public class Aleas : DataCollectionBase
    {
        /// <summary>
        /// Parent and ReadOnly go straight to DataCollectionBase. IsReadOnly later decides whether
        /// Add may create members, and it is handed to each member the factory creates.
        /// </summary>
        protected internal Aleas(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Runs the timestamp check and the access hook, then wraps an enumerator over the current
        /// member values so callers receive Alea-typed items. Item and Name use it for their linear
        /// scans.
        /// </summary>
        internal AleasEnumerator GetStrongEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new AleasEnumerator(this.m_Collection.Values.GetEnumerator());
        }

        /// <summary>
        /// Returns a Alea object by key. the function returns an exception if the key does not exist.
        /// </summary>
        [DispId(50000), Description("Returns a Alea object by key. the function returns an exception if the key does not exist.")]
        public Alea ItemByGuid(string key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                // A malformed or null key string makes the Guid constructor throw, and that
                // reaches the caller wrapped in COMTreeException just as a missing member does.
                object memb = this.m_Collection[new Guid(key)];
                // A null lookup result means no member has this Guid, and it is reported as an
                // exception rather than returned as null.
                if (memb == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (Alea)memb;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Internal overload for callers that already hold a Guid. It skips string parsing but
        /// otherwise follows the same check, lookup and wrapping as the public one.
        /// </summary>
        internal Alea ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                object memb = this.m_Collection[key];
                if (memb == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (Alea)memb;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Returns a Alea object by numeric index. The function returns null if no Alea object with the given index was found.
        /// </summary>
        [DispId(50001), Description("Returns a Alea object by numeric index. The function returns null if no Alea object with the given index was found.")]
        public Alea Item(int Index)
        {
            try
            {
                // Starts at -1 so the first member visited counts as position 0. For Index 2 the
                // third member from the enumerator is returned, and a negative or too large Index
                // falls through to null.
                int memindex = -1;
                Alea memb = null;

                AleasEnumerator enu = GetStrongEnumerator();

                while (enu.MoveNext())
                {
                    memindex++;
                    memb = enu.Current;
                    if (memindex == Index)
                    {
                        return memb;
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Returns a Alea by name. Returns an exception if no Alea object with name memberName was found.
        /// </summary>
        [DispId(50002), Description("Returns a Alea by name. Returns an exception if no Alea object with name memberName was found.")]
        public Alea ItemByName(string memberName)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                // Name does a linear, case-insensitive scan, and the null check below turns a miss
                // into an exception, unlike ContainsName.
                Alea memb = this.Name(memberName);
                if (memb == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }
                return memb;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Tests if the member with the name is contained in this collection.
        /// </summary>
        [DispId(50003), Description("Tests if the member with the name is contained in this collection.")]
        public bool ContainsName(string name)
        {
            // Returns false for a null name because Name answers null for it, so no exception is
            // raised here.
            return this.Name(name) != null;
        }

        private Alea Name(string membername)
        {
            if (membername == null)
            {
                return null;
            }
            Alea res = null;

            AleasEnumerator enu = GetStrongEnumerator();
            while (enu.MoveNext())
            {
                res = enu.Current;
                // Both sides are upper-cased, so "abc" and "ABC" match. Members with a null Name
                // are skipped, and the first match in enumeration order wins.
                if (((res != null) && (res.Name != null) && (res.Name.ToUpper().Equals(membername.ToUpper()))))
                {
                    return res;
                }
            }
            return null;
        }


        /// <summary>
        /// Returns the deleted Aleas which were moved to the trashcan. A checkin empties the trashcan.
        /// </summary>
        [DispId(50005), Description("Returns the deleted Aleas which were moved to the trashcan. A checkin empties the trashcan.")]
        public Aleas Trashcan()
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                // The result is a separate read-only collection marked as trash, with no parent
                // and the same root as this one. Cached m_trashcan entries are copied into it
                // keyed by their Identification, and null entries are skipped.
                Aleas objs = new Aleas(null, true);
                objs.m_isTrash = true;
                objs.SetRoot(this.Root);
                foreach (DictionaryEntry memb in this.m_trashcan)
                {
                    Alea obj = (Alea)memb.Value;
                    if (obj != null)
                    {
                        objs.m_Collection.Add(obj.Identification(), obj);
                    }
                }
                // With nothing cached, the trash collection loads itself through Refresh(true),
                // and whatever it then holds is stored back into m_trashcan so later calls find it
                // cached. A failure here is only logged, which leaves an empty result.
                if (objs.Count == 0)
                {
                    try
                    {
                        objs.Refresh(true);
                        foreach (DataObjectBase obj in objs)
                        {
                            m_trashcan[obj.Identification()] = obj;
                        }
                    }
                    catch (Exception ex)
                    {
                        LOG.WriteError(ex);
                    }
                }
                // An empty trash answers null rather than an empty collection.
                if (objs.Count != 0)
                {
                    return objs;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }

        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            return "Alea";
        }

        /// <summary>
        /// Names the data row column from which CreateMember reads the member Guid.
        /// </summary>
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
        /// Casts the inherited parent to Project, so a parent of another type makes this cast
        /// throw.
        /// </summary>
        internal Project Parent
        {
            get
            {
                return (Project)m_Parent;
            }
        }

        /// <summary>
        /// Builds a member from one data row. The ID column text becomes the Guid key, which is
        /// handed to the factory together with this collection and its read-only flag.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid key;
            key = new Guid(dr[this.IdentificationColumn()].ToString());
            Alea newmemb = this.Root.Factory.CreateAlea(key, this , IsReadOnly);
            if (newmemb != null)
            {
                // Row values are applied only when the member is not yet valid or not checked out,
                // so a valid checked-out member is not overwritten from the row.
                if ((!newmemb.IsValid) || (!newmemb.IsCheckedout))  newmemb.Refresh(dr);
            }



            try
            {
                // StampStatus is read as an integer and cast to EObjectStatus. Any exception here,
                // such as a missing column or a DBNull value, is discarded, and the member is
                // returned without InitStatus and PostInitialize having run.
                AlnoLix.ServerAPI.Database.EObjectStatus vObjectStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                newmemb.InitStatus(vObjectStatus, false);
                newmemb.PostInitialize();
            }
            catch (Exception)
            {
            }
            return newmemb;
        }

        /// <summary>
        /// Create a new Alea object and add it to the collection
        /// </summary>
        [DispId(50010), Description("Create a new Alea object and add it to the collection")]
        public Alea Add()
        {
            try
            {
                OnAccess();
                Alea memb = null;
                // On a read-only collection nothing is created: CollectionIsReadOnlyException is
                // thrown and wrapped like any other failure.
                if (!IsReadOnly)
                {
                    # region - Create the object -
                    // Each new member gets a fresh random Guid, status New and the parent's
                    // identification as IDProject before it is added to the collection.
                    Guid key = Guid.NewGuid();
                    Alea newmemb = this.Root.Factory.CreateAlea(key, this , IsReadOnly);
                    if (newmemb != null)
                    {
                        newmemb.InitStatus(EObjectStatus.New, true);
                        newmemb.IDProject = m_Parent.Identification();
                        newmemb.PostInitialize();
                        AddMemberToCollection(newmemb);
                        memb = newmemb;
                    }
                    # endregion
                }
                else
                {
                    throw new CollectionIsReadOnlyException(this.ObjectType());
                }
                // Null is returned only when the factory yields no object.
                return memb;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Thin typed wrapper over the values enumerator. Current casts each value to Alea, so a
        /// non-Alea value would throw InvalidCastException.
        /// </summary>
        internal class AleasEnumerator
        {
            private IEnumerator baseEnumerator;

            public AleasEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public Alea Current
            {
                get
                {
                    object res = baseEnumerator.Current;
                    return (Alea)res;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
   
    }
}
