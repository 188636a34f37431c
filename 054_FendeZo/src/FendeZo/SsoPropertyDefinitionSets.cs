/*
 * Keeps the SsoPropertyDefinitionSet members of a parent in the Guid-keyed collection inherited
 * from DataCollectionBase. Every read path calls CheckTimeStamp and OnAccess before m_Collection
 * is touched. Members can then be found by Guid, by position or by case-insensitive name through
 * the typed enumerator. Trashcan gathers deleted members, refreshing from the server when none are
 * held locally. CreateMember turns database rows into members via Root.Factory, and Add creates a
 * new member with status New and stores it.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using AlnoLix.Tools.Log;
using System.Collections.Generic;
using System.ComponentModel;
using AlnoLix.ServerAPI.Database;
using System.Data;
using AlnoLix.Replication;
using FendeZo;

namespace FendeZo
{
    /// <summary>
    /// The collection object for data type SsoPropertyDefinitionSet
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("cd2a900a-d926-4c9c-8f7d-c267983b9572")]
	[Description("The collection object for data type SsoPropertyDefinitionSet")]
	[ComVisible(true)]
	public class SsoPropertyDefinitionSets : DataCollectionBase
	{
		protected internal SsoPropertyDefinitionSets(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }
		/// <summary>
		/// Runs CheckTimeStamp then OnAccess before every enumeration, so Item, the name lookups
		/// and ContainsName all pass through these checks.
		/// </summary>
		internal SsoPropertyDefinitionSetsEnumerator GetStrongEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			return new SsoPropertyDefinitionSetsEnumerator(m_Collection.Values.GetEnumerator());
		}
		
		/// <summary>
		/// Returns a SsoPropertyDefinitionSet object by key. the function returns an exception if the key does not exist.
		/// </summary>
		[DispId(50000)]
		[Description("Returns a SsoPropertyDefinitionSet object by key. the function returns an exception if the key does not exist.")]
		public SsoPropertyDefinitionSet ItemByGuid(string key)
		{
			try
			{
				this.CheckTimeStamp();
				this.OnAccess();
				// A null or malformed key makes new Guid throw. Like a missing member, that error
				// is rethrown as COMTreeException.
				object o = m_Collection[new Guid(key)];
				if (o == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (SsoPropertyDefinitionSet) o;
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
            }
		}
		internal SsoPropertyDefinitionSet ItemByGuid(Guid key)
		{
			try
			{
				this.CheckTimeStamp();
				this.OnAccess();
				// Internal overload taking a Guid directly; a null result from the collection is
				// reported as a missing member.
				object o = m_Collection[key];
				if (o == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (SsoPropertyDefinitionSet)o;
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
            }
		}

		/// <summary>
		/// Returns a SsoPropertyDefinitionSet object by numeric index. The function returns null if no SsoPropertyDefinitionSet object with the given index was found.
		/// </summary>
		[DispId(50001)]
		[Description("Returns a SsoPropertyDefinitionSet object by numeric index. The function returns null if no SsoPropertyDefinitionSet object with the given index was found.")]
		public SsoPropertyDefinitionSet Item(int Index)
		{
			try
			{
				// Counts from -1 so index 0 is the first member in m_Collection.Values order. An
				// index below 0 or at least Count returns null.
				int count = -1;
				SsoPropertyDefinitionSet member = null;
				SsoPropertyDefinitionSetsEnumerator enumerator = GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					count++;
					member = enumerator.Current;
					if (count == Index) return member;
				}
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
            }
			return null;
		}

		/// <summary>
		/// Returns a SsoPropertyDefinitionSet by name. Returns an exception if no SsoPropertyDefinitionSet object with name memberName was found.
		/// </summary>
		[DispId(50002)]
		[Description("Returns a SsoPropertyDefinitionSet by name. Returns an exception if no SsoPropertyDefinitionSet object with name memberName was found.")]
		public SsoPropertyDefinitionSet ItemByName(string memberName)
		{
			try
			{
				this.CheckTimeStamp();
				this.OnAccess();
				// Returns the first member whose name matches ignoring case. A null name or no
				// match raises MemberDoesNotExistOrIsNotAccessibleException, wrapped in
				// COMTreeException.
				SsoPropertyDefinitionSet member = Name(memberName);
				if (member == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				return member;
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
            }
		}

		/// <summary>
		/// Tests if the member with the name is contained in this collection.
		/// </summary>
		[DispId(50003)]
		[Description("Tests if the member with the name is contained in this collection.")]
		public bool ContainsName(string name)
		{
			// No try block here, so errors from the access checks reach the caller unwrapped. A
			// null name gives false.
			return !(Name(name)==null);
		}

		private SsoPropertyDefinitionSet Name(string membername)
		{
			// A null name never matches, and members whose Name is null are skipped below.
			if (membername == null) return null;
			SsoPropertyDefinitionSet member = null;
			SsoPropertyDefinitionSetsEnumerator enumerator = GetStrongEnumerator();
			while (enumerator.MoveNext())
			{
				member = enumerator.Current;
				if (member != null)
				if (member.Name != null)
				if (member.Name.ToUpper().Equals(membername.ToUpper())) return member;
			}
			return null;
		}

		/// <summary>
		/// Returns the deleted SsoPropertyDefinitionSets which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		[DispId(50005)]
		[Description("Returns the deleted SsoPropertyDefinitionSets which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoPropertyDefinitionSets Trashcan()
		{
			try
			{
				this.CheckTimeStamp();
				this.OnAccess();
				// The trash collection is read-only, has no parent, is flagged as trash and uses
				// this collection's root.
				SsoPropertyDefinitionSets deleteditems = new SsoPropertyDefinitionSets(null, true);
				deleteditems.m_isTrash =true;
				deleteditems.SetRoot(this.Root);
				foreach (DictionaryEntry entry in m_trashcan) 
				{
					SsoPropertyDefinitionSet emp = (SsoPropertyDefinitionSet) entry.Value;
					// Deleted members are keyed by their Identification.
					if (emp!=null) {deleteditems.m_Collection.Add(emp.Identification(), emp);}
				}
				if (deleteditems.Count == 0)
				{
					try
					{
						// Only an empty local trashcan triggers a refresh. Anything it finds is
						// stored in m_trashcan, so later calls return the local copy without
						// asking the server again.
						deleteditems.Refresh(true); // Get Trashs from Server;
						foreach (DataObjectBase o in deleteditems){m_trashcan[o.Identification()]=o;}
					}
					catch (Exception ex2){LOG.WriteError(ex2);}
				}
				else return deleteditems;
				// Refresh failures are logged, not thrown, so null stands both for an empty trash
				// and for a failed refresh.
				if (deleteditems.Count ==0) return null;
                return deleteditems;
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
			}
		}
		
		[ComVisible(false)]
		public override string ObjectType()
		{
			// Type name reported in the not-found and read-only exceptions of this collection.
			return "SsoPropertyDefinitionSet";
		}

		/// <summary>
		/// CreateMember reads each member's Guid from this column.
		/// </summary>
		internal override string IdentificationColumn() {return "ID";}
		internal override bool IsSsoMember(){return true;}
		internal override bool MultipleParentType() {return true;}
		internal override bool CheckoutEnabled(){return true;} 
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// A value that is not valid Guid text throws, and the exception leaves CreateMember.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			SsoPropertyDefinitionSet obj = Root.Factory.CreateSsoPropertyDefinitionSet(id, this, this.IsReadOnly); 
			// Members that are valid and checked out keep their current values; all others are
			// refreshed from the row.
			if (obj!=null) {if (!obj.IsValid || !obj.IsCheckedout) obj.Refresh(dr); }
			try
			{
				// Any exception from reading or converting StampStatus, or from InitStatus or
				// PostInitialize, is swallowed. The member is then returned without those later
				// steps.
				EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch (Exception){}
			return obj;
		}

		/// <summary>
		/// Create a new SsoPropertyDefinitionSet object and add it to the collection
		/// </summary>
		[DispId(50010)]
		[Description("Create a new SsoPropertyDefinitionSet object and add it to the collection")]
		public SsoPropertyDefinitionSet Add()
		{
			try
			{
				this.OnAccess();
				SsoPropertyDefinitionSet obj = null;
				// A read-only collection, including every collection Trashcan returns, throws
				// CollectionIsReadOnlyException instead of creating a member.
				if (!IsReadOnly)
				{
					System.Guid newguid = System.Guid.NewGuid();
					obj = Root.Factory.CreateSsoPropertyDefinitionSet(newguid, this, IsReadOnly);
					if (obj != null)
					{
						// The member is marked New before PostInitialize and before it joins the
						// collection. No parent link is set; the factory receives this collection.
						obj.InitStatus(EObjectStatus.New, true);
						obj.PostInitialize();
						AddMemberToCollection(obj);
					}
				}
				else throw new CollectionIsReadOnlyException(ObjectType());
				return obj;
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
            }
		}

		/// <summary>
		/// Enumerates m_Collection.Values, so Current is a plain cast of each value. Obtain it from
		/// GetStrongEnumerator so the access checks run first.
		/// </summary>
		internal class SsoPropertyDefinitionSetsEnumerator
		{
			private IEnumerator baseEnumerator;

			public SsoPropertyDefinitionSetsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public SsoPropertyDefinitionSet Current
			{
				get
				{
					object o = baseEnumerator.Current;
					return (SsoPropertyDefinitionSet) o;
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
