using System;
using System.Collections;
using System.Data;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Logging;
using AlnoLix.Tools;
using AlnoLix.Tools.Base;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Aggregiert Änderungshistorien zu Objekten der Komponente Main.VisualFramework.VisualFrameworkUserSettings. 
	///</summary>
	/// <remarks>
	/// Diese Aggregation ist unsortiert implementiert.
	///</remarks>
	public class VisualFrameworkUserSettingHistories: DictionaryBase
	{
		/// <summary>
		/// m_diction is this collection seen as IDictionary, so Add and Contains go through
		/// DictionaryBase and its Hashtable.
		/// </summary>
		private IDictionary m_diction;
		private Tree.Root m_Root;
		private DataObjectBase m_Parent;

		internal VisualFrameworkUserSettingHistories()
		{	
			// Every read and write in this class goes through m_diction, so it must point at this
			// instance before Init runs.
			m_diction = this;
		}

		/// <summary>
		/// Prüft ob der Key in der Aggregation vorhanden ist
		/// </summary>
		public bool Contains(long key)
		{
			// Keys are int stamp versions, so a long key is looked up as the matching int key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// Leert eine Aggregation
		/// </summary>
		public void Clear()
		{
		}

		/// <summary>
		/// Hilfsroutine zum Vorbelegen einer neuen Aggregation
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent leaves any earlier parent in place, and GetMembers dereferences
			// m_Parent, so the first Init needs a non-null parent.
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}

		/// <summary>
		/// Füllt die Aggregation.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Loads only while empty; Clear does not empty the collection, so a second Init does
			// not reload.
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		private void GetMembers()
		{
			try
			{
				// The parent id is passed upper-cased, in the same form the other lookups in this
				// file send to the database.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					VisualFrameworkUserSettingHistory member = CreateMember(dr);
					if (member != null)
					{
						AddMemberToCollection(member);
					}
				}
			}
			catch(Exception e)
			{
				// Rethrowing with "throw e" resets the stack trace to this method.
				throw e;
			}
		}

		internal void AddMemberToCollection(VisualFrameworkUserSettingHistory Obj)
		{
			// Keyed by StampVersion, so two rows with the same version make Add throw
			// ArgumentException and stop the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Zugriff auf ein Element einer Collection über seinen Index.
		///</summary>
		/// <example>
		/// Beipiel zum Aufruf von this[int Index]
		///<code>
		/// Accounters all_members = new Accounters();
		/// Accounter oneMember = null;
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
		public VisualFrameworkUserSettingHistory this[int index]
		{
			get
			{
				// Position follows Hashtable order, which is not the load order; an index out of
				// range returns null and does not throw.
				int i = -1;
				VisualFrameworkUserSettingHistory member = null;
				VisualFrameworkUserSettingHistoriesEnumerator enumerator = this.GetEnumerator();
				while (enumerator.MoveNext())
				{
					i++;
					member = enumerator.Current;
					if (i == index)
					{
						return member;
					}
				}
				return null;
			}
		}

		private VisualFrameworkUserSettingHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkUserSettingHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Zugriff auf ein Element einer Collection über seinen TimeStamp.
		///</summary>
		/// <example>
		/// Beipiel zum Aufruf von this[string name]
		///<code>
		/// AccountTypes all_members = new AccountTypes();
		/// AccountType oneMember = null;
		/// 
		/// // <font color="darkgreen">Exceptionbehandlung immer mit try-catch!</font>
		/// try
		/// {
		///		// <font color="darkgreen">Ausfüllen der Aggregation</font>
		///		all_members.Init("CosObject.ID &lt; 10100 ORDER_BY CostomerNumber"); 
		///		// <font color="darkgreen">Holen eines Mitglieds der aggregierten Collection an Stelle 0</font>
		///		oneMember = all_members["test"]; 
		/// }   
		/// catch(MemberDoesNotExistOrIsNotAccessibleException MDNOIANAE) // <font color="darkgreen">falls der Index nicht existiert</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(MDNOIANAE.Message);	
		/// } 
		/// catch(Exception e) // <font color="darkgreen">andere Fehler</font>
		/// {
		///		System.Windows.Forms.MessageBox.Show(e.Message);	
		/// }
		///</code>
		///</example>
		public VisualFrameworkUserSettingHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		private VisualFrameworkUserSettingHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkUserSettingHistory member = null;
			VisualFrameworkUserSettingHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				member = enumerator.Current;
				if (member != null)
				{
					// Exact DateTime equality, including ticks; a timestamp that has lost
					// precision will not match.
					if (member.StampTime.Equals(TimeStamp))
					{
						return member;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// A linear scan; a member that is null would throw here, while the timestamp search skips
		/// null members.
		/// </summary>
		public VisualFrameworkUserSettingHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkUserSettingHistory member = null;
			VisualFrameworkUserSettingHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				member = enumerator.Current;
				if (member.StampVersion == Version)
				{
					return member;
				}
			}
			return null;
		}

		protected internal VisualFrameworkUserSettingHistory CreateMember(DataRow dr)
		{
			VisualFrameworkUserSettingHistory newObject = m_Root.Factory.CreateVisualFrameworkUserSettingHistory(m_Root, m_Parent);
			// RefreshStamp is only called on a non-null member, and GetMembers drops a null
			// result.
			if (newObject != null)
			{
				newObject.RefreshStamp(dr);
			}
			return newObject;
		}

		/// <summary>
		/// <c>VisualFrameworkUserSettingHistoriesEnumerator</c>.
		/// </summary>
		public class VisualFrameworkUserSettingHistoriesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			

			/// <summary>
			/// <c>VisualFrameworkUserSettingHistoriesEnumerator</c>.
			///</summary>
			public VisualFrameworkUserSettingHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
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
			public VisualFrameworkUserSettingHistory Current
			{
				get
				{
					object tObj = this.baseEnumerator.Current;
					// Every entry of the underlying dictionary must hold a
					// VisualFrameworkUserSettingHistory, or this cast fails.
					return  (VisualFrameworkUserSettingHistory)((System.Collections.DictionaryEntry)tObj).Value;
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
