using System;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;
using System.Collections;
using AlnoLix.ServerLibrary;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace FendeZo
{
	// collection of sso objects
	[ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual),
	Description("The collection object for data type SsoManualUser")]
    [GuidAttribute("92688b3d-5210-427a-96b9-966207bc6139")]
	public class SsoManualUsers : DataCollectionBase
	{

        /// <summary>
        /// Enumerates m_Collection.Values directly, so Current is the member itself and not a
        /// DictionaryEntry.
        /// </summary>
        internal class SsoManualUsersEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            public SsoManualUsersEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public SsoManualUser Current
            {
                get
                {
					System.Object value = this.baseEnumerator.Current;

                    return (SsoManualUser)value;
                }
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }


        }

        // constructor
        protected internal SsoManualUsers(DataObjectBase Parent, bool ReadOnly)
            :
            base(Parent, ReadOnly)
        { }

        /// <summary>
        /// Checks the time stamp and access before every enumeration, so Item and Name pay that
        /// cost on each call.
        /// </summary>
        internal SsoManualUsersEnumerator GetStrongEnumerator()
        {
            this.CheckTimeStamp();
            OnAccess();
            return new SsoManualUsersEnumerator(this.m_Collection.Values.GetEnumerator());
        }

		#region properties and methods

        /// <summary>
        /// returns the item by its guid key
        /// </summary>
        /// <param name="key">guid of the member</param>
        /// <returns>requested object</returns>
		[DispId(50000),
		Description("Returns a SsoManualUser object by key. the function returns an exception if the key does not exist.")]
		public SsoManualUser ItemByGuid(string key)
		{
            try
            {
                CheckTimeStamp();
			    OnAccess();
			    // A string that is not a GUID throws FormatException, which is wrapped like a
			    // missing key.
			    Object p=m_Collection[new Guid(key)];
                if (p == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (SsoManualUser)p;
            }
            catch(Exception x)
            {
                throw new COMTreeException(x);
            }
		}


        // Same as COM interface
        // overloaded function ; returns a none ref count object because it is used inside the com tree
        internal SsoManualUser ItemByGuid(System.Guid key)
        {
            try
            {
                CheckTimeStamp();
                OnAccess();
                Object p = m_Collection[key];
                if (p == null)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (SsoManualUser)p;
            }
            catch (Exception x)
            {
                throw new COMTreeException(x);
            }
        }


        // overloaded function
        /// <summary>
        /// returns the item by numeric index. only usefull during iteration through the items
        /// </summary>
        /// <param name="Index">index of item to return</param>
        /// <returns>requested object</returns>
		[DispId(50001),
		Description("Returns a SsoManualUser object by numeric index. The function returns null if no SsoManualUser object with the given index was found.")]
		public SsoManualUser Item(int Index)
		{
            // Positional order follows m_Collection.Values, not insertion or name order.
            try
            {
                int i = -1;
                FendeZo.SsoManualUser member = null;
                SsoManualUsers.SsoManualUsersEnumerator enumer = this.GetStrongEnumerator();

                while (enumer.MoveNext())
                {
                    i++;
                    member = enumer.Current;

                    if (i == Index)
                    {
                        return member;
                    }
                }

                return null;

            }
            catch(Exception x)
            {
                throw new COMTreeException(x);
            }
		}


        /// <summary>
        /// returns a sso unique object user by name.
        /// </summary>
        /// <param name="memberName"></param>
        /// <returns></returns>
		[DispId(50002),
		Description("Returns a SsoManualUser by name. Returns an exception if no SsoManualUser object with name memberName was found.")]
		public SsoManualUser ItemByName(string memberName)
		{
            try
            {
                CheckTimeStamp();
			    OnAccess();

				FendeZo.SsoManualUser Member = Name(memberName);

				if (Member == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				}

                return Member;
            }
            catch(Exception x)
            {
                throw new COMTreeException(x);
            }
		}


        /// <summary>
        /// if true member is contained in this collection
        /// </summary>
        /// <param name="name"></param>
        /// <returns>true if exists</returns>
		[DispId(50003),
		Description("Tests if the member with the name is contained in this collection.")]
		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}

		/// <summary>
		/// Name matching is case-insensitive through ToUpper; the first match in enumeration order
		/// wins.
		/// </summary>
		private SsoManualUser Name(string membername)
		{
			if (membername == null)
			{
				return null;
			}

			FendeZo.SsoManualUser member = null;
            SsoManualUsers.SsoManualUsersEnumerator enumer = this.GetStrongEnumerator();

            while (enumer.MoveNext())
            {
               member = enumer.Current;

				if (member != null)
				{
					if (member.Name != null)
					{
						if (member.Name.ToUpper().Equals(membername.ToUpper()))
						{
							return member;
						}
					}
				}
			}

			return null;
		}


        /// <summary>
        /// returns the deleted items
        /// </summary>
        /// <returns></returns>
		[DispId(50005),
		Description("Returns the deleted SsoManualUsers which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoManualUsers Trashcan()
		{
            try
            {
                CheckTimeStamp();
                OnAccess();

                // Builds a read-only, parentless view; its members are the live trashcan objects,
                // not copies.
                SsoManualUsers colSsoManualUser = new SsoManualUsers(null, true);

                colSsoManualUser.m_isTrash = true;
                colSsoManualUser.SetRoot(this.Root);

                // copy the existing members
                SsoManualUser member;
                foreach (DictionaryEntry de in m_trashcan)
                {
                    member = (SsoManualUser)de.Value;

                    if (member != null)
                    {
                        colSsoManualUser.m_Collection.Add(member.Identification(), member);
                    }
                }

                // re-read the trash. check in clears the trash, because members are invalid
                if (colSsoManualUser.Count == 0)
                {
                    try
                    {
                        colSsoManualUser.Refresh(true);

                        foreach (DataObjectBase obj in colSsoManualUser)
                        {
                            m_trashcan[obj.Identification()] = obj;
                        }
                    }
                    catch (Exception x)
                    {
                        // do not report this problem
                        LOG.WriteError(x);
                    }
                }

                // An empty trashcan gives null, not an empty collection.
                return (colSsoManualUser.Count == 0)?null:colSsoManualUser;

            }
            catch(Exception x)
            {
                throw new COMTreeException(x);
            }
		}

        #endregion

        [ComVisible(false)]
		public override string ObjectType()
		{
			return "SsoManualUser";
		}

		

		internal override string IdentificationColumn()
		{
			return "ID";
		}

		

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

        // create and refresh a new member from datarow
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			System.Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
	
			SsoManualUser member = Root.Factory.CreateSsoManualUser(id, this, IsReadOnly);
			
			if (member != null)
			{
				// check if we have an existing object with unsaved changes. do not refresh that member !!! It is important to keep the changes in this member !!!!
				if (!member.IsValid || !member.IsCheckedout)
				{
					member.Refresh(dr);
				}
			}


			// read status from returned db and not from object itself - it was never reset after check back in
			try
			{
				// Status comes from the row even for kept members; rows with no StampStatus, such
				// as history rows, skip both InitStatus and PostInitialize.
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);

				member.PostInitialize();
			}
			catch(Exception)
			{
				// may not be available from history
			}

			return member;
		}
    

		///<summary>
		/// create a new SsoManualUser and add it to this collection
		///</summary> 
		[DispId(50010),
		Description("Create a new SsoManualUser object and add it to the collection")]
		public SsoManualUser Add()
		{
            try
            {
                OnAccess();

				FendeZo.SsoManualUser Member = null;


                // Read-only collections throw; the exception reaches callers wrapped as
                // COMTreeException.
                if (!IsReadOnly)
                {
                    // The id is generated on the client, so a new member has its key before it is
                    // first saved.
                    System.Guid newId = System.Guid.NewGuid();
                    SsoManualUser newObject = Root.Factory.CreateSsoManualUser(newId, this, IsReadOnly);

					if (newObject != null)
					{
						newObject.InitStatus(EObjectStatus.New, true);
						newObject.PostInitialize();

						AddMemberToCollection(newObject);

						Member = newObject;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(this.ObjectType());
				}
				return Member;
            }
            catch(Exception x)
            {
                throw new COMTreeException(x);
            }
		}

    }
}
