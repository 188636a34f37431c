/*
 * Collection of VisualFrameworkRole members keyed by Guid in the inherited m_diction and reported
 * under the object type "ProjectOrModelRole". Members come from data rows through CreateMember, or
 * are made new by Add, which links them to the owning VisualFramework when the collection belongs
 * to one. Lookups work by Guid, by position and by case-insensitive name. RummageTrashcan returns
 * a separate read-only view of the members held in the trashcan. Public reads run CheckTimeStamp
 * and OnAccess before touching the members.
 */
using System;
using System.Collections.Generic;
using System.Collections;

namespace AlnoLix.Tree
{
	using Torvodex.Diagnostic.Logs;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.Tools;
	
	#region Project - Header
	
	#region VisualFrameworkRoles

	public class VisualFrameworkRoles : DataCollectionBase
	{
		#region Constructors

		protected internal VisualFrameworkRoles(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
			// Constructor
		}

		#endregion

		
		#region Indexers
		
		/// <summary>
		/// A null lookup result throws or returns null, as the root's IndexerThrowsException
		/// setting decides.
		/// </summary>
		public VisualFrameworkRole this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object result = m_diction[key];
				if (result == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (VisualFrameworkRole)(result);
			}
		}
		
		/// <summary>
		/// Zero-based position. Without an order list it counts along the enumeration, so a
		/// negative or too-large index gives null. With an order list, a request past its end first
		/// appends unlisted dictionary members under the next positions. With two listed ids and
		/// three members, index 2 appends the third and returns it.
		/// </summary>
		public VisualFrameworkRole this[int Index]
		{
			get
			{
				int i = -1;
				VisualFrameworkRole Obj = null;
				if (m_orderlist == null)
				{
					foreach (VisualFrameworkRole result in this)
					{
						i++;
						Obj = result;
						if (i == Index)
						{
							return Obj;
						}
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}
					
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
		}
		
		#endregion
		
		#region Member Functions
		
		/// <summary>
		/// Wraps the base enumerator so foreach yields VisualFrameworkRole values, which the
		/// position and name lookups depend on.
		/// </summary>
		public new VisualFrameworkRolesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new VisualFrameworkRolesEnumerator(base.GetEnumerator());;
		}
		#endregion

		#region Trashcan

		/// <summary>
		/// Fills a new read-only trash collection from m_trashcan. If that yields nothing, it
		/// refreshes the new collection and caches the loaded members in m_trashcan by id. Errors
		/// are only logged, and an empty result is returned as null.
		/// </summary>
		public VisualFrameworkRoles RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			VisualFrameworkRoles result = new VisualFrameworkRoles(null, true);
			
			result.m_isTrash = true;
			result.Root(Root());
			result.m_WhereClause = m_WhereClause;
			VisualFrameworkRole Obj;
			foreach (object objObj in m_trashcan)
			{
				Obj = (VisualFrameworkRole)(((System.Collections.DictionaryEntry)objObj).Value);
				
				if (Obj != null)
				{
					result.m_diction.Add(Obj.Identification(), Obj);
				}
			}
			if (result.Count == 0)
			{
				try
				{
					result.Refresh(true);
					
					foreach (DataObjectBase member in result)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch(System.Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}
			if (result.Count == 0)
			{
				return null;
			}
			return result;
		}

		#endregion
		
		#region FriendlyIndexers
		
		public VisualFrameworkRole this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				VisualFrameworkRole Obj = Name(memberName);
				if (Obj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				return Obj;
			}
		}
		public bool ContainsName(string name)
		{
			return Name(name) != null;
		}
		
		/// <summary>
		/// Returns the first member whose Name equals the search text after both are upper-cased;
		/// null text or no match gives null.
		/// </summary>
		private VisualFrameworkRole Name (string membername)
		{
			if (membername == null)
			{
				return null;
			}
			VisualFrameworkRole Obj = null;
			foreach (VisualFrameworkRole result in this)
			{
				Obj = result;
				if (Obj != null)
				{
					if (Obj.Name != null)
						if (Obj.Name.ToUpper().Equals(membername.ToUpper()))
							return Obj;
				}
			}
			return null;
		}
		#endregion
		
		#region redirect methods to client or server side
		
		public override string ObjectType()
		{
			return "ProjectOrModelRole";
		}
		#endregion
		
		#region DataObject
		
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		#endregion
		
		#region DataCollection
		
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
		#endregion
		
		#region Child Creation
		
		/// <summary>
		/// The ID column is parsed as a Guid and throws on a bad value. The row refreshes the
		/// object only when it is neither valid nor checked out. Status setup errors, including
		/// those from a null factory result, are swallowed, and the object or null is returned.
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			VisualFrameworkRole Obj = Root().Factory.CreateVisualFrameworkRole(id, this, IsReadOnly);
			if (Obj != null && !Obj.IsValid && !Obj.IsCheckedout)
			{
				Obj.Refresh(dr);
			}
			
			try
			{
				EObjectStatus objectStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				Obj.InitStatus(objectStatus, false);
				Obj.PostInitialize();
			}
			catch (Exception)
			{
				// We do not want to stop when something goes wrong
				// during initialization here
			}
			
			return Obj;
		}
		#endregion
		
		#region AddMembers
		
		public VisualFrameworkRole Add()
		{
			return Add(Guid.NewGuid());
		}
		/// <summary>
		/// Throws CollectionIsReadOnlyException for a read-only collection; a null factory result
		/// adds nothing and returns null.
		/// </summary>
		public VisualFrameworkRole Add(Guid id)
		{
			OnAccess();
			VisualFrameworkRole result = null;
			
			if (!IsReadOnly)
			{
				VisualFrameworkRole Obj = Root().Factory.CreateVisualFrameworkRole(id, this, IsReadOnly);
				
				if (Obj != null)
				{
					Obj.InitStatus(EObjectStatus.New, true);
					
					// The parent link is set after status New and before PostInitialize, and only
					// when the owner is a VisualFramework; for other owners the property is not
					// assigned here.
					if (m_Parent is VisualFramework)
					{
						Obj.VisualFramework = (VisualFramework)m_Parent;
					}
					Obj.PostInitialize();
					AddMemberToCollection(Obj);
					result = Obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return result;
		}
		#endregion
		
		#region Class VisualFrameworkRolesEnumerator
		
		/// <summary>
		/// Current unwraps the Value of each DictionaryEntry and casts it to VisualFrameworkRole.
		/// </summary>
		public class VisualFrameworkRolesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public VisualFrameworkRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public VisualFrameworkRole Current
			{
				get
				{
					Object enumObj = baseEnumerator.Current;
					return (VisualFrameworkRole)(((System.Collections.DictionaryEntry)enumObj).Value);
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}
	#endregion

	#endregion
}
