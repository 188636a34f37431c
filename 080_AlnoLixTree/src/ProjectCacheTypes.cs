/*
 * Keeps the ProjectCacheType members of a parent in DataCollectionBase storage and adds typed
 * lookup by Guid, position, name and EProjectCacheType value. The enum lookup converts the value
 * to a Guid with ProjectCacheType.GetEnumID and reuses the Guid indexer. CheckoutEnabled returns
 * false here. Rows loaded by CreateMember all get the same default status rather than one read
 * from the row.
 */
using System;
using System.Data;
using System.Collections;
using System.Data.SqlClient;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ProjectCacheTypes : DataCollectionBase
	{
		protected internal ProjectCacheTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent,ReadOnly) 
		{
		}

		/// <summary>
		/// Looks the Guid up straight in m_diction. A miss returns null, or throws when the root's
		/// IndexerThrowsException flag is set.
		/// </summary>
		public ProjectCacheType this[Guid key] 
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				Object found = m_diction[key];
				if (found == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ProjectCacheType)found;
			}
		}


		public ProjectCacheType this[int Index]
		{
			get
			{
				int count=-1;
				ProjectCacheType colObj=null;
				// With no order list this is a linear walk of the enumerator, so its cost grows
				// with Index. A negative or too large Index returns null.
				if (this.m_orderlist == null) 
				{
					ProjectCacheTypesEnumerator enu = this.GetEnumerator();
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
		
	public new ProjectCacheTypesEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ProjectCacheTypesEnumerator(base.GetEnumerator());
		}

		public ProjectCacheTypes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ProjectCacheTypes trashCollection = new ProjectCacheTypes(null, true);
			trashCollection.m_isTrash = true;
			trashCollection.Root(this.Root());
			trashCollection.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry de in m_trashcan) 
			{
				ProjectCacheType member=(ProjectCacheType)de.Value;
				if (member != null) 
				{
					// Entries are keyed by each member's Guid, and null entries in the trashcan
					// are skipped.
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
			// Callers get null, not an empty collection, when neither the trashcan nor the reload
			// found anything.
			if (trashCollection.Count == 0) { 
				return null;
			}
			return trashCollection;
		}
		
		public ProjectCacheType this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ProjectCacheType found = Name(memberName);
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
		/// Searches all members linearly on every call, upper-casing both sides. ContainsName and
		/// the string indexer both go through it.
		/// </summary>
		private ProjectCacheType Name(string membername)
		{
			ProjectCacheType memberObj=null;
			if (membername == null) return null;
			ProjectCacheTypesEnumerator enu=GetEnumerator();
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
		/// <summary>
		/// Maps the enum value to its Guid via ProjectCacheType.GetEnumID and then uses the Guid
		/// indexer, so a missing entry follows the same null-or-throw rule.
		/// </summary>
		public ProjectCacheType  this[ AlnoLix.Tree.EProjectCacheType enumKey] 					
		{
			get 
			{
				Guid iD=ProjectCacheType.GetEnumID(enumKey);
				return this[iD];
			}
		}

		public class ProjectCacheTypesEnumerator
		{
			private IEnumerator baseEnumerator;

			public ProjectCacheTypesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

			public ProjectCacheType Current 
			{
				get 
				{
					object returnObj=baseEnumerator.Current;
					return (ProjectCacheType)((DictionaryEntry)returnObj).Value;
				}
			}
			public void Reset() 
			{
				baseEnumerator.Reset(); 
			}
		}
		public override string ObjectType() 
		{
			return ProjectCacheType.OBJECT_TYPE;
		}

		internal override string IdentificationColumn() 
		{
			return ProjectCacheType.MEMBER_ID;
		}
		internal override bool IsSsoMember() 
		{
			return ProjectCacheType.OBJECTGROUP_SSO;
		}
		internal override bool MultipleParentType() 
		{
			return true;
		}
		/// <summary>
		/// Checkout is switched off for this collection, while Permissions and ProjectAliass return
		/// true.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return false;
		}
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr) 
		{
			System.Guid iD=new System.Guid(dr[IdentificationColumn()].ToString());
			ProjectCacheType member = this.Root().Factory.CreateProjectCacheType(iD, this, IsReadOnly);
			if (member != null &&  ! member.IsValid && ! member.IsCheckedout) 
			{
				member.Refresh(dr);
			}	
			try 
			{
				// The StampStatus column is not read here. Every loaded member gets
				// default(EObjectStatus), the enum's zero value, and exceptions from InitStatus or
				// PostInitialize are swallowed.
				EObjectStatus status = default(EObjectStatus);
				member.InitStatus(status, false);
				member.PostInitialize();
			}	
			catch (Exception) 
			{	
			}
			return member;
		}
		public ProjectCacheType Add() 
		{
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// A read-only collection throws CollectionIsReadOnlyException. A null factory result
		/// returns null and adds nothing.
		/// </summary>
		public ProjectCacheType Add(Guid id)
		{
			OnAccess();
			ProjectCacheType added_Member=null;
			if (!IsReadOnly) 
			{
				ProjectCacheType member = this.Root().Factory.CreateProjectCacheType(id, this, IsReadOnly);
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
