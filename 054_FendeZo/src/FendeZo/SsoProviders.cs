/*
 * Exposes the SsoProvider objects held in the base collection's m_Collection to COM clients, with
 * lookup by Guid, by position and by SSO type, creation of new members and a view of deleted ones.
 * The lookup paths call CheckTimeStamp and OnAccess before touching m_Collection, either directly
 * or through GetStrongEnumerator. Members are built from data rows by CreateMember and from
 * scratch by Add, both through Root.Factory. The public lookup and creation methods catch every
 * exception and rethrow it wrapped in a COMTreeException.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Data;
using System.ComponentModel;
using AlnoLix.ServerAPI.Cache;

namespace FendeZo
{
    /// <summary>
    /// The collection object for data type SsoProvider
    /// </summary>
    [ComVisible(true), Description("The collection object for data type SsoProvider")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Guid("ae6b518c-efef-47ba-b986-035a14b7ee99")]
    public class SsoProviders : DataCollectionBase
    {
        #region Constructors&C

        /// <summary>
        /// Construktor
        /// </summary>
        /// <param name="Parent">Null for general sso providers</param>
        protected internal SsoProviders(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {

        }
        #endregion


        /// <summary>
        /// Enumerator
        /// </summary>
        internal SsoProvidersEnumerator GetStrongEnumerator()
        {
            // Runs the timestamp check and the access hook before handing out an enumerator, so
            // each walk over the members goes through them. The enumerator covers
            // m_Collection.Values only.
            this.CheckTimeStamp();
            OnAccess();
            return new SsoProvidersEnumerator(m_Collection.Values.GetEnumerator());
        }

        /// <summary>
        /// Returns a SsoProvider object by key. the function returns an exception if the key does not exist.
        /// </summary>
        [ComVisible(true), DispId(50000), Description("Returns a SsoProvider object by key. the function returns an exception if the key does not exist.")]
        public SsoProvider ItemByGuid(string key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                // new Guid throws for a null or badly formatted key; that error, like the
                // missing-member exception below, leaves the method as a COMTreeException.
                object item =m_Collection[new Guid(key)];
                // A null lookup result means no member with that Guid is in the collection, and
                // this is reported by exception rather than by returning null.
                if (item == null)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (SsoProvider)item;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Overload for callers that already hold a Guid; it skips parsing the string but otherwise
        /// behaves like the public version.
        /// </summary>
        internal SsoProvider ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();

                object item = m_Collection[key];
                if (item == null)
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (SsoProvider)item;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }
        
        /// <summary>
        /// Returns a SsoProvider object by numeric index. The function returns null if no SsoProvider object with the given index was found.
        /// </summary>
        [ComVisible(true), DispId(50001), Description("Returns a SsoProvider object by numeric index. The function returns null if no SsoProvider object with the given index was found.")]
        public SsoProvider Item(int Index)
        {
            try
            {
                int pos = -1;
                SsoProvider collObj = null;
                SsoProvidersEnumerator iter = this.GetStrongEnumerator();
                // Linear walk in the order m_Collection.Values yields. Index 0 returns the first
                // member, and a negative Index or one at or above the count returns null. For
                // Index 2 the loop sets pos to 0, 1 and 2 and returns the third member.
                while (iter.MoveNext())
                {
                    pos++;
                    collObj = iter.Current;
                    if (pos == Index)
                        return collObj;

                }
                return null;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Returns a SsoProvider object by SsoType key. the function returns an exception if the key does not exist.
        /// </summary>
        [ComVisible(true), DispId(50004), Description("Returns a SsoProvider object by SsoType key. the function returns an exception if the key does not exist.")]
        public SsoProvider ItemBySsoType(string key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                SsoProvider collObj = null;
                SsoProvidersEnumerator iter = this.GetStrongEnumerator();
                while (iter.MoveNext())
                {
                    collObj = iter.Current;
                    // The match ignores case because both sides are upper-cased, so a lower-case
                    // Guid string finds a provider whose SSOType text is upper-case. A null key
                    // throws here and comes back as a COMTreeException; no match returns null.
                    if (collObj.SSOType.ToUpper() == key.ToUpper())
                    {
                        return collObj;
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
        /// Returns the deleted SsoProviders which were moved to the trashcan. A checkin empties the trashcan.
        /// </summary>
        /// <returns>The collection of deleted SsoProviders</returns>
        [ComVisible(true), DispId(50005), Description("Returns the deleted SsoProviders which were moved to the trashcan. A checkin empties the trashcan.")]
        public SsoProviders Trashcan()
        {
         
                 {
                    SsoProviders MyCollection;
                    try
                    {
                        CheckTimeStamp();
                        OnAccess();
                        // The result is a separate read-only collection with no parent, flagged as
                        // trash and sharing this collection's Root.
                        MyCollection = new SsoProviders(null, true);
                        MyCollection.m_isTrash = true;
                        MyCollection.SetRoot(this.Root);
                        // m_trashcan is enumerated as dictionary entries, and each non-null value
                        // is copied in under its Identification.
                        foreach (object key in m_trashcan)
                        {
                            SsoProvider tempObj = (SsoProvider)((System.Collections.DictionaryEntry)key).Value;
                            if (tempObj != null)
                                MyCollection.m_Collection.Add(tempObj.Identification(), tempObj);
                        }
                        // When m_trashcan holds nothing, the new collection is refreshed, and each
                        // member found is written back into m_trashcan under its Identification so
                        // a later call can reuse it.
                        if (MyCollection.Count == 0)
                        {
                            try
                            {
                                MyCollection.Refresh(true);
                                //lets update the trashcan with all objects we found
                                foreach (DataObjectBase memberObj in MyCollection)
                                {
                                    m_trashcan[memberObj.Identification()] = memberObj;
                                }
                            }
                            catch (Exception e)
                            {
                                // A failed refresh is only logged; the method then goes on and
                                // returns null for the empty result.
                                AlnoLix.Tools.Log.
                                LOG.WriteError(e);
                            }
                        }
                        if (MyCollection.Count == 0)
                            return null;
                        else
                            return MyCollection;

                    }
                    catch (Exception e)
                    {
                        throw new COMTreeException(e);
                    }
                }
        }

        [ComVisible(false)]
        public override string ObjectType()
        {
            // Type name passed into the missing-member and read-only exceptions raised by this
            // class.
            return "SsoProvider";
        }

        internal override string IdentificationColumn()
        {
            // Column that CreateMember reads each member's Guid from.
            return "ID";
        }

        /// <summary>
        /// These flags return true for every instance, whatever its parent or read-only state.
        /// </summary>
        internal override bool IsSsoMember()
        {
            return true;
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
            // The ID column's text must parse as a Guid; otherwise the constructor throws and no
            // member is created for the row.
            Guid ID = new Guid(dr[IdentificationColumn()].ToString());
            SsoProvider MyObj = Root.Factory.CreateSsoProvider(ID, this, IsReadOnly);

            if (MyObj != null)
            {
                // The row's data is applied only to an object that is not valid or not checked
                // out, so a valid checked-out object keeps its current values.
                if (!MyObj.IsValid || !MyObj.IsCheckedout)
                    MyObj.Refresh(dr);
            }
            // Status setup is best effort. A missing or non-numeric StampStatus, or a null MyObj,
            // throws here and is swallowed, and the object is then returned without InitStatus or
            // PostInitialize having run.
            try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus Stamp_Status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                MyObj.InitStatus(Stamp_Status, false);
                MyObj.PostInitialize();
            }
            catch (Exception)
            {
            }


            return MyObj;
        }


        /// <summary>
        /// Create a new SsoProvider object and add it to the collection
        /// </summary>
        [ComVisible(true), DispId(50010), Description("Create a new SsoProvider object and add it to the collection")]
        public SsoProvider Add()
        {
            try
            {
                OnAccess();
                SsoProvider MyCreatedObj = null;
                // A read-only collection refuses creation with CollectionIsReadOnlyException,
                // which is wrapped like every other failure.
                if (!IsReadOnly)
                {
                    // Each new member gets a fresh random Guid and is marked New and
                    // post-initialized before it is added. If the factory returns null, nothing is
                    // added and null is returned.
                    Guid ID = Guid.NewGuid();
                    SsoProvider MyObj = Root.Factory.CreateSsoProvider(ID, this, IsReadOnly);
                    if (MyObj != null)
                    {
                        MyObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                        MyObj.PostInitialize();
                        AddMemberToCollection(MyObj);
                        MyCreatedObj = MyObj;
                    }
                }
                else
                    throw new CollectionIsReadOnlyException(ObjectType());
                return MyCreatedObj;
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }


        /// <summary>
        /// Wraps an enumerator over m_Collection.Values, so Current casts each element directly to
        /// SsoProvider instead of unpacking a DictionaryEntry.
        /// </summary>
        internal class SsoProvidersEnumerator
        {
            private IEnumerator baseEnumerator;

            public SsoProvidersEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return (baseEnumerator.MoveNext());
            }

            public SsoProvider Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    return (SsoProvider)obj;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
