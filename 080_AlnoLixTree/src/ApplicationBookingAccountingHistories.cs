using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree {
	#region Collection class for ApplicationBookingAccountingHistory
	/// <summary>
	/// A strongly-typed collection of <see cref="AlnoLix.Tree.ApplicationBookingAccountingHistory"/> instances. 
	/// </summary>
	public class ApplicationBookingAccountingHistories : System.Collections.DictionaryBase {
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal ApplicationBookingAccountingHistories() {
			// The dictionary field points at this instance, so adds and lookups use the base
			// dictionary storage.
			this.m_diction = this;
		}

		/// <summary>
		/// Keys are int stamp versions, so the key is looked up as an int; a key outside the int
		/// range is never present.
		/// </summary>
		public bool Contains(long key) {
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// Clears the collection of all cached members.  
		/// </summary>
 		public new void Clear() {
		}
		
		#region Init
		/// <summary>
		/// Initialises the collection with the values from the database.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent) {
			m_Root=root;
			// A null parent keeps any parent set earlier.
			if (Parent!=null)
				m_Parent=Parent;
				
			InitializeCollection();
		}
		#endregion

		#region Collection operations
		/// <summary>
		/// Lazy load the collection.
		/// </summary>
		protected virtual bool InitializeCollection() {
			// Members load only while empty, so repeated Init calls do not duplicate them.
			if (Count==0) {
				GetMembers();
				return true;
			}
			
			return false;
		}
		#endregion
		
		#region Members
		
		private void GetMembers() {
			
			try {
				DataTable dt=m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ApplicationBookingAccountingHistory newMember;
				foreach (DataRow dr in dt.Rows) {	
					newMember = CreateMember(dr);
					if (newMember!=null)
						AddMemberToCollection(newMember);
				}
			}
			catch (Exception ex) {
				// Rethrowing this way resets the stack trace to this method.
				throw ex;
			}
		}
		
		internal void AddMemberToCollection(ApplicationBookingAccountingHistory Obj) {
			// A duplicate stamp version makes Add throw and stops the load.
			this.m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Retrieves a member history object by the specified index.
		/// </summary>
		public ApplicationBookingAccountingHistory this[int index] {
			get {
				int i = -1;
				ApplicationBookingAccountingHistory o = null;
				ApplicationBookingAccountingHistoriesEnumerator Enum = GetEnumerator();
				while (Enum.MoveNext()) {
					i++;
					o = Enum.Current;
					if (i == index) {
						return o;
					}
				}
				return null;
			}
		}

		private new ApplicationBookingAccountingHistoriesEnumerator GetEnumerator() {
      		return new ApplicationBookingAccountingHistoriesEnumerator(base.GetEnumerator());
    	}

		/// <summary>
		/// Retrieves a member history object based on the timestamp.
		/// </summary>
		public ApplicationBookingAccountingHistory this[DateTime Index] {
			get {
				return TimeStamp(Index);
				}
			}

		/// <summary>
		/// Only an exact timestamp match is returned, the first found in enumeration order.
		/// </summary>
		private ApplicationBookingAccountingHistory TimeStamp(DateTime TimeStamp) {
			ApplicationBookingAccountingHistory member=null;

			ApplicationBookingAccountingHistoriesEnumerator posEnum = GetEnumerator();
			while(posEnum.MoveNext()) {
				member = posEnum.Current;
				if (member!=null )
					if (member.StampTime.Equals(TimeStamp))
						return member;
			}

			return null;
		}

		#endregion

		#region Version

		/// <summary>
		/// Retrieves a member history object based on its version.
		/// </summary>
		public ApplicationBookingAccountingHistory GetHistoryByVersion(int Version) { 
			ApplicationBookingAccountingHistory member=null;

			ApplicationBookingAccountingHistoriesEnumerator posEnum = GetEnumerator();
			while(posEnum.MoveNext()){
				member = posEnum.Current;
				// A null member here would throw, unlike the timestamp search which skips nulls.
				if (member.StampVersion==Version)
					return member;
			}

			return null;
		}

		#endregion
		
		#region Create Member
		/// <summary>
		/// Creates an <see cref="AlnoLix.Tree.ApplicationBookingAccountingHistory"/> instance.
		/// </summary>
    		protected internal ApplicationBookingAccountingHistory CreateMember(DataRow dr) {
      			ApplicationBookingAccountingHistory o = this.m_Root.Factory.CreateApplicationBookingAccountingHistory(m_Root, m_Parent);
			if (o!=null) {
				// Only the stamp data is read from the row; the rest loads on later access.
				o.RefreshStamp(dr);
			}
      			return o;
    		}

		#endregion
		#region Enumerator
		/// <summary>
		/// An enumerator
		/// </summary>
		public class ApplicationBookingAccountingHistoriesEnumerator{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// An enumerator
			/// </summary>
      		public ApplicationBookingAccountingHistoriesEnumerator(IEnumerator baseEnum) {
        		this.baseEnumerator = baseEnum;
      		}

			/// <summary>
			/// Moves to the next item in the enumerator
			/// </summary>
			public bool MoveNext() {
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Returns the next item in the enumerator
			/// </summary>
      		public ApplicationBookingAccountingHistory Current {
				get {
					object current = baseEnumerator.Current;
					return (ApplicationBookingAccountingHistory) ((DictionaryEntry) current).Value;
				}
			}

			/// <summary>
			/// Resets the enumerator
			/// </summary>
			public void Reset() {
				baseEnumerator.Reset();
			}
		}

		#endregion
	}
	#endregion
}
