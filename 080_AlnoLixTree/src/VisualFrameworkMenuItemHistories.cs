using System;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Exceptions;


namespace AlnoLix.Tree
{
	#region Collection class

	/// <summary>
	///	VisualFrameworkMenuItemHistories collection holds the histories of a DIWA object {Business Tier}.
	/// Inherits from DictionaryBase; the histories are keyed by their stamp version.
	/// </summary>
	public class VisualFrameworkMenuItemHistories : DictionaryBase
	{
		#region Attributen

		/// <summary>
		/// Points at this same instance, so Contains and AddMemberToCollection go through the
		/// non-generic IDictionary view of the DictionaryBase.
		/// </summary>
		private System.Collections.IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		#endregion

		#region Constructors

		/// <summary>
		/// Use the Init method to initialize this collection.
		/// </summary>
		internal VisualFrameworkMenuItemHistories ()
		{
			// Must be set before any member is added, because every dictionary access in this
			// class goes through m_diction.
			this.m_diction = this;
		}

		#endregion

		/// <summary>
		/// Keys are int stamp versions, so a long key is looked up as the matching int key.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		// Hide base class method
		public new void Clear()
		{
		}

		#region public member functions

		/// <summary>
		/// A null Parent leaves any earlier m_Parent in place. GetMembers dereferences m_Parent, so
		/// the first Init needs a parent.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if ( Parent != null )
				m_Parent = Parent;

			// Loading only happens while the collection is empty, so calling Init again on a
			// filled collection does not reload it.
			InitializeCollection();
		}


		/// <summary>
		/// Returns true only when this call loaded the members. A collection that already has
		/// entries is left as it is.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			if(this.Count == 0)
			{
				this.GetMembers();
				return true;
			}
			else
				return false;
		}


		/// <summary>
		/// Retrieves all histories.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// History rows are selected by the parent's object type and its upper-cased
				// identification text, so the stored IDs must also be upper case.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType (), m_Parent.Identification ().ToString ().ToUpper ());

				VisualFrameworkMenuItemHistory VisualFrameworkMenuItemHistory;
				foreach ( DataRow dr in dt.Rows ) 
				{
					VisualFrameworkMenuItemHistory = CreateMember(dr);

					if ( VisualFrameworkMenuItemHistory != null) 
					{
						this.AddMemberToCollection(VisualFrameworkMenuItemHistory);
					}
				}
			}		
			catch (Exception ex)
			{
				// Rethrowing with "throw ex" restarts the stack trace here.
				throw ex;
			}
		}


		/// <summary>
		/// Add a <c>VisualFrameworkMenuItemHistory</c> object to the collection of members. 
		/// </summary>
		/// <param name="Obj">VisualFrameworkMenuItemHistory to insert into member collection.</param>
		internal void AddMemberToCollection (VisualFrameworkMenuItemHistory Obj)
		{
			// Two histories with the same StampVersion make Hashtable.Add throw ArgumentException,
			// which ends the whole load in GetMembers.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		#endregion


		#region Getters and enumerators

		/// <summary>
		/// Returns the VisualFrameworkMenuItemHistory at the specified position.
		/// </summary>
		public VisualFrameworkMenuItemHistory this[int index] 
		{
			// Positional access walks the hashtable from the start, so each call is O(n) and the
			// order follows hash order, not version or time.
			get 
			{
				int i = -1;

				VisualFrameworkMenuItemHistory VisualFrameworkMenuItemHistory = null;

				VisualFrameworkMenuItemHistories.VisualFrameworkMenuItemHistoriesEnumerator enu = this.GetEnumerator();
				while (enu.MoveNext ()) 
				{
					i++;
					VisualFrameworkMenuItemHistory = enu.Current;
					if ( i == index )
						return VisualFrameworkMenuItemHistory;
				}

				// An index that is negative or past the end gives null instead of throwing.
				return null;
			}
		}


		/// <summary>
		/// Returns a CSLA safe VisualFrameworkMenuItemHistories enumerator used by foreach.
		/// </summary>
		/// <returns>Enumerator</returns>
		private VisualFrameworkMenuItemHistories.VisualFrameworkMenuItemHistoriesEnumerator GetEnumerator() 
		{
			return new VisualFrameworkMenuItemHistories.VisualFrameworkMenuItemHistoriesEnumerator(base.GetEnumerator());
		}


		/// <summary>
		/// Returns the history in the history collection with the specified timestamp.
		/// </summary>
		/// <param name="Index">The timestamp of the history to retrieve.</param>
		/// <returns>VisualFrameworkMenuItemHistory</returns>
		public VisualFrameworkMenuItemHistory this[System.DateTime Index] 
		{
			get 
			{
				// Matching on an exact DateTime means a timestamp that differs even by ticks
				// returns null.
				return TimeStamp(Index);
			}
		}


		/// <summary>
		/// Returns the history in the history collection with the specified timestamp.
		/// </summary>
		/// <param name="TimeStamp">The timestamp of the history to retrieve.</param>
		/// <returns>VisualFrameworkMenuItemHistory</returns>
		private VisualFrameworkMenuItemHistory TimeStamp(DateTime TimeStamp) 
		{
			VisualFrameworkMenuItemHistory VisualFrameworkMenuItemHistory = null;

			VisualFrameworkMenuItemHistories.VisualFrameworkMenuItemHistoriesEnumerator enu = this.GetEnumerator();
			while (enu.MoveNext ()) 
			{
				VisualFrameworkMenuItemHistory = enu.Current;

				if ( VisualFrameworkMenuItemHistory != null )
				{
					// Uses DateTime equality on ticks, so the Kind of the DateTime is ignored.
					if ( VisualFrameworkMenuItemHistory.StampTime.Equals(TimeStamp) )
						return VisualFrameworkMenuItemHistory;
				}
			}

			return null;
		}




		/// <summary>
		/// Returns the history in the history collection with the specified version.
		/// </summary>
		/// <param name="Version">The version of the history to retrieve.</param>
		/// <returns>VisualFrameworkMenuItemHistory</returns>
		public VisualFrameworkMenuItemHistory GetHistoryByVersion(int Version) 
		{
			VisualFrameworkMenuItemHistory VisualFrameworkMenuItemHistory = null;

			VisualFrameworkMenuItemHistories.VisualFrameworkMenuItemHistoriesEnumerator enu = this.GetEnumerator();
			while (enu.MoveNext ()) 
			{
				VisualFrameworkMenuItemHistory = enu.Current;
				
				// Scans linearly even though StampVersion is the key. The int is compared with
				// StampVersion after numeric widening.
				if ( VisualFrameworkMenuItemHistory.StampVersion == Version )
					return VisualFrameworkMenuItemHistory;
			}

			return null;
		}



		#endregion


		/// <summary>
		/// Returns a new instance of VisualFrameworkMenuItemHistory and initialize it with the DataRow.
		/// </summary>
		/// <param name="dr">Datarow to initialize member</param>
		/// <returns>VisualFrameworkMenuItemHistory</returns>
		protected internal VisualFrameworkMenuItemHistory CreateMember(DataRow dr)
		{
			// The factory may return null. GetMembers then skips that row.
			VisualFrameworkMenuItemHistory VisualFrameworkMenuItemHistory = m_Root.Factory.CreateVisualFrameworkMenuItemHistory(m_Root, m_Parent);
			if (VisualFrameworkMenuItemHistory != null)
			{
				// Only the stamp data from the row is applied here. Everything else is loaded
				// separately.
				VisualFrameworkMenuItemHistory.RefreshStamp(dr);
			}
			return VisualFrameworkMenuItemHistory;
		}

		#region Inner Enumerator

		/// <summary>
		/// CSLA safe VisualFrameworkMenuItemHistory enumerator
		/// </summary>
		public class VisualFrameworkMenuItemHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public VisualFrameworkMenuItemHistoriesEnumerator (IEnumerator baseEnum) 
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext () 
			{
				return this.baseEnumerator.MoveNext ();
			}

			/// <summary>
			/// Return current VisualFrameworkMenuItemHistory object.
			/// </summary>
			public VisualFrameworkMenuItemHistory Current 
			{
				get 
				{
					object temp = this.baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry pairs, so the history object is
					// the Value and not the key.
					return (VisualFrameworkMenuItemHistory) ((DictionaryEntry) (temp)).Value;
				}
			}

			public void Reset () 
			{ 
				this.baseEnumerator.Reset ();
			}
		}

		#endregion

	}

	#endregion
}
