using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.Tools.Exceptions;
using AlnoLix.Tools.Log;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This object is a collection of .  This <br/>
	/// It contains/implements the history of the ObjectCollection Sort
	/// </summary>
	public class VisualFrameworkMainMenuHistories : System.Collections.DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		internal VisualFrameworkMainMenuHistories() 
		{
			// m_diction is the DictionaryBase itself, so entries are keyed by StampVersion in the
			// base table.
			this.m_diction = this;
		}
		/// <summary>
		/// This method determines if a given stampversion is a member of the collection
		/// </summary>
		/// <param name="key">A specific stampversion</param>
		/// <returns>bool</returns>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && this.m_diction.Contains((int)key);
		}
		/// <summary>
		/// This method clears the collection of objects.
		/// </summary>
		public void Clear() { }
		/// <summary>
		/// This method initializes the collection.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			// A null Parent keeps any earlier parent. GetMembers needs one, because it reads
			// m_Parent's type and id.
			this.m_Root = root;
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		/// <summary>
		/// This method initializes the collection.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Loads only when empty, so calling Init again does not reload.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}
		/// <summary>
		/// This method gets the members (history) of the collection
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// History rows are selected by the parent's object type and upper-case id.
				System.Data.DataTable table = m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());
				VisualFrameworkMainMenuHistory tmpObj;
				foreach (System.Data.DataRow dr in table.Rows)
				{
					tmpObj = CreateMember(dr);
					if (tmpObj != null)
					{
						this.AddMemberToCollection(tmpObj);
					}
				}
			}
			catch (Exception err)
			{
				throw err;
			}
		}
		/// <summary>
		/// This method adds an object the the collection 
		/// </summary>
		/// <param name="Obj">A VisualFrameworkMainMenuHistory object</param>
		internal void AddMemberToCollection(VisualFrameworkMainMenuHistory Obj)
		{
			// A duplicate StampVersion makes Add throw, which stops GetMembers.
			this.m_diction.Add(Obj.StampVersion, Obj);
		}
		/// <summary>
		/// This method is the reel accessor method to get a specific object in the collection VisualFrameworkMainMenuHistories by index.
		/// </summary>
		/// <param name="index">An index</param>
		/// <returns>VisualFrameworkMainMenuHistory object</returns>
		public VisualFrameworkMainMenuHistory this[int index]
		{
			get
			{
				// Position follows the dictionary's enumeration order, not version or time order.
				// An out-of-range index returns null.
				int i = -1;
				VisualFrameworkMainMenuHistory tmp = null;
				VisualFrameworkMainMenuHistoriesEnumerator iter = GetEnumerator();
				while (iter.MoveNext())
				{
					i++;
					tmp = iter.Current;
					if (i == index)
					{
						return tmp;
					}
				}
				return null;
			}
		}
		/// <summary>
		/// This method returns an enumerator for the VisualFrameworkMainMenu object 
		/// </summary>
		/// <returns>The VisualFrameworkMainMenuHistoriesEnumerator(for VisualFrameworkMainMenu)</returns>
		private VisualFrameworkMainMenuHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkMainMenuHistoriesEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// This method is the reel accessor method to get a specific VisualFrameworkMainMenuHistory object in the collection VisualFrameworkMainMenuHistories by stampdate.
		/// </summary>
		/// <param name="Index">A stampdate</param>
		/// <returns>VisualFrameworkMainMenuHistory object</returns>
		public VisualFrameworkMainMenuHistory this[DateTime Index]
		{get {return TimeStamp(Index);}}
		private VisualFrameworkMainMenuHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkMainMenuHistory hist = null;

			VisualFrameworkMainMenuHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				hist = enumerator.Current;
				if (hist != null)
				{
					// Matches only an exact StampTime, and returns null when none equals it.
					if (hist.StampTime.Equals(TimeStamp))
					{
						return hist;
					}
				}
			}
			return null;
		}
		/// <summary>
		/// This method is the accessor method for getting histories from stampversion
		/// </summary>
		/// <param name="Version">The wanted stampversion</param>
		public VisualFrameworkMainMenuHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkMainMenuHistory History = null;

			VisualFrameworkMainMenuHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				History = enumerator.Current;
				// Compares the int argument with each StampVersion, and returns null when none
				// matches.
				if (History.StampVersion == Version)
				{
					return History;
				}
			}
			return null;
		}
		/// <summary>
		/// This function returns a new object 
		/// </summary>
		protected internal VisualFrameworkMainMenuHistory CreateMember(System.Data.DataRow dr)
		{
			VisualFrameworkMainMenuHistory obj;
			obj = this.m_Root.Factory.CreateVisualFrameworkMainMenuHistory(this.m_Root, this.m_Parent);
			if (obj != null)
			{
				// Only stamp data is set here. The ids load lazily through the history object's
				// getters.
				obj.RefreshStamp(dr);
			}
			return obj;
		}
		/// <summary>
		/// This class represents an enumerator for the VisualFrameworkMainMenuHistories collection object 
		/// </summary>
		public class VisualFrameworkMainMenuHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public VisualFrameworkMainMenuHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public VisualFrameworkMainMenuHistory Current
			{
				get
				{
					object temp = this.baseEnumerator.Current;
					return (VisualFrameworkMainMenuHistory)((System.Collections.DictionaryEntry)temp).Value;
				}
			}
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
