/*
 * Exposes, through COM, a collection of SsoCustomGroup members keyed by Guid, built on
 * DataCollectionBase. It has the same lookup, trashcan, row-to-member and Add paths as
 * RepositoryRolePermissions, plus lookups by name. Every public lookup runs CheckTimeStamp and
 * OnAccess before reading m_Collection and wraps failures in COMTreeException. Name matching
 * ignores case and returns the first member visited whose name matches.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using AlnoLix.Tools.Log;
using System.Data;
using AlnoLix.Tools;

namespace FendeZo
{
	#region SsoCustomGroups

	/// <summary>
	/// The collection object for data type SsoCustomGroup
	/// </summary>
    [System.ComponentModel.Description("The collection object for data type SsoCustomGroup")]
    [GuidAttribute("0e6f9f85-ab1a-4788-a8d9-5774ae4d3262")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisibleAttribute(true)]	
	public class SsoCustomGroups: DataCollectionBase
	{
		protected internal SsoCustomGroups(DataObjectBase Parent,bool ReadOnly):base(Parent,ReadOnly)
		{
		}

		/// <summary>
		/// Runs the time-stamp check and access hook once, then enumerates the member values. Name,
		/// and through it ContainsName, rely on this for those checks.
		/// </summary>
		internal SsoCustomGroupsEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoCustomGroupsEnumerator(m_Collection.Values.GetEnumerator());
		}

		#region Item(id)

		/// <summary>
		/// Returns a SsoCustomGroup object by key. the function returns an exception if the key does not exist.
		/// </summary>
		[System.ComponentModel.Description("Returns a SsoCustomGroup object by key. the function returns an exception if the key does not exist.")]
		[DispId(50000)]
		public SsoCustomGroup ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				
				// A null or malformed key throws in the Guid constructor. That error and the
				// not-found exception both reach the caller as COMTreeException.
				object o = m_Collection[new Guid(key)];

				if(o == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), key );
				}

				return (SsoCustomGroup)o;
				
			}
			catch (Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}
		/// <summary>
		/// Overload for callers that already hold a Guid. No parsing is needed, and the not-found
		/// and wrapping behaviour is the same.
		/// </summary>
		internal SsoCustomGroup ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

				object o = m_Collection[key];

				if(o == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), key );
				}

				return (SsoCustomGroup)o;
				
			}
			catch (Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}
		#endregion

		#region Item(Index)

		/// <summary>
		/// Returns a SsoCustomGroup object by numeric index. The function returns null if no SsoCustomGroup object with the given index was found.
		/// </summary>
		[System.ComponentModel.Description("Returns a SsoCustomGroup object by numeric index. The function returns null if no SsoCustomGroup object with the given index was found.")]
		[DispId(50001)]
		public SsoCustomGroup Item(int Index) 
		{
            try
            {
                // Zero-based position in the order the member values are enumerated; Index 0 is
                // the first member visited. A negative or too-large Index returns null after a
                // full scan.
                int index = -1;
                SsoCustomGroup obj = null;
                SsoCustomGroupsEnumerator iter = this.GetStrongEnumerator();

                while (iter.MoveNext())
                {
                    index++;
                    obj = iter.Current;
                    if (index == Index)
                        return obj;
                }

                return null;
            }
            catch (Exception exp)
            {
                throw new COMTreeException(exp);
            }
		}

		#endregion

		#region ItemByName

		/// <summary>
		/// Returns a SsoCustomGroup by name. Returns an exception if no SsoCustomGroup object with name memberName was found.
		/// </summary>
		[System.ComponentModel.Description("Returns a SsoCustomGroup by name. Returns an exception if no SsoCustomGroup object with name memberName was found.")]
		[DispId(50002)]
		public SsoCustomGroup ItemByName(string memberName)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// Name returns null for a missing or null name, and that null is turned into the
				// not-found exception here.
				SsoCustomGroup obj = Name(memberName);
				if(obj == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return obj;
			}
			catch (Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}
		#endregion

		#region ContainsName
		/// <summary>
		/// Tests if the member with the name is contained in this collection.
		/// </summary>
		[DispId(50003)]
		[System.ComponentModel.Description("Tests if the member with the name is contained in this collection.")]
		public bool ContainsName(string name)
		{
			// Unlike ItemByName, this never throws for a missing name, and a null name yields
			// false.
			return (this.Name(name) != null);
		}
		#endregion

		#region private method Name

		private SsoCustomGroup Name(string membername)
		{
			if (membername == null)
			{
				return null;
			}
			SsoCustomGroup req = null;
			SsoCustomGroupsEnumerator enu = GetStrongEnumerator();
			while (enu.MoveNext())
			{
				req = enu.Current;
				// Both names are uppercased before comparing, so "Admins" matches "ADMINS".
				// Members with a null Name are skipped, and among several matches the first one
				// visited wins.
				if (req != null && req.Name != null && req.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return req;
				}
			}
			return null;
		}
		#endregion

		#region Trashcan
		/// <summary>
		/// Returns the deleted SsoCustomGroups which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		[DispId(50005)]
        [System.ComponentModel.Description("Returns the deleted SsoCustomGroups which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoCustomGroups Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// Read-only, parentless trash view sharing this Root. It is filled from the cached
				// deleted members, skipping null entries.
				SsoCustomGroups colTrashcan = new SsoCustomGroups(null, true);
				colTrashcan.m_isTrash = true;
				colTrashcan.SetRoot(this.Root);
				
				
				foreach (DictionaryEntry item in this.m_trashcan)
				{
                    SsoCustomGroup obj = (SsoCustomGroup)item.Value;

                    if (obj != null)
                    {
                        colTrashcan.m_Collection.Add(obj.Identification(), obj);
                    }
				}
				// With no cached entries, the view refreshes itself and writes each loaded member
				// back into m_trashcan, so later calls use the cache. Refresh failures are logged
				// and swallowed.
				if (colTrashcan.Count==0)
				{
					try
					{
						colTrashcan.Refresh(true);
						foreach(DataObjectBase item in colTrashcan)
						{
							m_trashcan[ item.Identification ()  ] = item;
						}
					} 
					catch (Exception exp)
					{
                        AlnoLix.Tools.Log.LOG.WriteError(exp);
					}
				}
				
				// An empty trashcan yields null rather than an empty collection.
				if(colTrashcan.Count == 0)
				{
					return null;
				}
				else
				{
					return colTrashcan;
				}
			}
			catch (Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}

		#endregion


		#region implementation abstract methods

		[ComVisible(false)]
		public override string ObjectType() 
		{
		    return SsoCustomGroup.OBJECT_TYPE;
		}

		
		internal override string IdentificationColumn() 
		{
			return "ID";
		}

		
		internal override bool IsSsoMember() 
		{
			return SsoCustomGroup.OBJECTGROUP_SSO;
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
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
			
			// The member comes from the Root factory using the row's ID Guid. A valid checked-out
			// member keeps its local state; any other is refreshed from the row.
			SsoCustomGroup mem = this.Root.Factory.CreateSsoCustomGroup(id, this, IsReadOnly);
				
			if(mem != null)
			{
				if (!mem.IsValid || !mem.IsCheckedout)
				{
					mem.Refresh(dr);
				}
			}	

			try
			{
				// The status is read from StampStatus. Any exception here is swallowed, and the
				// member is then returned without status or PostInitialize.
				AlnoLix.ServerAPI.Database.EObjectStatus statType = ( AlnoLix.ServerAPI.Database.EObjectStatus ) Convert.ToInt32( dr["StampStatus"]);
				mem.InitStatus( statType, false);
				
				mem.PostInitialize();  // need to be called as last method in order to give the object "live" 
			}
			catch(Exception)
			{
			}
			return mem;
		}
		
		#endregion

		#region Add

		/// <summary>
		/// Create a new SsoCustomGroup object and add it to the collection
		/// </summary>
		[DispId(50010)]
        [System.ComponentModel.Description("Create a new SsoCustomGroup object and add it to the collection")]
		public SsoCustomGroup Add()
		{
			try
			{
				OnAccess();
				SsoCustomGroup mem = null;
				// A read-only collection throws CollectionIsReadOnlyException. Unlike
				// RepositoryRolePermissions.Add, no parent back-reference is set: the new member
				// gets status New, then PostInitialize, and is added to the collection last.
				if (!IsReadOnly)
				{
					Guid id = Guid.NewGuid();
					mem = this.Root.Factory.CreateSsoCustomGroup(id, this, IsReadOnly);
					
					if(mem != null)
					{
						
						mem.InitStatus( AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					
						mem.PostInitialize();  // need to be called as last method in order to give the object "live" 
					
						AddMemberToCollection(mem);
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException( ObjectType() );
				}
				
				return mem;
			}
			catch (Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}
		#endregion
        /// <summary>
        /// Typed wrapper; Current casts each value to SsoCustomGroup and throws
        /// InvalidCastException for anything else.
        /// </summary>
        internal class SsoCustomGroupsEnumerator
        {
            private IEnumerator baseEnumerator;
            public SsoCustomGroupsEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }
            public SsoCustomGroup Current
            {
                get { object obj = this.baseEnumerator.Current; return (SsoCustomGroup)obj; }
            }
            public void Reset()
            {
                this.baseEnumerator.Reset();
            }
        }

	}
	#endregion
}
