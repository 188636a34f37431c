/*
 * Holds the saved history versions of one parent data object. They are loaded once from the
 * database into the inherited hashtable, keyed by each entry's StampVersion. Init records the
 * parent. If the table is still empty, GetMembers queries Root.Data.SelectHistoryIDs, CreateMember
 * turns each row into a history object, and AddMemberToCollection stores it. Lookups by position,
 * time and version scan the table with the typed enumerator, while Contains does a keyed lookup.
 */
using System;
using System.Collections;
using AlnoLix.Tools.Log;
using System.Data;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.ComponentModel;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Replication;
using FendeZo;

namespace FendeZo
{
    /// <summary>
    /// The history collection object for data type ProjectRoleAuthorizationObject
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("6e4cb6f2-1103-41da-83e1-dc66f38021c6")]
	[Description("The history collection object for data type ProjectRoleAuthorizationObject")]
	[ComVisible(true)]
	public class ProjectRoleAuthorizationObjectHistories : DictionaryBase
	{
		/// <summary>
		/// DictionaryBase implements Add and Contains of IDictionary explicitly, so this
		/// self-reference typed as the interface is how the class reaches them on the inner
		/// hashtable.
		/// </summary>
		private IDictionary m_diction;
		/// <summary>
		/// Supplies the database access used by GetMembers and is passed to every history object
		/// CreateMember builds.
		/// </summary>
		private Root m_Root;
		/// <summary>
		/// Set only by Init. GetMembers reads its object type and identification, so a non-null
		/// parent must have been given before the first load, or the load fails and Init rethrows
		/// the error as COMTreeException.
		/// </summary>
		private DataObjectBase m_Parent;

		internal ProjectRoleAuthorizationObjectHistories(Root root): base()
		{
			m_diction = this;
			m_Root = root;
		}
		
		/// <summary>
		/// Tests if the member with the long/Key key is contained in this collection.
		/// </summary>
		[DispId(50000)]
		[Description("Tests if the member with the long/Key key is contained in this collection.")]
		public bool Contains(long key)
		{
			// The range test keeps the cast from wrapping. Without it, 4294967297 would cast to 1
			// and could match version 1. Any key outside the int range yields false.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// This method is empty and does nothing. It prevents from being executed.
		/// </summary>
		[DispId(50001)]
		[Description("This method is empty and does nothing. It prevents from being executed.")]
		public void Clear()
		{
		}

		/// <summary>
		/// Wraps the base enumerator, whose items are DictionaryEntry pairs, so callers get history
		/// objects directly. As with any hashtable enumerator, adding members while it is in use
		/// invalidates it.
		/// </summary>
		public class ProjectRoleAuthorizationObjectHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public ProjectRoleAuthorizationObjectHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public ProjectRoleAuthorizationObjectHistory Current
			{
				get
				{
					object o = baseEnumerator.Current;
					// The entry's Value is the history object; its Key is the StampVersion it was
					// stored under.
					return (ProjectRoleAuthorizationObjectHistory) ((DictionaryEntry)o).Value;
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// Init the collection with the object related to the parent only
		/// </summary>
		[DispId(50002)]
		[Description("Init the collection with the object related to the parent only")]
		public void Init(DataObjectBase Parent)
		{
			try
			{
				if (Parent!= null) {m_Parent = Parent;}
				// Loading happens only while the table is empty, so a second Init, even with
				// another parent, keeps the members already loaded.
				InitializeCollection();
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
            }
		}

		protected virtual bool InitializeCollection()
		{
			// Returns true when a load ran, even if the query returned no rows, and false when
			// members were already present.
			if (this.Count == 0){GetMembers();return true;}
			return false;
		}

		private void GetMembers()
		{
			try 
			{
				// The parent's identification text is upper-cased before the query. An empty
				// result table leaves the collection empty.
				DataTable HistoryIDs = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ProjectRoleAuthorizationObjectHistory NewMember;
				foreach (DataRow histEntry in HistoryIDs.Rows ) 
				{
					NewMember = CreateMember(histEntry);
					if (NewMember!=null) { AddMemberToCollection(NewMember); }
				}
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}

		internal void AddMemberToCollection(ProjectRoleAuthorizationObjectHistory Obj)
		{
			// Hashtable.Add throws ArgumentException on a duplicate key. Two rows with the same
			// StampVersion therefore stop the load, with the earlier rows already stored.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Returns a ProjectRoleAuthorizationObjectHistory by index. Returns null if no ProjectRoleAuthorizationObjectHistory with the given index was found.
		/// </summary>
		[DispId(50010)]
		[Description("Returns a ProjectRoleAuthorizationObjectHistory by index. Returns null if no ProjectRoleAuthorizationObjectHistory with the given index was found.")]
		public ProjectRoleAuthorizationObjectHistory Item(int index)
		{
			// Starts at -1 so the first member enumerated is position 0. Index 2 returns the third
			// member. A negative index, or one at or past Count, returns null. The order is the
			// hashtable's, which need not follow version or insertion order.
			int count = -1;
			ProjectRoleAuthorizationObjectHistory NewMember = null;
			ProjectRoleAuthorizationObjectHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				count ++;
				NewMember = enumerator.Current;
				if (count ==index) {return NewMember;}
			}
			return null;
		}

		private ProjectRoleAuthorizationObjectHistoriesEnumerator GetEnumerator()
		{
			// Each call builds a fresh enumerator, so separate lookups never share a position.
			return new ProjectRoleAuthorizationObjectHistoriesEnumerator(base.GetEnumerator());			
		}

		/// <summary>
		/// Returns a ProjectRoleAuthorizationObjectHistory by time stamp.Returns null if no ProjectRoleAuthorizationObjectHistory with the correct timestamp was found.
		/// </summary>
		[DispId(50011)]
		[Description("Returns a ProjectRoleAuthorizationObjectHistory by time stamp.Returns null if no ProjectRoleAuthorizationObjectHistory with the correct timestamp was found.")]
		public ProjectRoleAuthorizationObjectHistory ItemByTime(DateTime Index)
		{
			return this.TimeStamp(Index);
		}

		private ProjectRoleAuthorizationObjectHistory TimeStamp(DateTime TimeStamp)
		{
			ProjectRoleAuthorizationObjectHistory NewMember = null;
			ProjectRoleAuthorizationObjectHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				NewMember = enumerator.Current;
				// DateTime.Equals compares ticks only. A value one tick off is not found, while a
				// difference in Kind alone still matches. The first match in enumeration order
				// wins.
				if (NewMember!=null) {if (NewMember.StampTime.Equals(TimeStamp)) return NewMember;}
			}
			return null;
		}

		/// <summary>
		/// Returns a ProjectRoleAuthorizationObjectHistory by version. Returns null if no ProjectRoleAuthorizationObjectHistory with the given version was found.
		/// </summary>
		[DispId(50012)]
		[Description("Returns a ProjectRoleAuthorizationObjectHistory by version. Returns null if no ProjectRoleAuthorizationObjectHistory with the given version was found.")]
		public ProjectRoleAuthorizationObjectHistory GetHistoryByVersion(int Version)
		{
			ProjectRoleAuthorizationObjectHistory NewMember = null;
			ProjectRoleAuthorizationObjectHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				NewMember = enumerator.Current;
				// A linear scan that returns the first member whose StampVersion equals the
				// argument, even though that version is also the table key.
				if (NewMember.StampVersion == Version) return NewMember;
			}
			return null;
		}

		internal protected ProjectRoleAuthorizationObjectHistory CreateMember(DataRow dr)
		{
			// Each history object shares the collection's root and parent, and RefreshStamp fills
			// its stamp data from the row.
			ProjectRoleAuthorizationObjectHistory obj = new ProjectRoleAuthorizationObjectHistory(m_Root, m_Parent);
			if (obj!=null) 
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}
	}
}
