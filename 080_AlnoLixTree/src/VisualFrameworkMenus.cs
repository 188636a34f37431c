/*
 * Holds the VisualFrameworkMenu objects of a parent visual framework in the Guid-keyed dictionary
 * from DataCollectionBase. Members can be found by Guid, by position or by case-insensitive name,
 * and these entry points run CheckTimeStamp and OnAccess first. CreateMember turns a data row into
 * a member through the root's factory and applies its stamp status. Add builds a new member, sets
 * it to the parent's id and inserts it. RummageTrashcan gathers trashcan entries into a separate
 * read-only collection. A typed enumerator casts dictionary entries back to VisualFrameworkMenu.
 */
using System;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{


	/// <summary>
	/// Summary description for VisualFrameworkMenus.
	/// </summary>
	public class VisualFrameworkMenus : DataCollectionBase
	{
		protected internal VisualFrameworkMenus(DataObjectBase  Parent,bool ReadOnly)
			: base(Parent,ReadOnly)
		{
			
		}
		#region Properties

		/// <summary>
		/// A key not in m_diction gives null, which is returned as is. When the root's
		/// IndexerThrowsException is set, MemberDoesNotExistOrIsNotAccessibleException is thrown
		/// instead.
		/// </summary>
		public VisualFrameworkMenu this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();

				OnAccess();

							
				Object found = m_diction[key];
				if(found == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				}
			
				return (VisualFrameworkMenu)found;
			}
		}

		/// <summary>
		/// Without an order list, members are walked with the enumerator and the Index-th one is
		/// returned, so position follows dictionary order. With an order list, an index past its
		/// end first appends unlisted member ids, each under key m_orderlist.Count. For example, 2
		/// listed ids and 3 members add the third id at key 2, so Index 2 then resolves through the
		/// Guid indexer. Past all members the result is null.
		/// </summary>
		public VisualFrameworkMenu this[int Index]
		{
			get
			{
				int i = -1;
				VisualFrameworkMenu member = null;

				if(m_orderlist == null)
				{

					VisualFrameworkMenusEnumerator enu = GetEnumerator();
					while(enu.MoveNext())
					{
						i+=1;
						member = enu.Current;
						if (i == Index)
						{
							return member;
						}
					}

				}
				else
				{
					if(Index>= m_orderlist.Count)
					{								
						foreach(System.Collections.DictionaryEntry entry in m_diction)
						{
							DataObjectBase obj = (DataObjectBase)entry.Value;
							Guid id = obj.Identification();
							if(!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count,obj.Identification());
							}
						}
					}
				
					if(Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];
						return this[key];
					}
				}

				return null;
			}
		}



		/// <summary>
		/// Hides the base enumerator, so foreach over this collection yields VisualFrameworkMenu
		/// values rather than DictionaryEntry items, after the timestamp check and OnAccess.
		/// </summary>
		public new VisualFrameworkMenusEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			//Update timestamp
			OnAccess();

			return new VisualFrameworkMenusEnumerator(base.GetEnumerator());
		}

		#endregion
		#region Methods

		/// <summary>
		/// Not stable 
		/// </summary>
		public VisualFrameworkMenus RummageTrashcan()
		{
			CheckTimeStamp();
			//Update timestamp
			OnAccess();


			// The result is a separate read-only collection with no parent, flagged as trash,
			// sharing this collection's root and where-clause.
			VisualFrameworkMenus colObjs= new VisualFrameworkMenus(null,true);
			colObjs.m_isTrash = true;
			colObjs.Root(this.Root());
			colObjs.m_WhereClause = m_WhereClause;

			// Trashcan entries are DictionaryEntry pairs; entries with a null value are skipped.
			foreach(object obj in this.m_trashcan)
			{
				VisualFrameworkMenu o = (VisualFrameworkMenu)((System.Collections.DictionaryEntry)obj).Value;
				if(o!= null)
				{
					colObjs.m_diction.Add(o.Identification(),o);
				}
			}

			// If the trashcan yielded nothing, the trash collection is refreshed and each loaded
			// member is stored back into m_trashcan by id, so the next call finds them directly.
			// Any exception is logged and leaves the result empty.
			if(colObjs.Count == 0)
			{
				try
				{

					colObjs.Refresh(true);
					foreach(DataObjectBase obj in colObjs)
					{
						m_trashcan[obj.Identification()] =  obj;
					}
				}
				catch(Exception ex)
				{
					LOG.WriteError(ex);
				}
		
			}

			// An empty result comes back as null, not as an empty collection.
			if(colObjs.Count == 0)
			{
				return null;
			}
			return colObjs;
		}
		#endregion

		#region String indexer members

		/// <summary>
		/// String indexer
		/// </summary>
		public VisualFrameworkMenu this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				//Update timestamp
				OnAccess();
			

				VisualFrameworkMenu fObj = Name(memberName);

				if(fObj == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),memberName);
				}
				return fObj;
			}
		}
		#endregion

		#region String indexes

		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}
		
		/// <summary>
		/// Linear scan comparing upper-cased names, so matching ignores case and the first match in
		/// enumeration order wins. A null name, or a member whose Name is null, never matches.
		/// </summary>
		private VisualFrameworkMenu Name(string membername)
		{
			if(membername == null)
			{
				return null;
			}

			VisualFrameworkMenu fObj = null;
			VisualFrameworkMenusEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				fObj = enu.Current;
				if(fObj != null && fObj.Name != null && fObj.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return fObj;
				}
			}

			return null;
		}
		#endregion


		public override string ObjectType()
		{
			return "VisualFrameworkMenu";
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
		#region Parent and child

		internal VisualFramework Parent
		{
			get
			{
				return (VisualFramework)m_Parent;
			}


		}
		#endregion
		#region Create members

		/// <summary>
		/// The ID column text is parsed with new Guid, which throws on text that is not a Guid. The
		/// factory's object is refreshed from the row only when it is neither valid nor checked
		/// out. Any exception while reading StampStatus or applying it, including a null bObj, is
		/// caught. The member is then returned without InitStatus or PostInitialize having run.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{

			Guid ObjKey = new Guid(dr[IdentificationColumn()].ToString());

			VisualFrameworkMenu bObj;
			bObj = this.Root().Factory.CreateVisualFrameworkMenu(ObjKey ,this,IsReadOnly);
			//Refresh the data of the object 


			if(bObj != null && (!bObj.IsValid) && (!bObj.IsCheckedout))
			{
				bObj.Refresh(dr);
			}
			try
			{				
				//Get the status of this member.
				EObjectStatus status = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
				bObj.InitStatus(status, false);
				bObj.PostInitialize();
			}
			catch(Exception)
			{
			}
			return bObj;
		}

		/// <summary>
		/// Create a new  object within this collection with a new unique id.
		/// </summary>
		public VisualFrameworkMenu Add()
		{
			return Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// Create a new  object within this collection with a specific id.
		/// </summary>
		public VisualFrameworkMenu Add(System.Guid id)
		{
			// A read-only collection throws CollectionIsReadOnlyException. Otherwise the new
			// member is marked New and given the parent's id as IDVisualFramework before
			// PostInitialize, then inserted. A null factory result is returned without being
			// added.
			OnAccess();


			VisualFrameworkMenu newObj= null;
			if(!this.IsReadOnly)
			{
				newObj = this.Root().Factory.CreateVisualFrameworkMenu(id,this,IsReadOnly);
				if (newObj!=null)
				{
					//Tell the object it's new
					newObj.InitStatus(EObjectStatus.New, true);

					//Write parent's property
					newObj.IDVisualFramework = m_Parent.Identification();
					newObj.PostInitialize();
					AddMemberToCollection(newObj);
				}
				return newObj;
			}	
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}

		}
		#endregion
		#region	Override enumerator
		/// <summary>
		/// An enumerator object, return VisualFrameworkMenu instances.
		/// </summary>
		public class VisualFrameworkMenusEnumerator
		{
			/// <summary>
			/// Current casts the DictionaryEntry value to VisualFrameworkMenu, so a value of
			/// another type throws there.
			/// </summary>
			private System.Collections.IEnumerator baseEnumerator ;

			public VisualFrameworkMenusEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public VisualFrameworkMenu Current
			{
				get
				{
					object firstValue ;
					System.Collections.DictionaryEntry entry;
					firstValue = this.baseEnumerator.Current;
					entry = (System.Collections.DictionaryEntry)firstValue;
					return (VisualFrameworkMenu)(entry.Value);
					
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();

			}
		}
		#endregion
	}
}
