using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Connect;
using AlnoLix.ServerAPI.Data;
using AlnoLix.ServerAPI.Database;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace  AlnoLix_ComTree60
{
	/// CollectionClass <c>AleaRoleAuthorizationObjectHistories</c>
	/// <summary>
	/// Model Role specific authentication object user or group
	/// </summary>
	[Guid("e4829bf3-24e6-419f-840c-300273a1439d")]
	[Description("The history collection object for data type AleaRoleAuthorizationObject")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class AleaRoleAuthorizationObjectHistories : System.Collections.DictionaryBase
	{
		#region private members

		private System.Collections.IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		#endregion

		#region constructor

		/// AleaRoleAuthorizationObjectHistories constructor
		/// <param name="root"> the root object</param>
		internal AleaRoleAuthorizationObjectHistories(Root root)
		{
			// Calls go through the IDictionary view of DictionaryBase, so additions use its inner
			// hashtable.
			m_diction = this;
			m_Root = root;
		}
		#endregion
	
		#region COM members

		/// <summary>
		/// Tests if the member with the long/Key key is contained in this collection.
		/// </summary>
		/// <param name="key">The long parameter referrs to the timestamp of the wanted data object history</param>
		[DispId(50000)]
		[Description("Tests if the member with the long/Key key is contained in this collection.")]
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// This method is empty and does nothing. It prevents from being executed.
		/// </summary>
		[DispId(50001)]
		[Description("This method is empty and does nothing. It prevents from being executed.")]
		public new void Clear()
		{
			// Hides DictionaryBase.Clear, so COM callers cannot empty the history.
			return;
		}

		/// Init
		[Description("Init the collection with the object related to the parent only")]
		[DispId(50002)]
		public void Init(DataObjectBase Parent)
		{
			try
			{
				// A null parent keeps the previous one. GetMembers needs a parent set at least
				// once.
				if (Parent != null)
				{
					m_Parent = Parent;
				}
				this.InitializeCollection();
			}
			catch (System.Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}

		/// InitializeCollection
		protected virtual bool InitializeCollection()
		{
			// Members are loaded only while empty, so a second Init on a filled collection does
			// not reload.
			if (Count == 0)
			{
				GetMembers();
				return (true);
			}
			else
				return (false);
		}

		private void GetMembers()
		{
			try
			{
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					AleaRoleAuthorizationObjectHistory obj = CreateMember(dr);
					if (obj != null) AddMemberToCollection(obj);
				}
			}
			catch (System.Exception e)
			{
				throw e;
			}
		}

		/// AddMemberToCollection
		/// <param name="Obj"> the data object to add</param>
		internal void AddMemberToCollection(AleaRoleAuthorizationObjectHistory Obj)
		{
			// Keyed by StampVersion, so two rows with the same version make Add throw.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Returns a AleaRoleAuthorizationObjectHistory by index. Returns null if no AleaRoleAuthorizationObjectHistory with the given index was found.
		/// </summary>
		/// <param name="index">integer containing the index</param>
		[DispId(50010)]
		[Description("Returns a AleaRoleAuthorizationObjectHistory by index. Returns null if no AleaRoleAuthorizationObjectHistory with the given index was found.")]
		public AleaRoleAuthorizationObjectHistory Item(int index)
		{
			// Index order follows hashtable order, not version or time order.
			int i = -1;
			AleaRoleAuthorizationObjectHistory obj = null;
			AleaRoleAuthorizationObjectHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				i++;
				obj = enumerator.Current;
				if (i == index) return (obj);
			}
			return (null);
		}

		private AleaRoleAuthorizationObjectHistoriesEnumerator GetEnumerator()
		{
			return new AleaRoleAuthorizationObjectHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Returns a AleaRoleAuthorizationObjectHistory by time stamp.Returns null if no AleaRoleAuthorizationObjectHistory with the correct timestamp was found.
		/// </summary>
		/// <param name="Index">System.DateTime containing the index</param>
		[DispId(50011)]
		[Description("Returns a AleaRoleAuthorizationObjectHistory by time stamp.Returns null if no AleaRoleAuthorizationObjectHistory with the correct timestamp was found.")]
		public AleaRoleAuthorizationObjectHistory ItemByTime(System.DateTime Index)
		{
			return (TimeStamp(Index));
		}

		private AleaRoleAuthorizationObjectHistory TimeStamp(DateTime TimeStamp)
		{
			AleaRoleAuthorizationObjectHistory obj = null;
			AleaRoleAuthorizationObjectHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj != null)
				{
					// Uses exact DateTime equality, so the timestamp must match to the tick.
					if (obj.StampTime.Equals(TimeStamp))
					{
						return (obj);
					}
				}
			}
			return (null);
		}

		/// <summary>
		/// Returns a AleaRoleAuthorizationObjectHistory by version. Returns null if no AleaRoleAuthorizationObjectHistory with the given version was found.
		/// </summary>
		/// <param name="Version">integer containing the version</param>
		[Description("Returns a AleaRoleAuthorizationObjectHistory by version. Returns null if no AleaRoleAuthorizationObjectHistory with the given version was found.")]
		[DispId(50012)]
		public AleaRoleAuthorizationObjectHistory GetHistoryByVersion(int Version)
		{
			AleaRoleAuthorizationObjectHistory obj = null;
			AleaRoleAuthorizationObjectHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if (obj.StampVersion == Version)
				{
					return (obj);
				}
			}
			return (null);
		}
		#endregion

		#region collection members

		/// CreateMember
		/// <param name="dr"> Datarow result of database query</param>
		protected internal AleaRoleAuthorizationObjectHistory CreateMember(DataRow dr)
		{
			AleaRoleAuthorizationObjectHistory Obj = new AleaRoleAuthorizationObjectHistory(this.m_Root, m_Parent);
			if (Obj != null)
			{
				Obj.RefreshStamp(dr);
			}
			return (Obj);
		}
		#endregion

		#region Enumerator

		public class AleaRoleAuthorizationObjectHistoriesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			public AleaRoleAuthorizationObjectHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return (baseEnumerator.MoveNext());
			}

			public AleaRoleAuthorizationObjectHistory Current
			{
				get
				{
					object o1 = baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry items, so the history object is
					// taken from Value.
					return ((AleaRoleAuthorizationObjectHistory)((System.Collections.DictionaryEntry)o1).Value);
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
