using System;
using System.Data;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Base for the Collection containing ModelCubeStep objects.
	/// </summary>
	public class ModelCubeSteps : DataCollectionBase
	{
		#region Constructor
		/// <summary>
		/// Parent must be a ModelCube for the Parent property to work; Add reads the parent's ID,
		/// so a null parent fails there.
		/// </summary>
		protected internal ModelCubeSteps(DataObjectBase  Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#endregion

		#region Indexers
		/// <summary>
		/// Indexed by GUID Identification
		/// </summary>
		public new ModelCubeStep this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();

				// Missing keys give null, or an exception when the root asks indexers to throw.
				object reVal = m_diction[key];
				if(reVal == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				
				return (ModelCubeStep)reVal;
			}
		}
				
		/// <summary>
		/// Index is in internal order. 0 => is the first available ModelCubeStep.
		/// </summary>
		public new ModelCubeStep this[int Index]
		{				
			get
			{
				// Counts from -1 so the first enumerated item matches Index 0; when Index is past
				// the end, null is returned.
				int i = -1;
				ModelCubeStep o = null;

				// Use enumerator to find the correct object as inner order could be unorder or misorder

				if(m_orderlist == null)
				{
					// No order list use SortedList (unordered)
					ModelCubeSteps.ModelCubeStepsEnumerator enm = GetEnumerator();
					while(enm.MoveNext())
					{
						i ++;
						o = enm.Current;
						if (i == Index)
						{
							return o;
						}
					}
				}
				else
				{					
					// Check for newly added Value
					if(Index >= m_orderlist.Count)
					{
						// Objects added after the order list was built are appended at the end in
						// dictionary order, so positions of existing items stay fixed.
						foreach(System.Collections.DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase) entry.Value;
							System.Guid id = member.Identification();
							if(!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count,member.Identification());
							}
						}
					}

					if(Index < m_orderlist.Count)
					{
						// Return object from list
						System.Guid id = m_orderlist[Index];
						return this[id ];
					}
				}
				return null;
			}
		}
		#endregion

		#region Enumerator
		/// <summary>
		/// Enumerator - to be used in FOR EACH loops
		/// </summary>
		public class ModelCubeStepsEnumerator 
		{	
			#region Members
			System.Collections.IEnumerator baseEnumerator;
			#endregion
			#region Constructor
			/// <summary>
			/// Constructor
			/// </summary>
			public ModelCubeStepsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			#endregion

			#region IEnumerator Members

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Current element if defined. DataObjectBase can be cast to ModelCubeStep.
			/// </summary>
			public ModelCubeStep Current
			{
				get 
				{
					object item;
					item =  baseEnumerator.Current;
					return (ModelCubeStep) ((System.Collections.DictionaryEntry) item).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
			#endregion
		}
		
		/// <summary>
		/// Returns ModelCubeStepsEnumerator
		/// </summary>
		public new ModelCubeStepsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelCubeStepsEnumerator(base.GetEnumerator());
		}
		#endregion

		#region Trashcan
		/// <summary>
		/// Show the object saved in Trashcan
		/// </summary>
		/// <returns>ModelCubeSteps collection or NULL is Trashcan is empty</returns>
		public ModelCubeSteps RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is read-only and flagged as trash so its Refresh loads purged rows
			// under the same where clause.
			ModelCubeSteps retValue = new ModelCubeSteps(null, true); // isTrash
			retValue.m_isTrash = true;
			retValue.Root(this.Root());

			retValue.m_WhereClause = this.m_WhereClause;
			// Current build only for new object
			foreach(System.Collections.DictionaryEntry entry in this.m_trashcan)
			{
				ModelCubeStep obj = (ModelCubeStep) entry.Value;
				if(obj != null) retValue.m_diction.Add(obj.Identification(),obj);
			}

			// Load from Database
			if(retValue.Count == 0)
			{
				// load purge object
				try
				{
					retValue.Refresh(true); // showPurged = TRUE!!!!
					foreach(DataObjectBase member in retValue)
						m_trashcan[member.Identification()] = member;
				}
				catch(Exception e){AlnoLix.Tools.Log.LOG.WriteError(e);}
			}

			if(retValue.Count == 0)
				return null;
			return retValue;
		}
		#endregion

		#region Abstract or Virtual Implementation
		/// <summary>
		/// Returns object type
		/// </summary>
		public override string ObjectType()
		{				
			return "ModelCubeStep";
		}
		/// <summary>
		/// Identification column
		/// </summary>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		/// Implement if Object support replication
		/// </summary>
		internal override bool IsSsoMember()
		{
			return ModelCubeStep.OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// Checkout is enabled for this collection
		/// </summary>
		internal override bool CheckoutEnabled()
		{			
			return true;
		}
		
		internal ModelCube Parent
		{
			get
			{
				return (ModelCube) m_Parent;
			}
		}
		#endregion
		/// <summary>
		/// Create Member object
		/// </summary>
		/// <param name="dr">DataRow containing object variables</param>
		/// <returns>DataObjectBase object</returns>
		/// <remarks>
		/// Returned Object in DB refresh is do not loadout. Then occasion Object.Refresh will loadout
		/// </remarks>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// Throws if the row has no parseable ID; unlike the member refresh, no null check is
			// done here.
			System.Guid id =  new System.Guid(dr[IdentificationColumn()].ToString());

			ModelCubeStep new_member = Root().Factory.CreateModelCubeStep(id,this, IsReadOnly);
			// Objects already loaded or checked out keep their in-memory values instead of being
			// overwritten by the row.
			if(new_member != null && !new_member.IsValid && !new_member.IsCheckedout)
				new_member.Refresh(dr);

			try
			{
				// Rows without a readable StampStatus skip status setup and PostInitialize without
				// error; new_member being null also lands here.
				EObjectStatus objStatus = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				new_member.InitStatus(objStatus,false);
				new_member.PostInitialize();
			}
			catch(System.Exception)
			{
			}

			return new_member;
		}
			
		/// <summary>
		/// Adds a new ModelCubeStep to the collection.
		/// <para>return null no new member created</para>
		/// </summary>
		public ModelCubeStep Add()
		{
			// A fresh Guid each call, so this overload never collides with an existing ID.
			return Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// Adds a new ModelCubeStep to the collection.
		/// <para>return null when failed may be wrong/double/empty id or no new member created</para>
		/// </summary>
		public ModelCubeStep Add(System.Guid id)
		{
			OnAccess();
			ModelCubeStep reValue = null;
			if(IsReadOnly == false)
			{
				ModelCubeStep new_member = Root().Factory.CreateModelCubeStep(id,this, IsReadOnly);
				if(new_member != null)
				{
					// Marked dirty and new before the parent ID is set, so the IDModelCube setter
					// is allowed to change it.
					new_member.InitStatus(EObjectStatus.New, true);
					
					// Ties the step to the owning cube; a collection with no parent fails here
					// with NullReferenceException.
					new_member.IDModelCube = this.m_Parent.Identification();
						
					new_member.PostInitialize();
					AddMemberToCollection(new_member);
					reValue = new_member;
				}
			}
			else
			{
				// ReadOnly error
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return reValue;
		}
	}
}
