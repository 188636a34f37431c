using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Replication;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of 'ModelParameterFile' members
	/// </summary>
	public class ModelParameterFiles:DataCollectionBase
	{
		#region Constructors
		protected internal ModelParameterFiles(DataObjectBase Parent, bool ReadOnly)
			:base(Parent, ReadOnly)
		{
		}
		#endregion

		#region Access by index or key
		/// <summary>
		/// Lookup by ID; a missing key returns null unless the root is set to throw on a miss from
		/// the indexer.
		/// </summary>
		public ModelParameterFile this[Guid key]
		{
			get
			{
				this.CheckTimeStamp();
				this.OnAccess();
				object temp = m_diction[key];

				if(temp == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}

				return (ModelParameterFile)temp;
			}
		}

		/// <summary>
		/// Position lookup; it returns null when Index is negative or past the end and never
		/// throws.
		/// </summary>
		public ModelParameterFile this[int Index]
		{
			get
			{
				int driver=-1;

				//if the user didn't specify an order and hence no order list is
				//present, we'll have to iterate through the collection, 
				//starting from the first item and count off Index objects.
				if(m_orderlist == null)
				{
					// With no order list this walks the dictionary, so the position follows hash
					// order and each lookup costs O(Index).
					ModelParameterFilesEnumerator enumerator = GetEnumerator();

					while(enumerator.MoveNext())
					{
						driver++;

						if(driver == Index)
						{
							return enumerator.Current;
						}
					}
				}

				//...otherwise just pick the correct item from the order list
				else
				{
					//We need a expansion of the order list
					if(Index >= m_orderlist.Count)
					{
						// Appends members not yet in the order list under the next free position,
						// keeping earlier positions stable.
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase tmp  = (DataObjectBase) entry.Value;
							Guid Identification = tmp.Identification();

							if(!this.m_orderlist.ContainsValue(Identification))
								m_orderlist.Add(this.m_orderlist.Count, tmp.Identification()); 
						}
					}
					//...now complete

					if(Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];
						// Goes through the key indexer, so a listed ID no longer present can still
						// throw when the root is set to throw.
						return this[key];
					}
				}
				return null;
			}
		}
		#endregion

		#region Enumerator
		public ModelParameterFilesEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			return new ModelParameterFilesEnumerator(base.GetEnumerator());
		}

		public class ModelParameterFilesEnumerator 
		{
			System.Collections.IEnumerator baseEnumerator;
			public ModelParameterFilesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ModelParameterFile Current
			{
				get
				{
					object temp	= baseEnumerator.Current;
					return (ModelParameterFile)((DictionaryEntry) temp).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion


		#region Additional member methods
		/// <summary>
		/// Returns the trashed members as a read-only collection, or null when none are found.
		/// </summary>
		public ModelParameterFiles RummageTrashcan()
		{
			this.CheckTimeStamp();
			this.OnAccess();

			ModelParameterFiles col = new ModelParameterFiles(null, true);
			col.m_isTrash = true;
			col.Root(this.Root());
			col.m_WhereClause = this.m_WhereClause;

			foreach(object b in this.m_trashcan)
			{
				ModelParameterFile obj = (ModelParameterFile)((DictionaryEntry) b).Value;

				if( obj != null)
				{
					// Items already held in this collection's trash are copied first, and the
					// database is asked only if that gives nothing.
					col.m_diction.Add(obj.Identification(), obj);
				}
			}

			if(col.Count == 0)
			{
				try
				{
					// Reloads from the database and caches the result back into this trash; any
					// failure is logged and null is returned.
					col.Refresh(true);
					foreach(DataObjectBase member in col)
					{
						m_trashcan[member.Identification()] = member;
					}
				}

				catch(Exception err)
				{
					AlnoLix.Tools.Log.LOG.WriteError(err);
				}
			}

			if(col.Count == 0)
			{
				return null;
			}
			return col;
		}

		#endregion

		#region Access by name
		public ModelParameterFile this[string memberName]
		{
			get
			{
				this.CheckTimeStamp();
				this.OnAccess();
				ModelParameterFile obj = Name(memberName);
				if(obj == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				}
				return obj;
			}
		}
		
		/// <summary> Answers if a member with name 'name' is in the collection or not </summary>
		public bool ContainsName(string name)
		{
			return (this.Name(name) != null);
		}

		/// <summary>
		/// Case-insensitive linear search on Name; a null name always gives null, and the first
		/// match wins if names repeat.
		/// </summary>
		private ModelParameterFile Name(string membername)
		{
			if(membername == null) return null;

			ModelParameterFile obj = null;

			ModelParameterFiles.ModelParameterFilesEnumerator enumerator = GetEnumerator();

			while(enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if(obj != null && obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper()))
				{
					return obj;
				}
			}
			return null;
		}

		#endregion

		#region Base Members Implementation
		/// <summary> Answers the type of DataObjectBase-derived object this collection has a list of</summary>
		public override string ObjectType() { return AlnoLix.Tree.ModelParameterFile.ObjectName() ; } 


		/// <summary> Answers what column has the identification value. Overriding this method makes it possible to
		/// have different identification column than the name of the DataObjectBase-derived object type, having an extra 'ID'</summary>
		internal override string IdentificationColumn() { return "ID"; }


		/// <summary> Answers if the specific object type is part of replication or not </summary>
		internal override bool IsSsoMember() { return ModelParameterFile.OBJECTGROUP_SSO; }


		/// <summary> Answers if the specific object type has a references to more than one parent</summary>
		internal override bool MultipleParentType()	{ return true; }


		/// <summary> Answers if the specific object type should be tested towards a Checkin or Checkout upon Validation and Update() calls</summary>
		internal override bool CheckoutEnabled() { return true; }
		#endregion

	
		#region Instance Properties

		internal Model Parent
		{
			get {	return (Model) m_Parent;	}
		}
		#endregion

		#region Instance Methods
		/// <summary>
		/// This datareader-dependent method is used to generate the collection
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// The ID column must hold a GUID string; otherwise the Guid constructor throws before
			// any member is created.
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
			ModelParameterFile obj;

			obj = this.Root().Factory.CreateModelParameterFile(id, this, this.IsReadOnly);

			// Row data is applied only to objects not yet loaded and not checked out, so local
			// edits on a checked-out object are kept.
			if(obj != null && !obj.IsValid && !obj.IsCheckedout)
			{
				obj.Refresh(dr);
			}

			// A missing or bad StampStatus is swallowed, which also skips PostInitialize, so the
			// object is still returned without it.
			try
			{
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);

				obj.PostInitialize();
			}

			catch(Exception)
			{
			}
			return obj;
		}
		#endregion
	 
		#region Interfacing with Tree
		/// <summary> Description of method Add</summary>
		///<returns>A new ModelParameterFile Object</returns>
		public ModelParameterFile Add()
		{
			return this.Add(Guid.NewGuid());
		}

		/// <summary> Description of method Add</summary>
		///<returns>A new ModelParameterFile Object</returns>
		public ModelParameterFile Add(Guid id)
		{
			//Accessing Parent Properties
			this.OnAccess();
			ModelParameterFile obj = null;

			//Checking Readonly
			if(!this.IsReadOnly)
			{
				//Create and allocate to tree
				obj = this.Root().Factory.CreateModelParameterFile(id, this, this.IsReadOnly); 

				if(obj != null)
				{
					//Set new status and post init
					obj.InitStatus(EObjectStatus.New, true);

					// The foreign key is set before PostInitialize and before the member joins the
					// collection.
					obj.IDModel = m_Parent.Identification();
					obj.PostInitialize();

					//Add to collection
					this.AddMemberToCollection(obj);
				}
			}
			else throw new CollectionIsReadOnlyException(this.ObjectType());
			return obj;
		}
		#endregion

	}
}	// AlnoLix.Tree
