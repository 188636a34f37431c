/*******************************************************************************
*   /folder/AuthorizationSettingValueHistories.cs
*   AlnoLix.COMTree
*   9.4.6.41;6MAR09
********************************************************************************/

using System;
using System.Collections;
using System.Data;
//Die COM Klassen int der Datei schließen immer mit einem zum Projektnamen gleichen Namespace ab.
//Diese Bezeichnung kann im Projekt festgelegt werden und sollte zumindest über die gesamte Dekomposition identisch sein.
using FendeZo;


namespace FendeZo
{
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
	[System.Runtime.InteropServices.Guid("96c151d0-1d4b-4331-948c-2becbbdf84dc")]
	[System.Runtime.InteropServices.ComVisible(true)]
	[System.ComponentModel.Description("The history collection object for data type AuthorizationSettingValue")]
	
	public class AuthorizationSettingValueHistories : DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// initializes the AuthorizationSettingValueHistories object collection.
		/// </summary>
		/// <param name="root"></param>
		internal AuthorizationSettingValueHistories(Root root)
		{
			m_diction = this;
			m_Root = root;
		}

		/// <summary>
		///  Tests if the member with the key is contained in this collection.
		/// </summary>
		/// <param name="Key"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50000)]
		[System.ComponentModel.Description("Tests if the member with the long/Key key is contained in this collection.")]
		public new bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}


		/// <summary>
		/// This method is empty and does nothing. It prevents from being executed.
		/// </summary>
		[System.Runtime.InteropServices.DispId(50001)]
		[System.ComponentModel.Description("This method is empty and does nothing. It prevents from being executed.")]
		public new void Clear()
		{
			//Don't clear collection
		}

		/// <summary>
		/// Init the collection, only if the parent is given.
		/// </summary>
		/// <param name="Parent"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50002)]
		[System.ComponentModel.Description("Init the collection with the object related to the parent only")]
		public void Init(DataObjectBase Parent)
		{
			try
			{
				if (Parent != null)
				{
					m_Parent = Parent;
				}

				this.InitializeCollection();
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		protected virtual bool InitializeCollection()
		{
			if (this.Count == 0)
			{
				this.GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>
		/// Gets the history members from the server
		/// </summary>
		private void GetMembers()
		{
			try
			{
				DataTable dta = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dta.Rows)
				{
					AuthorizationSettingValueHistory obj = this.CreateMember(dr);
					if (obj != null)
					{
						this.AddMemberToCollection(obj);
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// add member to collection.
		/// </summary>
		/// <param name="Obj"></param>
		internal void AddMemberToCollection(AuthorizationSettingValueHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Returns a AuthorizationSettingValueHistory by its index. If not found, the function returns null. This may be caused by wrong composition, a non-reference composition that does not exist, created through the parent object, or simply by the fact that the object really does not exist.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50010)]
		[System.ComponentModel.Description("Returns a AuthorizationSettingValueHistory by index. Returns null if no AuthorizationSettingValueHistory with the given index was found.")]
		public AuthorizationSettingValueHistory Item(int index)
		{
			int position = -1;

			AuthorizationSettingValueHistory current = null;
			AuthorizationSettingValueHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				position++;
				current = enumerator.Current;

				if (position == index)
					return current;
			}

			return null;
		}

		/// <summary>
		/// Gets AuthorizationSettingValueHistories enumerator.
		/// </summary>
		/// <returns></returns>
		private AuthorizationSettingValueHistoriesEnumerator GetEnumerator()
		{
			return new AuthorizationSettingValueHistoriesEnumerator(base.GetEnumerator());
		}


		/// <summary>
		/// Returns a AuthorizationSettingValueHistory by its time stamp. If not found, the function returns null.
		/// </summary>
		/// <param name="Index"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50011)]
		[System.ComponentModel.Description("Returns a AuthorizationSettingValueHistory by time stamp.Returns null if no AuthorizationSettingValueHistory with the correct timestamp was found.")]
		public AuthorizationSettingValueHistory ItemByTime(DateTime Index)
		{
			return TimeStamp(Index);
		}

		/// <summary>
		/// returns the history object with the given timestamp
		/// </summary>
		/// <param name="TimeStamp"></param>
		/// <returns></returns>
		private AuthorizationSettingValueHistory TimeStamp(DateTime TimeStamp)
		{
			AuthorizationSettingValueHistory current = null;
			AuthorizationSettingValueHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				current = enumerator.Current;
				if (current != null)
				{
					if (current.StampTime.Equals(TimeStamp))
					{
						return current;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Returns a AuthorizationSettingValueHistory by its version. If not found, the function returns null.
		/// </summary>
		/// <param name="Version"></param>
		/// <returns></returns>
		[System.Runtime.InteropServices.DispId(50012)]
		[System.ComponentModel.Description("Returns a AuthorizationSettingValueHistory by version. Returns null if no AuthorizationSettingValueHistory with the given version was found.")]
		public AuthorizationSettingValueHistory GetHistoryByVersion(int Version)
		{
			AuthorizationSettingValueHistory current = null;
			AuthorizationSettingValueHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				current = enumerator.Current;
				if (current.StampVersion == Version)
				{
					return current;
				}
			}
			return null;
		}

		#region DataObjectBase Members
		protected internal AuthorizationSettingValueHistory CreateMember(System.Data.DataRow dr)
		{
			AuthorizationSettingValueHistory child = new FendeZo.AuthorizationSettingValueHistory(m_Root, m_Parent);
			if (child != null)
			{
				child.RefreshStamp(dr);
			}
			return child;
		}

		#endregion
		public class AuthorizationSettingValueHistoriesEnumerator : object
		{
			/// <summary>
			/// initializes an enumerator for AuthorizationSettingValueHistories.
			/// </summary>
			/// <param name="baseEnum"></param>
			public AuthorizationSettingValueHistoriesEnumerator(IEnumerator baseEnum)
				: base()
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public AuthorizationSettingValueHistory Current
			{
				get
				{
					Object Item = baseEnumerator.Current;
					return (FendeZo.AuthorizationSettingValueHistory)((System.Collections.DictionaryEntry)Item).Value;
				}
			}

			private System.Collections.IEnumerator baseEnumerator;

			public void Reset()
			{
				baseEnumerator.Reset();
			}

		}
	}
}
