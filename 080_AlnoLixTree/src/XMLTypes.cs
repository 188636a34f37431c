using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;

using Torvodex.Common.Tools;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Language;

using AlnoLix.Tree;

namespace AlnoLix.Tree
{
	// ****************************************************************************
	//	Class XMLTypes
	// ****************************************************************************
	public class XMLTypes : DataCollectionBase
	{
		/// <summary>
		/// Constructor
		/// </summary>
		protected internal XMLTypes(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly) { }

		/// <summary>
		/// Index search in the collection
		/// </summary>
		public new XMLType this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				Object o = m_diction[key];
				// A missing key gives null unless the Root asks indexers to throw.
				if (o == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

				return (XMLType)o;
			}
		}

		/// <summary>
		/// Index search members without order list
		/// </summary>
		public new XMLType this[int Index]
		{
			get
			{
				int ix = -1;
				XMLType member = null;

				// Without an order list, the position follows the dictionary's enumeration order.
				// That order is not guaranteed to be the insertion order.
				if (m_orderlist == null)
				{
					XMLTypesEnumerator enumerator = GetEnumerator();
					while (enumerator.MoveNext())
					{
						++ix;
						member = enumerator.Current;
						if (ix == Index) return member;
					}
				}
				else
				{
					// When the index lies beyond the order list, members not yet listed are
					// appended in dictionary order and the lookup is retried.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase Obj = (DataObjectBase)entry.Value;
							Guid ID = Obj.Identification();
							if (!m_orderlist.ContainsValue(ID))
								m_orderlist.Add(m_orderlist.Count, Obj.Identification());
						}
					}

					if(Index < m_orderlist.Count)
					{
						Guid ID = m_orderlist[Index];
						return this[ID];
					}
				}

				// An index out of range returns null; it never throws.
				return null;
			}
		}
		// ****************************************************************************
		#region Enumerator Class
		// ****************************************************************************
		//	Public typed enumerator
		// ****************************************************************************
		/// <summary>
		/// Enumerator returns typed members instead of DictionaryEntry objects
		/// </summary>
		public class XMLTypesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			/// <summary>
			/// Constructor
			/// </summary>
			public XMLTypesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Jump to next member in the collection
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Current collection member pointed by enumerator
			/// </summary>
			public XMLType Current
			{
				get
				{
					Object current = baseEnumerator.Current;
					return ((XMLType)((DictionaryEntry)current).Value);
				}
			}

			/// <summary>
			/// Move the linkage back to the collection start
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
		
		//*************************************************************************
		/// <summary>
		/// Get typed enumerator
		/// </summary>
		public XMLTypesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new XMLTypesEnumerator( base.GetEnumerator() );
		}

		//*************************************************************************
		/// <summary>
		/// Gets the deleted members of the collection
		/// </summary>
		public XMLTypes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			// The trash view has no parent, is read-only, and reuses this collection's where
			// clause so that a refresh selects the same scope.
			XMLTypes trash = new XMLTypes (null, true);

			trash.m_isTrash = true;
			trash.Root (this.Root ());
			trash.m_WhereClause = this.m_WhereClause;

			foreach (Object oDictionary in m_trashcan)
			{
				XMLType member = (XMLType)((System.Collections.DictionaryEntry)oDictionary).Value;
				if (member != null)
					trash.m_diction.Add(member.Identification(), member);
			}

			// When nothing deleted is held in memory, deleted members are read from the database
			// and cached in m_trashcan. A failure is logged, and the result is then null.
			if (trash.Count == 0)
			{
				try
				{
					trash.Refresh();
					foreach (DataObjectBase Obj  in trash)
						m_trashcan[Obj.Identification()] = Obj;
				}
				catch (Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}

			// Callers get null rather than an empty collection.
			if (trash.Count == 0)
				return null;
			else
				return trash;
		}

		/// <summary>
		/// Index search in the collection, using a string and expecting only a single result
		/// </summary>
		public XMLType this [String memberName]
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				
				XMLType member = Name(memberName);
				if (member == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
	
				return member;
			}
		}
	
		/// <summary>
		/// Checks if the collection contains a name
		/// </summary>
		public bool ContainsName(String name)
		{
			return (Name(name) != null ? true : false);
		}
		
		/// <summary>
		/// Case-insensitive through ToUpper, and the first match wins. A null name and members
		/// without a name never match.
		/// </summary>
		private XMLType Name(String membername)
		{
			if(membername == null)
				return null;

			XMLType member = null;
			XMLTypesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext())
			{
				member = enumerator.Current;
				if(member != null && member.Name != null)
				{
					if(member.Name.ToUpper().Equals(membername.ToUpper()))
						return member;
				}
			}
			return null;
		}
		/// <summary>
		/// Get type of the collection
		/// </summary>
		public override String ObjectType()
		{
			return XMLType.OBJECT_TYPE;
		}
		
		/// <summary>
		/// Get column name of the member identification member
		/// </summary>
		internal override string IdentificationColumn ()
		{
			return XMLType.MEMBER_ID;
		}

		/// <summary>
		/// DataCollectionBase required method to get SSO member
		/// </summary>
		internal override bool IsSsoMember() { return XMLType.OBJECTGROUP_SSO; }

		/// <summary>
		/// determine if object belongs to multiple parent types
		/// </summary>
		internal override bool MultipleParentType() { return true; }

		internal override bool CheckoutEnabled()
		{
			return true;
		}
		
		/// <summary>
		///	Factory to create a new collection member. Used within the refresh of the collection
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The identification column must hold text that parses as a Guid; otherwise the Guid
			// constructor throws.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());

			XMLType Obj = this.Root().Factory.CreateXMLType(id, this, IsReadOnly);

			// Refresh
			if (Obj != null && !Obj.IsValid && !Obj.IsCheckedout)
				Obj.Refresh(dr);
      try
      {
				// Status comes from a StampStatus column. If reading it fails, InitStatus and
				// PostInitialize are skipped and the object is still returned.
				EObjectStatus ostatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				Obj.InitStatus(ostatus, false);
				Obj.PostInitialize();
      }
      catch (Exception)
      {          
      }
			return Obj;
		}

		/// <summary>
		/// Add a new object to the collection
		/// </summary>
		public XMLType Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Add new object to collection with a specific ID
		/// </summary>
		public XMLType Add(Guid id)
		{

			OnAccess();

			XMLType result = null;
			
			// A read-only collection throws. A null from the factory returns null without adding
			// anything.
			if (!IsReadOnly)
			{
				// create empty object and insert into collection
				XMLType Obj = this.Root().Factory.CreateXMLType(id, this, IsReadOnly);

				if (Obj != null)
				{
					Obj.InitStatus (EObjectStatus.New, true);
					Obj.PostInitialize();

					AddMemberToCollection(Obj);
					result = Obj;
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());

			return result;
		}
	}
}
