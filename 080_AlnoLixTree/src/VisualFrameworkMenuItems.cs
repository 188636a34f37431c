using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.Tools.Exceptions;
using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ServerFunctions;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This object is a collection of VisualFrameworkMenuItem 
	///<br/>
	/// </summary>
	public class VisualFrameworkMenuItems : DataCollectionBase
	{
		/// <summary>
		/// Collection of VisualFrameworkMenuItem keyed by Guid. The parent is either a menu or
		/// another menu item.
		/// </summary>
		protected internal VisualFrameworkMenuItems(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{ }
		/// <summary>
		/// This method is the indexer for the VisualFrameworkMenuItems object, to get VisualFrameworkMenuItemObjects (so called Sort with uppercase is avaiable also)
		/// </summary>
		/// <exception cref="MemberDoesNotExistOrIsNotAccessibleException">If key not found</exception>
		/// <param name="key">Sort>object identifiaction</param>
		/// <value>The VisualFrameworkMenuItems collection objects with specific key</value>
		public VisualFrameworkMenuItem this[Guid key]
		{
			get
			{
				// A missing key returns null unless the root's IndexerThrowsException is set.
				CheckTimeStamp();
				OnAccess();
				object Obj = this.m_diction[key];
				if (Obj == null && this.Root().IndexerThrowsException == true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (VisualFrameworkMenuItem)Obj;
			}
		}    
		/// <summary>
		/// This method is the indexer for the VisualFrameworkMenuItems object, to get VisualFrameworkMenuItemObjects (so called Sort with uppercase is avaiable also)
		/// </summary>
		/// <exception cref="MemberDoesNotExistOrIsNotAccessibleException">If index not found</exception>
		/// <param name="Index">The position of the element in the sorted arraylist</param>
		/// <value>The VisualFrameworkMenuItems collection objects with specific key</value>
		public VisualFrameworkMenuItem this[int Index]
		{
			get
			{
				// Without an order list, position follows dictionary enumeration order. With one,
				// unlisted ids are appended when Index is past its count. An index still out of
				// range returns null.
				int i = -1;
				if (this.m_orderlist == null)
				{
					foreach (VisualFrameworkMenuItem obj in this)  //First time items are unsorted
					{
						i++;
						if (i == Index)
						{
							return obj;
						}
					}
				}
				else
				{
					if (Index >= this.m_orderlist.Count)
					{
						foreach(System.Collections.DictionaryEntry myEntry in this.m_diction)
						{
							DataObjectBase tempObJ = (DataObjectBase)myEntry.Value;
							System.Guid tempID = tempObJ.Identification();
							if (!this.m_orderlist.ContainsValue(tempID))
							{
								this.m_orderlist.Add(this.m_orderlist.Count, tempObJ.Identification());
							}                            
						}
					}
	
					{
						if (Index < this.m_orderlist.Count)
						{
							var guid = this.m_orderlist[Index];
							return this[guid];
						}
					}
				}
				return null;
			}
		}
		/// <summary>
		/// This method returns an enumerator for the VisualFrameworkMenuItem object 
		/// </summary>
		/// <returns>The VisualFrameworkMenuItemsEnumerator(for VisualFrameworkMenuItem)</returns>
		public VisualFrameworkMenuItemsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new VisualFrameworkMenuItemsEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// This method returns the trash collection for the VisualFrameworkMenuItems object 
		/// </summary>
		/// <returns>The VisualFrameworkMenuItems object true</returns>
		public VisualFrameworkMenuItems RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// Trash view: read-only, parentless, with the same root and where clause. When the
			// trashcan is empty it is filled from the database, and errors are only logged.
			VisualFrameworkMenuItems myColl = new VisualFrameworkMenuItems(null, true);
			myColl.m_isTrash = true;
			myColl.Root(this.Root());
			myColl.m_WhereClause = m_WhereClause;
			foreach (System.Collections.DictionaryEntry entry in this.m_trashcan)
			{
				VisualFrameworkMenuItem obj = (VisualFrameworkMenuItem)entry.Value;
				if (obj != null)
				{
					myColl.m_diction.Add(obj.Identification(), obj);
				}
			}
			if (myColl.Count == 0)
			{
				try
				{
					myColl.Refresh(true);
					foreach (DataObjectBase obj in myColl)
					{
						this.m_trashcan[obj.Identification()] = obj;
					}
				}
				catch (Exception err)
				{
					AlnoLix.Tools.Log.LOG.WriteError(err);
				}
			}
			// Returns null rather than an empty collection.
			if (myColl.Count == 0)
			{
				return null;
			}
			return myColl;
		}
	 
		// Obligatorical method that returns the objecttype
		public override string ObjectType()
		{
			return "VisualFrameworkMenuItem";
		}
		// Obligatorical method that return the objectidentification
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
		internal DataObjectBase Parent
		{
			get
			{
				return this.m_Parent;
			}
		}
		/// <summary>
		/// This function returns a new object 
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// Rows are applied only to objects neither valid nor checked out. Status errors are
			// swallowed and the object is still returned.
			System.Guid createId = new System.Guid(dr[this.IdentificationColumn()].ToString());
			VisualFrameworkMenuItem obj;
			obj = this.Root().Factory.CreateVisualFrameworkMenuItem(createId, this,  IsReadOnly);
			if ((obj != null) && (obj.IsValid == false && obj.IsCheckedout == false))
			{
				obj.Refresh(dr);
			}
			try
			{
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();                
			}
			catch (Exception) { }
			return obj;
		}
		/// <summary>
		/// This method adds a new VisualFrameworkMenuItem  
		/// </summary>
		/// <returns>The new object or throw exception if object is readonly</returns>
		public VisualFrameworkMenuItem Add()
		{
			// Add() uses a fresh Guid. Add(id) throws on a read-only collection.
			return this.Add(System.Guid.NewGuid());
		}
		public VisualFrameworkMenuItem Add(System.Guid id)
		{
			OnAccess();
			VisualFrameworkMenuItem retObj = null;
			if (IsReadOnly == false)
			{
				VisualFrameworkMenuItem obj = this.Root().Factory.CreateVisualFrameworkMenuItem(id, this, IsReadOnly);
				if (obj != null)
				{
					obj.InitStatus(EObjectStatus.New,true);
					// Under a menu item, the new item takes the parent's menu id and records the
					// parent as IDParentMenuItem. Under anything else, the parent's own id becomes
					// the menu id and IDParentMenuItem is left unset.
					if (obj.GetType() == m_Parent.GetType()) {
						obj.IDVisualFrameworkMenu= ((VisualFrameworkMenuItem) m_Parent).IDVisualFrameworkMenu;
					} else {
						obj.IDVisualFrameworkMenu= m_Parent.Identification();
					}
					if (obj.GetType() == m_Parent.GetType())
					{
						obj.IDParentMenuItem = m_Parent.Identification();
					}
					// PostInitialize runs after the ids are set and before the item joins the
					// collection.
					obj.PostInitialize();
					this.AddMemberToCollection(obj);
					retObj = obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return retObj;
		}
		/// <summary>
		/// This class represents an enumerator for the VisualFrameworkMenuItems collection object 
		/// </summary>
		public class VisualFrameworkMenuItemsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public VisualFrameworkMenuItemsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public VisualFrameworkMenuItem Current
			{
				get
				{
					object temp = this.baseEnumerator.Current;
					return (VisualFrameworkMenuItem)((System.Collections.DictionaryEntry)temp).Value;
				}
			}
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
