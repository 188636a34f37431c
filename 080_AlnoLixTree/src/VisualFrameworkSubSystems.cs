using System;
using System.Collections;
using System.Data;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Logging;
using AlnoLix.Tools;
using AlnoLix.Tools.Base;
using Torvodex.Common.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Aggregation von Mitgliedern des Typs <see cref="VisualFrameworkSubSystem" />.
	/// </summary>
	/// <remarks>
	/// Die Aggregation ist durch Guids ansprechbar.
	/// </remarks>
	public class VisualFrameworkSubSystems : DataCollectionBase
	{
		protected internal VisualFrameworkSubSystems(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// Bestimmung eines Mitgliedes einer Collection über seinen Guid.
		/// </summary>
		/// <remarks>
		/// Falls ein ungültiger Guid übergeben wird, wird die Exception <see cref="AlnoLix.ServerAPI.MemberDoesNotExistOrIsNotAccessibleException"/> geworfen.
		///</remarks>
		/// <example>
		/// Beipiel zum Aufruf von this[System.Guid key]
		///<code>
		/// Accounts all_members = new Accounts();
		/// // <font color="darkgreen">Exceptionbehandlung immer mit try-catch!</font>
		/// try
		/// {
		///		Account oneMember = null;
		///		// <font color="darkgreen">Ausfüllen der Aggregation</font>
		///		all_members.Init("CosObject.ID &lt; 10100 ORDER_BY CostomerNumber"); 
		///		// <font color="darkgreen">Holen eines Mitglieds der aggregierten Collection mit einer bestimmten GUID</font>
		///		oneMember = all_members[Guid]; 
		/// }   
		/// catch(MemberDoesNotExistOrIsNotAccessibleException MDNOIANAE) // <font color="darkgreen">falls das Mitglied nicht existiert</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(MDNOIANAE.Message);	
		/// } 
		/// catch(MemberOfListNotSettableException MOLNSE) // <font color="darkgreen">falls die aggregierte Liste nicht setzbar ist</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(MOLNSE.Message);	
		/// }
		/// catch(Exception e) // <font color="darkgreen">andere Fehler</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(e.Message);	
		/// }
		///</code>
		///</example>
		public VisualFrameworkSubSystem this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object member = m_diction[key];

				// With IndexerThrowsException off, a missing key returns null; the Hashtable
				// indexer itself returns null and does not throw.
				if( member==null && Root().IndexerThrowsException) 
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
			
				return (VisualFrameworkSubSystem)member;
			}
		}

		/// <summary>
		/// Zugriff auf ein Element einer Collection über seinen Index.
		///</summary>
		/// <example>
		/// Beipiel zum Aufruf von this[int Index]
		///<code>
		/// Accounts all_members = new Accounts();
		/// Account oneMember = null;
		/// 
		/// // <font color="darkgreen">Exceptionbehandlung immer mit try-catch!</font>
		/// try
		/// {
		///		// <font color="darkgreen">Ausfüllen der Aggregation</font>
		///		all_members.Init("CosObject.ID &lt; 10100 ORDER_BY CostomerNumber"); 
		///		// <font color="darkgreen">Holen eines Mitglieds der aggregierten Collection an Stelle 0</font>
		///		oneMember = all_members[0]; 
		/// }   
		/// catch(MemberDoesNotExistOrIsNotAccessibleException MDNOIANAE) // <font color="darkgreen">falls der Index nicht existiert</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(MDNOIANAE.Message);	
		/// } 
		/// catch(MemberOfListNotSettableException MOLNSE) // <font color="darkgreen">falls die aggregierte Liste nicht setzbar ist</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(MOLNSE.Message);	
		/// }
		/// catch(Exception e) // <font color="darkgreen">andere Fehler</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(e.Message);	
		/// }
		///</code>
		///</example>
		public VisualFrameworkSubSystem this[int Index]
		{
			get
			{
				int i=-1;
				VisualFrameworkSubSystem member = null;

				// Without an order list, position follows dictionary enumeration order, which is
				// not stable across inserts.
				if(m_orderlist==null)
				{

					VisualFrameworkSubSystemsEnumerator enumerator = this.GetEnumerator();

					while(enumerator.MoveNext())
					{
						i++;
						member =  enumerator.Current;
						if(i==Index)
						{
							return member;
						}
					}
				}
				else
				{
					// Members added after the order list was built are appended in dictionary
					// order, so earlier indices keep their meaning.
					if(Index >=m_orderlist.Count)
					{
						foreach(DictionaryEntry de in m_diction)
						{
							DataObjectBase item = (DataObjectBase)de.Value;
							Guid id = item.Identification();
							// Skipping ids already listed keeps each member at one position; the
							// next free slot is always Count.
							if(!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count, item.Identification());
						}
					}
					if(Index< m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// Goes through the Guid indexer, so a stale id may throw or return null
						// depending on IndexerThrowsException.
						return this[id];
					}
				}

				return null;
			}
		}

		/// <summary>
		/// Gibt den Enumerator für die Aggregation zurück.
		///</summary>
		/// <example>
		/// Beispiel zum Aufruf von GetEnumerator()
		///<code>
		/// Accounts all_members = new Accounts();
		/// 
		/// // <font color="darkgreen">Ausfüllen der Aggregation</font>
		/// all_members.Init("CosObject.ID &lt; 10100 ORDER_BY CostomerNumber"); 
		/// // <font color="darkgreen">Holen des Enumerators der aggregierten Collection</font>
		/// Accounts.AccountsEnumerator myEnumerator = all_members.GetEnumerator(); 
		///</code>
		///</example>
		public VisualFrameworkSubSystems.VisualFrameworkSubSystemsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return  new VisualFrameworkSubSystems.VisualFrameworkSubSystemsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Returns deleted subsystems as a separate read-only collection, or null if none exist.
		/// </summary>
		public VisualFrameworkSubSystems RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			// A null parent and ReadOnly true keep Add from running on the trash view; m_isTrash
			// marks it for Refresh.
			VisualFrameworkSubSystems trash = new VisualFrameworkSubSystems(null, true);
			trash.m_isTrash = true;
			
			trash.Root(this.Root());

			// Uses the same filter, so the database fallback covers the same scope as this
			// collection.
			trash.m_WhereClause = m_WhereClause;

			foreach( object obj in m_trashcan)
			{
				VisualFrameworkSubSystem member = (VisualFrameworkSubSystem)((System.Collections.DictionaryEntry)obj).Value;
				
				if(member != null)
					trash.m_diction.Add(member.Identification(), member);
			}

			// The database is read only when the cache is empty; after that the loaded members are
			// kept in m_trashcan for later calls.
			if(trash.Count == 0)
			{
				try
				{
					trash.Refresh(true);
					foreach( DataObjectBase dataObject in trash)
					{
						m_trashcan[ dataObject.Identification() ] = dataObject;
					}

				}
				catch(Exception e)
				{
					// A failed load is logged and not thrown, so callers see null just as when the
					// trash is empty.
					AlnoLix.Tools.Log.LOG.WriteError(e);
				}
			}

			return ( trash.Count == 0 ? null : trash );
		}

	


		/// <summary>
		/// Bestimmung eines Mitgliedes einer Collection über seinen Namen.
		/// </summary>
		/// <remarks>
		/// Falls der Name nicht gefunden wird, wird die Exception <see cref="AlnoLix.ServerAPI.MemberDoesNotExistOrIsNotAccessibleException"/> geworfen.
		///</remarks>
		/// <example>
		/// Beipiel zum Aufruf von this[string memberName]
		///<code>
		/// Accounts all_members = new Accounts();
		/// // <font color="darkgreen">Exceptionbehandlung immer mit try-catch!</font>
		/// try
		/// {
		///		Account oneMember = null;
		///		// <font color="darkgreen">Ausfüllen der Aggregation</font>
		///		all_members.Init("CosObject.ID &lt; 10100 ORDER_BY CostomerNumber"); 
		///		// <font color="darkgreen">Holen eines Mitglieds der aggregierten Collection über seinen Name</font>
		///		oneMember = all_members["Test"]; 
		/// }   
		/// catch(MemberDoesNotExistOrIsNotAccessibleException MDNOIANAE) // <font color="darkgreen">falls das Mitglied nicht existiert</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(MDNOIANAE.Message);	
		/// } 
		/// catch(MemberOfListNotSettableException MOLNSE) // <font color="darkgreen">falls die aggregierte Liste nicht setzbar ist</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(MOLNSE.Message);	
		/// }
		/// catch(Exception e) // <font color="darkgreen">andere Fehler</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(e.Message);	
		/// }
		///</code>
		///</example>
		public VisualFrameworkSubSystem this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();

				// Name matches without regard to case, and the first match in enumeration order
				// wins.
				VisualFrameworkSubSystem member = Name(memberName);

				if(member==null && Root().IndexerThrowsException) 
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);

				return member;			
			}
		}


		/// <summary>
		/// Überprüft, ob die Collection ein Mitglied mit <b>name</b> enthält.
		///</summary>
		public bool ContainsName(string name)
		{
			return (!(Name(name) == null));
		}

		private VisualFrameworkSubSystem Name(string membername)
		{
			// A null name never matches, so ContainsName(null) is false.
			if(membername == null) return null;

			VisualFrameworkSubSystem member =null;

			VisualFrameworkSubSystemsEnumerator enumMember = this.GetEnumerator();
			while(enumMember.MoveNext())
			{
				member = enumMember.Current;
				if (member != null)
				{
					// ToUpper uses the current culture, so the match can differ between cultures.
					if (member.Name != null && member.Name.ToUpper().Equals(membername.ToUpper()))
					{
						return member;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Gibt den Objekttyp als String "VisualFrameworkSubSystem" aus.
		///</summary>
		public override string ObjectType()
		{
			return "VisualFrameworkSubSystem";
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
		/// <summary>
		/// Typed as DataObjectBase because subsystems can hang under a VisualFramework or under
		/// another subsystem.
		/// </summary>
		internal DataObjectBase Parent
		{
			get
			{
				return m_Parent;
			}
		}



		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column must hold Guid text; anything else throws FormatException before a
			// member is built.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			VisualFrameworkSubSystem newObject = this.Root().Factory.CreateVisualFrameworkSubSystem(id, this, IsReadOnly);
			// A member that is already valid or checked out is not overwritten, so local edits
			// survive a reload.
			if (newObject != null && newObject.IsValid==false && newObject.IsCheckedout==false)
			{
				newObject.Refresh(dr);
			}
			// A row with no StampStatus column or a bad value throws here; the member is still
			// returned, but InitStatus and PostInitialize are skipped.
			try
			{
				EObjectStatus status = (EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
				newObject.InitStatus(status,false);
				newObject.PostInitialize();
			}
			catch(Exception)
			{
				// kein Status Flag vorhanden 
			}
			return newObject;
		}

		/// <summary>
		/// Neues Element zu einer Collection hinzufügen.
		///</summary>
		public VisualFrameworkSubSystem Add()
		{
			return this.Add(Guid.NewGuid());
		}



		/// <summary>
		/// Mitglied mit bestimmter Guid zu einer Collection hinzufügen.
		///</summary>
		public VisualFrameworkSubSystem Add(Guid id)
		{
			OnAccess();
			VisualFrameworkSubSystem newObject = null;

			if (!IsReadOnly)
			{
				newObject = this.Root().Factory.CreateVisualFrameworkSubSystem(id, this, IsReadOnly);
				if(newObject != null)
				{
					newObject.InitStatus(EObjectStatus.New,true);
					// For a nested subsystem the framework id is taken from the parent subsystem,
					// so every level points to the same VisualFramework.
					if (newObject.GetType()== m_Parent.GetType() )
					{
						newObject.IDVisualFramework = ((VisualFrameworkSubSystem)m_Parent).IDVisualFramework;
					}
					else
					{
						newObject.IDVisualFramework = m_Parent.Identification();
					}
					// IDParentSubSystem is set only under another subsystem and is left unset at
					// the top level.
					if (newObject.GetType()== m_Parent.GetType() )
					{
						newObject.IDParentSubSystem = m_Parent.Identification();
					}
					// PostInitialize runs only after both parent ids are set.
					newObject.PostInitialize();
					AddMemberToCollection(newObject);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return newObject;
		}

		/// <summary>
		/// <c>VisualFrameworkSubSystemsEnumerator</c>.
		/// </summary>
		public class VisualFrameworkSubSystemsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;


			/// <summary>
			/// <c>VisualFrameworkSubSystemsEnumerator</c>.
			///</summary>
			public VisualFrameworkSubSystemsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			

			/// <summary>
			/// <c>MoveNext</c>.
			///</summary>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}


			/// <summary>
			/// <c>Current</c>.
			///</summary>
			public VisualFrameworkSubSystem Current
			{
				get
				{
					object tObj = this.baseEnumerator.Current;
					return  (VisualFrameworkSubSystem)((System.Collections.DictionaryEntry)tObj).Value;
				}
			}
			
			#region IEnumerator Members
			public  void Reset ()
			{
				this.baseEnumerator.Reset();
			}

			#endregion
		}

	}
}
