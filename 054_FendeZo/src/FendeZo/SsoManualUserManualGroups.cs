/*
 * Keeps the SsoManualUserManualGroup members of a parent in the Guid-keyed collection inherited
 * from DataCollectionBase. Read paths call CheckTimeStamp and OnAccess before touching
 * m_Collection, then look up a member by Guid or walk the typed enumerator by position. Trashcan
 * returns the deleted members, from the local trashcan or, if that is empty, from a refresh.
 * CreateMember turns a database row into a member through Root.Factory. Add builds a new member,
 * links it to a SsoManualUser or SsoManualGroup parent, and stores it.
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
    /// The collection object for data type SsoManualUserManualGroup
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("e1eb54d9-6772-409a-b5ea-6d7832feb2ff")]
	[Description("The collection object for data type SsoManualUserManualGroup")]
	[ComVisible(true)]
	public class SsoManualUserManualGroups : DataCollectionBase
	{
		protected internal SsoManualUserManualGroups(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }
		internal SsoManualUserManualGroupsEnumerator GetStrongEnumerator()
		{
			// Every enumeration first runs CheckTimeStamp and then OnAccess, the same order the
			// keyed lookups use.
			this.CheckTimeStamp();
			this.OnAccess();
			return new SsoManualUserManualGroupsEnumerator(m_Collection.Values.GetEnumerator());
		}

		/// <summary>
		/// Returns a SsoManualUserManualGroup object by key. the function returns an exception if the key does not exist.
		/// </summary>
		[DispId(50000)]
		[Description("Returns a SsoManualUserManualGroup object by key. the function returns an exception if the key does not exist.")]
		public SsoManualUserManualGroup ItemByGuid(string key)
		{
			try
			{
				this.CheckTimeStamp();
				this.OnAccess();
				// new Guid throws on a null or malformed key. That error, like the not-found
				// exception below, reaches the caller wrapped in COMTreeException.
				object o = m_Collection[new Guid(key)];
				if (o == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (SsoManualUserManualGroup) o;
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
            }
		}
		internal SsoManualUserManualGroup ItemByGuid(Guid key)
		{
			try
			{
				this.CheckTimeStamp();
				this.OnAccess();
				// Internal overload for callers that already hold a Guid, with the same checks and
				// the same null-means-missing rule.
				object o = m_Collection[key];
				if (o == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (SsoManualUserManualGroup)o;
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
            }
		}

		/// <summary>
		/// Returns a SsoManualUserManualGroup object by numeric index. The function returns null if no SsoManualUserManualGroup object with the given index was found.
		/// </summary>
		[DispId(50001)]
		[Description("Returns a SsoManualUserManualGroup object by numeric index. The function returns null if no SsoManualUserManualGroup object with the given index was found.")]
		public SsoManualUserManualGroup Item(int Index)
		{
			try
			{
				// Zero-based position in m_Collection.Values order. Index 0 is the first value
				// enumerated, and an index below 0 or at least Count falls through to null.
				int count = -1;
				SsoManualUserManualGroup member = null;
				SsoManualUserManualGroupsEnumerator enumerator = GetStrongEnumerator();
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
		/// Returns the deleted SsoManualUserManualGroups which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		[DispId(50005)]
		[Description("Returns the deleted SsoManualUserManualGroups which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoManualUserManualGroups Trashcan()
		{
			try
			{
				this.CheckTimeStamp();
				this.OnAccess();
				// The result is read-only, has no parent, is flagged as trash and shares this
				// collection's root.
				SsoManualUserManualGroups deleteditems = new SsoManualUserManualGroups(null, true);
				deleteditems.m_isTrash =true;
				deleteditems.SetRoot(this.Root);
				foreach (DictionaryEntry entry in m_trashcan) 
				{
					SsoManualUserManualGroup emp = (SsoManualUserManualGroup) entry.Value;
					// Deleted members are keyed by Identification, as live members are.
					if (emp!=null) {deleteditems.m_Collection.Add(emp.Identification(), emp);}
				}
				if (deleteditems.Count == 0)
				{
					try
					{
						// The server is asked only when the local trashcan is empty, and what it
						// returns is copied into m_trashcan. For example, an empty local trash
						// with two deleted items on the server returns those two, and the next
						// call returns them without refreshing.
						deleteditems.Refresh(true); // Get Trashs from Server;
						foreach (DataObjectBase o in deleteditems){m_trashcan[o.Identification()]=o;}
					}
					catch (Exception ex2){LOG.WriteError(ex2);}
				}
				else return deleteditems;
				// A failed refresh is only logged, so callers get null both for an empty trash and
				// after a refresh error.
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
			// Used as the type name in the not-found and read-only exceptions.
			return "SsoManualUserManualGroup";
		}

		internal override string IdentificationColumn() {return "ID";}
		internal override bool IsSsoMember(){return true;}
		internal override bool MultipleParentType() {return true;}
		internal override bool CheckoutEnabled(){return true;} 
		internal DataObjectBase Parent { get { return m_Parent; } }
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column text must parse as a Guid, or the exception leaves CreateMember.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			SsoManualUserManualGroup obj = Root.Factory.CreateSsoManualUserManualGroup(id, this, this.IsReadOnly); 
			// A valid, checked-out member keeps its current values; any other member is
			// overwritten from the row.
			if (obj!=null) {if (!obj.IsValid || !obj.IsCheckedout) obj.Refresh(dr); }
			try
			{
				// StampStatus is converted to int and cast to the enum. An error here, for example
				// a DBNull value, is swallowed, and the member is returned without InitStatus or
				// PostInitialize having run.
				EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)(Convert.ToInt32(dr["StampStatus"]));
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch (Exception){}
			return obj;
		}

		/// <summary>
		/// Create a new SsoManualUserManualGroup object and add it to the collection
		/// </summary>
		[DispId(50010)]
		[Description("Create a new SsoManualUserManualGroup object and add it to the collection")]
		public SsoManualUserManualGroup Add()
		{
			try
			{
				this.OnAccess();
				SsoManualUserManualGroup obj = null;
				// Read-only collections, such as those Trashcan builds with a null parent, throw
				// CollectionIsReadOnlyException here, so m_Parent is never read for them.
				if (!IsReadOnly)
				{
					System.Guid newguid = System.Guid.NewGuid();
					obj = Root.Factory.CreateSsoManualUserManualGroup(newguid, this, IsReadOnly);
					if (obj != null)
					{
						obj.InitStatus(EObjectStatus.New, true);
						
						// Exact runtime-type checks: a parent of a derived type matches neither
						// line, and the member gets no parent link.
						if (m_Parent.GetType()== typeof (SsoManualUser)){obj.SsoManualUser = (SsoManualUser) m_Parent;}  
						
						if (m_Parent.GetType()== typeof (SsoManualGroup)){obj.SsoManualGroup = (SsoManualGroup) m_Parent;}  
						
						// The parent link is set before PostInitialize runs and before the member
						// joins the collection.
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
		/// Iterates m_Collection.Values, so Current casts each value directly with no
		/// DictionaryEntry unwrapping. Get it through GetStrongEnumerator so the access checks run.
		/// </summary>
		internal class SsoManualUserManualGroupsEnumerator
		{
			private IEnumerator baseEnumerator;

			public SsoManualUserManualGroupsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public SsoManualUserManualGroup Current
			{
				get
				{
					object o = baseEnumerator.Current;
					return (SsoManualUserManualGroup) o;
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
