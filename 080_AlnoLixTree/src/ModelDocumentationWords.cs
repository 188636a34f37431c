using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Replication;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of 'ModelDocumentationWord' members
	/// </summary>
	public class ModelDocumentationWords:DataCollectionBase
	{
		#region Constructors
		protected internal ModelDocumentationWords(DataObjectBase Parent, bool ReadOnly)
			:base(Parent, ReadOnly)
		{
		}
		#endregion

		#region Access by index or key
		/// <summary>
		/// Lookup by ID; it returns null for an unknown key unless the root is set to throw.
		/// </summary>
		public ModelDocumentationWord this[Guid key]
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

				return (ModelDocumentationWord)temp;
			}
		}

		/// <summary>
		/// Position lookup; it returns null out of range, and without an order list the position
		/// follows dictionary order.
		/// </summary>
		public ModelDocumentationWord this[int Index]
		{
			get
			{
				int driver=-1;

				//if the user didn't specify an order and hence no order list is
				//present, we'll have to iterate through the collection, 
				//starting from the first item and count off Index objects.
				if(m_orderlist == null)
				{
					ModelDocumentationWordsEnumerator enumerator = GetEnumerator();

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
						// Appends missing members to the order list in dictionary order, so
						// earlier positions keep their meaning.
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
						return this[key];
					}
				}
				return null;
			}
		}
		#endregion

		#region Enumerator
		public ModelDocumentationWordsEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			return new ModelDocumentationWordsEnumerator(base.GetEnumerator());
		}

		public class ModelDocumentationWordsEnumerator 
		{
			System.Collections.IEnumerator baseEnumerator;
			public ModelDocumentationWordsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ModelDocumentationWord Current
			{
				get
				{
					object temp	= baseEnumerator.Current;
					return (ModelDocumentationWord)((DictionaryEntry) temp).Value;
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
		/// Returns the trashed words as a read-only collection; it goes to the database only if the
		/// local trash holds none, and returns null when empty.
		/// </summary>
		public ModelDocumentationWords RummageTrashcan()
		{
			this.CheckTimeStamp();
			this.OnAccess();

			ModelDocumentationWords col = new ModelDocumentationWords(null, true);
			col.m_isTrash = true;
			col.Root(this.Root());
			col.m_WhereClause = this.m_WhereClause;

			foreach(object b in this.m_trashcan)
			{
				ModelDocumentationWord obj = (ModelDocumentationWord)((DictionaryEntry) b).Value;

				if( obj != null)
				{
					col.m_diction.Add(obj.Identification(), obj);
				}
			}

			if(col.Count == 0)
			{
				try
				{
					// Database errors are logged and swallowed, so the caller just gets null.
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
		public ModelDocumentationWord this[string memberName]
		{
			get
			{
				this.CheckTimeStamp();
				this.OnAccess();
				ModelDocumentationWord obj = Name(memberName);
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
		/// Case-insensitive linear search by Name; a null name gives null and the first of several
		/// equal names wins.
		/// </summary>
		private ModelDocumentationWord Name(string membername)
		{
			if(membername == null) return null;

			ModelDocumentationWord obj = null;

			ModelDocumentationWords.ModelDocumentationWordsEnumerator enumerator = GetEnumerator();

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
		public override string ObjectType() { return AlnoLix.Tree.ModelDocumentationWord.ObjectName() ; } 


		/// <summary> Answers what column has the identification value. Overriding this method makes it possible to
		/// have different identification column than the name of the DataObjectBase-derived object type, having an extra 'ID'</summary>
		internal override string IdentificationColumn() { return "ID"; }


		/// <summary> Answers if the specific object type is part of replication or not </summary>
		internal override bool IsSsoMember() { return ModelDocumentationWord.OBJECTGROUP_SSO; }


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
			// Throws if the ID column is not a valid GUID string.
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
			ModelDocumentationWord obj;

			obj = this.Root().Factory.CreateModelDocumentationWord(id, this, this.IsReadOnly);

			// Rows never overwrite a member that is already valid or checked out, so pending edits
			// survive a reload.
			if(obj != null && !obj.IsValid && !obj.IsCheckedout)
			{
				obj.Refresh(dr);
			}

			// If StampStatus is missing or bad the error is ignored and PostInitialize is skipped,
			// but the member is still returned.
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
		///<returns>A new ModelDocumentationWord Object</returns>
		public ModelDocumentationWord Add()
		{
			return this.Add(Guid.NewGuid());
		}

		/// <summary> Description of method Add</summary>
		///<returns>A new ModelDocumentationWord Object</returns>
		public ModelDocumentationWord Add(Guid id)
		{
			//Accessing Parent Properties
			this.OnAccess();
			ModelDocumentationWord obj = null;

			//Checking Readonly
			if(!this.IsReadOnly)
			{
				//Create and allocate to tree
				obj = this.Root().Factory.CreateModelDocumentationWord(id, this, this.IsReadOnly); 

				if(obj != null)
				{
					//Set new status and post init
					obj.InitStatus(EObjectStatus.New, true);

					// The new word is tied to the owning model before PostInitialize and before it
					// joins the collection.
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
