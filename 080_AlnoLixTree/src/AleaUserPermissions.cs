/*
 * Typed collection of AleaUserPermission objects on DataCollectionBase, with lookup by Guid, by
 * position or through a typed enumerator over the base dictionary. Rows from the database become
 * members in CreateMember, which sets status from the StampStatus column. Add creates a New member
 * and, when the collection's parent is an Alea, assigns that parent to it. RummageTrashcan gathers
 * trashed members into a separate read-only collection, filling this collection's trashcan from
 * the database when the trashcan is empty.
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
	public class AleaUserPermissions: DataCollectionBase
	{
	
		protected internal AleaUserPermissions(DataObjectBase Parent, bool ReadOnly):base(Parent,ReadOnly)
		{}
		#region Build-in indexer
		/// <summary>
		/// indexer returning member by Guid.
		/// </summary>
		public AleaUserPermission this[Guid key]
		{
			get
			{	CheckTimeStamp();OnAccess();
				object obj = m_diction[key];
				// A missing key returns null, or throws
				// MemberDoesNotExistOrIsNotAccessibleException when the root's
				// IndexerThrowsException flag is on.
				if(obj == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);return (AleaUserPermission)obj;}
		}
		/// <summary>
		/// indexer returning member by index.
		/// </summary>
		public AleaUserPermission this[int Index]
		{
			get
			{  int count = -1 ; AleaUserPermission current= null;
				// With no order list, the index counts members in enumeration order starting from
				// 0 (count begins at -1). An index outside the range yields null.
				if(m_orderlist == null)
				{
					AleaUserPermissionsEnumerator Enumerator = this.GetEnumerator();
					while(Enumerator.MoveNext())
					{
						count++;
						current = Enumerator.Current;
								if(count == Index) { return current ;}

					}
				}
				else
				{
					// When the index lies past the recorded order, dictionary members not yet in
					// the order list are appended. With 2 recorded and 1 new member, for instance,
					// the new member becomes index 2.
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
						// Reuses the Guid indexer, so a missing member is either null or an
						// exception under the same flag.
						return this[ID];
					}
				}
				return null;
			}
		}
		#endregion
	
		public AleaUserPermissionsEnumerator GetEnumerator()
		{CheckTimeStamp();OnAccess();
			return new AleaUserPermissionsEnumerator(base.GetEnumerator());
		}

		#region CollectionsRummageTrashCan	

		public AleaUserPermissions RummageTrashcan()
		{CheckTimeStamp();
			OnAccess();
			// Parentless and read-only, the trash collection shares this collection's root and
			// where clause.
			AleaUserPermissions trash 	= new AleaUserPermissions(null, true);

			trash.m_isTrash = true;

			trash.Root(Root());

			trash.m_WhereClause = m_WhereClause;

			// Start with the things in the trashcan
			foreach (DictionaryEntry item in m_trashcan)
			{
				AleaUserPermission member = (AleaUserPermission)item.Value;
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
					// Whatever the refresh loads is copied into this collection's trashcan under
					// its Guid, so later calls are served from the trashcan.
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

			// An empty result is reported as null, also when the database refresh failed and its
			// exception was logged.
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
			return "ProjectOrModelUserPermission";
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

		internal override bool CheckoutEnabled()
		{
			return true;
		}

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The factory creates the member from the Guid in the ID column. The row is applied
			// only to an object that is neither valid nor checked out, which leaves an already
			// loaded or checked-out object as it is.
			Guid ID = new Guid(dr[IdentificationColumn()].ToString());
			AleaUserPermission obj = Root().Factory.CreateAleaUserPermission(ID, this,IsReadOnly);
			if(obj != null && !obj.IsValid && !obj.IsCheckedout)
			{
				obj.Refresh(dr);
			}
			try
			{
				// A missing or non-integer StampStatus raises an exception that this block
				// discards, and the object is still returned.
				EObjectStatus status = (EObjectStatus)(Convert.ToInt32(dr["StampStatus"]));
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
		public AleaUserPermission Add()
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
		public AleaUserPermission Add(Guid id)
		{
			OnAccess() ;

			AleaUserPermission  retObj = null; 
			// Adding needs a writable collection, otherwise CollectionIsReadOnlyException is
			// thrown. A null from the factory gives a null result with nothing added.
			if(!IsReadOnly)
			{
				AleaUserPermission obj = Root().Factory.CreateAleaUserPermission(id,this,IsReadOnly);
				if(obj != null)
				{
					// The member is marked New, linked to the Alea parent if there is one, and
					// post-initialised before it is inserted into the collection.
					obj.InitStatus(EObjectStatus.New,true);
					if(m_Parent is Alea)
					{
						obj.Alea = (Alea)m_Parent;
					}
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
		/// Enumerator class for AleaUserPermissions
		/// </summary>
		public class AleaUserPermissionsEnumerator
		{
			private IEnumerator baseEnumerator;
			public AleaUserPermissionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public AleaUserPermission Current
			{
				get
				{
					// Each enumerated item is a DictionaryEntry whose Value is the member.
					object obj = baseEnumerator.Current;
					DictionaryEntry entry = (DictionaryEntry)obj;
					return (AleaUserPermission)entry.Value;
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
