/*
 * Gives typed access to the ProjectAlias members of a ProjectDataSource. It is built on
 * DataCollectionBase storage: a Guid-keyed dictionary, an optional position list and a trashcan.
 * Lookups by Guid, position or name and the typed enumerator all reach CheckTimeStamp and OnAccess
 * first. Add stamps each new alias with the owning data source's Guid and with the Project two
 * Parent steps above it.
 */
using System;
using System.Data;
using AlnoLix.Tree;
using System.Collections;
using System.Data.SqlClient;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ProjectAliass : DataCollectionBase
	{
		
		protected internal ProjectAliass(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) 
		{
		}

		public ProjectAlias this[Guid key] 
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				Object found = m_diction[key];
				if (found == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ProjectAlias)found;
			}
		}


		public ProjectAlias this[int Index]
		{
			get
			{
				int count=-1;
				ProjectAlias colObj=null;
				if (this.m_orderlist == null) 
				{
					ProjectAliassEnumerator enu = this.GetEnumerator();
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
					// A position beyond the order list first pulls in dictionary members not yet
					// listed, appending each at the current count, so members already listed keep
					// their positions.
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
		
	/// <summary>
	/// Hides the base GetEnumerator with a typed one. The name lookup and the position walk both
	/// use it, so each of them also calls CheckTimeStamp and OnAccess.
	/// </summary>
	public new ProjectAliassEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			return new ProjectAliassEnumerator(base.GetEnumerator());
		}

		public ProjectAliass RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ProjectAliass trashCollection = new ProjectAliass(null, true);
			trashCollection.m_isTrash = true;
			trashCollection.Root(this.Root());
			trashCollection.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry de in m_trashcan) 
			{
				ProjectAlias member=(ProjectAlias)de.Value;
				if (member != null) 
				{
					trashCollection.m_diction.Add(member.Identification(), member);
				}
			}
			// Only an empty trashcan triggers a reload. Refresh(true) runs on the trash
			// collection, and each loaded member is stored back in m_trashcan under its Guid, so
			// the next call copies them instead of reloading. Any exception is logged, and the
			// result then stays empty.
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
		
		public ProjectAlias this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ProjectAlias found = Name(memberName);
				if (found == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				return found;
			}
		}

		public bool ContainsName(string name)
		{
			return Name(name) != null;
		}

		private ProjectAlias Name(string membername)
		{
			ProjectAlias memberObj=null;
			if (membername == null) return null;
			ProjectAliassEnumerator enu=GetEnumerator();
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
		/// Satisfies the C# foreach pattern without implementing IEnumerator. Each base item is a
		/// DictionaryEntry whose Value is cast to ProjectAlias, so any other value type in the
		/// dictionary throws InvalidCastException.
		/// </summary>
		public class ProjectAliassEnumerator
		{
			private IEnumerator baseEnumerator;

			public ProjectAliassEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

			public ProjectAlias Current 
			{
				get 
				{
					object returnObj=baseEnumerator.Current;
					return (ProjectAlias)((DictionaryEntry)returnObj).Value;
				}
			}
			public void Reset() 
			{
				baseEnumerator.Reset(); 
			}
		}
		public override string ObjectType() 
		{
			return ProjectAlias.OBJECT_TYPE;
		}

		internal override string IdentificationColumn() 
		{
			return ProjectAlias.MEMBER_ID;
		}
		internal override bool IsSsoMember() 
		{
			return ProjectAlias.OBJECTGROUP_SSO;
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
		/// Casts the owner to ProjectDataSource, so an owner of another type makes this getter
		/// throw InvalidCastException.
		/// </summary>
		internal ProjectDataSource Parent
		{ 
			get 
			{
				return (ProjectDataSource)this.m_Parent;
			}
		}
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr) 
		{
			// If the factory returns null, the Refresh step is skipped and the
			// NullReferenceException from InitStatus is swallowed below, so null is returned. A
			// StampStatus value that cannot convert to an integer is also swallowed, and
			// PostInitialize is then not called.
			System.Guid iD=new System.Guid(dr[IdentificationColumn()].ToString());
			ProjectAlias member = this.Root().Factory.CreateProjectAlias(iD, this, IsReadOnly);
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
		public ProjectAlias Add() 
		{
			return Add(System.Guid.NewGuid());
		}

		public ProjectAlias Add(Guid id)
		{
			OnAccess();
			ProjectAlias added_Member=null;
			if (!IsReadOnly) 
			{
				// The trash collection has a null parent but is read-only, so Add throws before
				// reaching these parent casts. The alias records its data source's Guid and the
				// project found through the data source's Parent.Parent, both before
				// PostInitialize runs.
				ProjectAlias member = this.Root().Factory.CreateProjectAlias(id, this, IsReadOnly);
				if (member != null) 
				{
					member.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					member.IDProjectDataSource = this.m_Parent.Identification();
					member.Project=((ProjectDataSource)this.m_Parent).Parent.Parent;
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
