/*
 * Typed collection of ApplicationPlanningActivityLog objects on DataCollectionBase, readable by
 * Guid, by position or through a typed enumerator over the base dictionary. Rows loaded from the
 * database become members through CreateMember, and each is given status Confirmed. Add creates a
 * New log whose IDApplicationPlanning is the parent's identification. Checkout is reported as
 * disabled for this collection. RummageTrashcan returns a separate read-only collection of trashed
 * logs, taken from the trashcan or, when that is empty, from a database refresh.
 */
using System;
using System.Data;
using System.Collections;
using System.Drawing; // For Icon
using AlnoLix;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Utils;
using AlnoLix.Exceptions;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.Validation;
using AlnoLix.ServerConnect;
using AlnoLix.SSOAuthentication.External;
using AlnoLix.Replication;
using Torvodex.Common.Tools;
using AlnoLix.Resource;
namespace AlnoLix.Tree
{
	/// <summary>
	/// This class has been automatically generated.
	/// </summary>
	public class ApplicationPlanningActivityLogs: DataCollectionBase
	{
	
		protected internal ApplicationPlanningActivityLogs(DataObjectBase Parent, bool ReadOnly):base(Parent,ReadOnly)
		{}
		#region Build-in indexer
		/// <summary>
		/// indexer returning member by Guid.
		/// </summary>
		public ApplicationPlanningActivityLog this[Guid key]
		{
			get
			{	CheckTimeStamp();OnAccess();
				object obj = m_diction[key];
				// Returns null for an unknown Guid, or throws
				// MemberDoesNotExistOrIsNotAccessibleException if the root's
				// IndexerThrowsException is set.
				if(obj == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);return (ApplicationPlanningActivityLog)obj;}
		}
		/// <summary>
		/// indexer returning member by index.
		/// </summary>
		public ApplicationPlanningActivityLog this[int Index]
		{
			get
			{  int count = -1 ; ApplicationPlanningActivityLog current= null;
				// Without an order list, positions are counted from 0 along enumeration order
				// (count starts at -1). A position not reached gives null.
				if(m_orderlist == null)
				{
					ApplicationPlanningActivityLogsEnumerator Enumerator = this.GetEnumerator();
					while(Enumerator.MoveNext())
					{
						count++;
						current = Enumerator.Current;
								if(count == Index) { return current ;}

					}
				}
				else
				{
					// Logs added after the order list was built are appended in dictionary order,
					// each Guid only once. So 4 recorded entries plus one new log place that log
					// at 4.
					if(Index >= m_orderlist.Count) // So there is added object
					{
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}
					if(Index < m_orderlist.Count)
					{
						Guid ID = m_orderlist[Index];
						// Delegates to the Guid indexer, so its null-or-throw behaviour also
						// applies to positional lookup.
						return this[ID];
					}
				}
				return null;
			}
		}
		#endregion
	
		public ApplicationPlanningActivityLogsEnumerator GetEnumerator()
		{CheckTimeStamp();OnAccess();
			return new ApplicationPlanningActivityLogsEnumerator(base.GetEnumerator());
		}

		#region CollectionsRummageTrashCan	

		public ApplicationPlanningActivityLogs RummageTrashcan()
		{CheckTimeStamp();
			OnAccess();
			// The trash collection is read-only with no parent, and takes over this collection's
			// root and where clause.
			ApplicationPlanningActivityLogs trash 	= new ApplicationPlanningActivityLogs(null, true);

			trash.m_isTrash = true;

			trash.Root(Root());

			trash.m_WhereClause = m_WhereClause;

			// Start with the things in the trashcan
			foreach (DictionaryEntry item in m_trashcan)
			{
				ApplicationPlanningActivityLog member = (ApplicationPlanningActivityLog)item.Value;
				if(member != null)
				{
					trash.m_diction.Add(member.Identification(), member);
				}
			}

			// Request the database
			// But only if we have not yet got anything in the temporary
			// objects collection
			if(trash.Count == 0)
			{
				try
				{
					// Members found by the refresh are remembered in this collection's trashcan by
					// Guid, which lets the next call skip the query.
					trash.Refresh(true);
					foreach(DataObjectBase obj in trash)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch (System.Exception e)
				{
					Log.LOG.WriteError(e);
					// In case the database don't know the class yet. Ignore it.
				}
			}

			// Null signals that no trashed log was found, also when the database refresh threw and
			// was logged.
			if(trash.Count == 0)
			{
				return null;
			}
			else
			{
				return trash;
			}
		}

		#endregion		

		#region member properties
		public override string ObjectType()
		{
			return "ApplicationPlanningActivityLog";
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
		/// Reports checkout as disabled for this collection.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return false;
		}

		internal ApplicationPlanning Parent
		{
			// Casts the base parent to ApplicationPlanning. A null parent gives null, and a parent
			// of another type throws InvalidCastException.
			get	{ return (ApplicationPlanning)m_Parent;}
		}

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column's Guid drives factory creation. Row values are applied only to an
			// object that is neither valid nor checked out.
			Guid ID = new Guid(dr[IdentificationColumn()].ToString());
			ApplicationPlanningActivityLog obj = Root().Factory.CreateApplicationPlanningActivityLog(ID, this,IsReadOnly);
			if(obj != null && !obj.IsValid && !obj.IsCheckedout)
			{
				obj.Refresh(dr);
			}
			try
			{
				// No status column is read: every loaded log gets Confirmed. Exceptions from
				// InitStatus or PostInitialize are discarded.
				EObjectStatus status = EObjectStatus.Confirmed;
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch(Exception)
			{
			}
			return obj;
		}
		#endregion

		#region Nice Methods
		public ApplicationPlanningActivityLog Add()
		{
			return Add(Guid.NewGuid());
		}
	
		/// <summary>
		///
		///	Don't make the collection read-only before you have finishedd setting
		///  the members of the object.
		///
		///  Don't call Update on the content of collections that is read-only.
		/// </summary>
		public ApplicationPlanningActivityLog Add(Guid id)
		{
			OnAccess() ;

			ApplicationPlanningActivityLog  retObj = null; 
			// Adding on a read-only collection throws CollectionIsReadOnlyException, and a null
			// from the factory returns null with no insertion.
			if(!IsReadOnly)
			{
				ApplicationPlanningActivityLog obj = Root().Factory.CreateApplicationPlanningActivityLog(id,this,IsReadOnly);
				if(obj != null)
				{
					obj.InitStatus(EObjectStatus.New,true);
					// Requires a parent, whose Identification becomes the log's
					// IDApplicationPlanning before PostInitialize and insertion.
					obj.IDApplicationPlanning = m_Parent.Identification();
					obj.PostInitialize();
					AddMemberToCollection(obj);
					retObj = obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return retObj ;
		}
		#endregion
	
		#region Enumerator class
		/// <summary>
		/// Enumerator class for ApplicationPlanningActivityLogs
		/// </summary>
		public class ApplicationPlanningActivityLogsEnumerator
		{
			private IEnumerator baseEnumerator;
			public ApplicationPlanningActivityLogsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ApplicationPlanningActivityLog Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					DictionaryEntry entry = (DictionaryEntry)obj;
					// Enumerated items are DictionaryEntry values holding the log.
					return (ApplicationPlanningActivityLog)entry.Value;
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
