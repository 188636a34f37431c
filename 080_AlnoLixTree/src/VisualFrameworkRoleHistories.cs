/*
 * Loads and indexes the history snapshots of one parent object as VisualFrameworkRoleHistory
 * entries keyed by StampVersion. Init stores the root and parent and loads while the collection is
 * empty. The root's data layer is asked for history rows by the parent's type and upper-cased id.
 * Each row becomes a member through the root's factory, with its stamp fields refreshed. Entries
 * are then found by position, exact stamp time or version, each by a linear walk.
 */
using System;
using System.Data;

namespace AlnoLix.Tree
{


	/// <summary>
	/// Summary description for VisualFrameworkRoleHistories.
	/// </summary>
	public class VisualFrameworkRoleHistories : System.Collections.DictionaryBase
	{



		#region Properties


		#region IObjectHistory Members

		/// <summary>
		/// Points at this instance, so inserts go through DictionaryBase's IDictionary
		/// implementation and its hooks.
		/// </summary>
		private System.Collections.IDictionary m_diction;

		internal VisualFrameworkRoleHistories()
		{
			m_diction = this;
		}

		/// <summary>
		/// The range check returns false for a long outside int's range before the cast, so such a
		/// value cannot wrap onto an existing key.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key); 
		}



		#endregion

		public void Clear()
		{
		}



		private Root m_Root;
		private DataObjectBase  m_Parent;

		/// <summary>
		/// A null Parent keeps any earlier parent. GetMembers reads the parent's type and id, so a
		/// parent must be set by the time the load runs.
		/// </summary>
		public	void Init(Root root
				,DataObjectBase  Parent)
		{
			m_Root = root;
			if(Parent!=null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}




		//Deferred loading
		protected virtual bool InitializeCollection()
		{
			// Loads only while empty, so a second Init on a filled collection does not reload. The
			// result says whether a load ran.
			if (Count == 0)
			{
				GetMembers();
				return true;
			}

			return false;
		}

		private	void GetMembers()
		{
			try
			{
				DataTable dt;
				VisualFrameworkRoleHistory Obj;
				dt= m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());				
				
				// A null from CreateMember is skipped. A second member with an equal StampVersion
				// makes the dictionary throw ArgumentException, which the catch rethrows.
				foreach (DataRow dr in dt.Rows) 
				{
					Obj = CreateMember(dr);
					if (Obj != null)
					{
						//Add object to the collection
						AddMemberToCollection(Obj);
					}
				}

			}


			catch (Exception ex)
			{
				throw ex;
			}

		}



		internal void AddMemberToCollection(VisualFrameworkRoleHistory Obj)
		{
			m_diction.Add(Obj.StampVersion,Obj);
		}



		/// <summary>
		/// Position follows the dictionary's enumeration order, which need not match version order.
		/// An index past the end returns null.
		/// </summary>
		public VisualFrameworkRoleHistory this[int index]
		{
			get
			{
				int i = -1;
				VisualFrameworkRoleHistory fObj = null;
				VisualFrameworkRoleHistoriesEnumerator enu = GetEnumerator();
				while(enu.MoveNext())
				{
					i+=1;
					fObj = enu.Current;
					if (i == index)
					{
						return fObj;
					}
				}
				return null;
			}
		}

		new private VisualFrameworkRoleHistories.VisualFrameworkRoleHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkRoleHistoriesEnumerator(base.GetEnumerator());
		}
		#endregion
		public VisualFrameworkRoleHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		/// <summary>
		/// Returns the first entry whose StampTime equals the argument exactly by DateTime.Equals.
		/// A time between two stamps yields null, not the nearest one.
		/// </summary>
		private VisualFrameworkRoleHistory TimeStamp(DateTime  TimeStamp)
		{
			VisualFrameworkRoleHistory Obj= null;

			VisualFrameworkRoleHistoriesEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				Obj = enu.Current;
				if (Obj!= null)
				{
					if (Obj.StampTime.Equals(TimeStamp))
					{
						return Obj;
					}
				}
			}

			return null;
		}
		#region Methods

		/// <summary>
		/// Return an object base on the version of the Master object 
		/// </summary>

		public VisualFrameworkRoleHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkRoleHistory Obj= null;

			VisualFrameworkRoleHistoriesEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				Obj = enu.Current;
				if (Obj.StampVersion == Version)
				{
					return Obj;
				}
			}

			return null;
		}

		#endregion

		/// <summary>
		/// The factory builds a snapshot bound to this root and parent; RefreshStamp then fills its
		/// stamp fields from the row.
		/// </summary>
		protected internal VisualFrameworkRoleHistory CreateMember(DataRow dr)
		{
			VisualFrameworkRoleHistory fObj ;
			fObj = m_Root.Factory.CreateVisualFrameworkRoleHistory(m_Root,m_Parent);

			//Refresh the data of the object 
			if (fObj!= null)
			{
				fObj.RefreshStamp(dr);
			}
			return fObj;

		}

		public class VisualFrameworkRoleHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator ;

			public VisualFrameworkRoleHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			/// <summary>
			/// The DictionaryEntry value is cast to VisualFrameworkRoleHistory, which throws for a
			/// value of any other type.
			/// </summary>
			public  VisualFrameworkRoleHistory Current
			{
				get
				{
					object firstValue ;
					System.Collections.DictionaryEntry entry;
					firstValue = this.baseEnumerator.Current;
					entry = (System.Collections.DictionaryEntry)firstValue;
					return (VisualFrameworkRoleHistory)(entry.Value);
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();

			}
		}



	}
}
