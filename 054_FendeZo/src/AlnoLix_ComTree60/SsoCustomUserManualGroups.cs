/*
 * Exposes to COM a collection of link objects, each joining an SsoCustomUser with an
 * SsoManualGroup, on top of DataCollectionBase, whose inherited m_Collection holds the members
 * keyed by Guid. Every lookup first calls CheckTimeStamp and then OnAccess before it reads
 * m_Collection, and Item reaches a position by walking the typed enumerator. CreateMember builds
 * members from database rows through Root.Factory. Add creates a new member under a fresh Guid and
 * points it back at whichever parent type owns the collection. Trashcan copies m_trashcan into a
 * separate read-only collection, loading from storage when nothing is held in memory, and the
 * public lookups and Add rethrow any failure wrapped in COMTreeException.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO.Compression;
using System.Xml.Schema;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix_ComTree60
{
    [ClassInterface(ClassInterfaceType.AutoDual), ComVisible(true),
    Guid("798fa978-fff7-440d-af8f-691c1ff7176d"),
    DescriptionAttribute("The collection object for data type SsoCustomUserManualGroup")
    ]
    public class SsoCustomUserManualGroups : DataCollectionBase
    {
        // member variables

        protected internal SsoCustomUserManualGroups(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Yields the values of m_Collection through the typed wrapper, so callers get
        /// SsoCustomUserManualGroup items without casting. The timestamp check and OnAccess run
        /// once, before enumeration starts, and not for each step.
        /// </summary>
        internal SsoCustomUserManualGroupsEnumerator GetStrongEnumerator()
        {
            CheckTimeStamp();
            this.OnAccess();
            return (new SsoCustomUserManualGroupsEnumerator(this.m_Collection.Values.GetEnumerator()));
        }

        [DispId(50000),
        Description("Returns a SsoCustomUserManualGroup object by key. the function returns an exception if the key does not exist.")
        ]
        public SsoCustomUserManualGroup ItemByGuid(string key)
        {
            // A malformed key string makes new Guid(key) throw a FormatException, which is wrapped
            // in COMTreeException the same way as a missing key.
            try
            {
                CheckTimeStamp();
                this.OnAccess();
                object obj = m_Collection[new Guid(key)];
                // A null lookup result is treated as "not present" and reported with the type name
                // and the key the caller passed in.
                if (obj == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return ((SsoCustomUserManualGroup)obj);
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Overload for callers that already hold a Guid, so no string parsing takes place; missing
        /// keys and other errors are reported the same way as in the string version.
        /// </summary>
        internal SsoCustomUserManualGroup ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                this.OnAccess();
                object obj = m_Collection[key];
                if (obj == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return ((SsoCustomUserManualGroup)obj);
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        [DispId(50001),
        Description("Returns a SsoCustomUserManualGroup object by numeric index. The function returns null if no SsoCustomUserManualGroup object with the given index was found.")
        ]
        public SsoCustomUserManualGroup Item(int Index)
        {
            int n = 0;
            SsoCustomUserManualGroup item = null;
            try
            {
                // n starts at -1 so that the first enumerated item gets position 0. For example,
                // Index 2 returns the third item the enumerator yields. A negative or too-large
                // Index lets the loop run out and returns null instead of throwing.
                n = -1;
                SsoCustomUserManualGroupsEnumerator _loopEnum = this.GetStrongEnumerator();
                while (_loopEnum.MoveNext())
                {
                    item = _loopEnum.Current;
                    n += 1;
                    if (n == Index)
                    {
                        return item;
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        [DispId(50005),
        Description("Returns the deleted SsoCustomUserManualGroups which were moved to the trashcan. A checkin empties the trashcan.")
        ]
        public SsoCustomUserManualGroups Trashcan()
        {
            SsoCustomUserManualGroups Trashcan;
            SsoCustomUserManualGroup objDataObject;
            try
            {
                this.CheckTimeStamp();
                this.OnAccess();
                // The result has no parent and is read-only, so it can be inspected but not added
                // to. SetRoot gives it this collection's Root, because it cannot reach a Root
                // through a parent.
                Trashcan = new SsoCustomUserManualGroups(null, true);
                Trashcan.m_isTrash = true;
                Trashcan.SetRoot(this.Root);
                IEnumerator _loopEnum = this.m_trashcan.GetEnumerator();
                while (_loopEnum.MoveNext())
                {
                    DictionaryEntry entry = (DictionaryEntry)_loopEnum.Current;
                    objDataObject = (SsoCustomUserManualGroup)entry.Value;
                    // Null entries in m_trashcan are skipped, and members are keyed by their
                    // Identification() exactly like the main collection.
                    if (objDataObject != null)
                        Trashcan.m_Collection.Add(objDataObject.Identification(), objDataObject);
                }
                // With nothing held in memory, the trash is loaded from storage. Each loaded item
                // is then stored back into this collection's m_trashcan, so a later call finds
                // them there without refreshing again.
                if (Trashcan.Count == 0)
                {
                    try
                    {
                        Trashcan.Refresh(true);
                        IEnumerator _loopEnum2 = Trashcan.GetEnumerator();
                        while (_loopEnum2.MoveNext())
                        {
                            DataObjectBase objDataObject2 = (DataObjectBase)_loopEnum2.Current;
                            m_trashcan[objDataObject2.Identification()] = objDataObject2;
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failed refresh is only logged. The count stays zero, so the caller
                        // receives null rather than an exception.
                        LOG.WriteError(ex);
                    }
                }
                // An empty trash is reported as null, never as an empty collection.
                if (Trashcan.Count == 0)
                {
                    return null;
                }
                else
                {
                    return Trashcan;
                }
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            return "SsoCustomUserManualGroup";
        }

        /// <summary>
        /// CreateMember reads this column to get each member's Guid from its row.
        /// </summary>
        internal override string IdentificationColumn()
        {
            //  this is used for objects as a unique object name - it is used in the form "IdentifcationColumn" = Identification()
            return "ID";
        }
        internal override bool IsSsoMember()
        {
            // true, if the relation is a SSO relation, therefore the select and insert statements are
            //  different for the classes and the relations!
            return true;
        }
        /// <summary>
        /// Add relies on this: the owning parent may be either an SsoCustomUser or an
        /// SsoManualGroup.
        /// </summary>
        internal override bool MultipleParentType()
        {
            return true;
        }

        internal override bool CheckoutEnabled()
        {
            return true;
        }

        /// <summary>
        /// Returns the stored parent directly, without the timestamp check or OnAccess that the
        /// lookups perform.
        /// </summary>
        internal DataObjectBase Parent
        {
            get
            {
                return this.m_Parent;
            }
        }

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The ID column is turned into text and parsed, so a row whose ID is not a Guid string
            // throws here.
            Guid guid = new Guid(dr[this.IdentificationColumn()].ToString());
            SsoCustomUserManualGroup obj = this.Root.Factory.CreateSsoCustomUserManualGroup(guid, this, this.IsReadOnly);
            if (obj != null)
            {
                // The row is applied only when the object is not valid or not checked out. An
                // object that is valid and checked out keeps its current values instead of being
                // overwritten by the row.
                if (!obj.IsValid || !(obj.IsCheckedout))
                {
                    obj.Refresh(dr);
                }
            }
            // Any failure while reading StampStatus or initialising is swallowed. If the factory
            // returned null, the exception raised by InitStatus is caught and null is returned.
            try
            {
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                obj.InitStatus(status, false);
                obj.PostInitialize();
            }
            catch (Exception)
            {
            }
            return obj;
        }

        [DispId(50010),
        Description("Create a new SsoCustomUserManualGroup object and add it to the collection")
        ]
        public SsoCustomUserManualGroup Add()
        {
            try
            {
                // A read-only collection throws CollectionIsReadOnlyException, which is wrapped
                // like every other failure here.
                this.OnAccess();
                SsoCustomUserManualGroup newObject = null;
                if (!this.IsReadOnly)
                {
                    Guid guid = Guid.NewGuid();
                    SsoCustomUserManualGroup link = this.Root.Factory.CreateSsoCustomUserManualGroup(guid, this, this.IsReadOnly);
                    if (link != null)
                    {
                        // The new link is flagged New before its parent reference is set.
                        link.InitStatus(EObjectStatus.New, true);
                        // GetType() compared with typeof matches only the exact type, so a
                        // subclass parent sets neither reference. A null m_Parent makes GetType
                        // throw, and that is wrapped. If the parent is neither type, both
                        // references stay unset.
                        if (this.m_Parent.GetType() == typeof(SsoCustomUser))
                        {
                            link.SsoCustomUser = (SsoCustomUser)this.m_Parent;
                        }
                        if (this.m_Parent.GetType() == typeof(SsoManualGroup))
                        {
                            link.SsoManualGroup = (SsoManualGroup)this.m_Parent;
                        }
                        // PostInitialize runs only after the parent reference is set, and the link
                        // enters the collection after that.
                        link.PostInitialize();
                        this.AddMemberToCollection(link);
                        newObject = link;
                    }
                }
                else
                {
                    throw new CollectionIsReadOnlyException(ObjectType());
                }
                // Null here means the factory produced no object.
                return newObject;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Typed wrapper over the collection's value enumerator. Current casts each value and
        /// throws InvalidCastException for any value that is not an SsoCustomUserManualGroup.
        /// </summary>
        internal class SsoCustomUserManualGroupsEnumerator
        {
            private IEnumerator baseEnumerator;

            public SsoCustomUserManualGroupsEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public SsoCustomUserManualGroup Current
            {
                get
                {
                    object value = this.baseEnumerator.Current;
                    return ((SsoCustomUserManualGroup)value);
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }
    }
}
