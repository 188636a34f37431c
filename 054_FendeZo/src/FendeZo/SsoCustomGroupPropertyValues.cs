/*
 * Holds the SsoCustomGroupPropertyValue members of one parent in m_Collection, keyed by Guid, and
 * exposes them to COM. Each lookup runs CheckTimeStamp and OnAccess before reading. Each lookup
 * also rewraps any exception, including its own not-found error, as COMTreeException. Members come
 * in two ways: CreateMember turns one data row into a member, and Add makes a new member linked to
 * the parent's identification. Trashcan copies m_trashcan into a separate read-only collection.
 * When that copy is empty, Trashcan refreshes it and stores what it loads back into m_trashcan.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.ComponentModel;
using AlnoLix.Tools.Log;

using AlnoLix.ServerLibrary;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Query;

namespace FendeZo
{
	/// <summary>
	/// The collection object for data type SsoCustomGroupPropertyValue
	/// </summary>
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("38d28be1-193f-4f50-a304-3b62957b6a53")]
	[Description("The collection object for data type SsoCustomGroupPropertyValue")]
	public class SsoCustomGroupPropertyValues : DataCollectionBase
	{
		protected internal SsoCustomGroupPropertyValues(DataObjectBase Parent, 
			bool ReadOnly) : base(Parent, ReadOnly)
		{}

		/// <summary>
		/// Hides the base enumerator with one whose Current is already cast, after the same
		/// timestamp and access checks the lookups run.
		/// </summary>
		internal new  SsoCustomGroupPropertyValuesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return (new SsoCustomGroupPropertyValuesEnumerator
					(this.m_Collection.Values.GetEnumerator() ));
		}

		/// <summary>
		/// Returns a SsoCustomGroupPropertyValue object by key. 
		/// The function returns an exception if the key does not exist.
		/// </summary>
		[DispId(50000)]
		[Description("Returns a SsoCustomGroupPropertyValue object by key. the function returns an exception if the key does not exist.")]
		public SsoCustomGroupPropertyValue ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// A malformed key string makes the Guid constructor throw, which reaches the
				// caller as COMTreeException just like a missing key; an entry that comes back as
				// null becomes MemberDoesNotExistOrIsNotAccessibleException.
				object obj = this.m_Collection[new Guid(key)];
				if (obj == null)
					throw(new MemberDoesNotExistOrIsNotAccessibleException(
						this.ObjectType(), key));
				return((SsoCustomGroupPropertyValue)obj);
			}
			catch(Exception e)
			{
				throw(new COMTreeException(e));
			}
		}
        /// <summary>
        /// Same lookup for callers that already hold a Guid, so no string parsing can fail; errors
        /// are wrapped the same way.
        /// </summary>
        internal SsoCustomGroupPropertyValue ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				object obj = this.m_Collection[key];
				if (obj == null)
					throw(new MemberDoesNotExistOrIsNotAccessibleException(
						this.ObjectType(), key));
				return((SsoCustomGroupPropertyValue)obj);
			}
			catch(Exception e)
			{
				throw(new COMTreeException(e));
			}
		}
		/// <summary>
		/// Returns a SsoCustomGroupPropertyValue by numeric index.
		/// </summary>
		/// <remarks>The function returns null if no SsoCustomGroupPropertyValue object with the given 
		/// index was found.</remarks>
		[DispId(50001)]
		[Description("Returns a SsoCustomGroupPropertyValue object by numeric index. The function returns null if no SsoCustomGroupPropertyValue object with the given index was found.")]
		public SsoCustomGroupPropertyValue Item(int Index)
		{
			try
			{
				// Walks the values in enumeration order with a zero-based counter: Index 2 returns
				// the third value, and a negative or too large index lets the loop end so null
				// comes back instead of an exception.
				int i = -1;
				SsoCustomGroupPropertyValue instance= null;
				SsoCustomGroupPropertyValues.SsoCustomGroupPropertyValuesEnumerator enu = 
					this.GetStrongEnumerator();
				while(enu.MoveNext())
				{
					i++;
					instance = enu.Current;
					if (i == Index)
						return(instance);
				}
				return(null);
			}
			catch(Exception e)
			{
				throw(new COMTreeException(e));
			}
		}
		/// <summary>
		/// Returns the deleted SsoCustomGroupPropertyValues which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>

		[DispId(50005)]
		[Description("Returns the deleted SsoCustomGroupPropertyValues which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoCustomGroupPropertyValues Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

				// The copy has no parent and is read-only; m_isTrash marks it and SetRoot gives it
				// this collection's Root.
				SsoCustomGroupPropertyValues coll = new SsoCustomGroupPropertyValues(null, true);
				coll.m_isTrash = true;
				coll.SetRoot(this.Root);
				foreach(DictionaryEntry de in m_trashcan)
				{
					SsoCustomGroupPropertyValue obj = 
						(SsoCustomGroupPropertyValue)de.Value;
					// Null trashcan entries are skipped rather than added.
					if (obj != null)
						coll.m_Collection.Add(obj.Identification(), obj);
				}

				// if the object is deleted and we don't have the member in the 
				// trashcan then we try to load it from the server (may be locked by 
				// another user)
				if (coll.Count == 0)
				{
					try
					{
						// Whatever this loads is written into this collection's m_trashcan by the
						// loop below, so a second call finds it without refreshing again.
						coll.Refresh(true);
						// THIS DELETES THE OBJECT IF CHECKIN WERE DONE 
						// BEFORE TRASHCAN WAS CALLED
						foreach(DataObjectBase o in coll)
							m_trashcan[o.Identification()] = o;
					}
					catch(Exception re)
					{
						// A failed refresh is only logged; the method falls through and returns
						// null.
						LOG.WriteError(re);
					}
				}

				// Callers get null, not an empty collection, when nothing was found.
				if (coll.Count == 0)
					return(null);
				else
					return(coll);
			}
			catch(Exception e)
			{
				throw(new COMTreeException(e));
			}
		}

		[ComVisible(false)]
		public override string ObjectType() 
		{
			return("SsoPropertyValue");
		}
        internal override string IdentificationColumn()
        {
            return("ID");
        }
		internal override bool IsSsoMember()
		{
			return(true);
		}
		internal override bool MultipleParentType()
		{
			return(true);
		}
		internal override bool CheckoutEnabled()
		{
			return(true);
		}

		/// <summary>
		/// A Trashcan copy was built with a null parent, so there this returns null.
		/// </summary>
		internal SsoCustomGroup Parent
		{
			get { return ((SsoCustomGroup)m_Parent); }
		}

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
            Guid instance = new Guid(dr[IdentificationColumn()].ToString());
            SsoCustomGroupPropertyValue propValue = Root.Factory.CreateSsoCustomGroupPropertyValue(instance, this, IsReadOnly);
			// Row data is applied only to an instance that is invalid or not checked out, so a
			// valid, checked-out instance keeps its in-memory values.
			if (propValue != null && (!propValue.IsValid || !propValue.IsCheckedout))
				propValue.Refresh(dr);
		    try
			{
				// StampStatus is read as an integer and cast to EObjectStatus; if that fails, the
				// exception is swallowed and the member is returned without InitStatus or
				// PostInitialize having run.
				EObjectStatus e = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				propValue.InitStatus(e, false);	// NO VALIDATE !
				propValue.PostInitialize();
			}
			catch (Exception) {}
			return(propValue);
		}

		[DispId(50010)]
		[Description("Create a new SsoCustomGroupPropertyValue object and add it to the collection")]
		public SsoCustomGroupPropertyValue Add()
		{
			try
			{
				OnAccess();

				SsoCustomGroupPropertyValue newItem = null;
				if (IsReadOnly == false)
				{
					// create the new GUID
					Guid guid = Guid.NewGuid();

					// create a new instance
                    SsoCustomGroupPropertyValue propValue = Root.Factory.CreateSsoCustomGroupPropertyValue(guid, this, IsReadOnly);
					// If the factory returns null, nothing is added and null is returned.
					if (propValue != null)
					{
						// Marked New with true as the second argument, where CreateMember passes
						// false; IDCombAuthObj then ties the value to the parent before it joins
						// the collection.
						propValue.InitStatus(EObjectStatus.New, true);
                        propValue.IDCombAuthObj = m_Parent.Identification();

						propValue.PostInitialize();
						AddMemberToCollection(propValue);
						newItem = propValue;
					}
				}
				else
				{
					// The read-only case raises CollectionIsReadOnlyException, which the catch
					// below rewraps.
					throw(new CollectionIsReadOnlyException(ObjectType()));
				}
				return(newItem);
			}
			catch(Exception e)
			{
				throw(new COMTreeException(e));
			}
		}

		///#####################################################################
		/// inner classes
		///#####################################################################

		internal class SsoCustomGroupPropertyValuesEnumerator
		{
			/// <summary>
			/// Current casts each value and throws InvalidCastException if a stored value is not a
			/// SsoCustomGroupPropertyValue.
			/// </summary>
			IEnumerator baseEnumerator;
			public SsoCustomGroupPropertyValuesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{ 
				return(baseEnumerator.MoveNext());
			}
			public SsoCustomGroupPropertyValue Current
			{
				get { return((SsoCustomGroupPropertyValue)baseEnumerator.Current); }
			}
			public void Reset()
			{ 
				baseEnumerator.Reset();
			}
		}
	}
}
