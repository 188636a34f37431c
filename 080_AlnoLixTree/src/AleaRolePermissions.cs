/*
 * Typed collection of AleaRolePermission objects on top of DataCollectionBase, with members held
 * in the base dictionary keyed by Guid. Members can be read by Guid, by position or through a
 * typed enumerator. They arrive either from database rows through CreateMember, which takes the
 * status from the row's StampStatus column, or new through Add, which marks them New and links
 * them to the parent when that parent is an AleaRole. RummageTrashcan returns a separate read-only
 * collection of trashed members. The indexers, GetEnumerator and RummageTrashcan call
 * CheckTimeStamp and OnAccess first, while Add calls only OnAccess.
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
	public class AleaRolePermissions: DataCollectionBase
	{
	
		protected internal AleaRolePermissions(DataObjectBase Parent, bool ReadOnly):base(Parent,ReadOnly)
		{}
		#region Build-in indexer
		/// <summary>
		/// indexer returning member by Guid.
		/// </summary>
		public AleaRolePermission this[Guid key]
		{
			get
			{	CheckTimeStamp();OnAccess();
				object obj = m_diction[key];
				// An unknown Guid gives null, unless the root's IndexerThrowsException flag is
				// set, in which case MemberDoesNotExistOrIsNotAccessibleException is thrown.
				if(obj == null && Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);return (AleaRolePermission)obj;}
		}
		/// <summary>
		/// indexer returning member by index.
		/// </summary>
		public AleaRolePermission this[int Index]
		{
			get
			{  int count = -1 ; AleaRolePermission current= null;
				// Without an order list, the position is the member's place in base enumeration
				// order, and count starts at -1 so the first member is index 0. A negative or
				// too-large index ends the loop and falls through to null.
				if(m_orderlist == null)
				{
					AleaRolePermissionsEnumerator Enumerator = this.GetEnumerator();
					while(Enumerator.MoveNext())
					{
						count++;
						current = Enumerator.Current;
								if(count == Index) { return current ;}

					}
				}
				else
				{
					// Members added since the order list was built are appended at the next free
					// slots, each Guid once. For example, an order list of 3 plus two new members
					// gives those members positions 3 and 4.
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
						// Going through the Guid indexer means the null-or-throw rule for missing
						// members also applies to positional reads.
						Guid ID = m_orderlist[Index];
						return this[ID];
					}
				}
				return null;
			}
		}
		#endregion
	
		public AleaRolePermissionsEnumerator GetEnumerator()
		{CheckTimeStamp();OnAccess();
			return new AleaRolePermissionsEnumerator(base.GetEnumerator());
		}

		#region CollectionsRummageTrashCan	

		public AleaRolePermissions RummageTrashcan()
		{CheckTimeStamp();
			OnAccess();
			// The trash collection has no parent and is read-only. It copies this collection's
			// root and where clause before anything is loaded into it.
			AleaRolePermissions trash 	= new AleaRolePermissions(null, true);

			trash.m_isTrash = true;

			trash.Root(Root());

			trash.m_WhereClause = m_WhereClause;

			// Start with the things in the trashcan
			foreach (DictionaryEntry item in m_trashcan)
			{
				AleaRolePermission member = (AleaRolePermission)item.Value;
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
					// Loaded members are stored in this collection's trashcan by Guid, so a later
					// call finds them there and skips the database query.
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

			// Callers get null rather than an empty collection when neither the trashcan nor the
			// database produced anything, including when the refresh threw and was only logged.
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
			return "ProjectOrModelRolePermission";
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
			// The member is built by the root's factory from the ID column's Guid. Row values are
			// applied only when the object is not already valid and not checked out, so such an
			// object is not overwritten from the row.
			Guid ID = new Guid(dr[IdentificationColumn()].ToString());
			AleaRolePermission obj = Root().Factory.CreateAleaRolePermission(ID, this,IsReadOnly);
			if(obj != null && !obj.IsValid && !obj.IsCheckedout)
			{
				obj.Refresh(dr);
			}
			try
			{
				// StampStatus is read as an integer and cast to EObjectStatus. Any exception in
				// this block is swallowed, and the object is then returned without the remaining
				// initialisation steps.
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
		public AleaRolePermission Add()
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
		public AleaRolePermission Add(Guid id)
		{
			OnAccess() ;

			AleaRolePermission  retObj = null; 
			// A read-only collection throws CollectionIsReadOnlyException. If the factory returns
			// null, nothing is added and null is returned.
			if(!IsReadOnly)
			{
				AleaRolePermission obj = Root().Factory.CreateAleaRolePermission(id,this,IsReadOnly);
				if(obj != null)
				{
					// Order of steps: status New, then the AleaRole link when the parent is one,
					// then PostInitialize, and only after that insertion into the collection.
					obj.InitStatus(EObjectStatus.New,true);
					if(m_Parent is AleaRole)
					{
						obj.AleaRole = (AleaRole)m_Parent;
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
		/// Enumerator class for AleaRolePermissions
		/// </summary>
		public class AleaRolePermissionsEnumerator
		{
			private IEnumerator baseEnumerator;
			public AleaRolePermissionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public AleaRolePermission Current
			{
				get
				{
					// The base enumerator yields DictionaryEntry items, and the member is the
					// entry's Value.
					object obj = baseEnumerator.Current;
					DictionaryEntry entry = (DictionaryEntry)obj;
					return (AleaRolePermission)entry.Value;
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
