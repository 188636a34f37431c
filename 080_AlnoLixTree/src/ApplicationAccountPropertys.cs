/*
 * Typed collection of ApplicationAccountProperty members, built on the base collection's
 * dictionary m_diction, optional order list m_orderlist and trashcan m_trashcan. Members can be
 * looked up by GUID, position, case-insensitive name or enum value. The GUID and name indexers and
 * GetEnumerator run CheckTimeStamp and OnAccess before reading. The position indexer either walks
 * that enumerator or goes through the order list and then the GUID indexer. CreateMember turns
 * data rows into members through the root's factory, Add creates members with status New, and
 * RummageTrashcan gathers deleted members into a separate read-only collection.
 */
using System;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;

using AlnoLix.ServerAPI.Database;
using System.Data;

namespace AlnoLix.Tree
{
// ----------------------------------------------------------------------------

/// <summary>
/// Represents a collection of <see cref="ApplicationAccountProperty"/> items.
/// </summary>
public class ApplicationAccountPropertys : DataCollectionBase
{
	// -----------------------------------------------------------
	// --- T y p e s                                     ---
	// -----------------------------------------------------------

	#region Change report class
    #endregion

	// -----------------------------------------------------------
	// --- C T O R                                           ---
	// -----------------------------------------------------------

	#region constructor
    #endregion

    protected internal ApplicationAccountPropertys(DataObjectBase Parent, bool ReadOnly)
        : base(Parent, ReadOnly)
    { }

	// -----------------------------------------------------------
	// --- I t e m   A c c e s s                                 ---
	// -----------------------------------------------------------

	#region Item Access
		public ApplicationAccountProperty this[Guid key]
        {
			// A missing key gives null from m_diction. It throws
			// MemberDoesNotExistOrIsNotAccessibleException only when the root's
			// IndexerThrowsException is set; otherwise it returns null.
			get
            {
				this.CheckTimeStamp();
				this.OnAccess ();

				object item = m_diction [key];

                if (item == null)
                {
                    if (Root().IndexerThrowsException)
                    {
                        throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                    }
                }

				return (ApplicationAccountProperty) item;
			}
		}

        /// <summary>
        /// Without an order list, this walks the enumeration counting from -1, so Index 2 returns
        /// the third item, and an index past the end returns null.
        /// </summary>
        public ApplicationAccountProperty this[int Index]
        {
            get
            {
                int count = -1;
                ApplicationAccountProperty retValue = null;
                if (m_orderlist == null)
                {
                    foreach (ApplicationAccountProperty item in this)
                    {
                        count++;
                        retValue = item;
                        if (count == Index)
                            return retValue;
                    }
                }
                else
                {

                    // For an index past the order list, every dictionary member not yet listed is
                    // appended under the next key. For example, with Count 3 and two unlisted
                    // members they get keys 3 and 4.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase itemObj = (DataObjectBase)entry.Value;
                            Guid itemGuid = itemObj.Identification();
                            if (!m_orderlist.ContainsValue(itemGuid))
                            {
                                m_orderlist.Add(m_orderlist.Count,itemObj.Identification());
                            }
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        Guid itemGuid = m_orderlist[Index];
                        // The position resolves through the GUID indexer, so it follows the same
                        // null-or-throw rule.
                        return this[itemGuid];
                    }
                }

                return null;

            }
        }

        /// <summary>
        /// Wraps the base enumerator so foreach yields typed members; the timestamp and access
        /// checks run once, when enumeration starts.
        /// </summary>
        public ApplicationAccountPropertysEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ApplicationAccountPropertysEnumerator(base.GetEnumerator());
        }

		public ApplicationAccountPropertys RummageTrashcan()
        {
			CheckTimeStamp();
			this.OnAccess ();

			// The trash view has a null parent, is read-only and is flagged as trash. It shares
			// this collection's root and where clause, so a refresh loads the same filter.
			ApplicationAccountPropertys col = new ApplicationAccountPropertys (null, true);
			col.m_isTrash = true;
			col.Root (Root());
			col.m_WhereClause = this.m_WhereClause;

			foreach (object obj in m_trashcan)
            {
				ApplicationAccountProperty member = (ApplicationAccountProperty) ((System.Collections.DictionaryEntry)obj).Value;
                if (member != null)
                {
                    // Only non-null trashcan values are copied, keyed by their own identification.
                    col.m_diction.Add(member.Identification(),member);
                }
            }

            // With nothing in the trashcan, the trash view refreshes from the store and records
            // each loaded member back into m_trashcan by ID, so the next call can use the cache.
            if (col.Count == 0)
            {
                try
                {
                    col.Refresh(true);
                    foreach (DataObjectBase member in col)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (Exception e)
                {
                    // A failed refresh is only logged; the call then returns null because the view
                    // is still empty.
                    LOG.WriteError(e);
                }
            }

            if (col.Count == 0)
            {
                // Callers get null rather than an empty collection when no deleted members exist.
                return null;
            }

            return col;
        }

		/// <summary>
		/// Use to retrieve an item by name but throws an exception if the item or member does not exist!
		/// </summary>
		/// <param name="memberName">Name of child object to retrieve</param>
		
		public ApplicationAccountProperty this[string memberName]
        {
			get
            {
				this.CheckTimeStamp();
				this.OnAccess ();

				ApplicationAccountProperty child = this.Name (memberName);

                if (child == null)
                {
                    if (Root().IndexerThrowsException)
                    {
                        throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
                    }
                }

				return child;
			}
		}

        public bool ContainsName(string name)
        {
            // True only when Name finds a match; a null name gives false.
            return Name(name)==null?false:true;
        }

        /// <summary>
        /// The comparison upper-cases both strings and returns the first match in enumeration
        /// order; members whose Name is null are skipped.
        /// </summary>
        private ApplicationAccountProperty Name(string membername)
        {
            if (membername == null)
                return null;

            ApplicationAccountProperty retValue = null;

            foreach (ApplicationAccountProperty obj in this)
            {
                retValue = obj ;
                if (retValue != null && retValue.Name != null)
                {
                    if (retValue.Name.ToUpper().Equals(membername.ToUpper()))
                    {
                        return retValue;
                    }
                }
            }

            return null;

        }

        public ApplicationAccountProperty this[EApplicationAccountProperty enumKey]
        {
            get
            {
                // Converts the enum to its GUID through ApplicationAccountProperty.GetEnumID, then
                // follows the GUID indexer's null-or-throw rule.
                Guid key = ApplicationAccountProperty.GetEnumID(enumKey);
                return this[key];
            }
        }

#endregion

    public override string ObjectType()
    {
        return "ApplicationAccountProperty";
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
        return false;
    }

   
    /// <summary>
    /// new Guid(string) throws FormatException when the ID column does not hold GUID text. The row
    /// is applied only to a member that is neither valid nor checked out, so one already valid
    /// keeps its values.
    /// </summary>
    protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
    {
        Guid m_id = new Guid(dr[this.IdentificationColumn()].ToString());

        ApplicationAccountProperty member = this.Root().Factory.CreateApplicationAccountProperty(m_id, this, this.IsReadOnly);
        if(null != member && !member.IsValid && !member.IsCheckedout) member.Refresh(dr);
        
        // Any exception in status setup is swallowed, including the NullReferenceException raised
        // when the factory returns null, in which case null is returned.
        try
        {
            EObjectStatus status = 0;
            member.InitStatus(status, false);
            member.PostInitialize();
        }
        catch (Exception) { }

        return member;
    }

    // -----------------------------------------------------------
	// --- M e t h o d s                                   ---
	// -----------------------------------------------------------

	#region methods

		// create a new member in this collection
		public ApplicationAccountProperty Add()
        {
            // Add with a freshly generated GUID; see Add(Guid) for the read-only and null-factory
            // rules.
            return this.Add(Guid.NewGuid());
		}
        // create a new member in this collection with an assgined ID
        public ApplicationAccountProperty Add(Guid id)
        {
            this.OnAccess();
            ApplicationAccountProperty addedMember = null;
            
            // A read-only collection throws CollectionIsReadOnlyException; if the factory returns
            // null, nothing is added and the method returns null.
            if(!this.IsReadOnly)
            {
                ApplicationAccountProperty newMember = this.Root().Factory.CreateApplicationAccountProperty(id, this, this.IsReadOnly);
                //Init status new before post initialize is called allowing initialisation values to compensates the dirty state setting in InitStatus.
                if (null != newMember)
                {
                    newMember.InitStatus(EObjectStatus.New, true);
                    newMember.PostInitialize();
                    this.AddMemberToCollection(newMember);
                    addedMember= newMember;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(this.ObjectType());
            }

            return addedMember;
        }

    #endregion //methods

    // -----------------------------------------------------------
	// --- E n u m e r a t o r                               ---
	// -----------------------------------------------------------

	#region Enumeration

		public class ApplicationAccountPropertysEnumerator
        {
			/// <summary>
			/// Adapts a base enumerator whose items are DictionaryEntry values; Current returns the
			/// entry's Value cast to ApplicationAccountProperty.
			/// </summary>
			public ApplicationAccountPropertysEnumerator (System.Collections.IEnumerator baseEnum)
            {
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
            {
				return baseEnumerator.MoveNext();
			}

			public ApplicationAccountProperty Current
            {
				get
                {
					object item = baseEnumerator.Current;
					return (ApplicationAccountProperty) ((System.Collections.DictionaryEntry) item).Value;
				}
			}

			public void Reset()
            {
				baseEnumerator.Reset();
			}

			System.Collections.IEnumerator baseEnumerator;
		}

		#endregion
}
}
