using System;
using System.Collections;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace FendeZo
{
	/// <summary>The history collection object for data type SsoManualGroup
	/// </summary>
    ///
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("The history collection object for data type SsoManualGroup")]
	[Guid("622800c9-abf3-4811-9d51-5275ddf3fb6e")]
	public class SsoManualGroupHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// Self-reference through IDictionary, which DictionaryBase implements explicitly, to reach
		/// Add and Contains.
		/// </summary>
		System.Collections.IDictionary m_diction;
		Root m_Root;
		DataObjectBase m_Parent;

		#region internal Functions
		
		internal SsoManualGroupHistories(Root root)
		{
			m_diction = this;
			m_Root = root;
		}
				
		#endregion internal Functions
		
		#region Public Functions

		/// <summary>Tests if the member with the long/Key key is contained in this collection.
        /// </summary>
        ///
		[DispId(50000)]
		[Description("Tests if the member with the long/Key key is contained in this collection.")]
		public bool Contains(long key)
		{
			// Keys are int stamp versions, so a long key is looked up as the matching int key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>This method is empty and does nothing. 
		/// It prevents from being executed.
        /// </summary>
        ///
		[DispId(50001)]
		[Description("This method is empty and does nothing. It prevents from being executed.")]
		public void Clear()
		{
			// do nothing to prevent execution of DictionaryBase.Clear()
		}

		/// <summary>Init the collection with the object related to the parent only
        /// </summary>
        ///
		[DispId(50002)]
		[Description("Init the collection with the object related to the parent only")]
		public void Init(DataObjectBase Parent)
		{
			try
			{
				// A null Parent keeps the earlier parent; with no parent ever set, GetMembers
				// throws a NullReferenceException.
				if (Parent != null)
				{
					m_Parent = Parent;
				}

				InitializeCollection();
			}
			catch (System.Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Loads once; later Init calls leave a filled collection as it is.
		/// </summary>
		virtual protected bool InitializeCollection()
		{
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		private void GetMembers()
		{
			try
			{
				// Only the history IDs and stamps are read here; the members load their own fields
				// on demand.
				DataTable dt = m_Root.Data.SelectHistoryIDs( m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper() );

				foreach (System.Data.DataRow dr in dt.Rows )
				{
					SsoManualGroupHistory member = CreateMember(dr);
					if (member != null)
						AddMemberToCollection( member);
				}
			}
			catch (System.Exception ex)
			{
				// Rethrowing this way resets the stack trace; Init then wraps the exception for
				// COM.
				throw ex;
			}
		}

		internal void AddMemberToCollection(SsoManualGroupHistory Obj)
		{
			// Keyed by version, so two rows with the same StampVersion throw ArgumentException.
			m_diction.Add( Obj.StampVersion, Obj );
		}

		/// <summary>Returns a SsoManualGroupHistory by index.
		/// Returns null if no SsoManualGroupHistory with the given index was found.
        /// </summary>
        ///
		[DispId(50010)]
		[Description("Returns a SsoManualGroupHistory by index. Returns null if no SsoManualGroupHistory with the given index was found.")]
		public SsoManualGroupHistory Item( int index)
		{
			// Index follows the hash order of the dictionary, not the version order; an out of
			// range index returns null.
			int i = -1;
			SsoManualGroupHistory member = null;
			SsoManualGroupHistoriesEnumerator Enum = GetEnumerator();
			while (Enum.MoveNext())
			{
				i++;
				member = Enum.Current;
				if (i == index)
					return member;
			}
			return null;
		}

		/// <summary>A class the enumerates the collection
		/// </summary>
        ///
		public class SsoManualGroupHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			
			public SsoManualGroupHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			/// <summary>Returns the next object in the collection
			/// </summary>
            ///
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <summary>Returns to the current object in the collection
			/// </summary>
            ///
			public SsoManualGroupHistory Current
			{
				get
				{
					object curr = ((System.Collections.DictionaryEntry)(baseEnumerator.Current)).Value;
					return (SsoManualGroupHistory)curr;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}					
						
			
		}

		private SsoManualGroupHistoriesEnumerator GetEnumerator()
		{
			return new SsoManualGroupHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>Returns a SsoManualGroupHistory by time stamp.
		/// Returns null if no SsoManualGroupHistory with the correct timestamp was found.
        /// </summary>
        ///
		[DispId(50011)]
        [Description("Returns a SsoManualGroupHistory by time stamp.Returns null if no SsoManualGroupHistory with the correct timestamp was found.")]
		public SsoManualGroupHistory ItemByTime(System.DateTime Index)
		{
			return TimeStamp(Index);
		}

		/// <summary>
		/// Needs an exact DateTime match including the ticks, so a time rounded by the caller
		/// returns null.
		/// </summary>
		private SsoManualGroupHistory TimeStamp(System.DateTime TimeStamp)
		{
			SsoManualGroupHistory member = null;
			SsoManualGroupHistoriesEnumerator Enum = GetEnumerator();
			while (Enum.MoveNext())
			{
				member = Enum.Current;
				if (member != null)
					if ( member.StampTime.Equals( TimeStamp))
						return member;
			}
			return null;
		}

		/// <summary>Returns a SsoManualGroupHistory by version.
		/// Returns null if no SsoManualGroupHistory with the given version was found.
        /// </summary>
        ///
		[DispId(50012)]
		[Description("Returns a SsoManualGroupHistory by version. Returns null if no SsoManualGroupHistory with the given version was found.")]
		public SsoManualGroupHistory GetHistoryByVersion(int Version)
		{
			// A linear scan, although versions are the keys of the dictionary.
			SsoManualGroupHistory member = null;
			SsoManualGroupHistoriesEnumerator Enum = GetEnumerator();
			while (Enum.MoveNext())
			{
				member = Enum.Current;
				if (member.StampVersion == Version)
					return member;
			}
			return null;
		}
		#endregion Public Functions
		#region Protected Functions

		protected internal SsoManualGroupHistory CreateMember(System.Data.DataRow dr)
		{
			// Only the stamp is set here; the rest of the record loads when it is first read.
			SsoManualGroupHistory member = new SsoManualGroupHistory(m_Root, m_Parent);
			if (member != null)
				member.RefreshStamp(dr);
			return member;
		}

		#endregion Protected Functions
	}
}
