using System.Collections;
using System.Data;
using System;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Contains all history inforamtions for all Model objects hold in database.
	/// </summary>
	public class ModelHistories : System.Collections.DictionaryBase
	{
		
		// To speed up access to some dictionary members
		private IDictionary m_diction = null;
		
		// Parent Root
		private AlnoLix.Tree.Root m_Root;
		
		// Parent instance object
		private DataObjectBase m_Parent;
		
		
		#region internal collection members
		// *****************************************************************************
		// Collection members holding collection member rows
		// *****************************************************************************
		
		/// <summary>
		/// Constructor
		/// </summary>
		internal ModelHistories()
		{
			m_diction = this;
		}
		
		#endregion
		
		#region Enumerator and extended properties to retrieve data
		/// <summary>
		/// Check if Key exists in collection
		/// </summary>
		/// <param name="key">key to proof</param>
		/// <returns>true, if key exists</returns>
		public bool Contains(long key)
		{
			// Keys are int stamp versions, so a long key is looked up as the matching int key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		/// <summary>
		/// Removes all stamps from list.
		/// </summary>
		public void Clear()
		{
		}
		
		/// <summary>
		/// Initializes collection with Root and Parent objects.
		/// All access to information is virtual to have the possibility to load
		/// all parts together or lasy loading on access.
		/// </summary>
		/// <param name="root">Parent object Root</param>
		/// <param name="Parent">Parent database instance object</param>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		
		/// <summary>
		/// Initializes collection members
		/// </summary>
		/// <returns>true on success</returns>
		protected virtual bool InitializeCollection()
		{
			// Loads from the server only while the collection is empty. Calling Init again on a
			// loaded collection does nothing.
			if (this.Count == 0)
			{
				this.GetMembers();
				return true;
			}
			return false;
		}
		
		/// <summary>
		/// Requests from database and holds member information into members.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// Needs Init to have set a parent; with a null parent this throws.
				System.Data.DataTable data = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (System.Data.DataRow dr in data.Rows)
				{
					ModelHistory member = CreateMember(dr);
					if (member != null)
					{
						AddMemberToCollection(member);
					}
				}
			}
			catch (System.Exception exc)
			{
				// Rethrowing this way resets the exception's stack trace.
				throw exc;
			}
			
		}
		
		/// <summary>
		/// Adds a history instance into collection
		/// </summary>
		/// <param name="Obj">History instance of ModelHistory</param>
		internal void AddMemberToCollection(ModelHistory Obj)
		{
			// Hashtable.Add throws if two rows share the same StampVersion.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		
		/// <summary>
		/// Index access to collection of histories
		/// </summary>
		public ModelHistory this[int index]
		{
			// Order follows hashtable enumeration, which is not guaranteed to be version order.
			get
			{
				int i = -1;
				ModelHistory model = null;
				var enumer = GetEnumerator();
				while (enumer.MoveNext())
				{
					i = i + 1;
					model = enumer.Current;
					if (i == index)
					{
						return model;
					}
				}
				return null;
			}
		}
		
		/// <summary>
		/// Access to enumerator on this collection
		/// </summary>
		/// <returns></returns>
		private ModelHistoriesEnumerator GetEnumerator()
		{
			return new ModelHistoriesEnumerator(base.GetEnumerator());
		}
		
		/// <summary>
		/// Access to a particular history instance by time stamp.
		/// </summary>
		public ModelHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		/// <summary>
		/// Access to a history instance by time stamp
		/// </summary>
		/// <param name="TimeStamp"></param>
		/// <returns></returns>
		private ModelHistory TimeStamp(DateTime TimeStamp)
		{
			ModelHistory model = null;
			var enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				model = enumer.Current;
				if (model != null)
				{
					// Requires an exact DateTime match, including ticks and Kind.
					if (model.StampTime.Equals(TimeStamp))
					{
						return model;
					}
				}
			}
			return null;
		}
		
		/// <summary>
		/// Request a history instance by version number
		/// </summary>
		/// <param name="Version">version number (action number)</param>
		/// <returns></returns>
		public ModelHistory GetHistoryByVersion(int Version)
		{
			ModelHistory model = null;
			var enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				model = enumer.Current;
				// Unlike the timestamp search, this does not skip null members.
				if (model.StampVersion == Version)
				{
					return model;
				}
			}
			return null;
		}
		
		/// <summary>
		/// Creates a new ModelHistory instance bound to the history collection.
		/// </summary>
		/// <param name="dr">Data row read from database.</param>
		/// <returns>a new instance</returns>
		internal protected ModelHistory CreateMember(System.Data.DataRow dr)
		{
			ModelHistory mdlHistory = m_Root.Factory.CreateModelHistory(m_Root, m_Parent);
			if (mdlHistory != null)
			{
				mdlHistory.RefreshStamp(dr);
			}
			return mdlHistory;
		}
		
		// *************************************************************
		// Enumerator implementation
		// *************************************************************
		
		/// <summary>
		/// Enhancement of System.Collections.IEnumerator for typed access
		/// on enumerating ModelHistory members
		/// </summary>
		public class ModelHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public ModelHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Typed access to current enumerated ModelHistory object.
			/// </summary>
			public ModelHistory Current
			{
				get
				{
					System.Collections.DictionaryEntry entry = (System.Collections.DictionaryEntry)this.baseEnumerator.Current;
					return (ModelHistory)entry.Value;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		
		#endregion
	}
}
