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
	/// This object is a collection of VisualFrameworkMainMenu 
	///<br/>
	/// </summary>
	public class VisualFrameworkMainMenus : DataCollectionBase
	{
		/// <summary>
		/// Collection of VisualFrameworkMainMenu keyed by Guid.
		/// </summary>
		protected internal VisualFrameworkMainMenus(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{ }
		/// <summary>
		/// This method is the indexer for the VisualFrameworkMainMenus object, to get VisualFrameworkMainMenuObjects (so called Sort with uppercase is avaiable also)
		/// </summary>
		/// <exception cref="MemberDoesNotExistOrIsNotAccessibleException">If key not found</exception>
		/// <param name="key">Sort>object identifiaction</param>
		/// <value>The VisualFrameworkMainMenus collection objects with specific key</value>
		public VisualFrameworkMainMenu this[Guid key]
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
				return (VisualFrameworkMainMenu)Obj;
			}
		}    
		/// <summary>
		/// This method is the indexer for the VisualFrameworkMainMenus object, to get VisualFrameworkMainMenuObjects (so called Sort with uppercase is avaiable also)
		/// </summary>
		/// <exception cref="MemberDoesNotExistOrIsNotAccessibleException">If index not found</exception>
		/// <param name="Index">The position of the element in the sorted arraylist</param>
		/// <value>The VisualFrameworkMainMenus collection objects with specific key</value>
		public VisualFrameworkMainMenu this[int Index]
		{
			get
			{
				// Without an order list, position follows dictionary enumeration order. With one,
				// unlisted ids are appended first. An index still out of range returns null.
				int i = -1;
				if (this.m_orderlist == null)
				{
					foreach (VisualFrameworkMainMenu obj in this)  //First time items are unsorted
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
		/// This method returns an enumerator for the VisualFrameworkMainMenu object 
		/// </summary>
		/// <returns>The VisualFrameworkMainMenusEnumerator(for VisualFrameworkMainMenu)</returns>
		public VisualFrameworkMainMenusEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new VisualFrameworkMainMenusEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// This method returns the trash collection for the VisualFrameworkMainMenus object 
		/// </summary>
		/// <returns>The VisualFrameworkMainMenus object true</returns>
		public VisualFrameworkMainMenus RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// Trash view: read-only and parentless. It is loaded from the database only when the
			// local trashcan is empty, and errors are logged.
			VisualFrameworkMainMenus myColl = new VisualFrameworkMainMenus(null, true);
			myColl.m_isTrash = true;
			myColl.Root(this.Root());
			myColl.m_WhereClause = m_WhereClause;
			foreach (System.Collections.DictionaryEntry entry in this.m_trashcan)
			{
				VisualFrameworkMainMenu obj = (VisualFrameworkMainMenu)entry.Value;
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
			return "VisualFrameworkMainMenu";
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
		/// <summary>
		/// This function returns a new object 
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// Rows are applied only to objects neither valid nor checked out. Status errors are
			// swallowed.
			System.Guid createId = new System.Guid(dr[this.IdentificationColumn()].ToString());
			VisualFrameworkMainMenu obj;
			obj = this.Root().Factory.CreateVisualFrameworkMainMenu(createId, this,  IsReadOnly);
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
		/// This method adds a new VisualFrameworkMainMenu  
		/// </summary>
		/// <returns>The new object or throw exception if object is readonly</returns>
		public VisualFrameworkMainMenu Add()
		{
			// Add() uses a fresh Guid. Add(id) throws on a read-only collection and links the
			// parent only when it is a VisualFramework.
			return this.Add(System.Guid.NewGuid());
		}
		public VisualFrameworkMainMenu Add(System.Guid id)
		{
			OnAccess();
			VisualFrameworkMainMenu retObj = null;
			if (IsReadOnly == false)
			{
				VisualFrameworkMainMenu obj = this.Root().Factory.CreateVisualFrameworkMainMenu(id, this, IsReadOnly);
				if (obj != null)
				{
					obj.InitStatus(EObjectStatus.New,true);
					if (m_Parent is VisualFramework)
					{
						obj.VisualFramework = (VisualFramework)m_Parent;
					}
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
		/// This class represents an enumerator for the VisualFrameworkMainMenus collection object 
		/// </summary>
		public class VisualFrameworkMainMenusEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public VisualFrameworkMainMenusEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public VisualFrameworkMainMenu Current
			{
				get
				{
					object temp = this.baseEnumerator.Current;
					return (VisualFrameworkMainMenu)((System.Collections.DictionaryEntry)temp).Value;
				}
			}
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
