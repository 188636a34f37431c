/*
 * Keeps the collection of XMLType members keyed by Guid and offers lookup by Guid, position and
 * name, a trashcan view and creation of new members. Each read goes through CheckTimeStamp and
 * OnAccess first, either directly or through GetStrongEnumerator, before m_Collection is touched.
 * Members loaded from data rows are built in CreateMember, and new ones in Add; both use the
 * root's factory and then call InitStatus before PostInitialize. Errors leave every public method
 * wrapped in COMTreeException.
 */
namespace FendeZo
{
    using AlnoLix.Tools;
    using System;
    using System.Data;
    using System.Runtime.InteropServices;
    using System.ComponentModel;

    /// <summary>
    /// The collection object for data type XMLType
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual), Guid("c2560fdb-498b-4345-96df-947c668c9116"),
    Description("The collection object for data type XMLType"), ComVisible(true)]
    public class XMLTypes : DataCollectionBase
    {
        protected internal XMLTypes(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Enumerates m_Collection.Values directly, so the enumerator yields XMLType objects rather
        /// than DictionaryEntry pairs; the timestamp check and access hook run once per
        /// enumeration.
        /// </summary>
        internal XMLTypesEnumerator GetStrongEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new XMLTypesEnumerator(m_Collection.Values.GetEnumerator());
        }

        /// <summary>
        /// Returns a XMLType object by key. the function returns an exception if the key does not exist.
        /// </summary>
        [DispId(50000), Description("Returns a XMLType object by key. the function returns an exception if the key does not exist.")]
        public XMLType ItemByGuid(string key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                // A malformed key string makes the Guid constructor throw, and that error ends up
                // wrapped in COMTreeException like the missing-member case below.
                object obj = m_Collection[new Guid(key)];
                if (obj == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (XMLType)obj;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Same lookup for callers that already hold a Guid; it also wraps failures in
        /// COMTreeException, so internal callers see the same exception type.
        /// </summary>
        internal XMLType ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                object obj = m_Collection[key];
                if (obj == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (XMLType)obj;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Returns a XMLType object by numeric index. The function returns null if no XMLType object with the given index was found.
        /// </summary>
        [DispId(50001), Description("Returns a XMLType object by numeric index. The function returns null if no XMLType object with the given index was found.")]
        public XMLType Item(int Index)
        {
            try
            {
                // Walks the members in enumeration order and counts from -1, so Index 0 returns
                // the first member and Index 2 the third; a negative Index or one at or past Count
                // finds no match and yields null.
                int i = -1;
                XMLType xmlType = null;
                XMLTypesEnumerator enumerator = GetStrongEnumerator();
                while (enumerator.MoveNext())
                {
                    i++;
                    xmlType = enumerator.Current;
                    if (i == Index)
                    {
                        return xmlType;
                    }
                }
                return null;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Returns a XMLType by name. Returns an exception if no XMLType object with name memberName was found.
        /// </summary>
        [DispId(50002), Description("Returns a XMLType by name. Returns an exception if no XMLType object with name memberName was found.")]
        public XMLType ItemByName(string memberName)
        {
            try
            {
                // Name also goes through GetStrongEnumerator, so the timestamp check and access
                // hook run twice on this path.
                CheckTimeStamp();
                OnAccess();
                XMLType xmlType = Name(memberName);
                if (xmlType == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }
                return xmlType;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Tests if the member with the name is contained in this collection.
        /// </summary>
        [DispId(50003), Description("Tests if the member with the name is contained in this collection.")]
        public bool ContainsName(string name)
        {
            // Goes through the same case-insensitive search as ItemByName, but reports absence as
            // false instead of throwing.
            return Name(name) != null;
        }

        /// <summary>
        /// Compares upper-cased names, so "Schema" and "SCHEMA" match; a null search name returns
        /// null at once, and members whose Name is null are skipped.
        /// </summary>
        private XMLType Name(string membername)
        {
            if (membername == null)
            {
                return null;
            }
            XMLType xmlType = null;
            XMLTypesEnumerator enumerator = GetStrongEnumerator();
            while (enumerator.MoveNext())
            {
                xmlType = enumerator.Current;
                if (xmlType != null && xmlType.Name != null && xmlType.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return xmlType;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the deleted XMLTypes which were moved to the trashcan. A checkin empties the trashcan.
        /// </summary>
        [DispId(50005), Description("Returns the deleted XMLTypes which were moved to the trashcan. A checkin empties the trashcan.")]
        public XMLTypes Trashcan()
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                // The trash view is a separate read-only collection with no parent, flagged as
                // trash and given this collection's root.
                XMLTypes trash = new XMLTypes(null, true);
                trash.m_isTrash = true;
                trash.SetRoot(this.Root);
                foreach (object entry in m_trashcan)
                {
                    XMLType deleted = (XMLType)((System.Collections.DictionaryEntry)entry).Value;
                    if (deleted != null)
                    {
                        trash.m_Collection.Add(deleted.Identification(), deleted);
                    }
                }
                // When nothing is cached in m_trashcan, the trash view loads its members from the
                // data store, and each loaded member is stored back into m_trashcan under its
                // identification so later calls find it there.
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
                    catch (Exception refreshError)
                    {
                        // A failed reload is only logged, so the method goes on and returns null
                        // when the reload gave nothing.
                        Log.LOG.WriteError(refreshError);
                    }
                }
                // An empty trashcan is reported as null rather than as an empty collection.
                if (trash.Count == 0)
                {
                    return null;
                }
                return trash;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            return "XMLType";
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
        /// Builds one member from a data row whose ID column holds the Guid text.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            XMLType obj = this.Root.Factory.CreateXMLType(id, this, IsReadOnly);
            if (obj != null)
            {
                // A member that is already valid and checked out keeps its in-memory state; only
                // members that are invalid or not checked out are overwritten from the row.
                if (!obj.IsValid || !obj.IsCheckedout)
                {
                    obj.Refresh(dr);
                }
            }
            try
            {
                // If StampStatus is missing or cannot be converted, the exception is swallowed, so
                // InitStatus and PostInitialize are skipped and the member is still returned.
                AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                obj.InitStatus(status, false);
                obj.PostInitialize();
            }
            catch (Exception)
            {
            }
            return obj;
        }

        /// <summary>
        /// Create a new XMLType object and add it to the collection
        /// </summary>
        [DispId(50010), Description("Create a new XMLType object and add it to the collection")]
        public XMLType Add()
        {
            try
            {
                // Only OnAccess runs here, without CheckTimeStamp, since nothing is read from the
                // existing members.
                OnAccess();
                XMLType ret = null;
                if (!IsReadOnly)
                {
                    // A fresh Guid becomes the new member's identification and its key in the
                    // collection.
                    Guid id = Guid.NewGuid();
                    XMLType obj = this.Root.Factory.CreateXMLType(id, this, IsReadOnly);
                    if (obj != null)
                    {
                        // The member is marked New before PostInitialize runs, and it joins the
                        // collection only after both steps; if the factory returns null, the
                        // method returns null.
                        obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                        obj.PostInitialize();
                        AddMemberToCollection(obj);
                        ret = obj;
                    }
                }
                else
                {
                    // A read-only collection, such as one returned by Trashcan, refuses new
                    // members with this exception, which the catch below wraps in
                    // COMTreeException.
                    throw new CollectionIsReadOnlyException(ObjectType());
                }
                return ret;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Wraps the untyped enumerator of m_Collection.Values and casts each value to XMLType, so
        /// it must only be built over that values collection.
        /// </summary>
        internal class XMLTypesEnumerator
        {
            System.Collections.IEnumerator baseEnumerator;

            public XMLTypesEnumerator(System.Collections.IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public XMLType Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    return (XMLType)obj;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
