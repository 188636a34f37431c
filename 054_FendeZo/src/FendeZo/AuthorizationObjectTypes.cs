/*
 * Holds AuthorizationObjectType members keyed by Guid in m_Collection. Members can be looked up by
 * Guid, by position, or by name without regard to case. Every lookup runs CheckTimeStamp and
 * OnAccess first, either directly or through GetStrongEnumerator. CreateMember builds a member
 * from a data row through the root factory, and Add creates a new member with a fresh Guid.
 * Trashcan returns the deleted members and caches them in m_trashcan. Public methods rethrow
 * failures as COMTreeException.
 */
using System;
using System.Data;
using System.Collections;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace FendeZo{
	/// <summary>Collection class. Holds all members of type <see cref="AuthorizationObjectType"/></summary>
	[Description("The collection object for data type AuthorizationObjectType")]
	[ComVisible(true)]
	[Guid("667e5296-c6dd-4644-be09-5435fabf7d75"), 
	ClassInterface(ClassInterfaceType.AutoDual)]
	public class AuthorizationObjectTypes : DataCollectionBase
	{
		#region Construction
		internal protected AuthorizationObjectTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#endregion

		#region Helper methods
		
		/// <summary>
		/// CheckTimeStamp and OnAccess run before the enumerator is made, so Item and Name walk the
		/// collection's current contents.
		/// </summary>
		internal AuthorizationObjectTypesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new AuthorizationObjectTypesEnumerator(this.m_Collection.Values.GetEnumerator());
			
		}
		#endregion

		#region Query methods
		[DispId(50000)]
		[Description("Returns a AuthorizationObjectType object by key. the function returns an exception if the key does not exist.")]
		public AuthorizationObjectType ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				
				// A key that is not a valid Guid throws FormatException; a key that is absent
				// yields null and is reported as MemberDoesNotExistOrIsNotAccessibleException.
				object o = this.m_Collection[new Guid(key)];
				if (o == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

				return (AuthorizationObjectType)o;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}			
		}

		/// <summary>
		/// The internal overload takes a Guid directly, so no string parsing can fail here.
		/// </summary>
		internal AuthorizationObjectType ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				
				object o = this.m_Collection[key];
				if (o == null) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

				return (AuthorizationObjectType)o;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}

		[DispId(50001)]
		[Description("Returns a AuthorizationObjectType object by numeric index. The function returns null if no AuthorizationObjectType object with the given index was found.")]
		public AuthorizationObjectType Item(int Index)
		{
			try
			{
				// Counts from zero while enumerating, so Index 2 returns the third member
				// enumerated; a negative or too-large Index returns null.
				int idx = -1;
                AuthorizationObjectType member = null;
				AuthorizationObjectTypesEnumerator enumerator = GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					idx++;
					member = enumerator.Current;
					if (idx == Index) return member;
				}
				return null;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}

		[DispId(50002)]
		[Description("Returns a AuthorizationObjectType by name. Returns an exception if no AuthorizationObjectType object with name memberName was found.")]
		public AuthorizationObjectType ItemByName(string memberName)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

				// Name returns null both for a null name and for no match; both cases throw here.
				AuthorizationObjectType member = Name(memberName);
				if (member == null)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);

				return member;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}

		[DispId(50003)]
		[Description("Tests if the member with the name is contained in this collection.")]
		public bool ContainsName(string name)
		{
			return !(this.Name(name) == null);
		}

		private AuthorizationObjectType Name(string membername)
		{
			if (membername == null) return null;

            AuthorizationObjectType member = null;
			AuthorizationObjectTypesEnumerator enumerator = GetStrongEnumerator();
			while (enumerator.MoveNext())
			{
				member = enumerator.Current;
				if (member != null)
				{
				    // Members with a null Name are skipped, and both sides are upper-cased, so
				    // "Group" matches "GROUP"; the first match enumerated is returned.
				    if(member.Name != null) 
				        if (member.Name.ToUpper().Equals(membername.ToUpper())) return member;
				}
			}
			return null;
		}
		#endregion

		#region Trashcan
		[DispId(50005)]
		[Description("Returns the deleted AuthorizationObjectTypes which were moved to the trashcan. A checkin empties the trashcan.")]
		public AuthorizationObjectTypes Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();

				// Builds a separate read-only collection flagged as trash, attached to the same
				// Root, and fills it from the cached m_trashcan entries.
				AuthorizationObjectTypes member = new AuthorizationObjectTypes(null, true);
				member.m_isTrash = true;
				member.SetRoot(this.Root);
				foreach(System.Collections.DictionaryEntry de in this.m_trashcan)
				{
					AuthorizationObjectType t = (AuthorizationObjectType)de.Value;
					if (t != null) member.m_Collection.Add(t.Identification(), t);
				}
				// When the cache is empty, the trash collection is loaded by Refresh and its
				// members are copied into m_trashcan for later calls; a load failure is only
				// logged.
				if (member.Count==0) 
				{
					try
					{
						member.Refresh(true);
						foreach(DataObjectBase dbb in member)
						{
							m_trashcan[dbb.Identification()] = dbb;
						}
					}
					catch(Exception exfill)
					{
						AlnoLix.Tools.Log.LOG.WriteError(exfill);
					}
				}
				// An empty trashcan gives null rather than an empty collection.
				return (member.Count > 0) ? member : null;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}			
		}
		#endregion

		#region Abstract methods
		[ComVisible(false)]
		public override string ObjectType()
		{
			return "AuthorizationObjectType";			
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

		/// <summary>
		/// Checkout is disabled for this collection.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return false;
		}
		#endregion

		#region Create member
		internal protected override DataObjectBase CreateMember(DataRow dr)
		{
			// The member key is parsed from the ID column's string value.
			Guid key = new Guid(dr[this.IdentificationColumn()].ToString());

			AuthorizationObjectType member = this.Root.Factory.CreateAuthorizationObjectType(key, this, this.IsReadOnly);
			if (member != null)
			{
				// The row is applied unless the member is both valid and checked out, so a
				// checked-out member keeps its local values.
				if(!member.IsValid || !member.IsCheckedout)
					member.Refresh(dr);
			}
            {
                try
                {
                    AlnoLix.ServerAPI.Database.EObjectStatus os = new AlnoLix.ServerAPI.Database.EObjectStatus();
                    member.InitStatus(os, false);
                    member.PostInitialize();
                }
                catch (Exception)
                {
                }
            }
			return member;
		}
		#endregion
		
		#region Add member
		[DispId(50010)]
		[Description("Create a new AuthorizationObjectType object and add it to the collection")]
		public AuthorizationObjectType Add()
		{
			try
			{
				OnAccess();

                AuthorizationObjectType member = null;

				// A read-only collection throws CollectionIsReadOnlyException, which reaches the
				// caller as a COMTreeException.
				if (!this.IsReadOnly)
				{
					Guid key = Guid.NewGuid();

					AuthorizationObjectType m = this.Root.Factory.CreateAuthorizationObjectType(key, this, this.IsReadOnly);
					if (m != null)
					{
						// The new member gets New status and runs PostInitialize before it is
						// added, so it is fully set up when it enters the collection; if the
						// factory returns null, Add returns null.
						m.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New | AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
						m.PostInitialize();
						AddMemberToCollection(m);
						member = m;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(this.ObjectType());
				}
				return member;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}
		#endregion

	
		#region Helper classes
		/// <summary>
		/// Thin typed wrapper over the collection's value enumerator; Current casts each value to
		/// AuthorizationObjectType, so any other value type would throw InvalidCastException.
		/// </summary>
		internal class AuthorizationObjectTypesEnumerator
		{
			IEnumerator baseEnumerator;
			public AuthorizationObjectTypesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public AuthorizationObjectType Current
			{
				get 
				{
					return (AuthorizationObjectType)baseEnumerator.Current;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}
}
