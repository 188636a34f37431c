using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree {
	#region Single history class for ApplicationBookingStore
	/// <summary>
	/// History class for the object <see cref="AlnoLix.Tree.ApplicationBookingStore"/>.  
	/// </summary>
	/// <seealso cref="AlnoLix.Tree.ApplicationBookingStore"/>
	public class ApplicationBookingStoreRegisterredRolePermissionHistory : HistoryBase {
		private Guid m_ID;
		private Guid m_IDRolePerm;
		private Guid	m_IDRegisterredApplication;

		/// <summary>
		/// Fields are filled lazily by the base on first property access, not in the constructor.
		/// </summary>
		internal ApplicationBookingStoreRegisterredRolePermissionHistory(DataObjectBase Parent) : base(Parent) {}

		#region Refresh
		/// <summary>
		/// Each column is converted by its name, so a row without one of these three columns
		/// throws.
		/// </summary>
		internal override void RefreshMember(DataRow dr) {
			m_ID	= DWConvertion.ToGuid(dr["ID"]);
			m_IDRolePerm	= DWConvertion.ToGuid(dr["IDRolePerm"]);
			m_IDRegisterredApplication	= DWConvertion.ToGuid(dr["IDRegisterredApplication"]);
		}
		#endregion

   		#region Object Property Interface
			/// <summary>
			/// This property has the following database properties.<br>IsRequired: True</br><br>Type: Guid</br><br>Size: 0</br><br>Scale: 0</br>
			/// </summary>
			public Guid ID {
				get{
					if (!Loaded) GetMembers();
					return m_ID;
				}
			}
			/// <summary>
			/// This property has the following database properties.<br>IsRequired: True</br><br>Type: Guid</br><br>Size: 0</br><br>Scale: 0</br>
			/// </summary>
			public Guid IDRolePerm {
				get{
					if (!Loaded) GetMembers();
					return m_IDRolePerm;
				}
			}
			/// <summary>
			/// This property has the following database properties.<br>IsRequired: True</br><br>Type: Guid</br><br>Size: 0</br><br>Scale: 0</br>
			/// </summary>
			public Guid IDRegisterredApplication {
				get{
					if (!Loaded) GetMembers();
					return m_IDRegisterredApplication;
				}
			}
   		#endregion
			
	}
	#endregion

	#region Collection class for ApplicationBookingStore
	/// <summary>
	/// A strongly-typed collection of <see cref="AlnoLix.Tree.ApplicationBookingStorePreferredRoleHistory"/> instances. 
	/// </summary>
	public class ApplicationBookingStorePreferredRoleHistories : System.Collections.DictionaryBase {
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// The dictionary field points at this instance itself, so adds and lookups go through the
		/// base dictionary storage.
		/// </summary>
		internal ApplicationBookingStorePreferredRoleHistories() {
			this.m_diction = this;
		}

		/// <summary>
		/// Keys are stamp versions stored as ints, so a long key is looked up as the matching
		/// int key; a key outside the int range is never present.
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
			// A null parent keeps any parent set earlier; loading then needs a parent already set.
			m_Root=root;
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
			// Members load only while empty, so a second Init does not reload or duplicate them.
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
				// History rows are selected by the parent's type and its upper-cased ID text.
				DataTable dt=m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ApplicationBookingStorePreferredRoleHistory newMember;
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
		
		internal void AddMemberToCollection(ApplicationBookingStorePreferredRoleHistory Obj) {
			// Entries are keyed by stamp version, so two rows with the same version make Add throw
			// and stop the load.
			this.m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Retrieves a member history object by the specified index.
		/// </summary>
		public ApplicationBookingStorePreferredRoleHistory this[int index] {
			// Position follows the hashtable's enumeration order, not version or time order.
			get {
				int i = -1;
				ApplicationBookingStorePreferredRoleHistory o = null;
				ApplicationBookingStorePreferredRoleHistoriesEnumerator Enum = GetEnumerator();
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

		private new ApplicationBookingStorePreferredRoleHistoriesEnumerator GetEnumerator() {
      		return new ApplicationBookingStorePreferredRoleHistoriesEnumerator(base.GetEnumerator());
    	}

		/// <summary>
		/// Retrieves a member history object based on the timestamp.
		/// </summary>
		public ApplicationBookingStorePreferredRoleHistory this[DateTime Index] {
			get {
				return TimeStamp(Index);
				}
			}

		/// <summary>
		/// The timestamp must match exactly, including ticks and kind; the first match is returned.
		/// </summary>
		private ApplicationBookingStorePreferredRoleHistory TimeStamp(DateTime TimeStamp) {
			ApplicationBookingStorePreferredRoleHistory member=null;

			ApplicationBookingStorePreferredRoleHistoriesEnumerator posEnum = GetEnumerator();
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
		public ApplicationBookingStorePreferredRoleHistory GetHistoryByVersion(int Version) { 
			ApplicationBookingStorePreferredRoleHistory member=null;

			ApplicationBookingStorePreferredRoleHistoriesEnumerator posEnum = GetEnumerator();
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
		/// Creates an <see cref="AlnoLix.Tree.ApplicationBookingStorePreferredRoleHistory"/> instance.
		/// </summary>
    		protected internal ApplicationBookingStorePreferredRoleHistory CreateMember(DataRow dr) {
      			ApplicationBookingStorePreferredRoleHistory o = this.m_Root.Factory.CreateApplicationBookingStorePreferredRoleHistory(m_Root, m_Parent);
			if (o!=null) {
				// Only the stamp data is read from the row; the full values load later on property
				// access.
				o.RefreshStamp(dr);
			}
      			return o;
    		}

		#endregion
		#region Enumerator
		/// <summary>
		/// An enumerator
		/// </summary>
		public class ApplicationBookingStorePreferredRoleHistoriesEnumerator{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// An enumerator
			/// </summary>
      		public ApplicationBookingStorePreferredRoleHistoriesEnumerator(IEnumerator baseEnum) {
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
      		public ApplicationBookingStorePreferredRoleHistory Current {
				get {
					object current = baseEnumerator.Current;
					return (ApplicationBookingStorePreferredRoleHistory) ((DictionaryEntry) current).Value;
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
