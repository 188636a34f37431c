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
	/// This object is a collection of VisualFrameworkPreferredRole 
	///<br/>
	/// </summary>
	public class VisualFrameworkPreferredRoles : DataCollectionBase
	{
		/// <summary>
		/// Collection of VisualFrameworkPreferredRole keyed by Guid in m_diction. A null parent
		/// gives a detached collection, as in RummageTrashcan.
		/// </summary>
		protected internal VisualFrameworkPreferredRoles(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly)
		{ }
		/// <summary>
		/// This method is the indexer for the VisualFrameworkPreferredRoles object, to get VisualFrameworkPreferredRoleObjects (so called Sort with uppercase is avaiable also)
		/// </summary>
		/// <exception cref="MemberDoesNotExistOrIsNotAccessibleException">If key not found</exception>
		/// <param name="key">Sort>object identifiaction</param>
		/// <value>The VisualFrameworkPreferredRoles collection objects with specific key</value>
		public VisualFrameworkPreferredRole this[Guid key]
		{
			get
			{
				// CheckTimeStamp and OnAccess run before the lookup. A missing key returns null
				// unless the root's IndexerThrowsException is set.
				CheckTimeStamp();
				OnAccess();
				object Obj = this.m_diction[key];
				if (Obj == null && this.Root().IndexerThrowsException == true)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (VisualFrameworkPreferredRole)Obj;
			}
		}    
		/// <summary>
		/// This method is the indexer for the VisualFrameworkPreferredRoles object, to get VisualFrameworkPreferredRoleObjects (so called Sort with uppercase is avaiable also)
		/// </summary>
		/// <exception cref="MemberDoesNotExistOrIsNotAccessibleException">If index not found</exception>
		/// <param name="Index">The position of the element in the sorted arraylist</param>
		/// <value>The VisualFrameworkPreferredRoles collection objects with specific key</value>
		public VisualFrameworkPreferredRole this[int Index]
		{
			get
			{
				// Without an order list, position follows dictionary enumeration order. With one,
				// ids missing from it are appended when Index is past its count. For example, with
				// 3 ordered ids and 5 entries, Index 4 first appends the 2 missing ids at
				// positions 3 and 4. An index that is still out of range returns null and never
				// throws.
				int i = -1;
				if (this.m_orderlist == null)
				{
					foreach (VisualFrameworkPreferredRole obj in this)  //First time items are unsorted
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
		/// This method returns an enumerator for the VisualFrameworkPreferredRole object 
		/// </summary>
		/// <returns>The VisualFrameworkPreferredRolesEnumerator(for VisualFrameworkPreferredRole)</returns>
		public VisualFrameworkPreferredRolesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new VisualFrameworkPreferredRolesEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// This method returns the trash collection for the VisualFrameworkPreferredRoles object 
		/// </summary>
		/// <returns>The VisualFrameworkPreferredRoles object true</returns>
		public VisualFrameworkPreferredRoles RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is read-only and parentless, with this collection's root and where
			// clause.
			VisualFrameworkPreferredRoles myColl = new VisualFrameworkPreferredRoles(null, true);
			myColl.m_isTrash = true;
			myColl.Root(this.Root());
			myColl.m_WhereClause = m_WhereClause;
			foreach (System.Collections.DictionaryEntry entry in this.m_trashcan)
			{
				VisualFrameworkPreferredRole obj = (VisualFrameworkPreferredRole)entry.Value;
				if (obj != null)
				{
					myColl.m_diction.Add(obj.Identification(), obj);
				}
			}
			// When the local trashcan is empty, trash is loaded from the database and cached into
			// m_trashcan. Load errors are only logged.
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
			// Returns null, never an empty collection, when there is no trash.
			if (myColl.Count == 0)
			{
				return null;
			}
			return myColl;
		}
	 
		// Obligatorical method that returns the objecttype
		public override string ObjectType()
		{
			return "PreferredModelRoleAuthorizationObject";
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
			// The ID column must parse as a Guid or the constructor throws. The row is applied
			// only to an object that is neither valid nor checked out, so checked-out edits are
			// not overwritten.
			System.Guid createId = new System.Guid(dr[this.IdentificationColumn()].ToString());
			VisualFrameworkPreferredRole obj;
			obj = this.Root().Factory.CreateVisualFrameworkPreferredRole(createId, this,  IsReadOnly);
			if ((obj != null) && (obj.IsValid == false && obj.IsCheckedout == false))
			{
				obj.Refresh(dr);
			}
			// Failures reading StampStatus or initializing status are swallowed, and the object is
			// still returned.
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
		/// This method adds a new VisualFrameworkPreferredRole  
		/// </summary>
		/// <returns>The new object or throw exception if object is readonly</returns>
		public VisualFrameworkPreferredRole Add()
		{
			// Add() uses a fresh Guid. Add(id) throws on a read-only collection, marks the object
			// LOKALNEW, and links it to the parent only when the parent is a VisualFramework.
			// PostInitialize runs before the object joins the collection.
			return this.Add(System.Guid.NewGuid());
		}
		public VisualFrameworkPreferredRole Add(System.Guid id)
		{
			OnAccess();
			VisualFrameworkPreferredRole retObj = null;
			if (IsReadOnly == false)
			{
				VisualFrameworkPreferredRole obj = this.Root().Factory.CreateVisualFrameworkPreferredRole(id, this, IsReadOnly);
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
		/// This class represents an enumerator for the VisualFrameworkPreferredRoles collection object 
		/// </summary>
		public class VisualFrameworkPreferredRolesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public VisualFrameworkPreferredRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public VisualFrameworkPreferredRole Current
			{
				get
				{
					object temp = this.baseEnumerator.Current;
					return (VisualFrameworkPreferredRole)((System.Collections.DictionaryEntry)temp).Value;
				}
			}
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
