// Written in the shape of SsoPropertyDefinitionHistories, its sibling of the same family.
using System;
using AlnoLix.ServerAPI.Database;
using System.Data;

namespace FendeZo
{
	/// <summary>
	/// Read-only version history for one parent object, keyed by StampVersion, which Contains looks
	/// up as the matching int.
	/// </summary>
	[System.Runtime.InteropServices.Guid("4282c117-d5c9-427e-b511-8243d76f3f88")]
	[System.ComponentModel.Description("The history collection object for data type SsoPropertyDefinition")]
	[System.Runtime.InteropServices.ComVisible(true)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
	public class SsoPropertyDefinitionSetHistories : System.Collections.DictionaryBase
	{
		private System.Collections.IDictionary m_diction;
		private Root		m_Root;
		private DataObjectBase	m_Parent;
		
		internal SsoPropertyDefinitionSetHistories(Root root): base()
		{
			// m_diction is this same object viewed as IDictionary, so adds and lookups go to
			// DictionaryBase's inner table.
			m_diction = this;
			m_Root = root;
		}

		[System.Runtime.InteropServices.DispId(50000)]
		[System.ComponentModel.Description("Tests if the member with the long/Key key is contained in this collection.")	]
		public bool Contains(long key)
		{
			return	key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		public class SsoPropertyDefinitionSetHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			
			public SsoPropertyDefinitionSetHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public SsoPropertyDefinitionSetHistory Current
			{
				get
				{
					object o = baseEnumerator.Current;
					return (SsoPropertyDefinitionSetHistory)((System.Collections.DictionaryEntry)o).Value;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		
		/// <summary>
		/// This hides DictionaryBase.Clear with an empty body, so callers cannot empty the history.
		/// </summary>
		[System.Runtime.InteropServices.DispId(50001)]
		[System.ComponentModel.Description("This method is empty and does nothing. It prevents from being executed.")	]
		public void Clear()
		{
			
		}
		
		[System.Runtime.InteropServices.DispId(50002)]
		[System.ComponentModel.Description("Init the collection with the object related to the parent only")	]
		public void Init(DataObjectBase Parent)
		{
			try
			{
				// A null Parent keeps the previous one; with none set, GetMembers fails on
				// m_Parent and the error comes back as a COMTreeException.
				if (Parent != null)
				{
					m_Parent = Parent;
				}
				InitializeCollection();
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}
		
		protected virtual bool InitializeCollection()
		{
			// Members load only once; calling Init again on a filled collection returns false and
			// does not reload.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			else
			{
				return false;
			}
		}
		
		private void GetMembers()
		{
			try
			{
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (System.Data.DataRow row in dt.Rows)
				{
					SsoPropertyDefinitionSetHistory obj = CreateMember(row);
					if (obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch (Exception e)
			{
				throw e;
			}
		}
		
		internal void AddMemberToCollection(SsoPropertyDefinitionSetHistory Obj)
		{
			// A second row with the same StampVersion makes Add throw ArgumentException, which
			// stops the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		[System.ComponentModel.Description("Returns a SsoPropertyDefinitionSetHistory by index. Returns null if no SsoPropertyDefinitionSetHistory with the given index was found.")	]
		[System.Runtime.InteropServices.DispId(50010)]
		public SsoPropertyDefinitionSetHistory Item(int index)
		{
			// Position follows hashtable order, not version or time order.
			int Current = -1;

			SsoPropertyDefinitionSetHistory item = null;
			SsoPropertyDefinitionSetHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				Current++;
				item = enumerator.Current;
				
				if (Current == index)
					return item;
			}
			
			return null;
		}
		
		private SsoPropertyDefinitionSetHistoriesEnumerator GetEnumerator()
		{
			return new SsoPropertyDefinitionSetHistoriesEnumerator(base.GetEnumerator());
		}
		
		[System.Runtime.InteropServices.DispId(50011)]
		[System.ComponentModel.Description("Returns a SsoPropertyDefinitionSetHistory by time stamp.Returns null if no SsoPropertyDefinitionSetHistory with the correct timestamp was found.")	]
		public SsoPropertyDefinitionSetHistory ItemByTime(System.DateTime Index)
		{
			return TimeStamp(Index);
		}
		
		private SsoPropertyDefinitionSetHistory TimeStamp(System.DateTime TimeStamp)
		{
			SsoPropertyDefinitionSetHistory history = null;
			SsoPropertyDefinitionSetHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				history = enumerator.Current;
				
				if (history != null)
				{
					// This is exact DateTime equality, ticks included, so a time that differs by
					// any fraction of a second does not match.
					if (history.StampTime.Equals(TimeStamp))
						return history;
				}
			}
			return null;
		}
		
		[System.Runtime.InteropServices.DispId(50012)]
		[System.ComponentModel.Description("Returns a SsoPropertyDefinitionSetHistory by version. Returns null if no SsoPropertyDefinitionSetHistory with the given version was found.")	]
		public SsoPropertyDefinitionSetHistory GetHistoryByVersion(int Version)
		{
			SsoPropertyDefinitionSetHistory history = null;
			SsoPropertyDefinitionSetHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				history = enumerator.Current;
				// The int argument is compared numerically against each entry's StampVersion.
				if (history.StampVersion == Version)
					return history;
			}
			return null;
		}
		
		protected internal SsoPropertyDefinitionSetHistory CreateMember(System.Data.DataRow dr)
		{
			// Each history entry is filled only from stamp data in the row and is bound to the
			// same Root and parent as the collection.
			SsoPropertyDefinitionSetHistory Ret = new SsoPropertyDefinitionSetHistory(m_Root, m_Parent);
			if (Ret != null)
			{
				Ret.RefreshStamp(dr);
			}
			return Ret;
		}
	}
}
