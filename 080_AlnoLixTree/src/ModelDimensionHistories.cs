using System.Collections;
using System.Data;
using System;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Contains all history inforamtions for all ModelDimension objects hold in database.
	/// </summary>
	public class ModelDimensionHistories : System.Collections.DictionaryBase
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
		internal ModelDimensionHistories()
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
			// Members are fetched only once; Clear does not empty the list, so a reload cannot
			// happen.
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
				// m_Parent must be set by Init before this call.
				System.Data.DataTable data = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (System.Data.DataRow dr in data.Rows)
				{
					ModelDimensionHistory member = CreateMember(dr);
					if (member != null)
					{
						AddMemberToCollection(member);
					}
				}
			}
			catch (System.Exception exc)
			{
				// Rethrowing this way resets the stack trace.
				throw exc;
			}
			
		}
		
		/// <summary>
		/// Adds a history instance into collection
		/// </summary>
		/// <param name="Obj">History instance of ModelDimensionHistory</param>
		internal void AddMemberToCollection(ModelDimensionHistory Obj)
		{
			// A duplicate StampVersion throws ArgumentException.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		
		/// <summary>
		/// Index access to collection of histories
		/// </summary>
		public ModelDimensionHistory this[int index]
		{
			// Linear walk in hashtable order. A negative or out-of-range index gives null.
			get
			{
				int i = -1;
				ModelDimensionHistory model = null;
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
		private ModelDimensionHistoriesEnumerator GetEnumerator()
		{
			return new ModelDimensionHistoriesEnumerator(base.GetEnumerator());
		}
		
		/// <summary>
		/// Access to a particular history instance by time stamp.
		/// </summary>
		public ModelDimensionHistory this[DateTime Index]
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
		private ModelDimensionHistory TimeStamp(DateTime TimeStamp)
		{
			ModelDimensionHistory model = null;
			var enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				model = enumer.Current;
				if (model != null)
				{
					// Matches only an exact DateTime value, with no nearest-time lookup.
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
		public ModelDimensionHistory GetHistoryByVersion(int Version)
		{
			ModelDimensionHistory model = null;
			var enumer = GetEnumerator();
			while (enumer.MoveNext())
			{
				model = enumer.Current;
				// A null member here would throw NullReferenceException.
				if (model.StampVersion == Version)
				{
					return model;
				}
			}
			return null;
		}
		
		/// <summary>
		/// Creates a new ModelDimensionHistory instance bound to the history collection.
		/// </summary>
		/// <param name="dr">Data row read from database.</param>
		/// <returns>a new instance</returns>
		internal protected ModelDimensionHistory CreateMember(System.Data.DataRow dr)
		{
			ModelDimensionHistory mdlDimensionHistory = m_Root.Factory.CreateModelDimensionHistory(m_Root, m_Parent);
			if (mdlDimensionHistory != null)
			{
				mdlDimensionHistory.RefreshStamp(dr);
			}
			return mdlDimensionHistory;
		}
		
		// *************************************************************
		// Enumerator implementation
		// *************************************************************
		
		/// <summary>
		/// Enhancement of System.Collections.IEnumerator for typed access
		/// on enumerating ModelDimensionHistory members
		/// </summary>
		public class ModelDimensionHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public ModelDimensionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>
			/// Typed access to current enumerated ModelDimensionHistory object.
			/// </summary>
			public ModelDimensionHistory Current
			{
				get
				{
					System.Collections.DictionaryEntry entry = (System.Collections.DictionaryEntry)this.baseEnumerator.Current;
					return (ModelDimensionHistory)entry.Value;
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
