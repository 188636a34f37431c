/*
 * Keeps a COM-visible collection of RegisterredApplication members, looked up by Guid, by position
 * or by case-insensitive name. Each lookup runs CheckTimeStamp and OnAccess first, directly or
 * through GetStrongEnumerator. Public calls rethrow failures as COMTreeException, except
 * ContainsName. CreateMember fills members from database rows. Add creates new ones with status
 * New and sets no parent link. Trashcan returns deleted members as a separate read-only
 * collection, loading them from the store when the in-memory trashcan is empty.
 */
using System;
using System.Runtime.InteropServices;
using System.Data;
using FendeZo;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using CosTreeGate_NetServerAPI;

namespace FendeZo {
    [Guid("e81ea425-e71d-44ec-b4d1-1fc87882e82c")]
    [System.ComponentModel.Description("The collection object for data type RegisterredApplication")]
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class  RegisterredApplications : DataCollectionBase {
        protected internal RegisterredApplications(DataObjectBase Parent, Boolean ReadOnly)
						: base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Checks the timestamp and access once, then returns a typed enumerator over the current
        /// values of m_Collection; Item and Name both walk it.
        /// </summary>
        internal RegisterredApplicationsEnumerator GetStrongEnumerator() {
            CheckTimeStamp();
            OnAccess();
            return new RegisterredApplicationsEnumerator( m_Collection.Values.GetEnumerator() );
        }


        /// <summary>
        /// The string is parsed into a Guid inside the try, so both a bad format and an absent
        /// member reach the caller as COMTreeException.
        /// </summary>
        [System.Runtime.InteropServices.DispId(50000)]
        [System.ComponentModel.Description("Returns a RegisterredApplication object by key. the function returns an exception if the key does not exist.")]
		public RegisterredApplication ItemByGuid(string key) {
			try{
				CheckTimeStamp();
				OnAccess();
				object l_ = m_Collection[new Guid(key)];

				// A null result from m_Collection means the key is not present, and it is reported
				// with the key string as given.
				if (l_ == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);

				return (RegisterredApplication)l_;
			}
			catch (Exception ex) {
				throw new COMTreeException(ex);
			}
		}

        /// <summary>
        /// Internal overload for callers that already hold a Guid, avoiding the parse.
        /// </summary>
        internal RegisterredApplication ItemByGuid(Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                object l_ = m_Collection[key];

                if (l_ == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

                return (RegisterredApplication)l_;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Counts members from -1 in enumeration order; for Index 0 the first member is returned,
        /// for Index 3 the fourth.
        /// </summary>
        [System.ComponentModel.Description("Returns a RegisterredApplication object by numeric index. The function returns null if no RegisterredApplication object with the given index was found.")]
        [System.Runtime.InteropServices.DispId(50001)]
		public RegisterredApplication Item(int Index) {
            try
            {
                Int32 l_index = -1;
                RegisterredApplication restObj = null;
                RegisterredApplicationsEnumerator enumer = GetStrongEnumerator();
                while (enumer.MoveNext())
                {
                    l_index += 1;
                    restObj = enumer.Current;
                    if (l_index == Index)
                    {
                        return restObj;
                    }
                }

                // Negative or too-large indexes fall through to here and return null instead of
                // throwing.
                return null;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }


        /// <summary>
        /// Looks the name up through Name and turns a miss into an exception, unlike ContainsName,
        /// which only reports a bool.
        /// </summary>
        [System.Runtime.InteropServices.DispId(50002)]
        [System.ComponentModel.Description("Returns a RegisterredApplication by name. Returns an exception if no RegisterredApplication object with name memberName was found.")]
        public RegisterredApplication ItemByName(string memberName)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                RegisterredApplication application = Name(memberName);
                // A null memberName also ends up here, because Name returns null for it.
                if (application == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                return application;
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        /// <summary>
        /// Has no try block, so an exception from the timestamp or access check inside
        /// GetStrongEnumerator reaches the caller without COMTreeException wrapping.
        /// </summary>
        [System.ComponentModel.Description("Tests if the member with the name is contained in this collection.")]
        [System.Runtime.InteropServices.DispId(50003)]
        public bool ContainsName(string name)
        {
                return ! (Name(name) == null);
        }

        /// <summary>
        /// Linear search returning the first member whose Name equals membername after both are
        /// upper-cased; for example "billing" and "Billing" both match a member named "BILLING".
        /// </summary>
        private RegisterredApplication Name(string membername)
        {
            // A null name never matches, so ItemByName throws and ContainsName returns false for
            // it.
            if (membername == null) return null;
            RegisterredApplication application = null;
            RegisterredApplicationsEnumerator enumer = GetStrongEnumerator();
            while (enumer.MoveNext())
            {
                application = enumer.Current;
                // Null members and members with a null Name are skipped rather than compared.
                if ((application != null) && (application.Name != null))
                    if (application.Name.ToUpper().Equals(membername.ToUpper()))
                        return application;
            }

            return null;
        }

        /// <summary>
        /// Gathers deleted applications into a new read-only trash collection, or returns null when
        /// there are none.
        /// </summary>
        [System.ComponentModel.Description("Returns the deleted RegisterredApplications which were moved to the trashcan. A checkin empties the trashcan.")]
        [System.Runtime.InteropServices.DispId(50005)]
        public RegisterredApplications Trashcan()
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                RegisterredApplications trash = new RegisterredApplications(null, true);
                trash.m_isTrash = true;
                trash.SetRoot(Root);

                foreach (System.Collections.DictionaryEntry entry in m_trashcan)
                {
                    RegisterredApplication application = (RegisterredApplication)entry.Value;
                    if (application != null)
                    {
                        trash.m_Collection.Add(application.Identification(), application);
                    }
                }

                // Nothing cached in m_trashcan, so the trash copy loads itself with Refresh(true),
                // and the results are written back into m_trashcan by Identification for later
                // calls.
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
                        LOG.WriteError(ex);
                    }
                }

                // Returns null instead of an empty collection, and also does so after a load
                // error, which the catch above only logs.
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
            // Type string used in the exceptions this collection raises.
            return "RegisterredApplication";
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
        /// Creates or fetches the member for a DataRow, keyed by the Guid in the ID column.
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            Guid l_id = new Guid(dr[IdentificationColumn()].ToString());
            RegisterredApplication l_o = Root.Factory.CreateRegisterredApplication(l_id, this, IsReadOnly);
            if (l_o != null)
            {
                // Fields are refreshed from the row only when the object is invalid or not checked
                // out, so a checked-out valid object keeps its unsaved edits.
                if ((l_o.IsValid == false) || (l_o.IsCheckedout == false))
                {
                    l_o.Refresh(dr);
                }
            }

            try
            {
                // StampStatus is converted to an int and cast to EObjectStatus; any exception in
                // this block is discarded, and the object keeps its prior status.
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
		/// Creates an application with a new Guid and status New. A read-only collection, such as a
		/// Trashcan result, throws CollectionIsReadOnlyException wrapped in COMTreeException.
		/// </summary>
		[System.Runtime.InteropServices.DispId(50010)]
        [System.ComponentModel.Description("Create a new RegisterredApplication object and add it to the collection")]
        public RegisterredApplication Add() {
            try {
                OnAccess();
                RegisterredApplication l_o = null;
                if (!IsReadOnly) {
                    Guid l_guid = System.Guid.NewGuid();
                    l_o = Root.Factory.CreateRegisterredApplication(l_guid, this, IsReadOnly);
                    if (l_o != null) {
                        l_o.InitStatus(EObjectStatus.New, true);
                        // No parent link is set here, unlike Add in the role collections;
                        // PostInitialize runs before the member is added to the collection.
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
        /// Typed pass-through enumerator whose Current casts each value to RegisterredApplication.
        /// </summary>
        internal class RegisterredApplicationsEnumerator {
            private System.Collections.IEnumerator baseEnumerator;

            public RegisterredApplicationsEnumerator(System.Collections.IEnumerator baseEnum) {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public RegisterredApplication Current {
                get {
                    object o = baseEnumerator.Current;
                    return (RegisterredApplication)o;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
