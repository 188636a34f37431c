using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Collections.Generic;

namespace AlnoLix.Tree
{

	/// <summary>
	/// Summary description for ReportingJoinedUsers.
	/// </summary>
	public class ReportingJoinedUsers : DataCollectionBase
	{
	
		//	--------------------
		//	Constructor
		//	--------------------
		protected internal ReportingJoinedUsers(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){}
				
		#region Index
		//	-------------------
		//	indexer
		//	-------------------
		public  ReportingJoinedUser  this[Guid key]
		{
			get
			{
				//	Check the validity of the collection (Depends of the TimeStamp of the parent)
				CheckTimeStamp();
				OnAccess();
				
				//	Test if the member is in the dictionnary
				object obj = this.m_diction[key];
				
				// A missing key gives null or an exception depending on the root's
				// IndexerThrowsException flag.
				if ((obj == null) && (this.Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				}
				else
				{
					return (ReportingJoinedUser)obj;
				}
			}
		}	
		//
		//	--------------------------	
		//	Indexer by index
		//	--------------------------
		public  ReportingJoinedUser  this[int Index]
		{
			get
			{
				int i = -1;
				ReportingJoinedUser current = null;
				
				// Without an order list, position follows dictionary enumeration order, which is
				// not guaranteed stable across changes.
				if(base.m_orderlist == null)
				{
					ReportingJoinedUsers.ReportingJoinedUsersEnumerator enumerator = this.GetEnumerator();
				
					while( enumerator.MoveNext() )
					{
						i++;
						current = enumerator.Current;
						if ( i == Index )
						{
							return (current);
						}
					}
				}
				else
				{
					// Members loaded after the order list was built are appended with keys
					// continuing from the current count before the index is checked again.
					if (Index >= base.m_orderlist.Count)
					{
						//Checking if there is new item 
						//It may happen when reload the collection from the DB.
						foreach( System.Collections.DictionaryEntry theObj in this.m_diction )
						{
							DataObjectBase member = (DataObjectBase)theObj.Value;
							Guid objID = member.Identification();
							if (!base.m_orderlist.ContainsValue(objID))
							{
								base.m_orderlist.Add(base.m_orderlist.Count, member.Identification());
							}
						}
					}
					
					if (Index < base.m_orderlist.Count)
					{
						Guid key = base.m_orderlist[Index];
						return this[key];
					}
				}
				
				// Out-of-range or negative indexes return null and never throw.
				return null;
			}
		}
		//
		#endregion
		public ReportingJoinedUsers.ReportingJoinedUsersEnumerator GetEnumerator()
		{
			//	Check the validity of the collection (Depends of the TimeStamp of the parent)
			CheckTimeStamp();
			OnAccess();
			return new ReportingJoinedUsersEnumerator(base.GetEnumerator());
		}
		#region Trash
		//
		//	-----------------------------------
		//	Get Aged objects
		//	-----------------------------------
		public ReportingJoinedUsers RummageTrashcan()
		{
			//	Check the validity of the collection (Depends of the TimeStamp of the parent)
			CheckTimeStamp();
			OnAccess();
			
			//	Create an almost empty collection
			ReportingJoinedUsers trash = new ReportingJoinedUsers(null,true);
			// The trash copy is read-only and parentless but keeps the root and where clause so a
			// refresh hits the same rows.
			trash.m_isTrash = true;
			trash.Root(this.Root());
			trash.m_WhereClause = this.m_WhereClause;
			
			//	Read all the members in Memory of this collection
			foreach (System.Collections.DictionaryEntry entry in this.m_trashcan)
			{
				ReportingJoinedUser member  =  (ReportingJoinedUser)entry.Value;
				if ( member != null )
				{
					//	The member is added to this new collection without loading the member from the DB
					trash.m_diction.Add(member.Identification(),member);
				}
			}
			
			//	If nothing in Mem => get the collection from the DB with the current condition
			if (trash.Count == 0)
			{
				//	Autoselect all the members
				try
				{
					// Runs only when the in-memory trashcan is empty; results are cached back into
					// this collection's trashcan.
					trash.Refresh(true);
					//
					foreach( DataObjectBase theObj in trash )
					{
						//Adding trash object
						this.m_trashcan[theObj.Identification()] = theObj;
					}
				}
				catch(Exception Ex)
				{
					// Load failures are logged only; the caller then gets null like an empty
					// trash.
					LOG.WriteError(Ex);
				}
			}
			//	if the collection is empty normally is null error ...
			if (trash.Count == 0)
			{
				return null;
			}
			else
			{ 
				return trash;
			}

		}
		//
		#endregion
		
		#region IDataCollection Membres
		public override string ObjectType()
		{
			return "ReportingJoinedUser";
		}
		#endregion
		#region IDataCollection Members

		internal override string IdentificationColumn()
		{
			return("ID");
		}

		internal override bool  IsSsoMember()
		{
			return false;
		}

		internal override bool  MultipleParentType()
		{
			return true;
		}

		internal override bool  CheckoutEnabled()
		{
			return true;
		}
		#endregion


		//	------------------
		//	Create a member
		//	------------------
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid ID = new Guid(dr[IdentificationColumn()].ToString());
			ReportingJoinedUser rju = Root().Factory.CreateReportingJoinedUser(ID,this,this.IsReadOnly );
			if (rju!= null)
			{
				// Valid or checked-out members are not overwritten from the database row.
				if(rju.IsValid == false && rju.IsCheckedout == false)
				{
					rju.Refresh(dr);
				}
				//	Get the StampStatus from the DataRow
				try
				{
					// If StampStatus is absent or unconvertible the exception is swallowed and
					// PostInitialize is skipped.
					EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					rju.InitStatus(status,false);
					rju.PostInitialize();
				}
				catch(Exception){}
			}
			return rju;
		}
		//
		#region Add
		//	---------
		//	Add
		//	---------
		public ReportingJoinedUser Add()
		{
			return this.Add(System.Guid.NewGuid());	
		}

		public ReportingJoinedUser Add(Guid id)
		{
			OnAccess();
			ReportingJoinedUser rju = null;
			if (!IsReadOnly)
			{
				rju = Root().Factory.CreateReportingJoinedUser(id,this,this.IsReadOnly );
				if (rju != null)
				{
					rju.InitStatus(EObjectStatus.New,true);
				#region 'Where condition properties'
					//	Any properties that is also 'Where condition' need to be initialised
                    if (m_Parent is Reporting)
                        rju.Reporting = (Reporting)m_Parent;

                #endregion
                    rju.PostInitialize();
					AddMemberToCollection(rju);
				}
			}
			else
			{
				// Read-only collections always reject Add with an exception.
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return rju;
		}
		#endregion
		//	---------------
		//	enumerator
		//	---------------
		public class ReportingJoinedUsersEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ReportingJoinedUsersEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public ReportingJoinedUser Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ReportingJoinedUser)((System.Collections.DictionaryEntry)obj).Value;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
