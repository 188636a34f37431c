using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Collections.Generic;

namespace AlnoLix.Tree
{

	/// <summary>
	/// Summary description for ReportingPOVAreaBackgrounds.
	/// </summary>
	public class ReportingPOVAreaBackgrounds : DataCollectionBase
	{
	
		//	--------------------
		//	Constructor
		//	--------------------
		protected internal ReportingPOVAreaBackgrounds(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly){}
				
		#region Index
		//	-------------------
		//	indexer
		//	-------------------
		public  ReportingPOVAreaBackground  this[Guid key]
		{
			get
			{
				//	Check the validity of the collection (Depends of the TimeStamp of the parent)
				CheckTimeStamp();
				OnAccess();
				
				//	Test if the member is in the dictionnary
				object obj = this.m_diction[key];
				
				// A missing key reads as null from the dictionary; whether that surfaces as an
				// exception or a null return is decided by the root's IndexerThrowsException flag.
				if ((obj == null) && (this.Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				}
				else
				{
					return (ReportingPOVAreaBackground)obj;
				}
			}
		}	
		//
		//	--------------------------	
		//	Indexer by index
		//	--------------------------
		public  ReportingPOVAreaBackground  this[int Index]
		{
			get
			{
				int i = -1;
				ReportingPOVAreaBackground current = null;
				
				// Without an order list, position means enumeration order of the underlying
				// dictionary, so the result for a given index can shift as members are added or
				// removed.
				if(base.m_orderlist == null)
				{
					ReportingPOVAreaBackgrounds.ReportingPOVAreaBackgroundsEnumerator enumerator = this.GetEnumerator();
				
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
					// An index past the known order list may just mean members were loaded after
					// the list was built; unseen IDs are appended at the end, numbered from the
					// current count, before giving up.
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
								// Keys stay dense: with 3 entries the next new ID is stored under
								// key 3, so position lookups remain contiguous.
								base.m_orderlist.Add(base.m_orderlist.Count, member.Identification());
							}
						}
					}
					
					if (Index < base.m_orderlist.Count)
					{
						Guid key = base.m_orderlist[Index];
						// Going through the key indexer repeats the timestamp check and applies
						// the same throw-or-null rule as a direct key lookup.
						return this[key];
					}
				}
				
				// A negative index or one beyond all members returns null rather than throwing,
				// regardless of IndexerThrowsException.
				return null;
			}
		}
		//
		#endregion
		public ReportingPOVAreaBackgrounds.ReportingPOVAreaBackgroundsEnumerator GetEnumerator()
		{
			//	Check the validity of the collection (Depends of the TimeStamp of the parent)
			CheckTimeStamp();
			OnAccess();
			return new ReportingPOVAreaBackgroundsEnumerator(base.GetEnumerator());
		}
		#region Trash
		//
		//	-----------------------------------
		//	Get Aged objects
		//	-----------------------------------
		public ReportingPOVAreaBackgrounds RummageTrashcan()
		{
			//	Check the validity of the collection (Depends of the TimeStamp of the parent)
			CheckTimeStamp();
			OnAccess();
			
			//	Create an almost empty collection
			ReportingPOVAreaBackgrounds trash = new ReportingPOVAreaBackgrounds(null,true);
			// The trash view has no parent and is read-only, but shares this root and where clause
			// so a database refresh selects the same scope.
			trash.m_isTrash = true;
			trash.Root(this.Root());
			trash.m_WhereClause = this.m_WhereClause;
			
			//	Read all the members in Memory of this collection
			foreach (System.Collections.DictionaryEntry entry in this.m_trashcan)
			{
				ReportingPOVAreaBackground member  =  (ReportingPOVAreaBackground)entry.Value;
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
					// Only reached when nothing is cached in memory; loaded members are copied
					// back into this collection's trashcan so later calls skip the database.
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
					// A failed load is logged and swallowed, so the caller sees the same null
					// result as for an empty trash.
					LOG.WriteError(Ex);
				}
			}
			//	if the collection is empty normally is null error ...
			if (trash.Count == 0)
			{
				// An empty trash is reported as null, not as an empty collection; callers must
				// test for null.
				return null;
			}
			else
			{ 
				return trash;
			}

		}
		//
		#endregion
		//	--------------
		//	Name Index
		//	--------------
		public  ReportingPOVAreaBackground  this[string memberName]
		{
			get
			{
				//	Check the validity of the collection (Depends of the TimeStamp of the parent)
				CheckTimeStamp();
				OnAccess();		
				ReportingPOVAreaBackground member = Name(memberName);
				//
				if ((member == null) && (this.Root().IndexerThrowsException))
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName);
				}
				else
				{
					return member;
				}
			}
		}
		
		public bool ContainsName(string name)
		{
			// Matches by name case-insensitively, so two members differing only in case resolve to
			// the first one enumerated.
			return Name(name) == null ? false : true;
		}
		
		private ReportingPOVAreaBackground Name(string membername)
		{ 
			//	Null is returned for a null name 
			if (membername == null)
				return null; 

			// A member with a null name never matches; the comparison upper-cases both sides, so
			// culture rules apply.
			ReportingPOVAreaBackground member  = null;
			//
			ReportingPOVAreaBackgrounds.ReportingPOVAreaBackgroundsEnumerator enumerator = GetEnumerator();
			//
			while(enumerator.MoveNext())
			{
				member = enumerator.Current;
				if ( member != null )
				{
					if	((member.Name != null) && (member.Name.ToUpper().Equals(membername.ToUpper())))
					{
						return member;
					}
				} 
			}
			//
			return null;
		}

		#region IDataCollection Membres
		public override string ObjectType()
		{
			return "ReportingPOVAreaBackground";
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

		#region Parent
		internal Reporting Parent 
		{
			get 
			{
				return (Reporting)(object)m_Parent;
			}
		}
		#endregion


		//	------------------
		//	Create a member
		//	------------------
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid ID = new Guid(dr[IdentificationColumn()].ToString());
			ReportingPOVAreaBackground rpasb = Root().Factory.CreateReportingPOVAreaBackground(ID,this,this.IsReadOnly );
			if (rpasb!= null)
			{
				// A member already valid or checked out keeps its in-memory state instead of being
				// overwritten by the row.
				if(rpasb.IsValid == false && rpasb.IsCheckedout == false)
				{
					rpasb.Refresh(dr);
				}
				//	Get the StampStatus from the DataRow
				try
				{
					// A missing or non-numeric StampStatus column is ignored silently; the member
					// is still returned without status initialisation or PostInitialize.
					EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					rpasb.InitStatus(status,false);
					rpasb.PostInitialize();
				}
				catch(Exception){}
			}
			return rpasb;
		}
		//
		#region Add
		//	---------
		//	Add
		//	---------
		public ReportingPOVAreaBackground Add()
		{
			return this.Add(System.Guid.NewGuid());	
		}

		public ReportingPOVAreaBackground Add(Guid id)
		{
			OnAccess();
			ReportingPOVAreaBackground rpasb = null;
			if (!IsReadOnly)
			{
				rpasb = Root().Factory.CreateReportingPOVAreaBackground(id,this,this.IsReadOnly );
				if (rpasb != null)
				{
					rpasb.InitStatus(EObjectStatus.New,true);
				#region 'Where condition properties'
					//	Any properties that is also 'Where condition' need to be initialised
                    rpasb.IDReporting = m_Parent.Identification();

                #endregion
                    rpasb.PostInitialize();
					AddMemberToCollection(rpasb);
				}
			}
			else
			{
				// Adding to a read-only collection always throws rather than returning null.
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return rpasb;
		}
		#endregion
		//	---------------
		//	enumerator
		//	---------------
		public class ReportingPOVAreaBackgroundsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ReportingPOVAreaBackgroundsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public ReportingPOVAreaBackground Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry items; the value is the member,
					// the key its ID.
					return (ReportingPOVAreaBackground)((System.Collections.DictionaryEntry)obj).Value;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
