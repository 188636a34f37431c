/*
 * Wraps DataCollectionBase as a typed collection of Permission members that can be looked up by
 * Guid, by position or by name. Members sit in m_diction keyed by Guid, and the optional
 * m_orderlist maps positions to Guids. Each lookup calls CheckTimeStamp and then OnAccess, either
 * itself or through the enumerator or the Guid indexer. CreateMember turns rows into members, Add
 * creates new unsaved ones, and RummageTrashcan reaches deleted ones.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class Permissions : DataCollectionBase
	{
		protected internal Permissions(DataObjectBase Parent, bool ReadOnly) : base(Parent,ReadOnly) 
		{
		}

		/// <summary>
		/// An unknown key gives null unless the root's IndexerThrowsException flag is set, in which
		/// case MemberDoesNotExistOrIsNotAccessibleException is thrown.
		/// </summary>
		public Permission this[Guid key] 
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				Object found = m_diction[key];
				if (found == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (Permission)found;
			}
		}


		/// <summary>
		/// Without an order list, positions are counted from zero along the enumerator. An Index
		/// past the end or below zero gives null and never throws.
		/// </summary>
		public Permission this[int Index]
		{
			get
			{
				int count=-1;
				Permission colObj=null;
				if (this.m_orderlist == null) 
				{
					PermissionsEnumerator enu = this.GetEnumerator();
					while (enu.MoveNext()) 
					{
						count ++;
						colObj = enu.Current;
						if (count == Index)
						{
							return colObj;
						}
					}
				}
				else 
				{
					// Dictionary members missing from the order list are first appended at the
					// next free positions. Example: 3 Guids listed, 5 members held, Index 4: the
					// two missing Guids take positions 3 and 4, and the member at 4 is fetched
					// through the Guid indexer.
					if (Index >= m_orderlist.Count) 
					{
						foreach (DictionaryEntry item in m_diction) 
						{
							DataObjectBase member=(DataObjectBase)item.Value;
							System.Guid ID=member.Identification();
							if (!m_orderlist.ContainsValue(ID)) 
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count)
					{
						System.Guid ID;
						ID=m_orderlist[Index];
						return this[ID];
					}
				}
				return null;
			}
		}
		
	public new PermissionsEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new PermissionsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Builds a read-only collection of deleted members with no parent, sharing this root and
		/// where clause. Entries already in m_trashcan are copied. Only if there are none is
		/// Refresh(true) called, and whatever it loads is cached back into m_trashcan. Refresh
		/// failures are logged and swallowed, and an empty result returns null.
		/// </summary>
		public Permissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			Permissions trashCollection = new Permissions(null, true);
			trashCollection.m_isTrash = true;
			trashCollection.Root(this.Root());
			trashCollection.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry de in m_trashcan) 
			{
				Permission member=(Permission)de.Value;
				if (member != null) 
				{
					trashCollection.m_diction.Add(member.Identification(), member);
				}
			}
			if (trashCollection.Count == 0)
			{
				try 
				{
					trashCollection.Refresh(true);
					foreach (DataObjectBase trashed in trashCollection)
					{
						m_trashcan[trashed.Identification()]=trashed;
					}
				}
				catch (Exception exc)
				{
					Log.LOG.WriteError(exc);
				}
			}
			if (trashCollection.Count == 0) { 
				return null;
			}
			return trashCollection;
		}
		
		public Permission this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				Permission found = Name(memberName);
				if (found == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				return found;
			}
		}

		public bool ContainsName(string name)
		{
			return Name(name) != null;
		}

		/// <summary>
		/// Both sides are upper-cased, so matching ignores case, and the first match in enumeration
		/// order wins. A null name, or a member whose Name is null, never matches.
		/// </summary>
		private Permission Name(string membername)
		{
			Permission memberObj=null;
			if (membername == null) return null;
			PermissionsEnumerator enu=GetEnumerator();
			   while(enu.MoveNext())
			  {
				   memberObj=enu.Current;
				   if ((memberObj != null) && (memberObj.Name != null) && (memberObj.Name.ToUpper().Equals( membername.ToUpper())))
				   {
					   return memberObj;
				   }
			  }
			return null;
		}
		public class PermissionsEnumerator
		{
			private IEnumerator baseEnumerator;

			public PermissionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

			public Permission Current 
			{
				get 
				{
					object returnObj=baseEnumerator.Current;
					return (Permission)((DictionaryEntry)returnObj).Value;
				}
			}
			public void Reset() 
			{
				baseEnumerator.Reset(); 
			}
		}
		public override string ObjectType() 
		{
			return Permission.OBJECT_TYPE;
		}

		internal override string IdentificationColumn() 
		{
			return Permission.MEMBER_ID;
		}
		internal override bool IsSsoMember() 
		{
			return Permission.OBJECTGROUP_SSO;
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
		/// The Guid is parsed from the identification column's text. Refresh from the row runs only
		/// for a member that is neither valid nor checked out, so a checked-out member keeps its
		/// current values.
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr) 
		{
			System.Guid iD=new System.Guid(dr[IdentificationColumn()].ToString());
			Permission member = this.Root().Factory.CreatePermission(iD, this, IsReadOnly);
			if (member != null &&  ! member.IsValid && ! member.IsCheckedout) 
			{
				member.Refresh(dr);
			}	
			try 
			{
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);
				member.PostInitialize();
			}	
			catch (Exception) 
			{	
			}
			return member;
		}
		public Permission Add() 
		{
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// A read-only collection throws CollectionIsReadOnlyException. A null from the factory
		/// returns null and adds nothing. Otherwise status New and then PostInitialize are applied
		/// before the member joins the collection.
		/// </summary>
		public Permission Add(Guid id)
		{
			OnAccess();
			Permission added_Member=null;
			if (!IsReadOnly) 
			{
				Permission member = this.Root().Factory.CreatePermission(id, this, IsReadOnly);
				if (member != null) 
				{
					member.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					member.PostInitialize();
					AddMemberToCollection(member);
					added_Member =member;
				}
			}
			else 
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return added_Member;
		}
	}
}
